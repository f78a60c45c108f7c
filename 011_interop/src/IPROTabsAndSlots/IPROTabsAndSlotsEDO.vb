Imports System.Runtime.InteropServices
Imports interop
Imports interop.ICApiIronCAD

Namespace IPROTabsAndSlots
''' <summary>
''' Extension object ConfirmPlacement attaches to each tab feature and to the part holding tabs: its
''' right-click menu edits or deletes the tab set of the feature (IPROTabsAndSlots.Edit, DeleteTabs).
''' </summary>
<Guid("5E0B7E61-2A43-4C1F-9D0C-6A7C2F1B8E34")> _
<ProgId("IPROTabsAndSlots.IPROTabsAndSlotsEDO")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class IPROTabsAndSlotsEDO
    Implements ICApiIronCAD.IZExtensionDataObject
    Implements ICApiIronCAD.IZEDOInteractionCallback

    ''' <summary>
    ''' Command IDs that OnPopupMenu inserts and OnMenuCommand matches. Both methods read these same
    ''' constants, so the two IDs must stay distinct or one entry would run the other's command.
    ''' </summary>
    Private Const CMD_EDIT As Integer = 100
    Private Const CMD_DELETE As Integer = 200

    Public ReadOnly Property Description() As String Implements ICApiIronCAD.IZExtensionDataObject.Description
        Get
            Return "EDO for IPROTabsAndSlots"
        End Get
    End Property

    Public ReadOnly Property Developer() As String Implements ICApiIronCAD.IZExtensionDataObject.Developer
        Get
            Return "Prirevo Srl"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICApiIronCAD.IZExtensionDataObject.Name
        Get
            Return "IPROTabsAndSlotsEDO"
        End Get
    End Property

    ''' <summary>
    ''' The class keeps no fields beyond the two constants, so there is nothing to set up when it is
    ''' attached to an element or when a document loads.
    ''' </summary>
    Public Sub OnInitialized(piElement As IZElement) Implements IZExtensionDataObject.OnInitialized
    End Sub

    Public Sub OnLoadCompleted(piElement As IZElement) Implements IZExtensionDataObject.OnLoadCompleted
    End Sub

    ''' <summary>The tab features (not the part marked as holding tabs) get Edit and Delete.</summary>
    Public Sub OnPopupMenu(ByVal piElement As IZElement, ByVal lHWND As Long, ByVal lClientX As Integer, ByVal lClientY As Integer, ByVal eSelType As eZSubSelectionType, ByVal piMenu As ZMenu, ByRef pvbOverride As Boolean) Implements IZEDOInteractionCallback.OnPopupMenu
        ' Only shape-level selections get entries; any other sub-selection type returns before the
        ' menu is touched.
        If eSelType <> eZSubSelectionType.Z_SELECT_SHAPE Then Exit Sub
        ' This attribute set is what separates a tab feature from any other element carrying this
        ' extension object. IPRODrillSlots.ApplyDrillsToInterference strips both the set and the
        ' extension object from every slot copy, so slots never reach this point.
        If piElement.AttributeMgr.GetAttributeSet("IPROTabsAndSlots") Is Nothing Then Exit Sub
        ' Edit is inserted before Delete. Each entry uses one resource string for both its text
        ' and its description, so changing the wording needs only that resource.
        Dim menuitem As IZMenuEntry = piMenu.InsertMenuItem(-1, CMD_EDIT, eZMenuEntryType.Z_ENTRY_STRING)
        menuitem.Text = My.Resources.SN_EDITTABS
        menuitem.Description = My.Resources.SN_EDITTABS
        menuitem = piMenu.InsertMenuItem(-1, CMD_DELETE, eZMenuEntryType.Z_ENTRY_STRING)
        menuitem.Text = My.Resources.SN_DELETETABS
        menuitem.Description = My.Resources.SN_DELETETABS
    End Sub

    ''' <summary>
    ''' Each command builds a fresh IPROTabsAndSlots and passes it the clicked element, so no tab
    ''' state carries over between menu calls. IDs other than the two constants fall through and do
    ''' nothing.
    ''' </summary>
    Public Sub OnMenuCommand(ByVal piElement As IZElement, ByVal lCommandID As Integer) Implements IZEDOInteractionCallback.OnMenuCommand
        Select Case lCommandID
            Case CMD_EDIT
                Dim cTabs As New IPROTabsAndSlots
                cTabs.Edit(piElement)
            Case CMD_DELETE
                Dim cTabs As New IPROTabsAndSlots
                cTabs.DeleteTabs(piElement)
        End Select
    End Sub

    ''' <summary>
    ''' Empty: pvbOverride is left as the caller passed it.
    ''' </summary>
    Public Sub OnPostUISizeboxEdit(piElement As IZElement, ByRef pvbOverride As Boolean) Implements IZEDOInteractionCallback.OnPostUISizeboxEdit
    End Sub

End Class
End Namespace
