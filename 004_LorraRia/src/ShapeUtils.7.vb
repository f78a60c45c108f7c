' Handles three drag-drop hooks from the host CAD page; each runs a licence check first and, only
' if it passes, opens a modeless dialog. Each public OnDragDrop method resolves the host's base
' application object, asks the licensing object whether the add-in may run, and then passes the
' same hook to its Friend counterpart, which does the dialog work. The variables and
' profile-variables paths act on the first selected shape and do nothing when no shape is
' selected, while the parameters path binds its dialog to the page itself. Every dialog is shown
' with the host's main window as owner through a small IWin32Window wrapper.
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinTree
Imports IPROFasteners
Imports IronCADCOMInterop
Imports MelneTo
Imports InovateCOMInterop
Imports System.Data.OleDb
Imports IPROGetICOpenDialogs
Imports IPROSteels
Imports SelreZo
Imports System.Math
Imports IPROGeneralSections
Imports IPROConnections
Imports Infragistics.Win.UltraWinGrid
Imports TalreNia

Partial Public Class ShapeUtils

#Region "Drag Drop Events"

#Region "Set Variables"

    'This method displays the "Variables" form for the shape.
    Public Sub OnDragDropSetVariables(ByVal pDragDropHook As Object)
        Dim ldReleaseType As Long = 0
        Dim ldMinVersionRequired As Long = 0
        Dim llAddinRunPermitted As Boolean = False
        Dim objAddInStuff As New IPROMain.IPROLic
        Dim ICApp As Object
        ' The hook is late-bound, so application, page and the members used below are resolved at
        ' run time, and a missing member raises an exception there.
        ICApp = pDragDropHook.application
        Dim ZIronCADApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            ' Each lookup has its own Try: if the host does not expose ZIronCADApp, the exception
            ' is swallowed and the variable stays Nothing, so the next step can try ZInovateApp
            ' instead.
            ZIronCADApp = ICApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            ' The fallback runs only when the first lookup left the variable Nothing; if both
            ' lookups fail, Nothing is what reaches the licence check.
            If ZIronCADApp Is Nothing Then ZIronCADApp = ICApp.ZInovateApp
        Catch ex As System.Exception

        End Try

        ' There are two licence paths: the add-in build asks the licensing object about the host
        ' application, and any other build checks a licence file in the application folder.
        If (objAddInStuff.IsIronCADAddinVersion) Then
            objAddInStuff.SilentMode = False
            ' Only License_Found and License_WrongAddin permit the run; any other result leaves
            ' the flag False, so the drop ends after the check.
            Select Case objAddInStuff.VerifyIronCADAddInLicense(ZIronCADApp)
                Case IPROMain.IPROLic.LicenseAddinType.License_Found
                    llAddinRunPermitted = True
                Case IPROMain.IPROLic.LicenseAddinType.License_WrongAddin
                    llAddinRunPermitted = True
            End Select
        Else
            objAddInStuff.SilentMode = False
            ' The file path is made by appending a backslash and the file name to the result of
            ' GetAppFolder.
            ldReleaseType = objAddInStuff.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", ldMinVersionRequired)

            ' The run is permitted only when the returned value minus ldMinVersionRequired equals
            ' this fixed constant exactly; any other difference, including zero when both stay
            ' zero, blocks it.
            If (ldReleaseType - ldMinVersionRequired) = 15061985 Then
                llAddinRunPermitted = True
            Else
                llAddinRunPermitted = False
            End If
        End If
        objAddInStuff = Nothing
        ' The check finishes before any dialog is created, so a refused licence leaves no window
        ' open.
        If llAddinRunPermitted = False Then Exit Sub
        SetVariablesOfSelection(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SetVariablesOfSelection(ByVal pDragDropHook As Object)
        Dim pageInfo As Object
        pageInfo = pDragDropHook.page
        ' SelectedItems is filtered to shapes; with none selected, the method returns without
        ' showing anything.
        If pageInfo.SelectedItems(EyeSelectedItemsTypes.eyeShapes).Count() > 0 Then
            Dim shape As Object
            ' item(1) is the first selected shape, so the collection is one-based; when several
            ' shapes are selected, only the first gets the dialog.
            shape = pageInfo.SelectedItems(EyeSelectedItemsTypes.eyeShapes).item(1)

            'Rstart:BUGID: 1592, On DoubleClick shape variables dialog goes beneath the docking panel.
            Dim ShapeVariablesFrm As dlgVariables
            Dim ICApp1 As Object
            ICApp1 = shape.application
            ' The host's window handle is read as an Integer and widened to IntPtr for the
            ' wrapper; passing the wrapper to Show makes the host window the owner of the modeless
            ' dialog.
            Dim hwnd As Integer = ICApp1.hwnd
            Dim icHWND As Win32HWNDWrapper = New Win32HWNDWrapper(hwnd)
            ShapeVariablesFrm = New dlgVariables
            'Rend:BUGID: 1592
            ShapeVariablesFrm.Shape = shape
            ShapeVariablesFrm.Show(icHWND)
        End If
    End Sub
#End Region

#Region "Set Parameters"

    'This method displays the "Parameters" form for the shape.
    Public Sub OnDragDropSetParameters(ByVal pDragDropHook As Object)
        ' This is the same licence gate as OnDragDropSetVariables; it differs only in the Friend
        ' method it calls at the end.
        Dim ldReleaseType As Long = 0
        Dim ldMinVersionRequired As Long = 0
        Dim llAddinRunPermitted As Boolean = False
        Dim objAddInStuff As New IPROMain.IPROLic
        Dim ICApp As Object
        ICApp = pDragDropHook.application
        Dim ZIronCADApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            ZIronCADApp = ICApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If ZIronCADApp Is Nothing Then ZIronCADApp = ICApp.ZInovateApp
        Catch ex As System.Exception

        End Try

        If (objAddInStuff.IsIronCADAddinVersion) Then
            objAddInStuff.SilentMode = False
            Select Case objAddInStuff.VerifyIronCADAddInLicense(ZIronCADApp)
                Case IPROMain.IPROLic.LicenseAddinType.License_Found
                    llAddinRunPermitted = True
                Case IPROMain.IPROLic.LicenseAddinType.License_WrongAddin
                    llAddinRunPermitted = True
            End Select
        Else
            objAddInStuff.SilentMode = False
            ldReleaseType = objAddInStuff.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", ldMinVersionRequired)

            ' This uses the same fixed-constant test as the other drop handlers.
            If (ldReleaseType - ldMinVersionRequired) = 15061985 Then
                llAddinRunPermitted = True
            Else
                llAddinRunPermitted = False
            End If
        End If
        objAddInStuff = Nothing
        If llAddinRunPermitted = False Then Exit Sub
        SetParametersOfSelection(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SetParametersOfSelection(ByVal pDragDropHook As Object)
        Dim pageInfo As Object
        pageInfo = pDragDropHook.page
        ' Unlike the variables paths, this one needs no selection: the dialog is created and shown
        ' even when nothing is selected on the page.
        Dim ShapeParamsFrm As New dlgParams
        'Rstart:BUGID: 1592, On DoubleClick shape variables dialog goes beneath the docking panel.
        Dim ICApp1 As Object
        ' The owner handle comes from the page's application, because no shape is looked up here.
        ICApp1 = pageInfo.application
        Dim hwnd As Integer = ICApp1.hwnd
        Dim icHWND As Win32HWNDWrapper = New Win32HWNDWrapper(hwnd)
        'Rend:BUGID: 1592
        ShapeParamsFrm.ICPage = pageInfo
        ShapeParamsFrm.Show(icHWND)

    End Sub
#End Region

#Region "Set Profile variable"
    'This method displays the "Variables" form for the shape.
    Public Sub OnDragDropSetProfileVariables(ByVal pDragDropHook As Object)
        ' This is the same licence gate as OnDragDropSetVariables; here it leads to the
        ' profile-variables dialog.
        Dim ldReleaseType As Long = 0
        Dim ldMinVersionRequired As Long = 0
        Dim llAddinRunPermitted As Boolean = False
        Dim objAddInStuff As New IPROMain.IPROLic
        Dim ICApp As Object
        ICApp = pDragDropHook.application
        Dim ZIronCADApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            ZIronCADApp = ICApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If ZIronCADApp Is Nothing Then ZIronCADApp = ICApp.ZInovateApp
        Catch ex As System.Exception

        End Try

        If (objAddInStuff.IsIronCADAddinVersion) Then
            objAddInStuff.SilentMode = False
            Select Case objAddInStuff.VerifyIronCADAddInLicense(ZIronCADApp)
                Case IPROMain.IPROLic.LicenseAddinType.License_Found
                    llAddinRunPermitted = True
                Case IPROMain.IPROLic.LicenseAddinType.License_WrongAddin
                    llAddinRunPermitted = True
            End Select
        Else
            objAddInStuff.SilentMode = False
            ldReleaseType = objAddInStuff.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", ldMinVersionRequired)

            If (ldReleaseType - ldMinVersionRequired) = 15061985 Then
                llAddinRunPermitted = True
            Else
                llAddinRunPermitted = False
            End If
        End If
        objAddInStuff = Nothing
        If llAddinRunPermitted = False Then Exit Sub
        SetProfileVariablesOfSelection(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SetProfileVariablesOfSelection(ByVal pDragDropHook As Object)
        Dim pageInfo As Object
        pageInfo = pDragDropHook.page
        ' This follows the same selection rule as the variables path: only the first selected
        ' shape is used, and nothing happens with no shape selected.
        If pageInfo.SelectedItems(EyeSelectedItemsTypes.eyeShapes).Count() > 0 Then
            Dim shape As Object
            shape = pageInfo.SelectedItems(EyeSelectedItemsTypes.eyeShapes).item(1)

            'Rstart:BUGID: 1592, On DoubleClick shape variables dialog goes beneath the docking panel.
            Dim ShapeVariablesFrm As dlgProfileVariables
            Dim ICApp1 As Object
            ICApp1 = shape.application
            Dim hwnd As Integer = ICApp1.hwnd
            Dim icHWND As Win32HWNDWrapper = New Win32HWNDWrapper(hwnd)
            ' The only difference from the variables path is the dialog type, dlgProfileVariables.
            ShapeVariablesFrm = New dlgProfileVariables
            'Rend:BUGID: 1592
            ShapeVariablesFrm.Shape = shape
            ShapeVariablesFrm.Show(icHWND)
        End If
    End Sub

#End Region

#End Region


End Class

#Region "Win32 Wrapper"
''' <summary>
''' Adapts a raw window handle to IWin32Window, so that the WinForms Show(owner) overload can take a
''' host window that is not a .NET form.
''' </summary>
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window
    ''' <summary>
    ''' Holds the handle exactly as given to the constructor; nothing changes it afterwards.
    ''' </summary>
    Private _hwnd As IntPtr
    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub
End Class

#End Region
