' Handles the add-in's drag-and-drop commands. Each public OnDragDrop entry runs the same licence
' gate and, only if it passes, hands the hook object to a Friend worker. The configuration
' commands record which elements are already suppressed and suppress every top-level element. They
' then unsuppress the chosen elements, their children and their ancestors, create a configuration
' from that state and restore the recorded suppression. The BOM command sets the include flag on
' parts and assemblies recursively and reports a count, and the two dialog commands open modeless
' dialogs owned by the host window.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports IPROUtils.Utils
Imports IPROUtils.IMUtils
Imports IPROUtils.Generic
Imports IPROUtils.ElementDescriptor

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports IronCAD = IronCADCOMInterop.InoApp
Imports ICApp = interop.ICApiIronCAD

Imports IPROMain.IPROLic
Imports IPROLicDllWrapper.IPROLicense
Imports System.Reflection
Imports System.Diagnostics
Imports System.Drawing

Imports IPROSteels.SteelShape
Imports IPROSteels.SteelProfile
Imports IPROSteels.Steel_SectionType
Imports IPROAnalytics.SteelsAnalysis
Imports IPROSteels.Steel_SectionType.CodedTypes

Imports ssPOSITION = SelreZo.SteelConnections_c.SteelConnections.eSteelSectionPosition

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Documents.Excel
Imports IPROSteels


Imports IPROFasteners.Fasteners
Imports IPROFasteners.Fasteners_Manager


Imports IPROMain.Analitic
Imports LorraRia.ShapeUtils.eLoadType
Imports LorraRia.ShapeUtils.Punzonatura_Type
Imports IPROMain.Registry
Imports IPROLicDllWrapper
Imports LorraRia.ShapeUtils.dlgIPROConfirm

