' Helpers for a CAD add-in: checks on a shape's first type 34 component, seeding of default custom
' properties, and two drag-and-drop entry points. Each entry point runs a licence check and only
' then calls a Friend worker that does the scene work, so the workers can also be called directly
' without the check. The conversion worker walks the active page's shape tree recursively,
' flagging qualifying shapes and switching their kernel type. The configuration worker isolates
' the selected or dropped-on shapes, creates a configuration named after them, then restores the
' display state recorded beforehand.
Imports System.Runtime.InteropServices
Imports System.Collections
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports MelneTo.PROAddinLib



Imports IPROFasteners.FastenersLIBCtrl
Imports IPROMain.IPROLic
Imports IPROGetICOpenDialogs.IPROOpenDocuments

Imports MelneTo.ComponentLibraryMgr
Imports MelneTo.PROSelectFeatsForm
Imports IPROSteels.PROSteelsClass
Imports SelreZo.PROCustomClass
Imports IPROSteels.PROSteelsLibMgr
Imports Infragistics.Win
Imports Infragistics.Documents.Excel
Imports MelneTo.CustomProp
Imports IronCADCOMInterop
Imports interop.ICApiIronCAD

Partial Public Class ShapeUtils

    ''' <summary>
    ''' Returns True only when the shape's first type 34 component has variable (2,1) equal to
    ''' "CustomSteel"; Nothing, or a shape without such a component, gives False. Members are
    ''' reached late-bound through Object, so a missing member throws at run time instead of
    ''' returning False.
    ''' </summary>
    Private Function IsTShapeACustomSteel(ByVal objTPart As Object) As Boolean

        IsTShapeACustomSteel = False

        If objTPart Is Nothing Then Exit Function


        If objTPart.instanceshape.Components(CType(34, EyeShapeComponentTypes)).Count > 0 Then
            Dim cCShapeComp As Object
            cCShapeComp = objTPart.instanceshape.Components(CType(34, EyeShapeComponentTypes)).Item(1)
            If cCShapeComp.Variable(CType(2, EyeVariableComponentVariables), 1).Value = "CustomSteel" Then IsTShapeACustomSteel = True
        Else
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' True only when the first type 34 component's variable (2,1) equals "MelneTo". False
    ''' for Nothing or when there is no such component.
    ''' </summary>
    Private Function IsTShapeALibrary(ByVal objTPart As Object) As Boolean

        IsTShapeALibrary = False

        If objTPart Is Nothing Then Exit Function


        If objTPart.instanceshape.Components(CType(34, EyeShapeComponentTypes)).Count > 0 Then
            Dim cCShapeComp As Object
            cCShapeComp = objTPart.instanceshape.Components(CType(34, EyeShapeComponentTypes)).Item(1)
            If cCShapeComp.Variable(CType(2, EyeVariableComponentVariables), 1).Value = "MelneTo" Then IsTShapeALibrary = True
        Else
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Seeds an element's custom property manager with default titles, each with the empty-value
    ''' resource string. Assemblies expanded in the BOM get the assembly titles, while collapsed
    ''' assemblies and every non-assembly get the part titles; all elements then also get
    ''' cDefaultTitles. Each AddCustomProp call has its own empty Catch, so one failing title does
    ''' not stop the rest of the list.
    ''' </summary>
    Private Sub AddDefaultCustomsToElement(ByVal cIZElm As IZElement, ByVal cDefaultTitles As ArrayList, ByVal cDefaultAssTitles As ArrayList, ByVal cDefaultPartTitles As ArrayList)

        Dim cICCustPropMgr As IZCustomPropMgr = cIZElm.CustomPropMgr(True)

        If cIZElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

            Dim cICAssembly As IZAssembly
            cICAssembly = cIZElm


            Dim bExp As Boolean
            ' GetExpansionStateInBOM fills bExp; when it is False the assembly is given the part
            ' titles instead of the assembly titles.
            cICAssembly.GetExpansionStateInBOM(bExp)

            If bExp Then
                For i = 0 To cDefaultAssTitles.Count - 1
                    Try
                        cICCustPropMgr.AddCustomProp(cDefaultAssTitles(i).ToString, My.Resources.SN_EMPTY_VALUE_FOR_CUSTOM, False)
                    Catch ex As Exception
                    End Try
                Next
            Else
                For i = 0 To cDefaultPartTitles.Count - 1
                    Try
                        cICCustPropMgr.AddCustomProp(cDefaultPartTitles(i).ToString, My.Resources.SN_EMPTY_VALUE_FOR_CUSTOM, False)
                    Catch ex As Exception
                    End Try
                Next

            End If

        End If

        If cIZElm.Type <> eZElementType.Z_ELEMENT_ASSEMBLY Then
            For i = 0 To cDefaultPartTitles.Count - 1
                Try
                    cICCustPropMgr.AddCustomProp(cDefaultPartTitles(i).ToString, My.Resources.SN_EMPTY_VALUE_FOR_CUSTOM, False)
                Catch ex As Exception
                End Try
            Next
        End If


        For i = 0 To cDefaultTitles.Count - 1
            Try
                cICCustPropMgr.AddCustomProp(cDefaultTitles(i).ToString, My.Resources.SN_EMPTY_VALUE_FOR_CUSTOM, False)
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Returns True only when the element can be viewed as IZExtensibility and GetExtensionObject
    ''' returns an object for the IPROCodeGen EDO name. A failed cast or lookup returns False, and a
    ''' Nothing result falls through to the function's default value, which is False.
    ''' </summary>
    Private Function getCodeGenEDO(ByVal cIZelem As IZElement) As Boolean
        'VERIFY If the todi has CodeGen EDO 

        Dim cICExt As IZExtensibility
        Dim edo As Object = Nothing
        Try
            cICExt = cIZelem
            Try
                edo = cICExt.GetExtensionObject("IPROCodeGen.IPROCodeGenEDO", True)
                If Not (edo Is Nothing) Then
                    Return True
                End If
            Catch ex As Exception
                Return False
            End Try

        Catch ex As Exception
            Return False

        End Try
    End Function

