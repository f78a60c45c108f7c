' Runs three drag-and-drop actions for IronCAD: setting numbering on selected elements, setting
' facet smoothness on parts, and stripping add-on behaviour from shapes, plus a coordinates drop
' handed straight to IPROSceneCoordinates. Each public OnDragDrop handler follows the same order:
' get the host application from the hook, get its IZBaseApp interface, stop if any IronCAD dialog
' is open, check the licence, and only then call a Friend worker that does the actual change. The
' workers report what they changed in a message box and otherwise swallow errors, so a failed step
' ends the action quietly.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Imports IronCADHelper
Imports IronCADCOMInterop
Imports interop
Imports interop.ICApiIronCAD
Imports IPROCXLicense

Imports TalreNia.TalreNia

<Guid("F47BAB9A-8F1C-4483-B2BC-DEEE4296BDBA")>
<ClassInterface(ClassInterfaceType.None)>
<ProgId("LorraRia.ShapeUtils")>
Partial Public Class ShapeUtils

    Private m_cDefaultTitles As System.Collections.ArrayList
    Private m_cDefaultPartTitles As System.Collections.ArrayList
    Private m_cDefaultAssemblyTitles As System.Collections.ArrayList

    'Apis for working with combo box controls on UserDialog forms
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Int32) As Int32
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Int32, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As String) As Int32
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101


    ''' <summary>
    ''' Passes the hook unchanged to IPROSceneCoordinates, which does all the work; there is no
    ''' licence or dialog check on this path.
    ''' </summary>
    Public Sub OnDragDropDisplayCoordinates(ByVal pDragDropHook As Object)

        Dim cCoords As New IPROSceneCoordinates

        cCoords.OnDragDropGetCoordinates(pDragDropHook)

    End Sub

    Public Sub OnDragDropSetNumbering(ByVal pDragDropHook As Object)

        Dim cLic As New IPROMain.IPROLic

        Dim nRetVal As Long = 0 'Result of license key creation, if successful
        Dim nExpiration As Long = 0 'Will hold the security code from license file, if valid
        Dim bLicOK As Boolean = False

        Dim app As Object 'IronCADCOMInterop.Application

        ' The hook is late-bound, so application, page and HitElement are resolved at run time and
        ' a missing member throws here instead of at compile time.
        app = pDragDropHook.application

        Dim pIronCAD As ICApiIronCAD.IZBaseApp = Nothing

        Try

            ' The IronCAD interface is tried first. The empty Catch lets the next block fall back
            ' to the Inovate interface when this property is not available.
            pIronCAD = app.ZIronCADApp

        Catch ex As Exception

        End Try

        Try

            If pIronCAD Is Nothing Then
                ' Only reached when the first property gave nothing; if both fail, pIronCAD stays
                ' Nothing.
                pIronCAD = app.ZInovateApp
            End If

        Catch ex As Exception

        End Try

        Dim nProcID As Integer = pIronCAD.GetProcessID  'gets current IronCAD Process Conversation ID  

        Dim ICDlgs As New IPROGetICOpenDialogs.GetICOpenWindows

        ' Leaves without doing anything while the IronCAD process with this ID still has any
        ' dialog open.
        If Not ICDlgs.AreAllDialogsClosed(nProcID) Then Exit Sub

        If cLic.IsIronCADAddinVersion Then

            cLic.SilentMode = False

            ' Only UserLicense and Trial set bLicOK; any other result leaves it False, so the drop
            ' is ignored.
            Select Case cLic.VerifyIronCADAddInLicense(pIronCAD) 'started by IronCAD

                Case IPROMain.IPROLic.LicenseAddinType.UserLicense : bLicOK = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial : bLicOK = True

            End Select

        Else

            'Standalone version - deprecated

            cLic.SilentMode = False
            nRetVal = cLic.verifyLicense(GetAppFolder() & "\" & "IronPROXT.lic", "", nExpiration)

            ' In the standalone path the licence passes only when the returned value minus the
            ' expiration code equals this fixed constant; any other difference fails.
            If nRetVal - nExpiration <> 15061985 Then
                bLicOK = False
            Else
                bLicOK = True
            End If

        End If


        cLic = Nothing

        If Not bLicOK Then Exit Sub
        ' Numbering runs only after the dialog check and the licence check have both passed.
        SetNumberingOfSelection(pDragDropHook, pIronCAD)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SetNumberingOfSelection(ByVal pDragDropHook As Object, ByVal pIronCAD As ICApiIronCAD.IZBaseApp)

        If pIronCAD Is Nothing Then Exit Sub


        ' Everything below sits in one Try, so no active document or a failed selection call ends
        ' the action with no message.
        Try     'Check to see if we have an open document

            Dim doc As ICApiIronCAD.IZSceneDoc = pIronCAD.ActiveDoc
            Dim cIZelem As ICApiIronCAD.IZElement = Nothing
            Dim cArr As ICApiIronCAD.IZArray
            Dim compType As Object = 0

            Dim cElem() As ICApiIronCAD.IZElement

            Dim cCounter As Long

            cArr = doc.SelectionMgr.GetSelectedElementsZArray

            ' Count writes the number of selected elements into cCounter through its argument
            ' instead of returning it.
            cArr.Count(cCounter)

            ' With nothing selected, no numbering is applied at all; unlike smoothness, there is
            ' no fallback to the whole scene.
            If cCounter > 0 Then 'Selected parts or assemblies

                ReDim cElem(0 To CInt(cCounter)) 'Make room

                For i As Integer = 0 To CInt(cCounter - 1)

                    ' Get fills cIZelem through its argument; indices run from 0 to Count-1.
                    cArr.Get(i, cIZelem)

                    cElem(i) = cIZelem

                Next

                ' The element array is built from the selection in selection order before the
                ' numbering call runs.
                ApplyNumberingToElements(cElem)

            End If

        Catch ex As Exception

        End Try

    End Sub

    Public Sub OnDragDropSetSmoothness(ByVal pDragDropHook As Object)

        Dim cLic As New IPROMain.IPROLic

        Dim nRetVal As Long = 0 'Result of license key creation, if successful
        Dim nExpiration As Long = 0 'Will hold the security code from license file, if valid
        Dim bLicOK As Boolean = False

        Dim app As Object 'IronCADCOMInterop.Application

        app = pDragDropHook.application

        Dim pIronCAD As ICApiIronCAD.IZBaseApp = Nothing

        Try

            pIronCAD = app.ZIronCADApp

        Catch ex As Exception

        End Try

        Try

            If pIronCAD Is Nothing Then
                pIronCAD = app.ZInovateApp
            End If

        Catch ex As Exception

        End Try

        Dim nProcID As Integer = pIronCAD.GetProcessID  'gets current IronCAD Process Conversation ID  

        Dim ICDlgs As New IPROGetICOpenDialogs.GetICOpenWindows

        If Not ICDlgs.AreAllDialogsClosed(nProcID) Then Exit Sub

        If cLic.IsIronCADAddinVersion Then

            cLic.SilentMode = False

            Select Case cLic.VerifyIronCADAddInLicense(pIronCAD) 'started by IronCAD

                Case IPROMain.IPROLic.LicenseAddinType.UserLicense : bLicOK = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial : bLicOK = True

            End Select

        Else

            'Standalone version - deprecated

            cLic.SilentMode = False
            nRetVal = cLic.verifyLicense(GetAppFolder() & "\" & "IronPROXT.lic", "", nExpiration)

            If nRetVal - nExpiration <> 15061985 Then
                bLicOK = False
            Else
                bLicOK = True
            End If

        End If


        cLic = Nothing

        If Not bLicOK Then Exit Sub
        ' Same gate as numbering: the dialog check and licence check come first, then the worker.
        SetSmoothnessOfParts(pDragDropHook, pIronCAD)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SetSmoothnessOfParts(ByVal pDragDropHook As Object, ByVal pIronCAD As ICApiIronCAD.IZBaseApp)

        If pIronCAD Is Nothing Then Exit Sub

        ' Only used if the dialog returns OK, where it is replaced by the entered value; on Cancel
        ' nothing in the scene changes.
        Dim iSmooth As Integer = 33 'Default value

        Dim dlg As New dlgSetSmoothness

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' The dialog value is converted with CInt, so a fractional entry is rounded to the
            ' nearest integer.
            iSmooth = CInt(dlg.txtSmoothness.Value)

            Try     'Check to see if we have an open document

                Dim doc As ICApiIronCAD.IZSceneDoc = pIronCAD.ActiveDoc
                Dim cIZelem As ICApiIronCAD.IZElement = Nothing
                Dim cArr As ICApiIronCAD.IZArray
                Dim nCounter As Integer = 0
                Dim cCounter As Long

                cArr = doc.SelectionMgr.GetSelectedElementsZArray


                cArr.Count(cCounter)

                If cCounter > 0 Then 'Selected parts or assemblies

                    For i As Integer = 0 To CInt(cCounter - 1)

                        cArr.Get(i, cIZelem)


                        ' nCounter is passed ByRef, so every call adds the number of parts it
                        ' changed to one running total.
                        ApplySmoothness(cIZelem, iSmooth, nCounter)


                    Next

                Else 'Treat it as if the whole sceen is selected

                    ' With no selection, each top-level element of the document is walked through
                    ' its first/next child calls and handled as if it had been selected.
                    Dim cChild As ICApiIronCAD.IZElement = doc.GetFirstChild
                    Do Until cChild Is Nothing

                        ApplySmoothness(cChild, iSmooth, nCounter)

                        cChild = doc.GetNextChild

                    Loop


                End If

                ' The message appears only when at least one part was changed; assemblies with no
                ' parts and empty scenes give no feedback.
                If nCounter > 0 Then

                    Dim strTemp As String = My.Resources.SN_SMOOTHNEES
                    ' The resource text carries a %i marker that is replaced by the number of
                    ' parts changed, e.g. 3 parts gives the count 3 in the message.
                    strTemp = strTemp.Replace("%i", CStr(nCounter))

                    MessageBox.Show(strTemp, "LorraRia")

                End If


            Catch ex As Exception

            End Try

        End If

        dlg = Nothing

    End Sub

    ''' <summary>
    ''' Sets the facet smoothness on a part or sheet-metal part and counts it, and recurses into
    ''' assemblies so nested parts at any depth are reached. Example: an assembly holding two parts
    ''' and a sub-assembly with one part adds 3 to iCount. Other element types are skipped and not
    ''' counted.
    ''' </summary>
    Private Sub ApplySmoothness(ByVal cIZelem As ICApiIronCAD.IZElement, ByVal iSmoothness As Integer, ByRef iCount As Integer)

        Dim cChildElem As ICApiIronCAD.IZElement

        If cIZelem IsNot Nothing Then

            If cIZelem.Type = eZElementType.Z_ELEMENT_PART Or cIZelem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                Dim cPart As ICApiIronCAD.IZPart = CType(cIZelem, IZPart)

                cPart.FacetSurfaceSmoothness = iSmoothness

                iCount += 1

            End If

            If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                cChildElem = cIZelem.GetFirstChild

                Do Until cChildElem Is Nothing

                    ApplySmoothness(cChildElem, iSmoothness, iCount)

                    ' GetNextChild is called on the same parent that gave the first child, so the
                    ' loop walks that parent's children until it returns Nothing.
                    cChildElem = cIZelem.GetNextChild

                Loop
            End If

        End If

    End Sub

    Public Sub OnDragDropRemoveAddOn(ByVal pDragDropHook As Object)

        Dim cLic As New IPROMain.IPROLic

        Dim nRetVal As Long = 0 'Result of license key creation, if successful
        Dim nExpiration As Long = 0 'Will hold the security code from license file, if valid
        Dim bLicOK As Boolean = False

        Dim app As Object 'IronCADCOMInterop.Application

        app = pDragDropHook.application

        Dim pIronCAD As ICApiIronCAD.IZBaseApp = Nothing

        Try

            pIronCAD = app.ZIronCADApp

        Catch ex As Exception

        End Try

        Try

            If pIronCAD Is Nothing Then
                pIronCAD = app.ZInovateApp
            End If

        Catch ex As Exception

        End Try

        If cLic.IsIronCADAddinVersion Then

            cLic.SilentMode = False

            Select Case cLic.VerifyIronCADAddInLicense(pIronCAD) 'started by IronCAD

                Case IPROMain.IPROLic.LicenseAddinType.UserLicense : bLicOK = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial : bLicOK = True

            End Select

        Else

            'Standalone version - deprecated

            cLic.SilentMode = False
            nRetVal = cLic.verifyLicense(GetAppFolder() & "\" & "IronPROXT.lic", "", nExpiration)

            If nRetVal - nExpiration <> 15061985 Then
                bLicOK = False
            Else
                bLicOK = True
            End If

        End If


        cLic = Nothing

        If Not bLicOK Then Exit Sub
        ' Add-on removal has no open-dialog check and does not need the IronCAD interface after
        ' the licence check.
        RemoveAddOnOfDrop(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub RemoveAddOnOfDrop(ByVal pDragDropHook As Object)

        Dim Page As Object

        Page = pDragDropHook.page

        ' When shapes are selected, all of them are processed and the shape under the drop point
        ' is ignored; otherwise only the hit shape is handled.
        If Page.SelectedItems(EyeSelectedItemsTypes.eyeSelectedShapes).Count > 0 Then

            RemoveAddOnFromSelection(Page.SelectedItems(EyeSelectedItemsTypes.eyeSelectedShapes))

        Else

            Try

                Dim hitElement As Object
                ' When there is no hit element, the exception is caught and the drop does nothing.
                hitElement = pDragDropHook.HitElement.Part(False)
                RemoveAddon(hitElement)

            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Strips add-on behaviour from one shape and reports the result in a message that uses
    ''' resource strings.
    ''' </summary>
    Private Sub RemoveAddon(ByVal objShapeSel As Object)
        Dim BehaviorComp As Object
        Dim BehaviorComp2 As Object

        Dim BehaviorCompCount As Integer = 0
        Dim codegenCount As Integer = 0
        Dim iprActiveCount As Integer = 0

        If Not objShapeSel Is Nothing Then
            If objShapeSel.Components(EyeShapeComponentTypes.eyeBehaviorComponent).Count > 0 Then
                ' Collections are 1-based, so Item(1) is the first behavior component; any further
                ' ones are left untouched.
                BehaviorComp = objShapeSel.Components(EyeShapeComponentTypes.eyeBehaviorComponent).Item(1)

                ' All three result variables of the behavior component are set to eyeDestroy. This
                ' step does not add to any count.
                BehaviorComp.Variable(EyeBehaviorComponentVariables.eyeResultB).Value = EyeEventActions.eyeDestroy
                BehaviorComp.Variable(EyeBehaviorComponentVariables.eyeResultL).Value = EyeEventActions.eyeDestroy
                BehaviorComp.Variable(EyeBehaviorComponentVariables.eyeResultH).Value = EyeEventActions.eyeDestroy

            End If

            If objShapeSel.Components(EyeShapeComponentTypes.eyeCodeGenBehaviorComponent).Count > 0 Then
                BehaviorComp2 = objShapeSel.Components(EyeShapeComponentTypes.eyeCodeGenBehaviorComponent).Item(1)
                ' Only the first code-gen behavior component is removed, and that removal is what
                ' the add-on count records.
                objShapeSel.Components(EyeShapeComponentTypes.eyeCodeGenBehaviorComponent).remove(BehaviorComp2)
                BehaviorCompCount += 1
            End If

            ' RemoveEDOs and RemoveProActiveParts run on every non-null shape. Each adds one to
            ' its count only when it returns True.
            If RemoveEDOs(objShapeSel) Then
                codegenCount += 1
            End If

            If RemoveProActiveParts(objShapeSel) Then
                iprActiveCount += 1

            End If
        End If

        Dim sAddOnStr As String = ""
        Dim sCodeGenStr As String = ""
        Dim sActiveStr As String = ""

        If BehaviorCompCount > 0 Then
            ' The % marker in the resource text is replaced by the count. Each non-empty part ends
            ' with a line break.
            sAddOnStr = My.Resources.SN_ADDONREMOVED.Replace("%", BehaviorCompCount.ToString) & vbCrLf

        End If

        If codegenCount > 0 Then
            sCodeGenStr = My.Resources.SN_IPROCODEGENREMOVED.Replace("%", codegenCount.ToString) & vbCrLf

        End If

        If iprActiveCount > 0 Then
            sActiveStr = My.Resources.SN_IPROACTIVEPARTREMOVED.Replace("%", iprActiveCount.ToString) & vbCrLf

        End If

        If BehaviorCompCount > 0 Or codegenCount > 0 Or iprActiveCount > 0 Then
            ' An extra line break always goes before the active-part text, so the message can
            ' contain blank lines. The box is shown only when at least one count is above zero.
            MessageBox.Show(sAddOnStr & sCodeGenStr & vbCrLf & sActiveStr, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    ''' <summary>
    ''' Applies the same removal steps as RemoveAddon to each shape in the selection and shows one
    ''' combined message with totals over all shapes.
    ''' </summary>
    Private Sub RemoveAddOnFromSelection(ByVal objShapesSelected As Object)

        Dim objShapeSel As Object
        Dim i As Integer

        Dim BehaviorComp As Object
        Dim BehaviorComp2 As Object

        Dim BehaviorCompCount As Integer = 0
        Dim codegenCount As Integer = 0
        Dim iprActiveCount As Integer = 0

        ' Selection items are 1-based, from 1 to Count inclusive.
        For i = 1 To objShapesSelected.Count
            objShapeSel = Nothing
            ' Resetting to Nothing first makes each pass work only with the item fetched in that
            ' pass.
            objShapeSel = objShapesSelected.Item(i)
            If Not objShapeSel Is Nothing Then
                If objShapeSel.Components(EyeShapeComponentTypes.eyeBehaviorComponent).Count > 0 Then
                    BehaviorComp = objShapeSel.Components(EyeShapeComponentTypes.eyeBehaviorComponent).Item(1)

                    BehaviorComp.Variable(EyeBehaviorComponentVariables.eyeResultB).Value = EyeEventActions.eyeDestroy
                    BehaviorComp.Variable(EyeBehaviorComponentVariables.eyeResultL).Value = EyeEventActions.eyeDestroy
                    BehaviorComp.Variable(EyeBehaviorComponentVariables.eyeResultH).Value = EyeEventActions.eyeDestroy

                End If

                If objShapeSel.Components(EyeShapeComponentTypes.eyeCodeGenBehaviorComponent).Count > 0 Then
                    BehaviorComp2 = objShapeSel.Components(EyeShapeComponentTypes.eyeCodeGenBehaviorComponent).Item(1)
                    objShapeSel.Components(EyeShapeComponentTypes.eyeCodeGenBehaviorComponent).remove(BehaviorComp2)
                    ' Counts shapes that lost a code-gen component, not the components themselves,
                    ' since at most one is removed per shape.
                    BehaviorCompCount += 1
                End If

                If RemoveEDOs(objShapeSel) Then
                    codegenCount += 1
                End If

                If RemoveProActiveParts(objShapeSel) Then
                    iprActiveCount += 1

                End If
            End If
        Next

        Dim sAddOnStr As String = ""
        Dim sCodeGenStr As String = ""
        Dim sActiveStr As String = ""
        If BehaviorCompCount > 0 Then
            ' Here the messages are built from fixed English text instead of the resource strings
            ' used in RemoveAddon.
            sAddOnStr = "Add-On removed from " & BehaviorCompCount & " elements" & vbCrLf
        End If
        If codegenCount > 0 Then
            sCodeGenStr = "IPROCodeGen removed from " & codegenCount & " elements" & vbCrLf
        End If
        If iprActiveCount > 0 Then
            sActiveStr = "IPROActivePart removed from " & iprActiveCount & " elements" & vbCrLf
        End If

        If BehaviorCompCount > 0 Or codegenCount > 0 Or iprActiveCount > 0 Then
            MessageBox.Show(sAddOnStr & sCodeGenStr & vbCrLf & sActiveStr, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

End Class
