Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' 
    '''  Summary of the callback system.
    ''' 
    '''   Callback routine added - 
    '''     MenuSupport interior callbacks [BuildPropertyBoxMenu, OnCommand].
    ''' 
    '''   For the most part callbacks are created as class level and the model is then 
    '''   followed using the IZEDOInteractionCallback interface added to the class which contains
    '''   this interior callback routine. Class level callback models are more in line with 
    '''   how C++ or a more traditional GUI/MFC model is followed.
    ''' 
    ''' </summary>
    ''' <remarks>
    ''' 
    '''  OnCommand() -
    '''  Used to implement menu commands or selections on a given application
    '''  lCommandID is the ID of the command
    ''' 
    '''  OnPopupMenu() -
    '''   Allows an interior callback to be invoked when an element is Right-clicked on
    '''   Set your internal command to a value in the 100 to 1000 range.
    '''   If your callback function returns from this event without having done 
    '''   anything you should set pbOverride = vbFalse
    '''   If your callback processed the event and really wants to override the built 
    '''   in IronCAD menu set pbOverride = vbTrue - DEFAULT
    '''   Iron CAD command IDs are all less than 100.  
    '''   IronCAD menu modifications should use command IDs greater than 100.
    '''   Hints can be used, by setting strings of text for the command.  When Wndproc.cpps 
    '''   get a hint message from Windows, the CmdMgr solves at compile time 
    '''   the issues of file overlap and conflicts regarding collision of interior menu commands.
    ''' 
    ''' </remarks>
    <ComImportAttribute(), _
    GuidAttribute("93DA42D2-9CC4-452C-BC75-FEDCF939C055"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IZEDOInteractionCallback

#Region "Debug Callback"
        ''' <summary>
        ''' This function allows the callback to add stuff to the menu
        ''' </summary>
        ''' <param name="piElement">The Element for which this command acts</param>
        ''' <param name="lHWND">HWND from the events lParam.</param>
        ''' <param name="lClientX">Client X Coord of the right click.</param>
        ''' <param name="lClientY">Client Y Coord of the right click.</param>
        ''' <param name="eSelType">Sub-Selection Type.</param>
        ''' <param name="piMenu">Supplies the menu you will be adding your new commands too.</param>
        ''' <param name="pvbOverride">Output parameter default is true allows the 3dx menu to be overriden. If you set this to false then
        ''' the pop up menu will not be shown.</param>
        ''' <remarks>
        ''' If your callback function returns from this event without having done 
        ''' anything you should set pbOverride = vbFalse
        ''' If your callback processed the event and really wants to override the built 
        ''' in IronCAD menu set pbOverride = vbTrue - DEFAULT
        ''' 
        ''' Iron CAD command IDs are all less than 100.  
        ''' IronCAD menu modifications should use command IDs greater than 100.
        ''' Hints can be used, by setting strings of text for the command.  When Wndproc.cpps 
        ''' get a hint message from Windows, the CmdMgr solves at compile time 
        ''' the issues of file overlap and conflicts regarding collision of interior menu commands.
        ''' </remarks>

        Sub OnPopupMenu(<MarshalAs(UnmanagedType.Interface)> ByVal piElement As IZElement, _
                        ByVal lHWND As Long, _
                        ByVal lClientX As Integer, _
                        ByVal lClientY As Integer, _
                        ByVal eSelType As eZSubSelectionType, _
                        <MarshalAs(UnmanagedType.Interface)> ByVal piMenu As ZMenu, _
                        ByRef pvbOverride As Boolean)

        ''' <summary>
        ''' Receives the command id picked from the entries added in OnPopupMenu. Per the remarks
        ''' above, IronCAD's own ids are below 100 and add-in ids belong in the 100 to 1000 range,
        ''' so an id below 100 was not added by this add-in.
        ''' </summary>
        Sub OnMenuCommand(<MarshalAs(UnmanagedType.Interface)> ByVal piElement As IZElement, ByVal lCommandID As Integer)

#End Region

        ''' <summary>
        ''' This interface is IUnknown-only, so there are no DispIds. The host calls these methods
        ''' by vtable slot in declaration order, so OnPopupMenu, OnMenuCommand and
        ''' OnPostUISizeboxEdit must keep this order and these signatures. pvbOverride is ByRef so
        ''' the value the implementer sets goes back to the host. lHWND is declared Long, a 64-bit
        ''' value in VB.
        ''' </summary>
        Sub OnPostUISizeboxEdit(<MarshalAs(UnmanagedType.Interface)> ByVal piElement As IZElement, ByRef pvbOverride As Boolean)

    End Interface
End Namespace
