' Keeps fastener components (bolts, screws and headless screws) and their holes consistent when
' IronCAD elements are copied or moved with the triball, or deleted from the context menu. Each
' handler follows the same path. It attaches to the running IronCAD application by late binding
' and takes the first selected tree shape of the active page. If that shape is a group, it
' resolves it to its fastener shape. It then classifies the shape by family code 0, 1 or 2 and
' hands it to a matching Bolt, Screw or ScrewNoHead object. Copy and move act only while hole
' elaboration is active and Shift is not held. A small DataParameter class holds a named text
' value that can also be read as a number.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD
Imports IronCADCOMInterop
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' The fixed GUID and ProgId register the class for COM creation, and ClassInterfaceType.None
''' exposes it only through the interfaces it implements.
''' </summary>
<Guid("9CE5112D-B56D-4667-BF4B-C03B04DBBEC9"), ClassInterface(ClassInterfaceType.None), ProgId("Fasteners.EDOMoveCopy")>
Public Class EDOMoveCopy
    Implements IZExtensionDataObject
    Implements IZEDOSelectionCallback
    Implements IZEDOTriballCallback
    Implements IZEDOInteractionCallback
    Implements IPersistStream

    ''' <summary>
    ''' Selection changes are not intercepted, so pvbOverride keeps whatever value the host passed
    ''' in.
    ''' </summary>
    Sub OnDeselect(piElement As IZElement, ByRef pvbOverride As Boolean) Implements IZEDOSelectionCallback.OnDeselect
    End Sub

    Sub OnSelect(piElement As IZElement, ByRef pvbOverride As Boolean) Implements IZEDOSelectionCallback.OnSelect
    End Sub

    ''' <summary>
    ''' These three properties return fixed strings that identify the extension object to the host.
    ''' </summary>
    ReadOnly Property Description As String Implements IZExtensionDataObject.Description
        Get
            Description = "EDO for IronPRO Fasteners"
        End Get
    End Property

    ReadOnly Property Developer As String Implements IZExtensionDataObject.Developer
        Get
            Developer = "Prirevo Srl"
        End Get
    End Property

    ReadOnly Property Name As String Implements IZExtensionDataObject.Name
        Get
            Name = "EDOMoveCopy"
        End Get
    End Property

    ''' <summary>
    ''' No work is needed when the object is attached or when its document finishes loading.
    ''' </summary>
    Sub OnInitialized(piElement As IZElement) Implements IZExtensionDataObject.OnInitialized
    End Sub

    Sub OnLoadCompleted(piElement As IZElement) Implements IZExtensionDataObject.OnLoadCompleted
    End Sub

    ''' <summary>
    ''' Nothing happens before a copy, so pvbHandled keeps its incoming value.
    ''' </summary>
    Sub OnPreTriballCopy(piElementToBeCopied As IZElement, ByRef pvbHandled As Boolean) Implements IZEDOTriballCallback.OnPreTriballCopy
        Try

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs after the triball has created a copy. The copy first gets a fresh component ID so it no
    ''' longer shares one with the original. For a group, every shape sharing the old ID gets the
    ''' same new ID; otherwise only the single shape does. Its holes are then rebuilt with
    ''' updateHole(False), whereas the move handler passes True. Any exception is swallowed; if it
    ''' occurs before the final step, pvbHandled stays as passed.
    ''' </summary>
    Sub OnPostTriballCopy(piNewElement As IZElement, ByRef pvbHandled As Boolean) Implements IZEDOTriballCallback.OnPostTriballCopy
        Try
            If IsHoleElaborationActive() Then

                ' Holding Shift during the copy skips all fastener handling and leaves pvbHandled
                ' unchanged.
                If My.Computer.Keyboard.ShiftKeyDown Then
                    Return
                End If

                '################################################
                'so se l'elemento copiato contiene un ComponentID della iProduct Collection allora aggiorna il progressivo e aggiorna i fori legati al componente
                'Setto il mio oggetto (elemento) a seconda se è un gruppo o no

                Dim app As Object = GetObject(, "IronCAD.Application")
                ' GetObject with no path attaches to the already running IronCAD instance. If none
                ' is running it raises an error, which the outer Catch swallows.
                If app IsNot Nothing Then
                    ' The shape is taken from the page's current selection, not derived from
                    ' piNewElement, so this relies on the fresh copy being the first selected tree
                    ' shape.
                    Dim objShapeScrew As Object = XformIZSelectedToTShape(app.activepage, piNewElement)

                    If objShapeScrew IsNot Nothing Then


                        Dim objScrewShape = Nothing


                        ' For a group, the fastener shape inside it is used, and piNewElement is
                        ' replaced by that shape's element so the fastener object is built on the
                        ' same shape it inspects.
                        If objShapeScrew.instanceshape.type = EyeShapeTypes.triGroupShape Then
                            objScrewShape = GetBoltScrewShape(objShapeScrew)
                            piNewElement = XFormTShapeToIZElement(objScrewShape)
                            'Update new component (copy) with a new ID
                            UpdateComponentsID(objScrewShape.instanceshape)
                        Else
                            objScrewShape = objShapeScrew
                            'Update new component (copy) with a new ID
                            UpdateComponentID(objScrewShape.instanceshape)
                        End If

                        If objScrewShape IsNot Nothing Then

                            ' Family codes are 0 for bolt, 1 for screw and 2 for headless screw.
                            ' Any other value matches no Case, so no hole is updated, yet
                            ' pvbHandled is still set to True below.
                            Dim intFamilyOfSelected As Object = GetFamilyOfComponent(objScrewShape.instanceshape)
                            Select Case intFamilyOfSelected

                                Case 0 'BOLT

                                    Dim objNewBlot = New Bolt(objScrewShape.instanceshape, piNewElement)
                                    objNewBlot.updateHole(False)

                                Case 1 'SCREW

                                    Dim objNewScrew = New Screw(objScrewShape.instanceshape, piNewElement)
                                    objNewScrew.updateHole(False)

                                Case 2 'screw no head

                                    Dim objNewScrewNoHead = New ScrewNoHead(objScrewShape.instanceshape, piNewElement)
                                    ' ScrewNoHead.updateHole takes no argument, so headless screws
                                    ' get the same call for both copy and move.
                                    objNewScrewNoHead.updateHole()

                            End Select

                            ' Setting pvbHandled tells the host that the copy was processed here.
                            pvbHandled = True
                        End If

                    End If


                End If

            End If
        Catch ex As Exception

        End Try

        '###################################################

    End Sub
    ''' <summary>
    ''' Mirrors the copy handler with two differences: component IDs are left as they are, and
    ''' updateHole receives True. Shift again bypasses the handling.
    ''' </summary>
    Sub OnPostTriballMove(piElement As IZElement, ByRef pvbHandled As Boolean) Implements IZEDOTriballCallback.OnPostTriballMove
        Dim oSceneDoc As IZSceneDoc = piElement.OwningDoc
        Dim oConfigurationMgr As IZConfigurationMgr = oSceneDoc.ConfigurationMgr
        Dim oConfig As IZConfiguration
        If IsHoleElaborationActive() Then

            If My.Computer.Keyboard.ShiftKeyDown Then
                Return
            End If

            '################################################
            'so se l'elemento spostato contiene un ComponentID della iProduct Collection allora 
            'Setto il mio oggetto (elemento) a seconda se è un gruppo o no
            Try
                Dim app As Object = GetObject(, "IronCAD.Application")
                If (app IsNot Nothing) Then
                    Dim appZ As IZBaseApp = app.ZIronCADApp
                    Dim objShapeScrew As Object = XformIZSelectedToTShape(app.activepage, piElement)

                    If objShapeScrew IsNot Nothing Then


                        Dim objScrewShape = Nothing


                        ' As in the copy handler, a group is resolved to its fastener shape and
                        ' piElement is swapped for that shape's element.
                        If objShapeScrew.instanceshape.type = EyeShapeTypes.triGroupShape Then
                            objScrewShape = GetBoltScrewShape(objShapeScrew)
                            piElement = XFormTShapeToIZElement(objScrewShape)
                        Else
                            objScrewShape = objShapeScrew
                        End If

                        If objScrewShape IsNot Nothing Then

                            Dim intFamilyOfSelected As Object = GetFamilyOfComponent(objScrewShape.instanceshape)
                            ' The same family codes apply; an unmatched code still sets pvbHandled
                            ' to True.
                            Select Case intFamilyOfSelected

                                Case 0 'BOLT

                                    Dim objNewBlot = New Bolt(objScrewShape.instanceshape, piElement)
                                    objNewBlot.updateHole(True)

                                Case 1 'SCREW

                                    Dim objNewScrew = New Screw(objScrewShape.instanceshape, piElement)
                                    objNewScrew.updateHole(True)

                                Case 2 'screw no head

                                    Dim objNewScrewNoHead = New ScrewNoHead(objScrewShape.instanceshape, piElement)
                                    objNewScrewNoHead.updateHole()

                            End Select

                            pvbHandled = True
                        End If

                    End If
                End If

            Catch ex As Exception

            End Try
        End If

        '###################################################

    End Sub

    ''' <summary>
    ''' Returns item 1 of the page's selected tree shapes, using the collection's 1-based index. The
    ''' result depends on the current selection alone; cIZElem is only used to reach the active
    ''' document. No As clause is given, so the result is typed Object.
    ''' </summary>
    Private Function XformIZSelectedToTShape(objPage As Object, cIZElem As IZElement)


        Dim oSceneDoc As IZSceneDoc = cIZElem.Application.ActiveDoc
        Dim oSelectionMgr As IZSelectionMgr
        oSelectionMgr = oSceneDoc.SelectionMgr


        Return objPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Item(1)

    End Function

    ''' <summary>
    ''' Nothing is done before a move, so pvbHandled keeps its incoming value.
    ''' </summary>
    Sub OnPreTriballMove(piElement As IZElement, ByRef pvbHandled As Boolean) Implements IZEDOTriballCallback.OnPreTriballMove
    End Sub

    ''' <summary>
    ''' Leaves pClassID unchanged.
    ''' </summary>
    Public Sub GetClassID(ByRef pClassID As Guid) Implements IPersist.GetClassID
    End Sub


    ''' <summary>
    ''' A separate private member satisfies the GetClassID that is reached through IPersistStream;
    ''' it also leaves pClassID unchanged.
    ''' </summary>
    Private Sub GetClassID1(ByRef pClassID As Guid) Implements IPersistStream.GetClassID
    End Sub

    ''' <summary>
    ''' GetSizeMax and IsDirty do nothing, so no size or dirty state is reported.
    ''' </summary>
    Public Sub GetSizeMax(ByRef pcbSize As _ULARGE_INTEGER) Implements IPersistStream.GetSizeMax
    End Sub

    Public Sub IsDirty() Implements IPersistStream.IsDirty
    End Sub

    ''' <summary>
    ''' The stream is only released, not read, so no state is restored from the document.
    ''' </summary>
    Public Sub Load(pstm As IStream) Implements IPersistStream.Load
        Marshal.ReleaseComObject(pstm)
    End Sub

    ''' <summary>
    ''' Nothing is written; the stream's COM wrapper is only released.
    ''' </summary>
    Public Sub Save(pstm As IStream, fClearDirty As Integer) Implements IPersistStream.Save
        Marshal.ReleaseComObject(pstm)
    End Sub

    ''' <summary>
    ''' When a whole shape is right-clicked, adds one string entry with command ID 100, which
    ''' OnMenuCommand dispatches on. Assembly elements get the delete-assembly label and every other
    ''' element gets the delete-screw label, used for both text and description.
    ''' </summary>
    Public Sub OnPopupMenu(piElement As IZElement, lHWND As Long, lClientX As Integer, lClientY As Integer, eSelType As eZSubSelectionType, piMenu As ZMenu, ByRef pvbOverride As Boolean) Implements IZEDOInteractionCallback.OnPopupMenu, IZEDOSelectionCallback.OnPopupMenu

        If eSelType = eZSubSelectionType.Z_SELECT_SHAPE And eSelType <> eZSubSelectionType.Z_SELECT_CHILD_ATTACHMENTPT Then

            Dim iMenuEntryDelete As IZMenuEntry
            iMenuEntryDelete = piMenu.InsertMenuItem(-1, 100, eZMenuEntryType.Z_ENTRY_STRING)
            If piElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                iMenuEntryDelete.Text = My.Resources.SN_DELETE_ASSEMBLY
                iMenuEntryDelete.Description = My.Resources.SN_DELETE_ASSEMBLY
            Else
                iMenuEntryDelete.Text = My.Resources.SN_DELETE_SCREW
                iMenuEntryDelete.Description = My.Resources.SN_DELETE_SCREW
            End If


        End If
    End Sub

    ''' <summary>
    ''' Handles the delete entry (ID 100). It removes the fastener's automatic holes and, for a
    ''' part, also cleans up its internally linked elements. Finally it removes the clicked element.
    ''' Headless screws (family 2) match no Case here, so their holes are not removed.
    ''' </summary>
    Public Sub OnMenuCommand(piElement As IZElement, lCommandID As Integer) Implements IZEDOInteractionCallback.OnMenuCommand, IZEDOSelectionCallback.OnMenuCommand
        Select Case lCommandID
            Case 100

                Dim bComponent As Boolean = False
                ' Only part elements have their linked sub-elements cleaned up; assemblies skip
                ' that step.
                If piElement.Type = eZElementType.Z_ELEMENT_PART Then
                    bComponent = True
                End If

                Try
                    Dim app As Object = GetObject(, "IronCAD.Application")
                    If app IsNot Nothing Then

                        Dim objShapeScrew As Object = XformIZSelectedToTShape(app.activepage, piElement)

                        If objShapeScrew IsNot Nothing Then


                            Dim objScrewShape = Nothing
                            Dim oNewElem As IZElement = Nothing

                            ' Unlike the copy and move handlers, the resolved element goes into
                            ' oNewElem, so piElement still refers to the clicked element that is
                            ' removed at the end.
                            If objShapeScrew.instanceshape.type = EyeShapeTypes.triGroupShape Then
                                objScrewShape = GetBoltScrewShape(objShapeScrew)
                                oNewElem = XFormTShapeToIZElement(objScrewShape)
                            Else
                                objScrewShape = objShapeScrew
                                oNewElem = piElement
                            End If

                            If Not objScrewShape Is Nothing And Not oNewElem Is Nothing Then

                                Dim intFamilyOfSelected As Object = GetFamilyOfComponent(objScrewShape.instanceshape)
                                Select Case intFamilyOfSelected

                                    Case 0 'BOLT

                                        Dim objNewBlot = New Bolt(objScrewShape.instanceshape, oNewElem)
                                        objNewBlot.RemoveAllAutomaticHoles()
                                        objNewBlot = Nothing

                                    Case 1 'SCREW

                                        Dim objNewScrew = New Screw(objScrewShape.instanceshape, oNewElem)
                                        objNewScrew.RemoveAllAutomaticHoles()
                                        objNewScrew = Nothing

                                End Select
                                'If DELETE SUBELEMENTS

                                If bComponent Then
                                    Try
                                        Dim oParent As IZSceneElement = oNewElem
                                        ' Linked elements are fetched only when the count is
                                        ' positive, so an empty set is never indexed.
                                        If oParent.GetInternallyLinkedElementsCount > 0 Then
                                            Dim aarrChildren As Object = oParent.GetInternallyLinkedElements
                                            ' Get children from the reference part or sub-assembly using LateBinding
                                            Dim oChildElem As IZElement
                                            ' Walks the late-bound array from its last index down
                                            ' to 0. The inner Try lets one failing child be
                                            ' skipped without stopping the others.
                                            For i = UBound(aarrChildren) To 0 Step -1
                                                Try
                                                oChildElem = aarrChildren(i)
                                                If Not oChildElem Is Nothing Then
                                                    ' Each child is converted from its own element, not
                                                    ' from the selection. It is still classified by
                                                    ' intFamilyOfSelected, the family of the clicked
                                                    ' fastener.
                                                    objShapeScrew = XformIZElementToTShape(app.activepage, oChildElem)

                                                    If Not objShapeScrew Is Nothing Then
                                                        Select Case intFamilyOfSelected

                                                            Case 0 'BOLT

                                                                Dim objNewBlot = New Bolt(objShapeScrew.instanceshape, oChildElem)
                                                                objNewBlot.RemoveAllAutomaticHoles()
                                                                objNewBlot = Nothing

                                                            Case 1 'SCREW

                                                                Dim objNewScrew = New Screw(objShapeScrew.instanceshape, oChildElem)
                                                                objNewScrew.RemoveAllAutomaticHoles()
                                                                objNewScrew = Nothing

                                                        End Select

                                                        ' Also deletes the other shapes that share this
                                                        ' child's unique component ID.
                                                        removeSubComponents(objShapeScrew.instanceshape)
                                                    End If
                                                End If

                                                ' If the child is its parent's only child, the
                                                ' parent element is removed as well. A Nothing child
                                                ' makes GetParent throw, and the inner Catch absorbs
                                                ' that.
                                                Dim oElemParent As IZElement = oChildElem.GetParent

                                                If oElemParent.GetChildrenCount = 1 Then
                                                    oElemParent.Remove()
                                                End If
                                                Catch ex As Exception

                                                End Try
                                            Next
                                        End If
                                    Catch ex As Exception

                                    End Try

                                End If
                                'FINE DELETE SUBELEMENTS

                            End If

                            Try
                                ' Removal has its own Try, so a failure here is ignored after the
                                ' hole cleanup has already run.
                                piElement.Remove()
                            Catch ex As Exception

                            End Try


                        End If
                    End If
                Catch ex As Exception

                End Try

        End Select
    End Sub

    ''' <summary>
    ''' Deletes every shape in the parent's history that carries the same unique component ID as the
    ''' given shape, except the shape itself. Shapes is walked from Count down to 1, so a deletion
    ''' cannot shift items that have not been visited yet.
    ''' </summary>
    Private Sub removeSubComponents(ByVal objShapeScrew As Object)
        ' 1. Trova gli altri sotto componenti della vite passata
        Dim utils As New ICAOCommon.SceneUtils
        Dim oParent As Object = utils.GetShapeParent(objShapeScrew)
        Dim oParentHistory As Object = utils.GetShapeHistory(oParent)
        Dim uniqueIDScrew As Long = GetUniqueIDOfComponent(objShapeScrew)
        Dim oChild As Object = Nothing


        Dim lCount As Integer = oParentHistory.Shapes.Count
        For lIdx As Integer = lCount To 1 Step -1
            oChild = oParentHistory.Shapes.Item(lIdx)
            ' Comparing system names excludes the given shape from deletion.
            If oChild.systemname <> objShapeScrew.systemname Then
                If uniqueIDScrew = GetUniqueIDOfComponent(oChild) Then
                    ' Each deletion has its own Try, so one shape that cannot be deleted does not
                    ' stop the loop.
                    Try
                        utils.DeleteShape(oChild)
                    Catch ex As Exception

                    End Try
                End If
            End If

        Next

        utils = Nothing
    End Sub

    ''' <summary>
    ''' Moves a whole group of shapes to one fresh ID. For example, if the shape and two siblings
    ''' hold ID 7 and GenerateUniqueID returns 12, all three end up with 12. Shapes carrying other
    ''' IDs are untouched.
    ''' </summary>
    Private Sub UpdateComponentsID(ByVal objShapeScrew As Object)
        Dim utils As New ICAOCommon.SceneUtils
        Dim oParent As Object = utils.GetShapeParent(objShapeScrew)
        Dim oParentHistory As Object = utils.GetShapeHistory(oParent)
        ' The old ID is read before any write, so the loop keeps comparing against it even after
        ' the given shape is renumbered inside the loop.
        Dim uniqueIDScrew As Long = GetUniqueIDOfComponent(objShapeScrew)
        Dim oChild As Object = Nothing
        Dim lNewUniqueID As Long = GenerateUniqueID()

        Dim lCount As Integer = oParentHistory.Shapes.Count
        For lIdx As Integer = lCount To 1 Step -1
            oChild = oParentHistory.Shapes.Item(lIdx)

            If uniqueIDScrew = GetUniqueIDOfComponent(oChild) Then
                SetUniqueIDOfComponent(oChild, lNewUniqueID)
            End If

        Next

        ' The given shape is set explicitly, so it gets the new ID even if it is not among the
        ' history's shapes.
        SetUniqueIDOfComponent(objShapeScrew, lNewUniqueID)

        utils = Nothing
    End Sub

    ''' <summary>
    ''' Gives a single shape a newly generated ID without touching any other shape.
    ''' </summary>
    Private Sub UpdateComponentID(ByVal objShapeScrew As Object)
        Dim lNewUniqueID As Long = GenerateUniqueID()
        SetUniqueIDOfComponent(objShapeScrew, lNewUniqueID)
    End Sub


    ''' <summary>
    ''' Size-box edits are not intercepted, so pvbOverride keeps its incoming value.
    ''' </summary>
    Public Sub OnPostUISizeboxEdit(piElement As IZElement, ByRef pvbOverride As Boolean) Implements IZEDOInteractionCallback.OnPostUISizeboxEdit

    End Sub

End Class

''' <summary>
''' Holds a parameter whose name is fixed at construction and whose text value can be changed later
''' through Text.
''' </summary>
Public Class DataParameter
    Private m_strParamName As String
    Private m_strParamValue As String


    Public Sub New(strName As String, strValue As String)
        m_strParamName = strName
        m_strParamValue = strValue
    End Sub

    Public ReadOnly Property Name As String
        Get
            Name = m_strParamName
        End Get
    End Property

    Public Property Text As String
        Get
            Text = m_strParamValue
        End Get
        Set(ByVal value As String)
            m_strParamValue = value
        End Set

    End Property



    Public ReadOnly Property Value As Double
        Get
            ' Commas become dots before Val, which reads only a period as the decimal separator
            ' whatever the culture: "3,5" gives 3.5. Val stops at the first character it cannot
            ' read, so "12mm" gives 12, "1,234.5" becomes "1.234.5" and gives 1.234, and text with
            ' no leading number gives 0.
            Value = Val(m_strParamValue.Replace(",", "."))
        End Get
    End Property

End Class
