' Builds screw-shank solids as turn shapes in an IronCAD scene through late-bound COM calls, which
' Option Strict Off allows on the Object-typed parameters. Each Crea function adds a new turn
' shape to the parent's first history component and hands it to its Update routine. The Update
' routine sets the sizebox and anchor, replaces the revolved profile, applies a thread surface
' finish and configures the handles. Update clears any existing profile paths first, so it can
' also be called again on a shape that was already built.
Option Strict Off
Option Explicit On

Imports IronCADCOMInterop

Partial Module GeometryUtils

    ''' <summary>
    ''' Adds a turn shape to the parent's first history entry and builds it with UpdateGamboVite, so
    ''' creating and editing share one geometry routine.
    ''' </summary>
    Public Function CreaGamboVite(ByVal parent As Object, ByVal diam As Double, ByVal lung As Double, ByVal startFiletto As Double, ByVal passoFiletto As Double) As Object
        Dim history As Object = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim spin As Object = history.Shapes(EyeShapeTypes.triTurnShape).Add
        UpdateGamboVite(spin, diam, lung, startFiletto, passoFiletto)
        Return spin
    End Function

    ''' <summary>
    ''' Draws a half-section that is revolved about the axis. For example, with diam 8, passoFiletto
    ''' 1.25, lung 30 and startFiletto 5, the points are (0,0), (3.375,0), (4,0.625), (4,25),
    ''' (3.998,30), (0,30) and back to (0,0).
    ''' </summary>
    Public Sub UpdateGamboVite(ByVal objSpin As Object, ByVal diam As Double, ByVal lung As Double, ByVal startFiletto As Double, ByVal passoFiletto As Double)

        ' The sizebox is a diam by diam square in plan, lung tall, with the anchor at its plan
        ' centre and at height lung.
        InitializeSizebox(objSpin, diam, diam, lung)
        SetShapeAnchorPosition(objSpin, diam / 2, diam / 2, lung)
        SetShapePosition(objSpin, 0, 0, 0)
        objSpin.Name = "Body"

        Dim profile As Object = objSpin.Components(EyeShapeComponentTypes.triProfile).Item(1)
        Dim path As Object = profile.Profile

        Dim ctrArc As Object
        Dim i As Integer

        ' The count is fixed before the loop and Item(1) is removed each pass, so every existing
        ' path is deleted without index shifting. This lets a later call rebuild the profile from
        ' scratch.
        If path.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            Dim cnt As Integer = path.Components(EyeShapeComponentTypes.triPath).Count
            For i = cnt To 1 Step -1
                ctrArc = path.Components(EyeShapeComponentTypes.triPath).Item(1)
                path.Components(EyeShapeComponentTypes.triPath).Remove(ctrArc)
            Next i
        End If

        ' Offsetting the path by half the diameter puts the revolve axis at the centre of the
        ' square sizebox.
        SetShapePosition(path, diam / 2, diam / 2, 0)

        ctrArc = path.Components(EyeShapeComponentTypes.triPath).Add
        ctrArc.SetStartPoint(0, 0)
        ctrArc.AddLineTo((diam - passoFiletto) / 2, 0)
        ctrArc.AddLineTo(diam / 2, passoFiletto / 2)
        ctrArc.AddLineTo(diam / 2, lung - startFiletto)
        ctrArc.AddLineTo((diam / 2) * 0.9995, lung)
        ctrArc.AddLineTo(0, lung)
        ctrArc.AddLineTo(0, 0)


        ' The full-radius run ends at lung - startFiletto, so zC is the midpoint of that stretch.
        ' xC equals yC because the box is square in plan.
        Dim lungGambo As Double = lung - startFiletto

        Dim xC As Double = PageUnitsToCent(objSpin.page, diam / 2)
        Dim yC As Double = xC
        Dim zC As Double = PageUnitsToCent(objSpin.page, lungGambo / 2)

        ' The previous finish is cleared before the thread finish is applied at (xC, yC, zC) with
        ' the nominal diameter and pitch.
        ResetSurfaceFinish(objSpin)
        SetSurfaceFinishThread(objSpin, xC, yC, zC, diam, passoFiletto)

        Dim sweep As Object = objSpin.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' Sweep edit handles are switched off, so only the sizebox handles configured below are
        ' shown. Height handles stay visible because the hide flag is 0.
        sweep.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        '
        ' Setta gli edit handle e le variabili per lo sizebox
        '
        Dim szBox As Object = objSpin.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        szBox.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        szBox.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles


        ' The shape is updated first, then its sizebox is reset to fit the regenerated geometry.
        objSpin.Update()
        objSpin.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Same pattern as CreaGamboVite, but the shank is narrowed to diamUnderHead on the stretch
    ''' above the full-radius run.
    ''' </summary>
    Public Function CreaGamboVite1(ByVal parent As Object, ByVal diam As Double, ByVal diamUnderHead As Double, ByVal lung As Double, ByVal startFiletto As Double, ByVal passoFiletto As Double) As Object
        Dim history As Object = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim spin As Object = history.Shapes(EyeShapeTypes.triTurnShape).Add
        UpdateGamboVite1(spin, diam, diamUnderHead, lung, startFiletto, passoFiletto)
        Return spin
    End Function

    Public Sub UpdateGamboVite1(ByVal objSpin As Object, ByVal diam As Double, ByVal diamUnderHead As Double, ByVal lung As Double, ByVal startFiletto As Double, ByVal passoFiletto As Double)

        InitializeSizebox(objSpin, diam, diam, lung)
        SetShapeAnchorPosition(objSpin, diam / 2, diam / 2, lung)
        SetShapePosition(objSpin, 0, 0, 0)
        objSpin.Name = "Body"

        Dim profile As Object = objSpin.Components(EyeShapeComponentTypes.triProfile).Item(1)
        Dim path As Object = profile.Profile

        Dim ctrArc As Object
        Dim i As Integer

        If path.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
            Dim cnt As Integer = path.Components(EyeShapeComponentTypes.triPath).Count
            For i = cnt To 1 Step -1
                ctrArc = path.Components(EyeShapeComponentTypes.triPath).Item(1)
                path.Components(EyeShapeComponentTypes.triPath).Remove(ctrArc)
            Next i
        End If

        SetShapePosition(path, diam / 2, diam / 2, 0)

        ' dS is the radial step from diam to diamUnderHead. hS is the height of a 60-degree taper
        ' over that step. For example, diam 10 and diamUnderHead 8.6 give dS 0.7 and hS ≈ 1.212.
        Dim dS As Double = (diam - diamUnderHead) / 2
        Dim hS As Double = dS * Math.Tan(1.0471975511965976) ' 60 gradi


        ctrArc = path.Components(EyeShapeComponentTypes.triPath).Add
        ctrArc.SetStartPoint(0, 0)
        ctrArc.AddLineTo((diam - passoFiletto) / 2, 0)
        ctrArc.AddLineTo(diam / 2, passoFiletto / 2)
        ctrArc.AddLineTo(diam / 2, lung - startFiletto)
        ctrArc.AddLineTo(diam / 2, lung - startFiletto)
        ' With lung 40 and startFiletto 12, the radius steps from 5 at z=28 to 4.3 at z≈29.212,
        ' then stays at 4.3 up to z=40.
        ctrArc.AddLineTo(diamUnderHead / 2, lung - startFiletto + hS)
        ctrArc.AddLineTo(diamUnderHead / 2, lung)
        ctrArc.AddLineTo(0, lung)
        ctrArc.AddLineTo(0, 0)


        Dim lungGambo As Double = lung - startFiletto

        Dim xC As Double = PageUnitsToCent(objSpin.page, diam / 2)
        Dim yC As Double = xC
        Dim zC As Double = PageUnitsToCent(objSpin.page, lungGambo / 2)

        ResetSurfaceFinish(objSpin)
        SetSurfaceFinishThread(objSpin, xC, yC, zC, diam, passoFiletto)

        Dim sweep As Object = objSpin.Components(EyeShapeComponentTypes.triSweep).Item(1)
        sweep.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        '
        ' Setta gli edit handle e le variabili per lo sizebox
        '
        Dim szBox As Object = objSpin.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        szBox.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        szBox.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles


        objSpin.Update()
        objSpin.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Builds a threaded bar, with no startFiletto argument, by the same add-then-update pattern.
    ''' </summary>
    Public Function CreaBarraFilettata(ByVal parent As Object, ByVal diam As Double, ByVal lung As Double, ByVal passoFiletto As Double) As Object
        Dim history As Object = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim spin As Object = history.Shapes(EyeShapeTypes.triTurnShape).Add
        UpdateBarraFilettata(spin, diam, lung, passoFiletto)
        Return spin
    End Function

End Module