Partial Public Class ShapeUtils
    ''' <summary>
    ''' OnDragDropCreateNewConfigResetExisting()
    ''' </summary>
    Sub OnDragDropCreateNewConfigResetExisting(ByVal pDragDropHook As Object)
        Dim IPROLIC As New IPROMain.IPROLic()
        Dim Licenza As Int64 = 0
        Dim Scadenza As Int64 = 0
        Dim licOK As Boolean = False

        ' Standalone builds accept the licence only when Licenza minus Scadenza equals the fixed
        ' constant below. Add-in builds accept only the IPROSteel and IPROAxiom types, so any
        ' other result leaves licOK False and the drop does nothing.
        If IPROLIC.IsIronCADAddinVersion = False Then
            IPROLIC.SilentMode = False
            ' Scadenza is handed to verifyLicense together with the licence file in the
            ' application folder and is then read in the comparison on the next line.
            Licenza = IPROLIC.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", Scadenza)
            If (Licenza - Scadenza) = 15061985 Then licOK = True Else licOK = False
        Else
            IPROLIC.SilentMode = False
            Select Case IPROLIC.VerifyIronCADAddInLicense(pDragDropHook)
                Case eLicType.IPROSteel
                    licOK = True
                Case eLicType.IPROAxiom
                    licOK = True
            End Select
        End If
        ' The licence object is released before any scene work starts.
        IPROLIC = Nothing

        If licOK = False Then Exit Sub
        CreateConfigResettingExisting(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub CreateConfigResettingExisting(ByVal pDragDropHook As Object)

        ' pDragDropHook is late-bound, which Option Strict Off allows. ZIronCADApp is tried first,
        ' any exception leaves app as Nothing, and ZInovateApp is the fallback.
        Dim IRON As Object = pDragDropHook.application
        Dim app As ICApp.IZBaseApp = Nothing
        Try
            app = IRON.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If app Is Nothing Then app = IRON.ZInovateApp ' for backward compatibility ...
        Catch ex As Exception
        End Try
        If app IsNot Nothing Then

            Dim doc As ICApp.IZSceneDoc = app.ActiveDoc
            ' The command stops here when areThereUnfoldeedParts reports true for the active
            ' document.
            If areThereUnfoldeedParts(doc) Then Exit Sub

            ' Both ID lists start empty and grow one slot per ReDim Preserve, because the new
            ' upper bound equals the old length. For example, length 0 gives bound 0, which gives
            ' length 1 with the new slot at index 0.
            Dim iSuppressedList() As Integer = {}
            Dim iSelectedList() As Integer = {}

            Dim sArray As ICApp.IZArray = Nothing
            sArray = doc.SelectionMgr.GetSelectedElementsZArray()

            Dim nSelCount As Int32 = Nothing
            sArray.Count(nSelCount)
            Dim pElement As ICApp.IZElement = Nothing
            'Check to see if an Assembly or a Part is selected
            If nSelCount > 0 Then
                'If elements are already selected then use the first one found
                sArray.Get(0, pElement)
                ' The configuration is named after the first selected element. The type check
                ' below also looks only at that first element, so the other selected elements are
                ' collected whatever their type.
                Dim sConfigName As String = pElement.Name

                If pElement.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY Or pElement.Type = ICApp.eZElementType.Z_ELEMENT_PART Or pElement.Type = ICApp.eZElementType.Z_ELEMENT_FACET_PART Or pElement.Type = ICApp.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                    For i As Integer = 0 To nSelCount - 1
                        sArray.Get(i, pElement)
                        ReDim Preserve iSelectedList(iSelectedList.Length)
                        iSelectedList(iSelectedList.Length - 1) = pElement.Id
                    Next

                    ' This must run before SuppressElements so that it records the user's own
                    ' suppressed elements. Run afterwards, every top-level element would already
                    ' be suppressed and restoreDisplayStatus would keep them that way.
                    markShapesVisibility(doc, iSuppressedList)

                    ' Suppressing the top level and then unsuppressing the selection leaves only
                    ' the selection, its children and its ancestors active when the configuration
                    ' is created.
                    SuppressElements(doc)
                    UnSuppressElements(doc, iSelectedList)
                    doc.Redraw()

                    Dim CIZConfigMgr As ICApp.IZConfigurationMgr = doc.ConfigurationMgr

                    ' Errors here are shown, and the original display state is still restored
                    ' below.
                    Try
                        Dim Config1 As ICApp.IZConfiguration = Nothing
                        Try
                            ' A failed lookup is treated as not found, which leads to a fresh
                            ' configuration being created.
                            Config1 = CIZConfigMgr.GetConfigurationByName(sConfigName)
                        Catch ex As Exception
                        End Try

                        If Config1 Is Nothing Then
                            Config1 = CIZConfigMgr.CreateConfiguration(sConfigName, True, False)
                        Else
                            ' An existing configuration with the same name is replaced.
                            ' Default_Activation runs first, then the old one is removed by Id and
                            ' recreated from the current suppression state.
                            Default_Activation(CIZConfigMgr, "")
                            CIZConfigMgr.Remove(Config1.Id)
                            Config1 = CIZConfigMgr.CreateConfiguration(sConfigName, True, False)
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try

                    restoreDisplayStatus(doc, iSuppressedList)
                    doc.Redraw()

                End If
            Else
                'If there's no elements selected, use the drop point hit element
                If pDragDropHook.HitElement Is Nothing Then
                    Exit Sub
                End If

                ' With no selection, the hit element's part supplies both the ID to keep active
                ' (its tsid) and the configuration name (its instance shape name).
                Dim oTSPart As Object = pDragDropHook.HitElement.Part(True)
                Dim idOid As Int64 = oTSPart.tsid
                Dim sConfigName As String = oTSPart.instanceshape.name

                ReDim Preserve iSelectedList(iSelectedList.Length)
                iSelectedList(iSelectedList.Length - 1) = idOid

                'config name is assigned with ts name of hit element
                markShapesVisibility(doc, iSuppressedList)

                SuppressElements(doc)
                UnSuppressElements(doc, iSelectedList)
                doc.Redraw()

                Dim CIZConfigMgr As ICApp.IZConfigurationMgr = doc.ConfigurationMgr

                Try
                    Dim Config1 As ICApp.IZConfiguration = Nothing
                    Try
                        Config1 = CIZConfigMgr.GetConfigurationByName(sConfigName)
                    Catch ex As Exception
                    End Try


                    If Config1 Is Nothing Then
                        Config1 = CIZConfigMgr.CreateConfiguration(sConfigName, True, False)
                    Else
                        Default_Activation(CIZConfigMgr, "")
                        CIZConfigMgr.Remove(Config1.Id)
                        Config1 = CIZConfigMgr.CreateConfiguration(sConfigName, True, False)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

                restoreDisplayStatus(doc, iSuppressedList)
                doc.Redraw()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the document's top-level elements and hands each to restoreDisplayStatusElement, which
    ''' recurses through assemblies.
    ''' </summary>
    Private Sub restoreDisplayStatus(ByVal cIZSceneDoc As ICApp.IZSceneDoc, ByVal iSuppressedList As Int32())
        Dim cIZelemChild As ICApp.IZElement = cIZSceneDoc.GetFirstChild()
        While Not (cIZelemChild Is Nothing)
            restoreDisplayStatusElement(cIZelemChild, iSuppressedList)
            cIZelemChild = cIZSceneDoc.GetNextChild()
        End While
    End Sub

    Private Sub restoreDisplayStatusElement(ByVal cIZelem As ICApp.IZElement, ByVal iSuppressedList As Int32())
        If Not cIZelem Is Nothing Then
            ' Elements whose ID is in the list were suppressed before the command and are
            ' suppressed again. All other elements are unsuppressed, except sheet-metal parts that
            ' are not folded, which keep their current state.
            Dim ipos As Int32 = Array.IndexOf(iSuppressedList, cIZelem.Id)
            If ipos < 0 Then
                If cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Dim cIZSMP As ICApp.IZSheetMetalPart = cIZelem
                    If cIZSMP.IsFolded Then
                        cIZelem.SetSuppressState(False)
                    End If
                Else
                    cIZelem.SetSuppressState(False)
                End If
            Else
                cIZelem.SetSuppressState(True)
            End If

            If cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZelemChild As ICApp.IZElement = cIZelem.GetFirstChild()
                While Not (cIZelemChild Is Nothing)
                    restoreDisplayStatusElement(cIZelemChild, iSuppressedList)
                    cIZelemChild = cIZelem.GetNextChild()
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' The list is ByRef because ReDim Preserve replaces the array, and the caller must see the
    ''' grown copy.
    ''' </summary>
    Private Sub markShapesVisibility(ByVal cIZSceneDoc As ICApp.IZSceneDoc, ByRef iSuppressedList As Int32())
        Dim cIZelemChild As ICApp.IZElement = cIZSceneDoc.GetFirstChild()
        While Not (cIZelemChild Is Nothing)
            traverseAssemblyAndMarkShapesVisibility(cIZelemChild, iSuppressedList)
            cIZelemChild = cIZSceneDoc.GetNextChild()
        End While
    End Sub

    Private Sub traverseAssemblyAndMarkShapesVisibility(ByVal cIZelem As ICApp.IZElement, ByRef iSuppressedList As Int32())
        If Not (cIZelem Is Nothing) Then
            ' Every suppressed element at any depth is recorded, including elements inside an
            ' assembly that is itself suppressed.
            If (cIZelem.GetStateStatus(ICApp.eZElementState.Z_SUPPRESSED)) Then
                ReDim Preserve iSuppressedList(iSuppressedList.Length)
                iSuppressedList(iSuppressedList.Length - 1) = cIZelem.Id
            End If

            If (cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim cIZelemChild As ICApp.IZElement = cIZelem.GetFirstChild()
                While Not (cIZelemChild Is Nothing)
                    traverseAssemblyAndMarkShapesVisibility(cIZelemChild, iSuppressedList)
                    cIZelemChild = cIZelem.GetNextChild()
                End While
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only the document's direct children are suppressed; the suppression state of nested elements
    ''' is not changed here.
    ''' </summary>
    Private Sub SuppressElements(ByVal cIZSceneDoc As ICApp.IZSceneDoc)
        Dim cIZelem As ICApp.IZElement = cIZSceneDoc.GetFirstChild()
        While Not (cIZelem Is Nothing)
            cIZelem.SetSuppressState(True)
            cIZelem = cIZSceneDoc.GetNextChild()
        End While
    End Sub

    ''' <summary>
    ''' The For bound is evaluated once, so IDs appended during the loop (children and ancestors)
    ''' are not processed as selections themselves. They only serve as the "keep active" list that
    ''' UnsuppressParent checks.
    ''' </summary>
    Private Sub UnSuppressElements(ByVal cIZSceneDoc As ICApp.IZSceneDoc, ByRef iSelectedList As Int32())
        Dim ds As ICApp.IZSceneDocUtility = cIZSceneDoc
        For i As Int32 = 0 To iSelectedList.Length - 1
            ' Under Option Strict Off a zero ID converts to False, so zero entries are skipped.
            If iSelectedList(i) Then
                Dim cIZelem As ICApp.IZElement = ds.GetElementById(iSelectedList(i))
                If Not (cIZelem Is Nothing) Then
                    cIZelem.SetSuppressState(False)
                    If (cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                        Dim cIZelemChild As ICApp.IZElement = cIZelem.GetFirstChild
                        While Not (cIZelemChild Is Nothing)
                            ' Direct children are unsuppressed and recorded. Deeper levels go
                            ' through UnsuppressChildren, which only records their IDs so that
                            ' ancestor processing will not suppress them.
                            cIZelemChild.SetSuppressState(False)
                            ReDim Preserve iSelectedList(iSelectedList.Length)
                            iSelectedList(iSelectedList.Length - 1) = cIZelemChild.Id
                            If (cIZelemChild.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                                UnsuppressChildren(cIZelemChild, iSelectedList)
                            End If
                            cIZelemChild = cIZelem.GetNextChild
                        End While
                    End If
                    ' Errors while climbing to the parent are swallowed, which simply ends the
                    ' upward walk for this element.
                    Try
                        Dim cIZelemParent As ICApp.IZElement = cIZelem.GetParent
                        If Not (cIZelemParent Is Nothing) Then
                            UnsuppressParent(cIZelemParent, iSelectedList)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends the IDs of all descendants, depth first. It does not change any suppression state.
    ''' </summary>
    Private Sub UnsuppressChildren(ByVal cIZElmParent As ICApp.IZElement, ByRef iSelectedList As Int32())
        Dim cIZelemChild As ICApp.IZElement = cIZElmParent.GetFirstChild
        While Not (cIZelemChild Is Nothing)
            ReDim Preserve iSelectedList(iSelectedList.Length)
            iSelectedList(iSelectedList.Length - 1) = cIZelemChild.Id
            If (cIZelemChild.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                UnsuppressChildren(cIZelemChild, iSelectedList)
            End If
            cIZelemChild = cIZElmParent.GetNextChild
        End While
    End Sub

    ''' <summary>
    ''' Only assembly ancestors are handled. Every child not already in the list is suppressed, then
    ''' the ancestor is unsuppressed, recorded, and its own parent is processed. For example, if P1
    ''' is selected in assembly A with sibling P2, then P2 is suppressed and A is unsuppressed. When
    ''' A's parent is processed, A is found in the list and stays active.
    ''' </summary>
    Private Sub UnsuppressParent(ByVal cIZElmParent As ICApp.IZElement, ByRef iSelectedList As Int32())
        If (cIZElmParent.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY) Then
            Dim cIZeltmChild As ICApp.IZElement = cIZElmParent.GetFirstChild
            While Not (cIZeltmChild Is Nothing)
                Dim ipos As Int32 = Array.IndexOf(iSelectedList, cIZeltmChild.Id)
                If ipos < 0 Then    'Not already activated previously
                    cIZeltmChild.SetSuppressState(True)
                End If
                cIZeltmChild = cIZElmParent.GetNextChild
            End While
            'Mark the shape to be unsuppressed
            cIZElmParent.SetSuppressState(False)
            ReDim Preserve iSelectedList(iSelectedList.Length)
            iSelectedList(iSelectedList.Length - 1) = cIZElmParent.Id
            Try
                Dim ciZelemGromParent As ICApp.IZElement = cIZElmParent.GetParent
                If Not (ciZelemGromParent Is Nothing) Then
                    UnsuppressParent(ciZelemGromParent, iSelectedList)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Suppresses every hidden element that is not already suppressed and records its ID. Hidden
    ''' assemblies are not descended into, and any element that is not an assembly is cast to IZPart
    ''' to read IsHidden.
    ''' </summary>
    Private Sub SetShapesSuppression(ByVal cIZSceneDoc As ICApp.IZSceneDoc, ByRef iSuppressedList As Int32())
        Dim cIZelemChild As ICApp.IZElement = cIZSceneDoc.GetFirstChild()
        While Not (cIZelemChild Is Nothing)
            traverseAssemblyAndSetSuppression(cIZelemChild, iSuppressedList)
            cIZelemChild = cIZSceneDoc.GetNextChild()
        End While
    End Sub

    Private Sub traverseAssemblyAndSetSuppression(ByVal cIZelem As ICApp.IZElement, ByRef iSuppressedList As Int32())
        If Not (cIZelem Is Nothing) Then
            Dim cIsHidden As Boolean = False
            If (cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim cIZAssm As ICApp.IZAssembly = cIZelem
                cIsHidden = cIZAssm.IsHidden
            Else
                Dim cIZPart As ICApp.IZPart = cIZelem
                cIsHidden = cIZPart.IsHidden
            End If

            If cIsHidden Then
                If Not (cIZelem.GetStateStatus(ICApp.eZElementState.Z_SUPPRESSED)) Then
                    cIZelem.SetSuppressState(True) 'sets suppress state
                    ReDim Preserve iSuppressedList(iSuppressedList.Length)
                    iSuppressedList(iSuppressedList.Length - 1) = cIZelem.Id    'tracks suppressed items
                End If
            Else
                If cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cIZelemChild As ICApp.IZElement = cIZelem.GetFirstChild()
                    While Not (cIZelemChild Is Nothing)
                        traverseAssemblyAndSetSuppression(cIZelemChild, iSuppressedList)
                        cIZelemChild = cIZelem.GetNextChild()
                    End While
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unsuppresses each listed ID greater than zero, such as those recorded by
    ''' SetShapesSuppression. Each ID is looked up through the scene's utility interface.
    ''' </summary>
    Private Sub restoreSuppressedStatus(ByVal cIZSceneDoc As ICApp.IZSceneDoc, ByVal iSuppList As Int32())
        Dim ds As ICApp.IZSceneDocUtility = cIZSceneDoc
        For i As Int32 = 0 To iSuppList.Length - 1
            Dim iId As Int32 = iSuppList(i)
            If iId > 0 Then
                Dim cIZelem As ICApp.IZElement = ds.GetElementById(iId)
                cIZelem.SetSuppressState(False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' OnDragDropStartConfigUsingCustomData()
    ''' </summary>
    Sub OnDragDropStartConfigUsingCustomData(ByVal pDragDropHook As Object)
        Dim IPROLIC As New IPROMain.IPROLic()
        Dim Licenza As Int64 = 0
        Dim Scadenza As Int64 = 0
        Dim licOK As Boolean = False

        If IPROLIC.IsIronCADAddinVersion = False Then
            IPROLIC.SilentMode = False
            Licenza = IPROLIC.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", Scadenza)
            If (Licenza - Scadenza) = 15061985 Then licOK = True Else licOK = False
        Else
            IPROLIC.SilentMode = False
            Select Case IPROLIC.VerifyIronCADAddInLicense(pDragDropHook)
                Case eLicType.IPROSteel
                    licOK = True
                Case eLicType.IPROAxiom
                    licOK = True
            End Select
        End If
        IPROLIC = Nothing

        If licOK = False Then Exit Sub
        StartConfigUsingCustoms(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub StartConfigUsingCustoms(ByVal pDragDropHook As Object)

        Dim IRON As Object = pDragDropHook.application
        Dim app As ICApp.IZBaseApp = Nothing
        Try
            app = IRON.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If app Is Nothing Then app = IRON.ZInovateApp ' for backward compatibility ...
        Catch ex As Exception
        End Try

        ' The command is ignored while AreAllDialogsClosed reports an open dialog for the host
        ' process.
        Dim iPID As Int32 = app.GetProcessID()
        Dim cOpenWindows As New IPROGetICOpenDialogs.GetICOpenWindows

        If cOpenWindows.AreAllDialogsClosed(iPID) = False Then
            Exit Sub
        End If

        If (Not app Is Nothing) Then
            Dim doc As ICApp.IZSceneDoc = app.ActiveDoc
            If areThereUnfoldeedParts(doc) Then Exit Sub

            Dim wn As Win32HWNDWrapper
            Dim oDlg As New dlgConfigUsingCustoms
            ' The host window handle is wrapped so it can own the modeless dialog. Show returns at
            ' once, and the dialog receives the document and this instance, which gives it access
            ' to public members such as CreateConfigUsingCustomData.
            Dim hWnd As Int32 = pDragDropHook.hwnd
            wn = New Win32HWNDWrapper(hWnd)

            oDlg.ICSceneDoc = doc
            oDlg.LorraRia = Me
            oDlg.Show(wn)

        End If
    End Sub

    ''' <summary>
    ''' Same suppress, create and restore sequence as the drop command, but the caller supplies the
    ''' name and the element IDs to keep active. The default configuration is activated first, so no
    ''' separate Default_Activation is needed before replacing an existing configuration.
    ''' </summary>
    Public Sub CreateConfigUsingCustomData(ByVal cIZSceneDoc As ICApp.IZSceneDoc, ByVal strConfName As String, ByVal iElementList As Int32())
        Dim CIZConfigMgr As ICApp.IZConfigurationMgr = cIZSceneDoc.ConfigurationMgr

        'activates default configuration before element suppression
        CIZConfigMgr.DefaultConfiguration.Activate(True)

        'marks shape to set to zero
        Dim iShowList As Int32() = {0}  'First one not to exclude
        ' iShowList starts with one zero entry. The IDs of already suppressed elements are
        ' appended after it and later drive restoreDisplayStatus.
        markShapesVisibility(cIZSceneDoc, iShowList)   'create activated shapes list
        'suppress elements
        SuppressElements(cIZSceneDoc)

        'unsuppress selected element and all valid parents
        UnSuppressElements(cIZSceneDoc, iElementList)

        'refresh
        cIZSceneDoc.Redraw()

        'deletes the configuration if already pre-existent and imports the new one
        Try
            Dim cIZConfig As ICApp.IZConfiguration = Nothing
            Try
                cIZConfig = CIZConfigMgr.GetConfigurationByName(strConfName)
            Catch ex As Exception

            End Try

            'we didn't find the configuration
            If cIZConfig Is Nothing Then
                ' This uses the four-argument CreateConfiguration overload, unlike the
                ' three-argument calls in CreateConfigResettingExisting.
                cIZConfig = CIZConfigMgr.CreateConfiguration(strConfName, True, False, True)
            Else
                'there's already a configuration with the same name
                CIZConfigMgr.Remove(cIZConfig.Id)
                cIZConfig = CIZConfigMgr.CreateConfiguration(strConfName, True, False, True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

        'restore suspended shapes initial state
        restoreDisplayStatus(cIZSceneDoc, iShowList)

        'refresh
        cIZSceneDoc.Redraw()
    End Sub

    ''' <summary>
    ''' OnDragDropSetIncludeInBOM()
    ''' </summary>
    Sub OnDragDropSetIncludeInBOM(ByVal pDragDropHook As Object)
        Dim IPROLIC As New IPROMain.IPROLic()
        Dim Licenza As Int64 = 0
        Dim Scadenza As Int64 = 0
        Dim licOK As Boolean = False

        If IPROLIC.IsIronCADAddinVersion = False Then
            IPROLIC.SilentMode = False
            Licenza = IPROLIC.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", Scadenza)
            If (Licenza - Scadenza) = 15061985 Then licOK = True Else licOK = False
        Else
            IPROLIC.SilentMode = False
            Select Case IPROLIC.VerifyIronCADAddInLicense(pDragDropHook)
                Case eLicType.IPROSteel
                    licOK = True
                Case eLicType.IPROAxiom
                    licOK = True
            End Select
        End If
        IPROLIC = Nothing

        If licOK = False Then Exit Sub
        SetIncludeInBOMOfDrop(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SetIncludeInBOMOfDrop(ByVal pDragDropHook As Object)

        Dim IRON As Object = pDragDropHook.application
        Dim app As ICApp.IZBaseApp = Nothing
        Try
            app = IRON.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If app Is Nothing Then app = IRON.ZInovateApp ' for backward compatibility ...
        Catch ex As Exception
        End Try

        If (Not app Is Nothing) Then
            Dim doc As ICApp.IZSceneDoc = app.ActiveDoc
            Dim RightButtonDown As Boolean = pDragDropHook.RightButtonDown
            ' A right-button drop excludes elements from the BOM, and any other drop includes
            ' them.
            Dim bState As Boolean = Not RightButtonDown

            Dim sArray As ICApp.IZArray = Nothing
            sArray = doc.SelectionMgr.GetSelectedElementsZArray()

            Dim nSelCount As Int32 = Nothing
            sArray.Count(nSelCount)
            Dim pElement As ICApp.IZElement = Nothing
            Dim lResult As Long = 0
            'Check to see if an Assembly or a Part is selected
            If nSelCount > 0 Then
                'If elements are already selected then process each of them
                For i As Integer = 0 To nSelCount - 1
                    sArray.Get(i, pElement)
                    SetIncludeInBOMStatus(pElement, bState, lResult)
                Next
            Else
                'If there's no elements selected, use the drop point hit element
                If pDragDropHook.HitElement Is Nothing Then
                    'manages every single element on doc or assembly
                    Dim oAssm As ICApp.IZElement = doc.getFirstChild
                    While Not (oAssm Is Nothing)
                        SetIncludeInBOMStatus(oAssm, bState, lResult)
                        oAssm = doc.getNextChild()
                    End While
                Else
                    Dim oTSPart As Object = pDragDropHook.HitElement.Part(True)
                    Dim idOid As Int64 = oTSPart.tsid
                    Dim dsp As ICApp.IZSceneDocUtility = doc
                    ' The hit part's tsid is resolved to a scene element. A Nothing result is
                    ' ignored by SetIncludeInBOMStatus and adds nothing to the count.
                    Dim pElmas As ICApp.IZElement = dsp.GetElementById(idOid)
                    SetIncludeInBOMStatus(pElmas, bState, lResult)
                End If
            End If

            Dim sParam As String = My.Resources.Resources.SN_SETINCLUDEDINBOM
            If bState = False Then sParam = My.Resources.Resources.SN_SETEXCLUDEDINBOM
            ' The "%i" placeholder in the chosen resource text is replaced by the count, which
            ' Option Strict Off converts to text.
            sParam = sParam.Replace("%i", lResult)

            System.Windows.Forms.MessageBox.Show(sParam, "LorraRia")

        End If
    End Sub

    ''' <summary>
    ''' Parts of the three part types and assemblies each add one to lElaborated, and only
    ''' assemblies are descended into. For example, an assembly holding two parts gives 3. A part
    ''' selected together with its own assembly is set and counted twice.
    ''' </summary>
    Private Sub SetIncludeInBOMStatus(ByVal cIZelem As ICApp.IZElement, ByVal bState As Boolean, ByRef lElaborated As Long)
        If Not cIZelem Is Nothing Then
            If (cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_PART Or _
                cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or _
                cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_FACET_PART) Then
                Dim cZPart As ICApp.IZPart = cIZelem
                cZPart.IncludedInBOM = bState
                lElaborated = lElaborated + 1
            End If

            If cIZelem.Type = ICApp.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cZAss As ICApp.IZAssembly = cIZelem
                cZAss.IncludedInBOM = bState
                lElaborated = lElaborated + 1
                Dim cZElm As ICApp.IZElement = cIZelem.GetFirstChild
                While Not (cZElm Is Nothing)
                    SetIncludeInBOMStatus(cZElm, bState, lElaborated)
                    cZElm = cIZelem.GetNextChild
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' OnDragDropManageSuppressedParts()
    ''' </summary>
    Sub OnDragDropManageSuppressedParts(ByVal pDragDropHook As Object)

        Dim IPROLIC As New IPROMain.IPROLic()
        Dim Licenza As Int64 = 0
        Dim Scadenza As Int64 = 0
        Dim licOK As Boolean = False

        If IPROLIC.IsIronCADAddinVersion = False Then
            IPROLIC.SilentMode = False
            Licenza = IPROLIC.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", Scadenza)
            If (Licenza - Scadenza) = 15061985 Then licOK = True Else licOK = False
        Else
            IPROLIC.SilentMode = False
            Select Case IPROLIC.VerifyIronCADAddInLicense(pDragDropHook)
                Case eLicType.IPROSteel
                    licOK = True
                Case eLicType.IPROAxiom
                    licOK = True
            End Select
        End If
        IPROLIC = Nothing

        If licOK = False Then Exit Sub
        StartManageSuppressed(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub StartManageSuppressed(ByVal pDragDropHook As Object)

        Dim IRON As Object = pDragDropHook.application
        Dim app As ICApp.IZBaseApp = Nothing
        Try
            app = IRON.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If app Is Nothing Then app = IRON.ZInovateApp ' for backward compatibility ...
        Catch ex As Exception
        End Try

        Dim iPID As Int32 = app.GetProcessID()
        Dim cOpenWindows As New IPROGetICOpenDialogs.GetICOpenWindows

        ' Same open-dialog guard as StartConfigUsingCustoms.
        If cOpenWindows.AreAllDialogsClosed(iPID) = False Then
            Exit Sub
        End If


        If app Is Nothing Then Exit Sub


        Dim wn As Win32HWNDWrapper
        Dim oDlg As New dlgMgrSuppressed
        Dim hWnd As Int32 = pDragDropHook.hwnd
        wn = New Win32HWNDWrapper(hWnd)

        ' This dialog receives the application object rather than a document, and it is shown
        ' modeless over the host window.
        oDlg.ICApplication = app
        oDlg.Show(wn)

    End Sub

End Class
