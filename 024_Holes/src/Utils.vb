' Reads add-in settings from the registry, resolves folders, and works on CAD shapes through
' late-bound component collections. Hole helpers share one convention: the first variable
' component of a hole keeps numbered user slots. CreateHoleNewVersion writes slot 0 and
' getHoleVersion reads it back, and the type, thread and length helpers read slots 1, 6, 9 and 11.
' Through-hole height casts the hole's axis as a ray against the bounding boxes of the parent
' part's bodies, using FindRayPlaneIntersection for each face plane. Scene lookups pass between
' shapes, tree nodes and API elements by walking ChildShapes recursively or by selecting a path. A
' module-wide lock counter gates CanUpdate.
Imports System.IO
Imports interop.ICApiIronCAD
Imports System.Windows.Forms
Imports ICAOCommon
Imports IronCADCOMInterop
Imports System.Globalization


Partial Module Utils
    ''' <summary>
    ''' Count of open update locks, shared by every caller of this module; IncrementUpdateLocks and
    ''' DecrementUpdateLocks change it, and CanUpdate answers false while it is above zero.
    ''' </summary>
    Public g_lHandleUpdateLocks As Long
    ''' <summary>
    ''' File name that SetThreadImageNEW appends to the application folder's Images sub-folder.
    ''' </summary>
    Const FILE_THREAD_TEXTURE = "3iaoftt.jpg"
    ''' <summary>
    ''' Tolerance used for near-zero lengths, angles and ray/plane denominators in
    ''' GetThroughHoleHeight and FindRayPlaneIntersection.
    ''' </summary>
    Const EPSILON As Double = 0.00001
    Private aTimer As System.Timers.Timer

    ''' <summary>
    ''' Sets the current thread's UI culture from the per-user "Language" value, if one exists. A
    ''' missing key or empty value leaves the culture unchanged. A name that CultureInfo rejects
    ''' throws, and the empty Catch swallows it, so the culture also stays as it was.
    ''' </summary>
    Sub setActiveLanguage()
        Dim strLang As String = ""

        Try
            Dim rk As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not rk Is Nothing Then
                strLang = rk.GetValue("Language")
            End If

            If strLang <> "" Then
                Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(strLang)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True only when the machine-wide "NameVersion" value ends with "PL". If the value is missing,
    ''' GetValue gives Nothing and EndsWith throws; the empty Catch turns that into False.
    ''' </summary>
    Function IsICVellavik() As Boolean
        Dim rk As Microsoft.Win32.RegistryKey
        Dim strValue As String
        Dim bRet As Boolean = False

        Try
            rk = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not rk Is Nothing Then
                strValue = rk.GetValue("NameVersion")
                If strValue.EndsWith("PL") Then
                    bRet = True
                    Exit Try
                End If
            End If
        Catch ex As Exception

        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Same registry test as IsICVellavik, but matches the suffix "ICM". Any failure, including a
    ''' missing value, returns False.
    ''' </summary>
    Function IsICMechanical() As Boolean
        Dim rk As Microsoft.Win32.RegistryKey
        Dim strValue As String
        Dim bRet As Boolean = False

        Try
            rk = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not rk Is Nothing Then
                strValue = rk.GetValue("NameVersion")
                If strValue.EndsWith("ICM") Then
                    bRet = True
                    Exit Try
                End If
            End If
        Catch ex As Exception

        End Try
        Return bRet
    End Function


    '------------------------------------------------------------------------------
    ' Tout se qui manque à Ict
    '------------------------------------------------------------------------------
    Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        ' Writes the three position variables of the shape's first position-and-anchor component.
        ' The collection is 1-based, so Item(1) is the first component.
        Dim posAndAnchor As Object = shape.Components(eyeShapeComponentTypes.eyeShapeComponentTypePositionAndAnchor).Item(1)

        posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.PositionX).Value = X
        posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.PositionY).Value = y
        posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.PositionZ).Value = z
    End Sub

    ''' <summary>
    ''' Writes the rotation as an axis (RotX, RotY, RotZ) plus an angle into the same
    ''' position-and-anchor component that SetShapePosition uses. The axis is passed through as
    ''' given, with no normalisation.
    ''' </summary>
    Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim posAndAnchor As Object = shape.Components(eyeShapeComponentTypes.eyeShapeComponentTypePositionAndAnchor).Item(1)

        posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.RotationX).Value = RotX
        posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.RotationY).Value = RotY
        posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.RotationZ).Value = RotZ
        posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.RotationAngle).Value = RotAngle

    End Sub

    ''' <summary>
    ''' Reads back the values that SetShapePosition writes, through ByRef arguments.
    ''' </summary>
    Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef y As Double, ByRef z As Double)

        Dim posAndAnchor As Object = shape.Components(eyeShapeComponentTypes.eyeShapeComponentTypePositionAndAnchor).Item(1)

        X = posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.PositionX).Value
        y = posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.PositionY).Value
        z = posAndAnchor.Variable(eyePositionAndAnchorComponentVariables.PositionZ).Value
    End Sub

    '------------------------------------------------------------------------------
    ' Renvoie la longeur dans la direction du percage du tige qui traverse
    '------------------------------------------------------------------------------
    Function CalcValueOfThrough(ByVal shape As Object) As Double

        ' Returns the through length from getValueOfThrough. When that result is not positive, it
        ' runs the same normal-versus-parent-size axis test again. A hole whose parent box has all
        ' sizes zero therefore ends at 0.
        CalcValueOfThrough = getValueOfThrough(shape)

        If CalcValueOfThrough <= 0 Then
            Dim dirX, dirY, dirZ As Double
            shape.GetNormal(dirX, dirY, dirZ)
            Dim sizeX, sizeY, sizeZ As Double
            GetSizeDim(shape.Parent, sizeX, sizeY, sizeZ)
            CalcValueOfThrough = 0

            If Math.Abs(dirX) > 0.999 Then
                CalcValueOfThrough = sizeX
            ElseIf Math.Abs(dirY) > 0.999 Then
                CalcValueOfThrough = sizeY
            ElseIf Math.Abs(dirZ) > 0.999 Then
                CalcValueOfThrough = sizeZ
            Else
                If Math.Abs(dirX) > 0.1 And sizeX >= CalcValueOfThrough Then
                    CalcValueOfThrough = sizeX
                End If
                If Math.Abs(dirY) > 0.1 And sizeY >= CalcValueOfThrough Then
                    CalcValueOfThrough = sizeY
                End If
                If Math.Abs(dirZ) > 0.1 And sizeZ >= CalcValueOfThrough Then
                    CalcValueOfThrough = sizeZ
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Picks the parent's box size along the axis the hole normal follows. A normal within 0.999 of
    ''' an axis takes that axis outright: (0,0,-1) gives sizeZ. Otherwise every axis with a
    ''' component above 0.1 competes, and the largest size wins; on a tie the later axis wins, since
    ''' the tests use &gt;=. Example: normal (0.707,0.707,0) with sizes X=30, Y=50 gives 50.
    ''' </summary>
    Function getValueOfThrough(ByVal shape As Object) As Double

        Dim dirX, dirY, dirZ As Double
        shape.GetNormal(dirX, dirY, dirZ)
        Dim sizeX, sizeY, sizeZ As Double
        GetSizeDim(shape.Parent, sizeX, sizeY, sizeZ)

        getValueOfThrough = 0

        If Math.Abs(dirX) > 0.999 Then
            getValueOfThrough = sizeX
        ElseIf Math.Abs(dirY) > 0.999 Then
            getValueOfThrough = sizeY
        ElseIf Math.Abs(dirZ) > 0.999 Then
            getValueOfThrough = sizeZ
        Else
            ' The running value starts at 0, so the first qualifying axis always replaces it. Each
            ' later qualifying axis replaces it only if it is at least as large.
            If Math.Abs(dirX) > 0.1 And sizeX >= getValueOfThrough Then
                getValueOfThrough = sizeX
            End If
            If Math.Abs(dirY) > 0.1 And sizeY >= getValueOfThrough Then
                getValueOfThrough = sizeY
            End If
            If Math.Abs(dirZ) > 0.1 And sizeZ >= getValueOfThrough Then
                getValueOfThrough = sizeZ
            End If
        End If


    End Function

    ''' <summary>
    ''' Returns the part's bounding-box sizes as seen along the parent's axes, always as
    ''' non-negative values. If the size box carries no rotation, the raw box sizes are returned.
    ''' </summary>
    Sub GetSizeDim(ByVal part As Object, ByRef dblX As Double, ByRef dblY As Double, ByRef dblz As Double)

        Dim shtranform As New ICAOCommon.ICTransform
        Dim m As ICAOCommon.ICMatrix4d
        Dim m2 As ICAOCommon.ICMatrix4d

        ' Impossible de faire de l'intégration via les API
        Dim axisPart As ICAOCommon.ICVector4d = Nothing
        Dim angleAxisPart, axeXPart, axeYPart, axeZPart As Double
        Dim angleAxisPiece, axeXpiece, axeYpiece, axeZpiece As Double
        Dim axeXdim, axeYdim, axeZdim As Double
        Dim shape As ICAOCommon.ICShape


        shape = New ICAOCommon.ICShape
        shape.Shape = part
        ' These three reads are overwritten by GetAxisAndAngle below; only the copies kept in
        ' axeXdim..axeZdim survive as sizes.
        axeXpiece = shape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxSizeX)
        axeYpiece = shape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxSizeY)
        axeZpiece = shape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxSizeZ)

        axeXdim = shape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxSizeX)
        axeYdim = shape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxSizeY)
        axeZdim = shape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxSizeZ)

        Dim v = New ICAOCommon.ICVector4d()

        m = shape.SizeboxToParentTransform
        m2 = shape.PositionTransform
        ' The axis and angle of the position transform define the rotation applied to the size
        ' vector further down.
        m2.GetAxisAndAngle(axeXPart, axeYPart, axeZPart, angleAxisPart)
        m.GetAxisAndAngle(axeXpiece, axeYpiece, axeZpiece, angleAxisPiece)
        ' This call overwrites angleAxisPiece, so the test below depends on what
        ' GetVectorAxisAndAngle returns and not on GetAxisAndAngle.
        m.GetVectorAxisAndAngle(axisPart, angleAxisPiece)
        shtranform.SetRotation(axeXPart, axeYPart, axeZPart, angleAxisPart)
        If angleAxisPiece <> 0 Then
            ' Shifting the box-size vector in the local frame of a transform that holds only the
            ' position rotation, then reading the position back, carries the three sizes through
            ' that rotation.
            shtranform.ShiftLocal(axeXdim, axeYdim, axeZdim)
            shtranform.GetPosition(axeXpiece, axeYpiece, axeZpiece)

        Else
            axeXpiece = axeXdim
            axeYpiece = axeYdim
            axeZpiece = axeZdim
        End If
        ' A rotation can make components negative, so Abs turns them back into sizes.
        dblX = Math.Abs(axeXpiece)
        dblY = Math.Abs(axeYpiece)
        dblz = Math.Abs(axeZpiece)

    End Sub

    '------------------------------------------------------------------------------
    ' Générere un ID unique de type long
    '------------------------------------------------------------------------------
    Function GenerateUniqueID() As Long
        ' The ID is built only from the clock: DateTime ticks divided by 60, then rounded to Long
        ' on assignment. Example: 600 ticks gives 10. The Randomize call has no effect on the
        ' value.
        Randomize()
        GenerateUniqueID = Date.Now.Ticks / 60
    End Function

    '------------------------------------------------------------------------------
    ' Renvoie le version du perçage.
    ' 1 : Piece cylindrique ou a pans ou sur les faces plane
    ' 6 : Piece Sweep qui peut etre courbe ou déscentrée
    '------------------------------------------------------------------------------
    Function getHoleVersion(ByVal objHole As Object) As Integer
        ' Returns the number kept in user slot 0 of the first variable component. That number is
        ' forced to 0 unless the solid's edit handles are in the "no direction" mode. A hole with
        ' no variable component returns the default 0. Shapes built by CreateHoleNewVersion set
        ' both, so they read back 6.
        If objHole.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count > 0 Then
            Dim objAddon = objHole.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)
            getHoleVersion = objAddon.Variable(eyeVariableComponentVariables.eyeVarComUser, 0).Value

            Dim objSolid = objHole.Components(eyeShapeComponentTypes.eyeShapeComponentTypeSolid).Item(1)
            If objSolid.Variable(eyeSolidComponentVariables.eyeSolidComponentActivatedEditHandles).Value <> EyeActivatedEditHandles.eyeSolidActivateHandleNoDirection Then
                getHoleVersion = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the hole's sketch profile as one closed outline, sets the edit handles to "no
    ''' direction", and stores 6 in user slot 0. That combination is exactly what getHoleVersion
    ''' needs in order to report 6.
    ''' </summary>
    Sub CreateHoleNewVersion(ByVal shape As Object, ByVal Radius As Double, ByVal lung As Double)

        ' Auto-update stays off while segments are removed and added, so the shape is not
        ' regenerated from a half-built profile; it is turned back on at the end.
        shape.AutoUpdate = False
        Dim prof As Object = shape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeFromSketchFeature).Item(1)
        Dim profile As Object = prof.Profile

        ' Retrait des segments deja présent
        If profile.Components(eyeShapeComponentTypes.eyeShapeComponentTypeSegment).Count > 0 Then
            ' The count is taken once, and Item(1) is removed each time, because removing an item
            ' shifts the rest down. Indexing by i would skip items.
            Dim tot As Integer = profile.Components(eyeShapeComponentTypes.eyeShapeComponentTypeSegment).Count
            Dim i As Integer
            For i = 1 To tot
                Dim lik = profile.Components(eyeShapeComponentTypes.eyeShapeComponentTypeSegment).Item(1)
                profile.Components(eyeShapeComponentTypes.eyeShapeComponentTypeSegment).Remove(lik)
            Next
        End If

        ' Création des Segments
        Dim Segment As Object = profile.Components(eyeShapeComponentTypes.eyeShapeComponentTypeSegment).Add()

        ' Outline for Radius=3, lung=10: (0,0) to (6,0) to (6,-1) to (3,-1) to (3,-2) to (3,-10)
        ' to (0,-10) and back to (0,0). The result is a band 2R wide and 1 unit deep above a strip
        ' R wide reaching depth lung.
        Segment.SetStartPoint(0, 0)
        Segment.AddLineTo(Radius * 2, 0)
        Segment.AddLineTo(Radius * 2, -1)
        Segment.AddLineTo(Radius, -1)
        Segment.AddLineTo(Radius, -2)
        Segment.AddLineTo(Radius, -lung)
        Segment.AddLineTo(0, -lung)
        Segment.AddLineTo(0, 0)

        '-- Création de la feature qui perce
        Dim solidFeat As Object = shape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeSolid).Item(1)
        Dim objVariable As Object

        solidFeat.Variable(eyeSolidComponentVariables.eyeSolidComponentActivatedEditHandles).Value = EyeActivatedEditHandles.eyeSolidActivateHandleNoDirection


        ' The first variable component is reused if one exists, so repeated calls do not pile up
        ' components; slot 0 is always written to that first one.
        If shape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count = 0 Then
            objVariable = shape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Add()
        Else
            objVariable = shape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)
        End If
        objVariable.Variable(eyeVariableComponentVariables.eyeVarComUser, 0).Value = 6


        shape.AutoUpdate = True


    End Sub
    '------------------------------------------------------------------------------
    ' Set the name of different objects (ie: Link, shape) of a shape for a given IC shape
    '				 with list
    '				  - szName :		Base Name given at a shape
    '------------------------------------------------------------------------------
    Sub SetShapeAndLinkNames(ByVal pShape As Object, ByVal szName As String)
        ' Gives the shape and each of its links (1-based) the same name. An empty Links collection
        ' renames only the shape.
        Dim lIndexLink As Long
        Dim l_pLinks As Object

        pShape.name = szName
        l_pLinks = pShape.Links
        For lIndexLink = 1 To l_pLinks.Count
            l_pLinks.Item(lIndexLink).name = szName
        Next
    End Sub

    ''' <summary>
    ''' Makes sure the shape has a behaviour component and an add-on component, reusing the first of
    ''' each. It sets the three listed events to "do nothing" and records the given class ID on the
    ''' add-on.
    ''' </summary>
    Sub SetShapeBehavior(ByVal objShape As Object, ByVal strClassID As String)

        Dim Behavior As Object

        If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeBehavior).Count = 0 Then
            Behavior = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeBehavior).Add()
        Else
            Behavior = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeBehavior).Item(1)
        End If

        Behavior.Variable(eyeBehaviorComponentVariables.eyeBehaviorComponentOnBecomingPartOfAssembly).Value = eyeEventActions.eyeEventActionDoNothing
        Behavior.Variable(eyeBehaviorComponentVariables.eyeBehaviorComponentOnParentPageBeginDrag).Value = eyeEventActions.eyeEventActionDoNothing
        Behavior.Variable(eyeBehaviorComponentVariables.eyeBehaviorComponentOnParentPageEndDrag).Value = eyeEventActions.eyeEventActionDoNothing

        Dim addOn As Object

        If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeAddon).Count = 0 Then
            addOn = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeAddon).Add()
        Else
            addOn = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeAddon).Item(1)
        End If
        addOn.Variable(eyeAddOnComponentVariables.eyeAddOnComponentClassID).Value = strClassID

    End Sub

    ''' <summary>
    ''' Removes any surface finish on curve IDs 1 through 15 of the hole. SetThreadImageNEW and
    ''' SetHoleColor call it before they apply their own look.
    ''' </summary>
    Sub ResetThreadImageNEW(ByRef objHole As Object)

        Dim lik As Integer = 1
        For lik = 1 To 15
            objHole.RemoveSurFinishFromShapeByCurveID(lik)
        Next

    End Sub

    ''' <summary>
    ''' Converts a value in inches to the page's unit system. A Debug.Print trace is written on each
    ''' call.
    ''' </summary>
    Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double

        Dim iUtils As ICAOCommon.UnitUtils

        Debug.Print("Utils.InchesToPage(" & dblValue & ")")

        iUtils = New ICAOCommon.UnitUtils

        InchesToPageUnits = iUtils.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.ICUnitInch, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

    End Function

    ''' <summary>
    ''' Returns user slot 1 of the first variable component, or 0 when the shape has none.
    ''' </summary>
    Function GetHoleType(ByVal objIShape As Object) As Integer

        GetHoleType = 0
        Dim objHole As Object
        If objIShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count > 0 Then
            objHole = objIShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)
            GetHoleType = objHole.Variable(eyeVariableComponentVariables.eyeVarComUser, 1).Value
        End If

    End Function

    ''' <summary>
    ''' Returns user slot 6 of the first variable component, or 0 when there is none. GetHoleLength
    ''' uses this same slot to choose between its two lengths.
    ''' </summary>
    Function IsHoleThread(ByVal objIShape As Object) As Integer

        IsHoleThread = 0
        Dim objHole As Object
        If objIShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count > 0 Then
            objHole = objIShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)
            IsHoleThread = objHole.Variable(eyeVariableComponentVariables.eyeVarComUser, 6).Value
        End If

    End Function

    ''' <summary>
    ''' When slot 6 is positive, the length comes from slot 9; otherwise it comes from slot 11. A
    ''' shape without a variable component returns 0.
    ''' </summary>
    Function GetHoleLength(ByVal objShape As Object) As Double

        Dim objHole As Object

        GetHoleLength = 0
        If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count > 0 Then
            objHole = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)
            If objHole.Variable(eyeVariableComponentVariables.eyeVarComUser, 6).Value > 0 Then
                GetHoleLength = objHole.Variable(eyeVariableComponentVariables.eyeVarComUser, 9).Value
            Else
                GetHoleLength = objHole.Variable(eyeVariableComponentVariables.eyeVarComUser, 11).Value
            End If
        End If
    End Function


    ''' <summary>
    ''' Each call must be matched by a DecrementUpdateLocks call, or CanUpdate stays false.
    ''' </summary>
    Sub IncrementUpdateLocks()
        g_lHandleUpdateLocks = g_lHandleUpdateLocks + 1
    End Sub

    ''' <summary>
    ''' The counter is clamped at zero, so an extra decrement cannot push it negative and block a
    ''' later increment/decrement pair.
    ''' </summary>
    Sub DecrementUpdateLocks()
        If g_lHandleUpdateLocks >= 1 Then
            g_lHandleUpdateLocks = g_lHandleUpdateLocks - 1
        Else
            g_lHandleUpdateLocks = 0
        End If
    End Sub

    ''' <summary>
    ''' The first "=" assigns the result; the other two compare. The result is (locks = 0) And
    ''' (shape not suppressed), returned boxed in an Object.
    ''' </summary>
    Function CanUpdate(ByVal pShape) As Object
        CanUpdate = g_lHandleUpdateLocks = 0 And False = pShape.Suppressed
    End Function

    '*************************************************************
    'Name : XformShapeToIZElement
    'Description : Find the ZElement of a specific shape
    '  Input : a shape
    'output : an IZElement object
    '*************************************************************
    Function XformShapeToIZElement(ByVal objShape) As interop.ICApiIronCAD.IZElement

        ' Finds the API element of a shape through the selection. The current selection is saved,
        ' the shape is selected by its path, and the first selected item's tsid is looked up in
        ' the active document. The old selection is then restored. Returns Nothing when no element
        ' is found.
        On Error GoTo 0

        XformShapeToIZElement = Nothing
        Dim objElem As Object
        Dim szName As String

        szName = objShape.name
        ' The shape is renamed to a fresh GUID before its path is built, so the path names this
        ' shape and no sibling that shares its old name. The name is restored right after the
        ' selection is made.
        objShape.name = Guid.NewGuid().ToString()
        Dim szPath As String = GetShapePathName(objShape)
        Dim objElements As Object
        Dim l_pSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim l_pSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility
        Dim l_IAPP As interop.ICApiIronCAD.IZBaseApp

        objElements = objShape.Page.SelectedItems(eyeSelectedItemsTypes.eyeSelectAllShape)
        objShape.Page.SelectItem(szPath, eyeSelectActionType.eyeSelectFromPath)
        objShape.name = szName
        objElem = objShape.Page.SelectedItems(eyeSelectedItemsTypes.eyeSelectAllShape).Item(1)
        If Not objElem Is Nothing Then
            Dim objDoc As Object

            Dim l_pID As Long

            l_pID = objElem.tsid
            ' Errors are ignored from here to the matching GoTo 0. A host that exposes neither
            ' application property leads to the early exit below.
            On Error Resume Next
            objDoc = objShape.Application.ZIronCADApp
            ' Two host application properties are tried in turn; the first one that is not Nothing
            ' supplies the active document.
            If objDoc Is Nothing Then
                objDoc = objShape.Application.ZInovateApp
            End If
            If objDoc Is Nothing Then
                Exit Function
            End If
            l_IAPP = objDoc
            l_pSceneDoc = l_IAPP.ActiveDoc
            l_pSceneDocUtility = l_pSceneDoc
            ' A tsid of 0 or less is not looked up, and the result stays Nothing.
            If l_pID > 0 Then
                XformShapeToIZElement = l_pSceneDocUtility.GetElementById(l_pID)
            End If
            On Error GoTo 0
        End If
        ' The temporary path selection is cleared, then each saved item is added back one by one
        ' (1-based).
        objShape.Page.ClearSelectedItems()

        If objElements Is Nothing = False Then
            Dim l_lTot As Integer = objElements.count
            Dim lik As Integer
            For lik = 1 To l_lTot
                objShape.Page.SelectItem(objElements.item(lik), eyeSelectActionType.eyeSelectAdd)
            Next
        End If

    End Function

    '*************************************************************
    'Name : GetShapePathName
    'Description : return the entire path of the parts owning a specific part with displayed name
    '  Input : pPart : A part
    '	output : Path of the part
    '*************************************************************
    Private Function GetShapePathName(ByVal objShape As Object) As String

        ' Builds the shape's path by walking up GetShapeParent until it reaches a parent whose
        ' SystemID is 0. Each named ancestor is placed in front, separated by vbCr; the SystemID-0
        ' parent itself is left out. Example: H inside P inside A gives "A" & vbCr & "P" & vbCr &
        ' "H". A Nothing shape returns "".
        Dim l_pUtil As ICAOCommon.SceneUtils = New ICAOCommon.SceneUtils
        Dim l_pShape As Object = Nothing
        Dim l_strPathName As String = ""
        Dim l_z As Long = 0

        GetShapePathName = ""

        If objShape Is Nothing Then

            Exit Function

        Else

            l_strPathName = objShape.name
            l_pShape = objShape

            Do
                l_pShape = l_pUtil.GetShapeParent(l_pShape)
                If l_pShape.SystemID <> 0 Then
                    l_strPathName = l_pShape.name & vbCr & l_strPathName
                End If
            Loop While l_pShape.SystemID <> 0
            GetShapePathName = l_strPathName
            l_pUtil = Nothing

        End If
    End Function


    '*************************************************************
    'Name : XFormShapeToTreeShape
    'Description : 
    '  Input : ChildShapes : the children of the page.shape.childShape
    '			pShape : the shape to find
    '  Output : the shape
    '*************************************************************
    Public Function XFormShapeToTreeShape(ByVal pChildShapes, ByVal pShape) As Object
        ' Depth-first search of the scene tree for the node whose InstanceShape is the given shape
        ' (same object, tested with Is). It goes down into assembly and part nodes, and into
        ' unknown-type nodes that have children. It returns at the first match and gives Nothing
        ' when the tree holds no match. Each visited name is written with Debug.Print.
        XFormShapeToTreeShape = Nothing
        If pChildShapes Is Nothing Then
            Exit Function
        End If
        Dim lTot, lik As Long
        lTot = pChildShapes.Count
        For lik = 1 To lTot
            System.Diagnostics.Debug.Print(pChildShapes.Item(lik).InstanceShape.Name)
            If pChildShapes.Item(lik).InstanceShape Is pShape Then
                XFormShapeToTreeShape = pChildShapes.Item(lik)
                Exit Function
            ElseIf XFormShapeToTreeShape Is Nothing = False Then
                Exit Function
            ElseIf pChildShapes.Item(lik).InstanceShape.Type = eyeShapeTypes.eyeShapeTypeAssembly Or pChildShapes.Item(lik).InstanceShape.Type = eyeShapeTypes.eyeShapeTypePart Then
                XFormShapeToTreeShape = XFormShapeToTreeShape(pChildShapes.Item(lik).ChildShapes(), pShape)
                If XFormShapeToTreeShape Is Nothing = False Then
                    Exit Function
                End If
            Else
                If pChildShapes.Item(lik).InstanceShape.Type = eyeShapeTypes.eyeShapeTypeUnknown Then
                    If pChildShapes.Item(lik).ChildShapes() Is Nothing = False Then
                        If pChildShapes.Item(lik).ChildShapes().count > 0 Then
                            XFormShapeToTreeShape = XFormShapeToTreeShape(pChildShapes.Item(lik).ChildShapes(), pShape)
                            If XFormShapeToTreeShape Is Nothing = False Then
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the thickness a through hole must cross. A sheet-metal part with a positive sheet
    ''' thickness returns that thickness directly. Otherwise the hole axis is cast through the
    ''' bounding box of each material-adding body of the parent part. For each body, the nearest
    ''' exit face is kept, widened for a slanted exit, and the largest value over all bodies is
    ''' returned. A missing part component returns 0.
    ''' </summary>
    Function GetThroughHoleHeight(ByRef objHole As Object) As Double


        ' Slot 0 is unused; 1..6 hold the unit normals +X, +Y, +Z, -X, -Y, -Z. Normals 1-3 are
        ' paired with the box maximum corner and 4-6 with the minimum corner: each is the outward
        ' normal of its face, so a hit ahead of the hole that leaves the box passes the test below.
        Dim tabFaces(6) As ICAOCommon.ICVector4d
        ' tabFaces and tabPoint use slots 1 to 6 only. tabDistance is likewise filled from slot 1,
        ' so slot 0 stays unused.
        Dim l As New ICAOCommon.SceneUtils
        Dim objShape As Object
        Dim objIShape As Object
        Dim objRH As Object

        Dim objICShape As New ICAOCommon.ICShape


        Dim vDir As New ICAOCommon.ICVector4d
        Dim vPos As New ICAOCommon.ICVector4d
        Dim vDirShape As New ICAOCommon.ICVector4d
        Dim vPosShape As New ICAOCommon.ICVector4d

        Dim mtxPosition As ICMatrix4d
        Dim tmp As Short
        Dim tmp3 As Short
        Dim lDir As Short
        Dim tmp2 As Short
        Dim mtxParentToSizeBox As ICAOCommon.ICMatrix4d
        Dim matTmp As New ICAOCommon.ICMatrix4d
        Dim tabPoint(6) As ICAOCommon.ICVector4d
        Dim vMax As New ICAOCommon.ICVector4d
        Dim vMin As New ICAOCommon.ICVector4d
        Dim dist As Double
        Dim distance As Double

        Dim tabDistance() As Double = Nothing
        Dim tmp1 As Double
        Dim dblValue As Double
        Dim uUtils As New ICAOCommon.UnitUtils

        GetThroughHoleHeight = 0

        ' L'axe des X dans notre cas est l'axe du trou
        ' L'epaisseur est donc le max de cote axe y z

        For tmp3 = 1 To 6
            tabFaces(tmp3) = New ICAOCommon.ICVector4d()
        Next

        tabFaces(1).SetPosition(1, 0, 0)
        tabFaces(2).SetPosition(0, 1, 0)
        tabFaces(3).SetPosition(0, 0, 1)
        tabFaces(4).SetPosition(-1, 0, 0)
        tabFaces(5).SetPosition(0, -1, 0)
        tabFaces(6).SetPosition(0, 0, -1)

        ' Inutile de faire une recherche de face car elle devraient etre toujours axe x y z

        objShape = objHole.Parent

        ' The sheet-thickness shortcut only applies to part shapes, and only when the first CAD
        ' clip component reports a thickness above 0.
        If objShape.Type = eyeShapeTypes.eyeShapeTypePart Then
            If (objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeCADClip).Count) Then
                If (objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeCADClip).Item(1).SheetThickness > 0) Then
                    GetThroughHoleHeight = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeCADClip).Item(1).SheetThickness
                    Exit Function
                End If
            End If
        End If

        If objShape Is Nothing = True Then
            Exit Function
        End If

        If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypePart).Count = 0 Then
            Exit Function
        End If

        objIShape = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypePart).Item(1)

        If objIShape Is Nothing = True Then
            Exit Function
        End If


        objICShape.Shape = objHole
        ' With this matrix layout, the hole's origin is the translation held in row 3, columns 0
        ' to 2.
        mtxPosition = objICShape.PositionTransform
        mtxParentToSizeBox = objICShape.SizeboxToParentTransform

        ' Recup du centre du cercle
        vPos.SetPosition(mtxPosition.Value(3, 0), mtxPosition.Value(3, 1), mtxPosition.Value(3, 2))
        ' The drilling direction is -Z in the hole's size box, mapped into the parent frame by
        ' SizeboxToParentTransform. It is a direction, so MultiplyByVector drops any translation.
        vDir.SetPosition(0, 0, -1)
        vDir = mtxParentToSizeBox.MultiplyByVector(vDir)

        ' Recup de la taille (diametre)
        ' On récupére alors la longueur du trous par la longueur du skecth
        If objHole.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count > 0 Then
            Dim obj = objHole.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)

            Dim dblLongueurSketch As Double = obj.Variable(eyeVariableComponentVariables.eyeVarComUser, 10).Value

            ' dblValue is half of slot 10, converted from millimetres to page units. It is the
            ' amount a slanted exit face has to be cleared by, and it stays 0 when the hole has no
            ' variable component.
            dblValue = uUtils.ConvertUnits(objHole.Page, dblLongueurSketch / 2.0, ICAOCommon.UnitUtils.ICUnit.ICUnitMM, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        End If

        Dim objSolid As Object

        ' Construction de tabPoint
        For tmp3 = 1 To objIShape.Shapes.Count
            ' Bodies are visited in collection order, and each one may add a single entry to
            ' tabDistance.
            objRH = objIShape.Shapes.Item(tmp3)

            ' Cas où le trou a une forme personalisée
            ' On ne conserve que les cylindres
            ' (Only the bodies that add material are measured: other holes and cuts are passed.)
            On Error Resume Next
            objSolid = objRH.Components(eyeShapeComponentTypes.eyeShapeComponentTypeSolid).Item(1)
            If Not objSolid Is Nothing Then
                ' Bodies whose solid operation is anything other than "add" are skipped, so cuts
                ' and other holes do not count as material.
                If objSolid.Variable(eyeSolidComponentVariables.eyeSolidComponentOperationType).value <> eyeShapeOperationTypes.eyeShapeOperationTypeAdd Then
                    Continue For
                End If
            End If
            On Error GoTo 0

            ' The hole itself is never measured against, even when it is an adding solid.
            If objRH Is objHole Then
                Continue For
            End If

            If objRH.suppressed Then
                Continue For
            End If

            objICShape.Shape = objRH
            mtxParentToSizeBox = objICShape.SizeboxToParentTransform
            ' The inverse of the body's size-box-to-parent transform brings the hole origin and
            ' direction into the body's own frame. There its bounding box is axis-aligned, so the
            ' six face planes lie on the min and max corners.
            matTmp.Copy(mtxParentToSizeBox)
            matTmp.Invert()
            vPosShape = matTmp.MultiplyByPoint(vPos)
            vDirShape = matTmp.MultiplyByVector(vDir)

            vMax.SetPosition(objICShape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxMaxX),
                             objICShape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxMaxY),
                             objICShape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxMaxZ))
            vMin.SetPosition(objICShape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxMinX),
                             objICShape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxMinY),
                             objICShape.BoundingBox(ICAOCommon.ICShape.ICBoundingBoxIndices.ICBoundingBoxMinZ))

            For lDir = 1 To 3
                tabPoint(lDir) = FindRayPlaneIntersection(vPosShape, vDirShape, vMax, tabFaces(lDir))
            Next

            For lDir = 4 To 6
                tabPoint(lDir) = FindRayPlaneIntersection(vPosShape, vDirShape, vMin, tabFaces(lDir))
            Next

            ' The sentinel is far above any real hit, so the first valid face always replaces it.
            dist = 99999999

            ' Only the collection's first body sets this initial value, its box diagonal. It is
            ' returned only if no body records a hit; if that body was skipped, the value stays 0.
            If tmp3 = 1 Then
                distance = (((vMin.X - vMax.X) ^ 2) + ((vMin.Y - vMax.Y) ^ 2) + ((vMin.Z - vMax.Z) ^ 2)) ^ 0.5
            End If

            tmp2 = -1


            For lDir = 1 To 6
                If tabPoint(lDir) Is Nothing = False Then

                    'Créer un vecteur entre le point d'intersection  tabPoint
                    ' et un point de la direction de percage de RH
                    tabPoint(lDir).SetPosition(tabPoint(lDir).X - vPosShape.X, tabPoint(lDir).Y - vPosShape.Y, tabPoint(lDir).Z - vPosShape.Z)
                    tmp1 = tabPoint(lDir).Length

                    If tmp1 > EPSILON Then
                        ' Converts 90 minus the angle between the ray and the face normal to
                        ' radians; the code treats AngleBetween as returning degrees. A ray
                        ' hitting the face straight on gives 90 degrees, so a = pi/2 and nothing
                        ' is added.
                        Dim a As Double = (90 - vDirShape.AngleBetween(tabFaces(lDir))) * 3.14159 / 180
                        If Math.Abs(a) > EPSILON And Math.Abs(a) < 3.14159 / 2 Then
                            ' For a slanted exit, the half-size is divided by tan(a). Example:
                            ' half-size 5 and a = 45 degrees add 5 to the hit distance.
                            tmp1 += Math.Abs(dblValue / Math.Tan(a))
                        End If

                        ' A face is kept only if it is the nearest so far, lies ahead along the
                        ' ray (same direction as the ray) and is on the outward side of its own
                        ' face normal. Together these choose the face where the ray leaves the
                        ' box.
                        If tmp1 < dist And vDirShape.GetColinearStatus(tabPoint(lDir)) = ICAOCommon.ICVector4d.ICColinearStatus.ICVectorParaSame _
                                    And tabPoint(lDir).Dot(tabFaces(lDir)) > 0 Then
                            dist = tmp1
                            tmp2 = lDir
                        End If

                    End If
                End If
            Next

            ' The array grows by one for each body with a valid exit. UBound on a Nothing array
            ' would throw, which is why tmp starts at 0 when the array is still empty.
            If tmp2 > 0 Then
                tmp = 0
                On Error Resume Next
                If tabDistance IsNot Nothing Then
                    tmp = UBound(tabDistance)
                    On Error GoTo 0
                End If
                tmp = tmp + 1
                ReDim Preserve tabDistance(tmp)
                tabDistance(tmp) = dist
            End If
        Next

        tmp = 0
        On Error Resume Next
        ' With no recorded hits, UBound fails under Resume Next and tmp stays 0. The loop below
        ' then does not run, and the diagonal or 0 set earlier is kept.
        tmp = UBound(tabDistance)
        On Error GoTo 0

        If tmp > 0 Then
            distance = tabDistance(1)
        End If

        ' The largest body distance wins. Example: entries 12 and 20 give 20.
        For tmp3 = 2 To tmp
            If tabDistance(tmp3) > distance Then
                distance = tabDistance(tmp3)
            End If
        Next

        ' Parts that pass isAnIronPROCustomSteel get a fixed 0.002 added to the height.
        If isAnIronPROCustomSteel(objShape) Then
            distance = distance + 0.002
        End If

        GetThroughHoleHeight = distance
    End Function

    ''' <summary>
    ''' Intersects the ray posRay + lambda*vecRay with the plane through posPlane whose normal is
    ''' vecPlane. It returns Nothing when the two are parallel within EPSILON. A hit behind the
    ''' origin (negative lambda) is still returned; the caller filters it out by direction.
    ''' </summary>
    Private Function FindRayPlaneIntersection(ByRef posRay As ICAOCommon.ICVector4d, ByRef vecRay As ICAOCommon.ICVector4d _
                                            , ByRef posPlane As ICAOCommon.ICVector4d, ByRef vecPlane As ICAOCommon.ICVector4d) As ICAOCommon.ICVector4d

        Dim Denom As Double

        FindRayPlaneIntersection = Nothing
        Denom = vecPlane.Dot(vecRay)

        If (Math.Abs(Denom) > EPSILON) Then

            Dim d As Double
            Dim Numerator As Double
            Dim lambda As Double

            FindRayPlaneIntersection = New ICAOCommon.ICVector4d()


            ' The plane is written as n.p = d. Solving n.(posRay + lambda*vecRay) = d gives lambda
            ' = (d - n.posRay) / (n.vecRay). Example: origin (0,0,0), direction (0,0,-1), plane
            ' through z=-4 with normal (0,0,-1): d = 4, Denom = 1, lambda = 4, point (0,0,-4).
            d = (vecPlane.X * posPlane.X + vecPlane.Y * posPlane.Y + vecPlane.Z * posPlane.Z)

            Numerator = -(vecPlane.Dot(posRay) - d)

            lambda = Numerator / Denom

            FindRayPlaneIntersection.SetPosition(posRay.X + (vecRay.X * lambda), posRay.Y + (vecRay.Y * lambda), posRay.Z + (vecRay.Z * lambda))
        End If
    End Function
    ''' <summary>
    ''' Looks up the shape's tree node from the active page's root and makes that node the only
    ''' selection, then updates the page. If the node is not found, the selection is left alone.
    ''' </summary>
    Sub SelectShapeInScene(ByVal objShape As Object)
        Dim objTSHape As Object
        objTSHape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If objTSHape Is Nothing Then
            Return
        End If
        objShape.Page.clearselecteditems()
        objShape.Page.SelectItem(objTSHape, eyeSelectActionType.eyeSelectAdd)
        objShape.Page.Update()
    End Sub
    ''' <summary>
    ''' True only for a raw-hole shape whose first variable component has the expected category text
    ''' in category slot 0 and text starting with "Hole" in category slot 1.
    ''' </summary>
    Function isAnIronPROHole(ByVal objShape) As Boolean
        Dim objMain As Object

        isAnIronPROHole = False

        If objShape.Type = eyeShapeTypes.eyeShapeTypeRawHole Then
            If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count > 0 Then
                objMain = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)
                If objMain.Variable(eyeVariableComponentVariables.eyeVarComCat, 0).Value = "IronPRO" _
                    And Left(objMain.Variable(eyeVariableComponentVariables.eyeVarComCat, 1).Value, 4) = "Hole" Then
                    isAnIronPROHole = True


                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Same test as isAnIronPROHole but with the prefix "HoleNPT", so any shape this accepts is
    ''' also accepted by isAnIronPROHole.
    ''' </summary>
    Function isAnIronPRONPTHole(ByVal objShape) As Boolean
        Dim objMain As Object

        isAnIronPRONPTHole = False

        If objShape.Type = eyeShapeTypes.eyeShapeTypeRawHole Then
            If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count > 0 Then
                objMain = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)
                If objMain.Variable(eyeVariableComponentVariables.eyeVarComCat, 0).Value = "IronPRO" _
                    And Left(objMain.Variable(eyeVariableComponentVariables.eyeVarComCat, 1).Value, 7) = "HoleNPT" Then
                    isAnIronPRONPTHole = True


                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Uses the per-user "ApplDir" value when it is set. Nothing and "" both count as unset under
    ''' VB string comparison. Otherwise it starts two levels above the running assembly's folder and
    ''' prefers the named sub-folder there. If neither that sub-folder nor a "Norme" sub-folder
    ''' exists, it falls back to a fixed path on drive C.
    ''' </summary>
    Function GetAppFolder() As String
        Dim rk As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT")
        GetAppFolder = Nothing

        If Not rk Is Nothing Then
            GetAppFolder = rk.GetValue("ApplDir")
        End If
        If GetAppFolder = "" Then
            GetAppFolder = My.Application.Info.DirectoryPath & "\..\..\"
            If My.Computer.FileSystem.DirectoryExists(GetAppFolder & "\IronPROXT") Then
                GetAppFolder = GetAppFolder & "\IronPROXT"
            ElseIf Not My.Computer.FileSystem.DirectoryExists(GetAppFolder & "\Norme") Then
                GetAppFolder = "C:\IronPROXT\"
            End If
        End If

    End Function

    ''' <summary>
    ''' Uses the per-user "NormeDir" value, falling back to GetAppFolder when the value is missing
    ''' or empty.
    ''' </summary>
    Function GetNormeFolder() As String
        Dim rk As Microsoft.Win32.RegistryKey

        GetNormeFolder = ""
        rk = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not rk Is Nothing Then
            GetNormeFolder = rk.GetValue("NormeDir")
        End If
        If GetNormeFolder = "" Then
            GetNormeFolder = GetAppFolder()
        End If

    End Function

    ''' <summary>
    ''' Uses the per-user "PrefsDir" value, with the %APPDATA% token replaced by the current user's
    ''' roaming application-data folder. If nothing is set, a fixed path on drive C is returned.
    ''' </summary>
    Function GetPrefsFolder() As String
        Dim rk As Microsoft.Win32.RegistryKey

        GetPrefsFolder = ""
        rk = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not rk Is Nothing Then
            GetPrefsFolder = rk.GetValue("PrefsDir")
            If GetPrefsFolder IsNot Nothing AndAlso GetPrefsFolder.Contains("%APPDATA%") Then
                GetPrefsFolder = GetPrefsFolder.Replace("%APPDATA%", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
            End If
        End If
        If GetPrefsFolder = "" Then
            GetPrefsFolder = "C:\IronPROXT\Prefs"
        End If
    End Function


    ''' <summary>
    ''' Clears the active document's selection, then starts and at once stops a fresh selection
    ''' interactor. Every step runs under Resume Next, and a missing application, document, manager
    ''' or interactor ends the call quietly.
    ''' </summary>
    Sub ResetInteractor(ByVal objPage As Object)

        On Error Resume Next

        Dim pIApp As Object = objPage.Application.ZIronCADApp
        If pIApp Is Nothing Then
            pIApp = objPage.Application.ZInovateApp
        End If
        If pIApp Is Nothing Then
            Exit Sub
        End If
        Dim pBaseApp As interop.ICApiIronCAD.IZBaseApp = CType(pIApp, interop.ICApiIronCAD.IZBaseApp)
        Dim pSceneDoc As interop.ICApiIronCAD.IZSceneDoc = pBaseApp.ActiveDoc
        If pSceneDoc Is Nothing Then
            Exit Sub
        End If

        Dim l_pSelectionMgr As interop.ICApiIronCAD.IZSelectionMgr
        l_pSelectionMgr = pSceneDoc.SelectionMgr
        If l_pSelectionMgr Is Nothing Then
            Exit Sub
        End If
        l_pSelectionMgr.RemoveAllFromSelection()
        Dim l_pInteractor As interop.ICApiIronCAD.IZInteractor

        l_pInteractor = l_pSelectionMgr.CreateInteractor
        If l_pInteractor Is Nothing Then
            Exit Sub
        End If
        l_pInteractor.Start()
        l_pInteractor.Stop()
        l_pInteractor = Nothing
        pIApp = Nothing
        pBaseApp = Nothing
        pSceneDoc = Nothing
        l_pSelectionMgr = Nothing
        l_pInteractor = Nothing

        On Error GoTo 0

    End Sub

    '------------------------------------------------------------------------------
    ' Retourne une matrice vraie à partir d'un tableau de doubles correspondant à un IC
    '------------------------------------------------------------------------------
    Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d

        ' Packs 16 doubles, row by row, into a 4x4 matrix; mtx must hold at least 16 entries. Only
        ' the translation row (entries 12 to 14) is converted from system units to page units. The
        ' rotation part and entry 15 are copied unchanged.
        Dim l_DblMat(3, 3) As Double
        Dim iUtils As New ICAOCommon.UnitUtils
        Dim l_Icm As New ICAOCommon.ICMatrix4d()

        iUtils.Page = objPage
        l_DblMat(0, 0) = mtx(0)
        l_DblMat(0, 1) = mtx(1)
        l_DblMat(0, 2) = mtx(2)
        l_DblMat(0, 3) = mtx(3)
        l_DblMat(1, 0) = mtx(4)
        l_DblMat(1, 1) = mtx(5)
        l_DblMat(1, 2) = mtx(6)
        l_DblMat(1, 3) = mtx(7)
        l_DblMat(2, 0) = mtx(8)
        l_DblMat(2, 1) = mtx(9)
        l_DblMat(2, 2) = mtx(10)
        l_DblMat(2, 3) = mtx(11)
        l_DblMat(3, 0) = iUtils.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        l_DblMat(3, 1) = iUtils.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        l_DblMat(3, 2) = iUtils.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        l_DblMat(3, 3) = mtx(15)

        l_Icm.SetMatrix(l_DblMat)
        GetMatrix4dFromArray = l_Icm

    End Function
    '*************************************************************
    'Name : XformIZElementToTShape
    'Description : Find the tree shape of a specific element
    '  Input : a page and an IZElement
    'output : the tree shape
    '*************************************************************
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As IZElement) As Object

        ' Takes the element's Id and searches the page's scene tree for the node with that TSID;
        ' returns Nothing when none matches.
        Dim l_lShapeId As Long

        l_lShapeId = cIZElem.Id
        XformIZElementToTShape = findTShapeInScene(objPage.shape.ChildShapes, l_lShapeId)

    End Function
    '*************************************************************
    'Name : findTShapeInScene
    'Description : Find the tree shape with a specific id
    '  Input : the child shapes and an id
    'output : the tree shape
    '*************************************************************
    Public Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object
        ' Depth-first search for the first node whose TSID equals lID. Unlike
        ' XFormShapeToTreeShape, it only goes down into assembly nodes, so a node nested below a
        ' part is not found.
        findTShapeInScene = Nothing
        If pChildShapes Is Nothing Then
            Exit Function
        End If
        Dim lTot, lik As Long
        lTot = pChildShapes.Count
        For lik = 1 To lTot
            If pChildShapes.Item(lik).TSID = lID Then
                findTShapeInScene = pChildShapes.Item(lik)
                Exit Function
            ElseIf findTShapeInScene Is Nothing = False Then
                Exit Function
            ElseIf pChildShapes.Item(lik).InstanceShape.Type = eyeShapeTypes.eyeShapeTypeAssembly Then
                findTShapeInScene = findTShapeInScene(pChildShapes.Item(lik).ChildShapes(), lID)
            End If
            If findTShapeInScene Is Nothing = False Then
                Exit Function
            End If
        Next
    End Function


    '''''''
    ' Convertit une valeur en Unité choisit
    '''''''
    Function ConvertFromPageUnitToUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        ' Inverse direction of InchesToPageUnits: converts from page units to the requested unit.
        Dim obj As ICAOCommon.UnitUtils
        obj = New ICAOCommon.UnitUtils

        ConvertFromPageUnitToUnit = obj.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit, iUnit)

        obj = Nothing

    End Function

    ''' <summary>
    ''' True only for a part shape whose first variable component holds "CustomSteel" in category
    ''' slot 1. GetThroughHoleHeight uses it to add its fixed allowance.
    ''' </summary>
    Function isAnIronPROCustomSteel(ByVal objShape) As Boolean

        isAnIronPROCustomSteel = False
        If objShape.Type = eyeShapeTypes.eyeShapeTypePart Then
            If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Count > 0 Then
                Dim objADDON As Object
                objADDON = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeVariable).Item(1)
                If objADDON.Variable(eyeVariableComponentVariables.eyeVarComCat, 1).Value = "CustomSteel" Then
                    isAnIronPROCustomSteel = True
                Else
                End If
            Else
            End If
        Else
        End If

    End Function

    ''' <summary>
    ''' Sets a length parameter by exact, case-sensitive name in the shape's first parameter
    ''' component, adding that component if there is none. A non-empty expression takes precedence
    ''' over dValue. When the name is not found, a new length parameter is created with dValue and
    ''' then given the expression, if any. Returns the parameter ID, or -1 only when no component
    ''' could be obtained.
    ''' </summary>
    Function SetLengthParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByVal dValue As Double = 0.0#, Optional ByVal dExpression As String = "") As Long

        SetLengthParamInShape = -1

        Dim l_objParam As Object

        If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeParameter).Count = 0 Then
            l_objParam = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeParameter).Add
        Else
            l_objParam = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeParameter).Item(1)
        End If

        If l_objParam Is Nothing = False Then

            Dim l_lparamID As Long
            Dim lik As Integer
            Dim lTot As Integer = l_objParam.NumberOfParameters

            For lik = 1 To lTot
                l_lparamID = l_objParam.GetParameterAt(lik)

                If l_objParam.ParameterName(l_lparamID) = strParName Then
                    If dExpression <> "" Then
                        l_objParam.ParameterExpression(l_lparamID) = dExpression
                    Else
                        l_objParam.ParameterValue(l_lparamID) = dValue
                    End If
                    Return l_lparamID
                End If
            Next

            l_lparamID = l_objParam.CreateNewParameter(EyeParameterTypes.eyeParameterTypeLength, strParName, dValue)

            If dExpression <> "" Then
                l_objParam.ParameterExpression(l_lparamID) = dExpression
            End If

            SetLengthParamInShape = l_lparamID

        End If


    End Function

    ''' <summary>
    ''' Case-insensitive lookup of a parameter by name in the first parameter component. On a match,
    ''' it fills dValue and dExpression and returns the ID. Otherwise it returns -1 and leaves both
    ''' outputs unchanged, so callers should check for -1 before using them.
    ''' </summary>
    Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String, _
                                    Optional ByRef dValue As Double = 0.0#, Optional ByRef dExpression As String = "") As Long
        Dim objParam As Object

        GetParamInShape = -1

        If objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeParameter).Count > 0 Then

            objParam = objShape.Components(eyeShapeComponentTypes.eyeShapeComponentTypeParameter).Item(1)

            Dim l_lparamID As Long
            Dim lik As Integer
            Dim lTot As Integer = objParam.NumberOfParameters

            For lik = 1 To lTot
                l_lparamID = objParam.GetParameterAt(lik)

                If objParam.ParameterName(l_lparamID).ToString().ToLower() = strParName.ToLower() Then

                    dExpression = objParam.ParameterExpression(l_lparamID)
                    dValue = objParam.ParameterValue(l_lparamID)

                    Return l_lparamID
                End If
            Next
        End If

    End Function

    ''' <summary>Thread texture on a hole: the thread image wrapped round the radius, one pitch high (the start depth is not kept by the texture).</summary>
    Sub SetThreadImageNEW(ByRef objHole As Object, ByVal dblRadius As Double, ByVal dblStart As Double, ByVal dblPitch As Double)
        ' Old curve finishes are removed first, so only this texture stays on the hole. The
        ' projection width equals the circumference: radius 4 gives 2*pi*4, about 25.13, so one
        ' image spans the whole way round.
        Call ResetThreadImageNEW(objHole)
        objHole.TextureFile = GetAppFolder() & "\Images\" & FILE_THREAD_TEXTURE
        objHole.ProjectionType(1) = IronCADCOMInterop.EyeTextureProjectionTypes.eTexProjTypePlanar
        objHole.ProjectionWidth(1) = 2 * Math.PI * dblRadius
        objHole.ProjectionHeight(1) = dblPitch
        objHole.Update()
    End Sub

    ''' <summary>
    ''' Forwards to SetThreadImageNEW with the same arguments.
    ''' </summary>
    Sub SetThreadImage(ByRef objHole As Object, ByVal dblRadius As Double, ByVal dblStart As Double, ByVal dblPitch As Double)
        Call SetThreadImageNEW(objHole, dblRadius, dblStart, dblPitch)
    End Sub

    ''' <summary>Colour of a plain hole from the dialog's "A;R;G;B;Name" text.</summary>
    Sub SetHoleColor(ByRef objHole As Object, ByVal strColorInfo As String)
        ' Uses fields 1, 2 and 3 as red, green and blue; fields 0 and 4 are not read. Example:
        ' "255;10;20;30;Steel" gives RGB(10,20,30). Fewer than four fields leave the hole
        ' untouched; a non-numeric field makes CInt throw. Thread finishes are cleared before the
        ' colour is applied.
        Dim a() As String = strColorInfo.Split(";"c)
        If a.Length < 4 Then Exit Sub
        Call ResetThreadImageNEW(objHole)
        objHole.SurfaceColor = RGB(CInt(a(1)), CInt(a(2)), CInt(a(3)))
    End Sub

End Module

''' <summary>The hole information bits of IC2DProjectedThreads_HoleInformationFlags.</summary>
Public Enum eHoleInformationFlag
    ''' <summary>
    ''' Value 64, which is bit 6; it can be combined with other flag values using Or.
    ''' </summary>
    HIFWantBottomAngles = &H40
End Enum
