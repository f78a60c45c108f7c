' Exposes a COM-creatable entry object that a host CAD application calls to open export dialogs.
' Both public entry points store the host application object in a shared field. They then check a
' license, either through the add-in check or through a license file in the app folder, and return
' silently if the check fails. StartExportManager opens the explorer dialog owned by the host's
' main window, or in selection mode when no host is passed. The drag-drop entry uses the hook's
' tree selection or hit shape to decide whether to open the 3D export dialog.
Option Strict Off
Option Explicit On

Imports IPROMain
Imports interop.ICApiIronCAD

''' <summary>
''' Wraps a raw window handle so a WinForms dialog can use a native host window as its modal owner.
''' </summary>
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window
    Dim _hwnd As System.IntPtr
    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
    Public Sub New(ByVal Handle As System.IntPtr)
        Me._hwnd = Handle
    End Sub
End Class

''' <summary>
''' The fixed GUID and ProgId give COM clients a stable identity for creating this class by name.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("55CF03D6-DB8C-47fb-ABB1-043A3A29B06A")> _
<Global.System.Runtime.InteropServices.ClassInterface(Global.System.Runtime.InteropServices.ClassInterfaceType.None)> _
<Global.System.Runtime.InteropServices.ProgId("IPROExport.IPROExport")> _
Public Class IPROExport
#Region "Members"

    ''' <summary>
    ''' Host application object set by either entry point and handed to the dialogs. It stays
    ''' Nothing until an entry point has run.
    ''' </summary>
    Dim m_cIZBaseApp As IZBaseApp

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Properties - Public"

    Public ReadOnly Property ZICApplication() As IZBaseApp
        Get
            Return m_cIZBaseApp
        End Get
    End Property

#End Region

    Public Sub StartExportManager(ByVal objIZApp As Object)

        Dim License As New IPROMain.IPROLic

        Dim licResult As Long = 0
        Dim numUsers As Long = 0
        Dim valid As Boolean

        ' With a host object, the license is checked and the explorer opens against the host. With
        ' none, no license check is made and the explorer opens for selection only.
        If objIZApp Is Nothing = False Then
            m_cIZBaseApp = objIZApp

            If (License.IsIronCADAddinVersion() = True) Then

                License.SilentMode = False
                ' Only trial and premium results set valid. Any other result leaves it at its
                ' default False, so the method returns further down.
                Select Case License.VerifyIronCADAddInLicense(m_cIZBaseApp)
                    Case IPROMain.IPROLic.LicenseAddinType.IPRO_TRIAL
                        valid = True
                    Case IPROMain.IPROLic.LicenseAddinType.IPRO_PREMIUM
                        valid = True
                End Select
            Else
                License.SilentMode = False
                licResult = License.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", numUsers)
                ' The file check passes only when the returned value minus the user count equals
                ' this fixed constant; for example, a numUsers of 5 needs a result of 15061990.
                If (licResult - numUsers) <> 15061985 Then

                    valid = False
                Else

                    valid = True
                End If
            End If
            License = Nothing

            If valid = False Then
                Exit Sub
            End If
            Dim oFormWrapper As Win32HWNDWrapper
            ' The host frame handle is converted to Integer before becoming an IntPtr, so the
            ' explorer is modal over the host window.
            oFormWrapper = New Win32HWNDWrapper(CType(CInt(m_cIZBaseApp.Frame.HWND), System.IntPtr))
            Dim dlgExplorer As New dlgExplorer
            dlgExplorer.IronCADApp = m_cIZBaseApp
            dlgExplorer.ShowDialog(oFormWrapper)
            dlgExplorer.Dispose()
        Else
            Dim dlgExplorer As New dlgExplorer
            dlgExplorer.OpenForSelection = True
            dlgExplorer.ShowDialog()
            dlgExplorer.Dispose()
        End If

    End Sub

    Public Sub OnDragDrop_ExportSelectedElements(ByVal pDragDropHook As Object)

        Dim License As New IPROMain.IPROLic

        Dim licResult As Long = 0
        Dim numUsers As Long = 0
        Dim valid As Boolean = False

        Dim oApp As Object

        ' Option Strict Off lets these hook members resolve by late binding at run time.
        oApp = pDragDropHook.Application

        ' Tries ZIronCADApp first and falls back to ZInovateApp. If both throw, the field keeps
        ' its previous value, and the method returns when that value is Nothing.
        Try
            m_cIZBaseApp = oApp.ZIronCADApp
        Catch ex As System.Exception
            Try
                m_cIZBaseApp = oApp.ZInovateApp
            Catch oEx As System.Exception
            End Try
        End Try

        If m_cIZBaseApp Is Nothing = True Then
            Exit Sub
        End If

        If (License.IsIronCADAddinVersion() = True) Then
            License.SilentMode = False
            Select Case License.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.IPRO_TRIAL
                    valid = True
                Case IPROMain.IPROLic.LicenseAddinType.IPRO_PREMIUM
                    valid = True
            End Select
        Else
            License.SilentMode = False
            licResult = License.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", numUsers)
            If (licResult - numUsers) <> 15061985 Then

                valid = False
            Else

                valid = True
            End If
        End If

        License = Nothing

        If valid = False Then
            Exit Sub
        End If

        Dim doc As IZSceneDoc
        doc = m_cIZBaseApp.ActiveDoc

        ' A tree selection takes priority. The export dialog opens only when the first selected
        ' element is an assembly, part or sheet-metal part, and the other selected elements are
        ' not inspected.
        If pDragDropHook.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
            Dim oSelMgr As IZSelectionMgr
            oSelMgr = doc.SelectionMgr()
            If oSelMgr Is Nothing = False Then
                Dim countSize As Long = 0
                Dim oShape As IZElement = Nothing
                Dim selectedElements As IZArray = oSelMgr.GetSelectedElementsZArray()
                selectedElements.Count(countSize)
                If (countSize > 0) Then
                    selectedElements.Get(0, oShape)
                    If oShape.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or oShape.Type = eZElementType.Z_ELEMENT_PART Or oShape.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        Dim dlg As New dlgExport3D
                        dlg.ICBaseApp = m_cIZBaseApp
                        dlg.ShowDialog()
                        dlg.Dispose()
                    End If
                End If
            End If
        ElseIf (pDragDropHook.ShapePath.Count > 0) Then
            ' With no tree selection but a non-empty shape path, the hit part's TSID is used to
            ' find its element in the active document.
            Dim utility As IZSceneDocUtility
            utility = m_cIZBaseApp.ActiveDoc

            Dim id As Long = 0
            Dim hitObj As Object = pDragDropHook.HitElement.Part(True)
            id = hitObj.TSID
            Dim oActiveShape As IZElement = utility.GetElementById(id)

            If oActiveShape.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or oActiveShape.Type = eZElementType.Z_ELEMENT_PART Or oActiveShape.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                ' Replaces the whole selection with just the hit element and redraws, so it shows
                ' as selected before the modal dialog opens.
                doc.SelectionMgr.RemoveAllFromSelection()
                doc.SelectionMgr.AddElementToSelection(oActiveShape, True)
                Dim selectedElements As IZArray = doc.SelectionMgr.GetSelectedElementsZArray()
                doc.Redraw()
                Dim dlg As New dlgExport3D
                dlg.ICBaseApp = m_cIZBaseApp
                dlg.ShowDialog()
                dlg.Dispose()

            End If

        Else

            ' With neither a tree selection nor a shape path, the export dialog opens without any
            ' element type check.
            Dim dlg As New dlgExport3D
            dlg.ICBaseApp = m_cIZBaseApp
            dlg.ShowDialog()
            dlg.Dispose()


        End If

    End Sub


End Class