#Region "DragDropEvents"

    ''' <summary>
    ''' Verifies the licence file in the application folder and runs ConvertFormetalOfScene only
    ''' when the returned value minus lCheckExpDate equals the fixed constant below; any other
    ''' result leaves the scene untouched.
    ''' </summary>
    Public Sub OnDragDropStartFormetalConversion(ByVal pDragDropHook As Object)
        Dim cLicense As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim glExpDate As Long = 0
        Dim lCheckExpDate As Long = 0
        Dim vld As Boolean
        cLicense.SilentMode = False
        glExpDate = cLicense.verifyLicense(GetAppFolder() & "\IronPROXT.lic", , lCheckExpDate)

        If glExpDate - lCheckExpDate = 15061985 Then
            vld = True
        Else
            vld = False
        End If

        cLicense = Nothing

        If vld = False Then Exit Sub
        ConvertFormetalOfScene(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub ConvertFormetalOfScene(ByVal pDragDropHook As Object)

        Dim cICApp As Object
        cICApp = pDragDropHook.application

        ' Only the active page's top-level children are passed in, and nesting is handled by
        ' recursion. Errors reaching this level are swallowed without a message, and because
        ' ConvertFormetalAssemblies catches its own errors, "Done !" still appears after its error
        ' box.
        Try
            Dim cChilds = cICApp.activepage.shape.ChildShapes
            ConvertFormetalAssemblies(cChilds)
            MessageBox.Show("Done !")
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Walks a shape collection depth first: type 3 shapes are converted in place, type 1 shapes
    ''' are descended into through their ChildShapes, and other types are skipped. An exception
    ''' stops the remaining items at that level only, after a message box; the caller's loop carries
    ''' on with its next sibling.
    ''' </summary>
    Private Sub ConvertFormetalAssemblies(ByVal cShapes As Object)

        If Not cShapes Is Nothing Then
            Try
                ' The index runs from 1 to Count, matching the 1-based Item access used for
                ' components.
                For i As Integer = 1 To cShapes.Count
                    If cShapes.Item(i).InstanceShape.Type = CType(3, EyeShapeTypes) Then
                        With cShapes.Item(i).InstanceShape
                            If .Components(CType(34, EyeShapeComponentTypes)).Count > 0 Then
                                Dim cCShapeComp As Object
                                cCShapeComp = .Components(CType(34, EyeShapeComponentTypes)).item(1)

                                Dim cFaminame As String
                                cFaminame = cCShapeComp.Variable(CType(2, EyeVariableComponentVariables), 1).Value
                                ' An empty variable (2,1) value skips the flagging, but the kernel
                                ' type is still changed below.
                                If cFaminame <> "" Then
                                    ' Example: "Steel" always qualifies; "ProfilL" qualifies only
                                    ' when variable (1,0) is 0; "Tube" never does. The comparison
                                    ' is case-sensitive. A qualifying shape gets its variable
                                    ' (1,4) set to 1.
                                    If cFaminame = "Steel" Or (cFaminame.StartsWith("Profil") And cCShapeComp.Variable(CType(1, EyeVariableComponentVariables), 0).Value = 0) Then
                                        cCShapeComp.Variable(CType(1, EyeVariableComponentVariables), 4).Value = 1
                                    End If
                                End If
                            End If
                            ' Kernel type 1 is set on every type 3 shape reached, whether or not
                            ' it had a type 34 component or qualified above.
                            .kerneltype = CType(1, EyeShapeKernelTypes)
                        End With
                    Else
                        If cShapes.Item(i).InstanceShape.Type = CType(1, EyeShapeTypes) Then
                            ConvertFormetalAssemblies(cShapes.Item(i).ChildShapes)
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try

        End If
    End Sub


#End Region

    ''' <summary>
    ''' Obtains the IZBaseApp through ZIronCADApp and falls back to ZInovateApp; each attempt
    ''' swallows its error, so cInovApp may stay Nothing. The add-in build accepts a valid or a
    ''' limited-draft add-in licence, and other builds use the same licence-file check as the
    ''' conversion handler.
    ''' </summary>
    Public Sub OnDragDropCreateNewConfig(pDragDropHook As Object)
        Dim cLicense As IPROMain.IPROLic = New IPROMain.IPROLic

        Dim glExpDate As Long = 0
        Dim lCheckExpDate As Long = 0
        Dim vld As Boolean = False
        Dim cAppla As Object = pDragDropHook.application
        Dim cInovApp As IZBaseApp = Nothing
        Try
            cInovApp = cAppla.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If cInovApp Is Nothing Then cInovApp = cAppla.ZInovateApp

        Catch ex As Exception

        End Try

        If cLicense.IsIronCADAddinVersion Then

            cLicense.SilentMode = False
            Dim licType As LicenseAddinType
            licType = cLicense.VerifyIronCADAddInLicense(cInovApp)
            Select Case licType
                Case Is = LicenseAddinType.ADDIN_LICENSED_VALID
                    vld = True
                Case Is = LicenseAddinType.ADDIN_LICENSED_LIMITED_DRAFT
                    vld = True
            End Select

        Else
            cLicense.SilentMode = False
            glExpDate = cLicense.verifyLicense(GetAppFolder() & "\IronPROXT.lic", , lCheckExpDate)

            If glExpDate - lCheckExpDate = 15061985 Then
                vld = True
            Else
                vld = False
            End If

        End If

        cLicense = Nothing

        If vld = False Then Exit Sub
        ' cInovApp is passed on even when it is Nothing; the worker then does nothing.
        CreateConfigFromSelection(pDragDropHook, cInovApp)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub CreateConfigFromSelection(ByVal pDragDropHook As Object, ByVal cInovApp As IZBaseApp)


        'verifico se ci sono parti non dispiegate in assemblato
        If Not cInovApp Is Nothing Then
            Dim cICDoc As IZSceneDoc = cInovApp.ActiveDoc

            Dim bToCont As Boolean = areThereUnfoldeedParts(cICDoc)

            ' Stops before changing anything when areThereUnfoldeedParts reports True.
            If bToCont = True Then Exit Sub

            ' ctrlIdArr is handed to markShapesVisibility before the changes and to
            ' restoreDisplayStatus after them. shapeIdArr starts with one slot, which the
            ' hit-element path fills directly.
            Dim ctrlIdArr(0) As Integer
            Dim shapeIdArr(0) As Integer

            ' verifico se ci sono elementi selezionati sullo sfondo, quindi non hit element
            Dim cICElm As IZElement = Nothing
            Dim cIzGrp As IZArray = cICDoc.SelectionMgr.GetSelectedElementsZArray
            Dim lPos As Long
            cIzGrp.Count(lPos)

            If lPos > 0 Then
                'ci sono alura eleemnti selezionati
                cIzGrp.Get(0, cICElm)
                Dim striName As String = cICElm.Name
                ' Only the first selected element's type is tested, and only its name is used for
                ' the configuration; the Id of every selected element is collected regardless of
                ' its type.
                If cICElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or cICElm.Type = eZElementType.Z_ELEMENT_PART Or cICElm.Type = eZElementType.Z_ELEMENT_FACET_PART Or cICElm.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    For i As Integer = 0 To lPos - 1
                        cIzGrp.Get(i, cICElm)
                        ' Each pass grows the array by one and writes the new last slot, so slot 0
                        ' keeps its initial 0. For three selected elements the array ends as {0,
                        ' id1, id2, id3}.
                        ReDim Preserve shapeIdArr(shapeIdArr.Length)
                        shapeIdArr(shapeIdArr.Length - 1) = cICElm.Id
                    Next
                    markShapesVisibility(cICDoc, ctrlIdArr)

                    ' The suppression changes and the redraw happen before CreateConfiguration, so
                    ' the configuration is created with the document in that state.
                    ' restoreDisplayStatus still runs afterwards when creation throws, because
                    ' that error is caught and shown first.
                    SuppressElements(cICDoc)
                    UnSuppressElements(cICDoc, shapeIdArr)
                    cICDoc.Redraw()

                    Dim cICCfgMgr As IZConfigurationMgr
                    cICCfgMgr = cICDoc.ConfigurationMgr

                    Try
                        Dim cICCfg As IZConfiguration = Nothing
                        Try
                            ' A lookup that throws is treated as the name not being found, which
                            ' leads to creation under the plain name.
                            cICCfg = cICCfgMgr.GetConfigurationByName(striName)
                        Catch ex As Exception
                        End Try
                        If cICCfg Is Nothing Then
                            cICCfg = cICCfgMgr.CreateConfiguration(striName, True, False, True)
                        Else
                            'ho assegnato da minimo 1 a massimo 10
                            For i = 1 To 9
                                ' Each suffix starts from Nothing, so a thrown lookup counts as a
                                ' free name. Example: with "Frame" and "Frame_1" present,
                                ' "Frame_2" is created; when "Frame_1" through "Frame_9" all
                                ' exist, no configuration is created.
                                cICCfg = Nothing
                                Try
                                    cICCfg = cICCfgMgr.GetConfigurationByName(striName & "_" & i)
                                Catch ex As Exception

                                End Try

                                If cICCfg Is Nothing Then
                                    cICCfg = cICCfgMgr.CreateConfiguration(striName & "_" & i, True, False, True)
                                    Exit For
                                End If

                            Next i
                        End If


                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try

                    restoreDisplayStatus(cICDoc, ctrlIdArr)
                    cICDoc.Redraw()


                End If
            Else

                ' Without a selection, the element under the drop point is used instead; no hit
                ' element means nothing is changed.
                If pDragDropHook.HitElement Is Nothing Then Exit Sub
                Dim cICmps As Object
                ' Part(True) gives the component whose tsid fills shapeIdArr(0) and whose instance
                ' shape name becomes the configuration name.
                cICmps = pDragDropHook.HitElement.Part(True)

                Dim tsid As Long = cICmps.tsid
                Dim shapeName As String = cICmps.instanceshape.name
                shapeIdArr(0) = tsid

                markShapesVisibility(cICDoc, ctrlIdArr)

                SuppressElements(cICDoc)
                UnSuppressElements(cICDoc, shapeIdArr)
                cICDoc.Redraw()


                Dim cICCfgMgr As IZConfigurationMgr
                cICCfgMgr = cICDoc.ConfigurationMgr

                Try
                    Dim cICCfg As IZConfiguration = Nothing
                    Try
                        cICCfg = cICCfgMgr.GetConfigurationByName(shapeName)
                    Catch ex As Exception
                    End Try
                    ' Naming follows the selection path: the plain name first, then suffixes _1 to
                    ' _9.
                    If cICCfg Is Nothing Then
                        cICCfg = cICCfgMgr.CreateConfiguration(shapeName, True, False, True)
                    Else
                        'ho assegnato da minimo 1 a massimo 10
                        For i = 1 To 9
                            cICCfg = Nothing
                            Try
                                cICCfg = cICCfgMgr.GetConfigurationByName(shapeName & "_" & i)
                            Catch ex As Exception

                            End Try

                            If cICCfg Is Nothing Then
                                cICCfg = cICCfgMgr.CreateConfiguration(shapeName & "_" & i, True, False, True)
                                Exit For
                            End If

                        Next i
                    End If


                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

                restoreDisplayStatus(cICDoc, ctrlIdArr)
                cICDoc.Redraw()


            End If

        End If



    End Sub
End Class
