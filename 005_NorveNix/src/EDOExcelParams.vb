' An IronCAD extension data object that adds one context-menu entry when a shape is right-clicked.
' When that entry is picked, it opens the dlgSetExcelParams dialog for the clicked element, modal
' over the IronCAD frame window. OnPopupMenu and OnMenuCommand are linked only by the command id
' 100, so the two must change together. Load and Save store nothing and only release the stream
' they receive. The selection, initialization and sizebox callbacks are empty.
Imports System.Runtime.InteropServices
Imports interop
Imports interop.ICApiIronCAD
Imports NorveNix.IPROActivePart
Imports IPROGetICOpenDialogs
<Guid("A288D10D-82A5-49E4-9323-5B421034248F")> _
<ProgId("IPROActivePart.EDOExcelParams")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class EDOExcelParams
    Implements ICApiIronCAD.IZExtensionDataObject
    Implements ICApiIronCAD.IZEDOSelectionCallback
    Implements ICApiIronCAD.IZEDOInteractionCallback
    Implements ICApiIronCAD.IPersistStream

#Region "implementation of IZExtensionDataObject"
    Public ReadOnly Property Description() As String Implements ICApiIronCAD.IZExtensionDataObject.Description
        Get
            Description = "EDO for NorveNix"
        End Get
    End Property

    Public ReadOnly Property Developer() As String Implements ICApiIronCAD.IZExtensionDataObject.Developer
        Get
            Developer = "Prirevo Srl"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICApiIronCAD.IZExtensionDataObject.Name
        Get
            Name = "EDOExcelParams"
        End Get
    End Property

    Public Sub OnInitialized(ByVal piElement As ICApiIronCAD.IZElement) Implements ICApiIronCAD.IZExtensionDataObject.OnInitialized
    End Sub

    Public Sub OnLoadCompleted(ByVal piElement As ICApiIronCAD.IZElement) Implements ICApiIronCAD.IZExtensionDataObject.OnLoadCompleted
    End Sub
#End Region

#Region "IZEDOSelectionCallback"
    Public Sub OnDeselect(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOSelectionCallback.OnDeselect
    End Sub

    Public Sub OnSelect(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOSelectionCallback.OnSelect
    End Sub

    ''' <summary>
    ''' Only command 100, the id inserted by OnPopupMenu, does anything here; any other id falls
    ''' through the Select Case and is ignored. The same method serves both the selection and the
    ''' interaction callback interfaces.
    ''' </summary>
    Public Sub OnMenuCommand(ByVal piElement As ICApiIronCAD.IZElement, ByVal lCommandID As Integer) Implements ICApiIronCAD.IZEDOSelectionCallback.OnMenuCommand, ICApiIronCAD.IZEDOInteractionCallback.OnMenuCommand
        Select Case lCommandID
            Case 100
                ' The window check is scoped to IronCAD's own process. If any of its dialogs is
                ' still open, the command returns silently, so this dialog never stacks on top of
                ' another.
                Dim lCurrentProcessId As Integer = CInt(piElement.Application.GetProcessID)
                Dim objgicwindows As New GetICOpenWindows
                If objgicwindows.AreAllDialogsClosed(lCurrentProcessId) = False Then
                    Exit Sub
                End If
                Dim dlgSetParams As New dlgSetExcelParams
                ' Wrapping the frame HWND makes IronCAD's main window the owner, so the dialog
                ' stays modal over it.
                Dim ParentHwnd As New Win32HWNDWrapper(piElement.Application.Frame.HWND)
                ' The element must be assigned before ShowDialog, because that call blocks until
                ' the user closes the dialog.
                dlgSetParams.IZElement = piElement
                dlgSetParams.ShowDialog(ParentHwnd)
                ' A form shown with ShowDialog is only hidden when closed, not disposed, so it is
                ' disposed explicitly here once the call returns.
                dlgSetParams.Dispose()
                dlgSetParams = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' The entry is added only for a whole-shape sub-selection, and it carries command id 100 for
    ''' OnMenuCommand. The inequality test holds whenever the equality test does.
    ''' </summary>
    Public Sub OnPopupMenu(ByVal piElement As ICApiIronCAD.IZElement, ByVal lHWND As Long, ByVal lClientX As Integer, ByVal lClientY As Integer, ByVal eSelType As ICApiIronCAD.eZSubSelectionType, ByVal piMenu As ICApiIronCAD.ZMenu, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOSelectionCallback.OnPopupMenu, ICApiIronCAD.IZEDOInteractionCallback.OnPopupMenu
        If eSelType = eZSubSelectionType.Z_SELECT_SHAPE And eSelType <> eZSubSelectionType.Z_SELECT_CHILD_ATTACHMENTPT Then
            Dim menuitem As ICApiIronCAD.IZMenuEntry
            menuitem = piMenu.InsertMenuItem(-1, 100, ICApiIronCAD.eZMenuEntryType.Z_ENTRY_STRING)
            ' Both the visible text and the description come from the same resource string.
            menuitem.Text = My.Resources.SN_OPENDLGEXCELPARAMETERS
            menuitem.Description = My.Resources.SN_OPENDLGEXCELPARAMETERS
        End If
    End Sub
#End Region

#Region "implementation of IPersistStream"
    ' IPersist implementations
    Public Sub GetClassID(ByRef pClassID As System.Guid) Implements ICApiIronCAD.IPersist.GetClassID

    End Sub

    Private Sub IPersistStream_GetClassID(ByRef pClassID As System.Guid) Implements ICApiIronCAD.IPersistStream.GetClassID

    End Sub

    ' IPersistStream implementation
    Public Sub GetSizeMax(ByRef pcbSize As ICApiIronCAD._ULARGE_INTEGER) Implements ICApiIronCAD.IPersistStream.GetSizeMax

    End Sub

    Public Sub IsDirty() Implements ICApiIronCAD.IPersistStream.IsDirty

    End Sub

    ''' <summary>
    ''' Nothing is read from the stream, so the object carries no saved state. The stream's runtime
    ''' wrapper is released at once.
    ''' </summary>
    Public Sub Load(ByVal pstm As ICApiIronCAD.IStream) Implements ICApiIronCAD.IPersistStream.Load
        Marshal.ReleaseComObject(pstm)

    End Sub

    ''' <summary>
    ''' Nothing is written, whatever fClearDirty says. Only the stream reference is released.
    ''' </summary>
    Public Sub Save(ByVal pstm As ICApiIronCAD.IStream, ByVal fClearDirty As Integer) Implements ICApiIronCAD.IPersistStream.Save
        Marshal.ReleaseComObject(pstm)
    End Sub
#End Region

#Region " IZEDOInteractionCallback implementation"
    Public Sub OnPostUISizeboxEdit(ByVal piElement As ICApiIronCAD.IZElement, ByRef pvbOverride As Boolean) Implements ICApiIronCAD.IZEDOInteractionCallback.OnPostUISizeboxEdit

    End Sub
#End Region

End Class
