' Acts as the COM add-in server that the host CAD application loads: it holds command-handler
' objects whose OnClick events launch separate tool components and whose OnUpdate events enable or
' disable their buttons from the active document and selection. Most handlers work through the
' shared host reference m_cICapp, which must be set before any command or document event fires. A
' document-opened event fills title-block fields in drawings when a per-user flag allows it, and
' DeInitSelf releases handlers and may start a live-update component. The remaining helpers read
' and write the add-in's registry keys under HKCU and HKLM: feature flags, UI language,
' cosmetic-thread entries, copying the machine-wide settings tree into the user's hive, and
' copying bundled data files into the folders those settings name. Option Strict Off is what
' permits the implicit Object-to-Boolean and Object-to-String conversions and late-bound calls
' used throughout.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Globalization
Imports System.Threading.Thread
Imports System.IO
Imports interop

<System.Runtime.InteropServices.Guid("407D716D-C16F-4FA7-8C5B-3AA8F26D9397"), _
 System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), _
 System.Runtime.InteropServices.ProgId("IPROInit.IPROStartup")> _
Partial Public Class IPROStartup
    Implements ICApiIronCAD.IZAddinServer

#Region "Variable..."

    ''' <summary>
    ''' Raised by the host for application-level events; DocumentOpened is bound to its
    ''' DocumentWithFrameOpened event, and setting this field to Nothing in DeInitSelf detaches that
    ''' handler.
    ''' </summary>
    Public WithEvents m_cAppEvents As ICApiIronCAD.ZAppEventsObj

#End Region

#Region "...Variable"

#Region "The Class Objects for The New Commands..."

    ''' <summary>
    ''' Each WithEvents command handler below pairs an OnClick that launches a tool with an OnUpdate
    ''' that the host calls to refresh the button's enabled state; the handlers stay connected only
    ''' while the field holds an object.
    ''' </summary>
    Private WithEvents cButtonCtlogSet As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonSetMaterial As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonExpPrint As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonExplorer As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonImport As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonInsert As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonSave As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonSaveAs As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonExport As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonTitleBlock As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonTitleBlockField As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButton2D_TMC As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonPROActiveMgr As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROCodeGen As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROExternLinkMgr As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROKernelMgr As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROEditSMTable As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROExportImg As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROAddAttachment As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROOpenAttachment As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROSaveExtLinks As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonIPROReplaceElms As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonTalreNia As ICApiIronCAD.ZCommandHandler
    Private WithEvents cButtonPurge2DStyles As ICApiIronCAD.ZCommandHandler

#End Region

#Region "Other variable..."

    ''' <summary>
    ''' Host application reference shared by most handlers; they read ActiveDoc from it or pass it
    ''' to the tool components, so it must be assigned before any command or document event arrives.
    ''' </summary>
    Dim m_cICapp As ICApiIronCAD.IZBaseApp

#End Region

#End Region

#Region "Win32API..."

    ''' <summary>
    ''' Standard Windows message codes for a key press and a key release, kept next to the user32
    ''' declarations below.
    ''' </summary>
    Const WM_KEYDOWN As Integer = &H100
    Const WM_KEYUP As Integer = &H101
    ''' <summary>
    ''' user32 entry points declared with 32-bit Integer handles; the PostMessage alias is the ANSI
    ''' variant and marshals lParam as a string.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

#End Region

#Region "Events management..."

    ''' <summary>
    ''' Title-block filling runs only for drawing documents and only when the AutoUpdateTitleBlock
    ''' flag is set; any exception from the editor is swallowed so that opening the document is
    ''' never interrupted.
    ''' </summary>
    Public Sub DocumentOpened(ByVal piNewDoc As ICApiIronCAD.IZDoc) Handles m_cAppEvents.DocumentWithFrameOpened
        'Per prima cosa se la doc che viene apperta è di tipo drawing gestione title block

        If piNewDoc.Type = ICApiIronCAD.eZDocType.Z_DRAWING Then
            ' The editor is created for every drawing, even when the registry flag then turns out
            ' to be off.
            Dim cTBEdit As New IPROTitleBlock.TitleBlockEditor


            Try
                'Aggionge i valori delle proprietà a una nuova doc 
                If IsAutoUpdateTitleBlockEnabled() = True Then
                    cTBEdit.FillPropertyFields(m_cICapp, piNewDoc)
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub

#End Region

#Region "De-initialization..."

    ''' <summary>
    ''' Setting a WithEvents field to Nothing unhooks its OnClick and OnUpdate handlers before the
    ''' host unloads the add-in; live update is launched only after that, and only when the TMC flag
    ''' is off and EnableLiveUpdate is on.
    ''' </summary>
    Public Sub DeInitSelf() Implements ICApiIronCAD.IZAddinServer.DeInitSelf

        cButtonCtlogSet = Nothing
        cButtonSetMaterial = Nothing
        cButtonExpPrint = Nothing
        cButtonExplorer = Nothing
        cButtonImport = Nothing
        cButtonInsert = Nothing
        cButtonSave = Nothing
        cButtonExport = Nothing
        cButtonTitleBlock = Nothing
        cButtonTitleBlockField = Nothing
        cButton2D_TMC = Nothing
        cButtonPROActiveMgr = Nothing
        cButtonIPROCodeGen = Nothing
        cButtonIPROExternLinkMgr = Nothing
        cButtonIPROKernelMgr = Nothing
        cButtonIPROEditSMTable = Nothing
        cButtonIPROExportImg = Nothing
        cButtonIPROAddAttachment = Nothing
        cButtonIPROOpenAttachment = Nothing
        cButtonIPROReplaceElms = Nothing
        cButtonTalreNia = Nothing
        cButtonPurge2DStyles = Nothing
        m_cAppEvents = Nothing

        ' Live update is skipped entirely when TMC_IsOnTMCInstalled reads True; the empty Else
        ' leaves that case with no action.
        If ISRunningOnTMC() = False Then
            If IsLiveUpdateEnabled() = True Then
                Dim LuObj As New IPROLiveUpdate.IPROLUpd
                ' StartLiveUpdate runs during de-initialisation, after the command handlers have
                ' already been released.
                LuObj.StartLiveUpdate()
            End If
        Else

        End If


    End Sub

    ''' <summary>
    ''' Reads EnableLiveUpdate from the user's LiveUpdate subkey; a missing key or value gives False
    ''' because CBool of Nothing is False, a stored "1" or DWORD 1 gives True, and any conversion
    ''' error is caught and reported as False.
    ''' </summary>
    Private Function IsLiveUpdateEnabled() As Boolean
        IsLiveUpdateEnabled = False
        Try
            Dim regKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\LiveUpdate", False)
            If regKey IsNot Nothing Then
                IsLiveUpdateEnabled = CBool(regKey.GetValue("EnableLiveUpdate"))
            Else
            End If
        Catch ex As Exception
            IsLiveUpdateEnabled = False
        End Try
    End Function

    ''' <summary>
    ''' Same pattern for AutoUpdateTitleBlock in the add-in's main user key, which DocumentOpened
    ''' checks each time a drawing opens.
    ''' </summary>
    Private Function IsAutoUpdateTitleBlockEnabled() As Boolean
        IsAutoUpdateTitleBlockEnabled = False
        Try
            Dim regKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regKey IsNot Nothing Then
                IsAutoUpdateTitleBlockEnabled = CBool(regKey.GetValue("AutoUpdateTitleBlock"))
            Else
            End If
        Catch ex As Exception
            IsAutoUpdateTitleBlockEnabled = False
        End Try
    End Function


    ''' <summary>
    ''' Returns False only when DontStartUpAddIn converts to True, for example "1"; "0", a missing
    ''' value or a missing key all give True. When the key is absent it is created with
    ''' DontStartUpAddIn = "0", and the current call still returns True from the initial 0.
    ''' </summary>
    Public Function ISOkToStartIPROAddin() As Boolean
        Dim bRetVal As Boolean = True

        'Start Up AddIn is avoided 
        'leave 0 if you want the start up of the IPROAddIn
        Dim objStartUP As Object
        Dim regKey As RegistryKey
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        ' Starting at 0 means a missing key is treated as permission to start.
        objStartUP = 0
        If regKey IsNot Nothing Then
            objStartUP = regKey.GetValue("DontStartUpAddIn")
        Else
            ' Opens HKCU\Software writable so the whole product subkey path can be created in one
            ' CreateSubKey call.
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            regKey = regKey.CreateSubKey("Prirevo\IronPROXT")
            regKey.SetValue("DontStartUpAddIn", "0")
        End If
        ' With Option Strict Off the Object value is converted to Boolean here, so the string "0"
        ' means start and "1" or any non-zero number means do not start.
        If objStartUP Then
            bRetVal = False
        Else

        End If

        ISOkToStartIPROAddin = bRetVal
    End Function

    ''' <summary>
    ''' Reads TMC_IsOnTMCInstalled and converts it to Boolean; a missing key or value yields False,
    ''' and a conversion failure is caught, which also leaves False.
    ''' </summary>
    Private Function ISRunningOnTMC() As Boolean
        Dim bRetValue As Boolean = False

        Try

            Dim regKey As RegistryKey
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If regKey IsNot Nothing Then
                ' Implicit Object-to-Boolean conversion: a stored "True", "1" or non-zero DWORD
                ' gives True, while Nothing gives False.
                bRetValue = regKey.GetValue("TMC_IsOnTMCInstalled")
            Else
            End If

        Catch ex As Exception

        End Try

        Return bRetValue

    End Function

    ''' <summary>
    ''' True only when the machine-wide NameVersion ends with "ICM", compared case-sensitively; a
    ''' missing value makes EndsWith throw on Nothing, which the catch turns into False.
    ''' </summary>
    Private Function IsICMechanical() As Boolean
        Dim bRetVal As Boolean = False

        Try
            Dim regKey As RegistryKey
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If regKey IsNot Nothing Then
                Dim sStringVersion As String
                sStringVersion = regKey.GetValue("NameVersion")
                If sStringVersion.EndsWith("ICM") Then
                    bRetVal = True
                    Exit Try
                End If
            End If


        Catch ex As Exception

        End Try
        IsICMechanical = bRetVal
    End Function

    ''' <summary>
    ''' Same check as IsICMechanical, but for a NameVersion ending with "PL"; a missing key or value
    ''' again ends as False.
    ''' </summary>
    Private Function IsICVellavik() As Boolean
        Dim bRetVal As Boolean = False

        Try
            Dim regKey As RegistryKey
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If regKey IsNot Nothing Then
                Dim sStringVersion As String
                sStringVersion = regKey.GetValue("NameVersion")
                If sStringVersion.EndsWith("PL") Then
                    bRetVal = True
                    Exit Try
                End If
            End If


        Catch ex As Exception

        End Try
        IsICVellavik = bRetVal
    End Function

    ''' <summary>
    ''' Registers the add-in's cosmetic-thread entries twice, once under HKLM "New User Settings"
    ''' and once under the current user's version-specific settings, each as a fixed GUID subkey
    ''' holding a Description and an integer Type. Host types other than Z_IRONCAD return at once.
    ''' </summary>
    Private Sub setThreadCosmeticToIronCADRegistry()
        If Not m_cICapp.Type = ICApiIronCAD.eZAppType.Z_IRONCAD Then Return

        Dim strVersion As String = ""
        Try
            ' The version segment is the API version rounded to a whole number plus ".0": "21" or
            ' "21.3" give "21.0", while CInt rounds "21.7" up to "22.0".
            strVersion = CInt(Val(m_cICapp.ApiVersion)) & ".0"
            If strVersion = "" Then Exit Sub


            'FOR ITS thread 

            Dim strPath As String = "Software\\IronCAD\\New User Settings\\IronCAD " & strVersion & "\\Tool Settings\\Cosmetic Threads\\"

            Dim strThreadSubKey As String
            'Metric ISO
            strThreadSubKey = strPath & "{32DEF6D4-00BA-11D5-85CD-00E08110F9CF}"
            ' CreateSubKey opens the key when it already exists and creates it otherwise, so
            ' rerunning this only rewrites the same Description and Type values; if a machine-hive
            ' write throws, the catch abandons the rest of this block only.
            Dim regThreadKey As RegistryKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_Bolt")
            regThreadKey.SetValue("Type", 1)
            'Metric DIN
            strThreadSubKey = strPath & "{32DEF6DE-00BA-11D5-85CD-00E08110F9CF}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_Screw")
            regThreadKey.SetValue("Type", 2)
            'Metric DIN
            strThreadSubKey = strPath & "{32DEF6E0-00BA-11D5-85CD-00E08110F9CF}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_ScrewNoHead")
            regThreadKey.SetValue("Type", 2)
            'Metric Nut
            strThreadSubKey = strPath & "{32DEF6E4-00BA-11D5-85CD-00E08110F9CF}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_Nut")
            regThreadKey.SetValue("Type", 3)

            'Groove
            strThreadSubKey = strPath & "{354AE0B5-5BEE-48AE-BB31-B7F65A441A34}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_Grooves")
            regThreadKey.SetValue("Type", 4)


            'Holes
            strThreadSubKey = strPath & "{88D03352-D7EE-11D4-85A2-00E08110F9CF}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_HoleSimple")
            regThreadKey.SetValue("Type", 4)
            'Holes
            strThreadSubKey = strPath & "{88D03356-D7EE-11D4-85A2-00E08110F9CF}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_HoleCBore")
            regThreadKey.SetValue("Type", 4)
            'Holes
            strThreadSubKey = strPath & "{88D03358-D7EE-11D4-85A2-00E08110F9CF}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_HoleCSink")
            regThreadKey.SetValue("Type", 4)
            'Holes
            strThreadSubKey = strPath & "{88D0335A-D7EE-11D4-85A2-00E08110F9CF}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_HoleCDrill")
            regThreadKey.SetValue("Type", 4)

            'Holes
            strThreadSubKey = strPath & "{DE33A837-FD95-11D4-85CB-00E08110F9CF}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_BossThread")
            regThreadKey.SetValue("Type", 1)

            'Metric NPT
            strThreadSubKey = strPath & "{A29D69B1-77A0-4aa8-A174-03450CDF6BD2}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_HoleNPT")
            regThreadKey.SetValue("Type", 4)

            'NEW GROOVE
            strThreadSubKey = strPath & "{3AB9A016-0B16-43c2-863C-B45E756743D7}"
            regThreadKey = My.Computer.Registry.LocalMachine.CreateSubKey(strThreadSubKey)
            regThreadKey.SetValue("Description", "IronPRO_Grooves")
            regThreadKey.SetValue("Type", 4)

        Catch ex As Exception

        End Try

        ' A separate Try, so the per-user entries are still written when the HKLM block fails; it
        ' reuses strVersion, which was computed before any machine-hive write.
        Try
            If Not strVersion = "" Then
                'FOR ITS thread 
                Dim strPath As String = "Software\\IronCAD\\IronCAD " & strVersion & "\\Tool Settings\\Cosmetic Threads\\"

                Dim strThreadSubKey As String
                'Metric ISO
                strThreadSubKey = strPath & "{32DEF6D4-00BA-11D5-85CD-00E08110F9CF}"
                ' Same GUID subkeys, descriptions and types as the machine block, now under the
                ' current user's version-specific settings path.
                Dim regThreadKey As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_Bolt")
                regThreadKey.SetValue("Type", 1)
                'Metric DIN
                strThreadSubKey = strPath & "{32DEF6DE-00BA-11D5-85CD-00E08110F9CF}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_Screw")
                regThreadKey.SetValue("Type", 2)
                'Metric DIN
                strThreadSubKey = strPath & "{32DEF6E0-00BA-11D5-85CD-00E08110F9CF}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_ScrewNoHead")
                regThreadKey.SetValue("Type", 2)
                'Metric Nut
                strThreadSubKey = strPath & "{32DEF6E4-00BA-11D5-85CD-00E08110F9CF}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_Nut")
                regThreadKey.SetValue("Type", 3)

                'Groove
                strThreadSubKey = strPath & "{354AE0B5-5BEE-48AE-BB31-B7F65A441A34}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_Grooves")
                regThreadKey.SetValue("Type", 4)

                'Holes
                strThreadSubKey = strPath & "{88D03352-D7EE-11D4-85A2-00E08110F9CF}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_HoleSimple")
                regThreadKey.SetValue("Type", 4)
                'Holes
                strThreadSubKey = strPath & "{88D03356-D7EE-11D4-85A2-00E08110F9CF}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_HoleCBore")
                regThreadKey.SetValue("Type", 4)
                'Holes
                strThreadSubKey = strPath & "{88D03358-D7EE-11D4-85A2-00E08110F9CF}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_HoleCSink")
                regThreadKey.SetValue("Type", 4)
                'Holes
                strThreadSubKey = strPath & "{88D0335A-D7EE-11D4-85A2-00E08110F9CF}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_HoleCDrill")
                regThreadKey.SetValue("Type", 4)

                'Holes
                strThreadSubKey = strPath & "{DE33A837-FD95-11D4-85CB-00E08110F9CF}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_BossThread")
                regThreadKey.SetValue("Type", 1)

                'Metric NPT
                strThreadSubKey = strPath & "{A29D69B1-77A0-4aa8-A174-03450CDF6BD2}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_HoleNPT")
                regThreadKey.SetValue("Type", 4)

                'NEW GROOVE
                strThreadSubKey = strPath & "{3AB9A016-0B16-43c2-863C-B45E756743D7}"
                regThreadKey = My.Computer.Registry.CurrentUser.CreateSubKey(strThreadSubKey)
                regThreadKey.SetValue("Description", "IronPRO_Grooves")
                regThreadKey.SetValue("Type", 4)

            End If
        Catch ex As Exception
        End Try


    End Sub

#End Region

#Region "Button management..."

    ''' <summary>
    ''' Passes the whole selection to the material tool once at least one element is selected;
    ''' unlike OnUpdate it does not recheck element types here.
    ''' </summary>
    Private Sub cButtonSetMaterial_OnClick() Handles cButtonSetMaterial.OnClick

        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            ' Implicit interface conversion under Option Strict Off; the selection manager is
            ' reachable only through the scene-document interface.
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then
            Dim zSelElements As ICApiIronCAD.IZArray
            zSelElements = zSelMgr.GetSelectedElementsZArray
            ' Count fills its ByRef argument with the number of selected elements instead of
            ' returning it.
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                Dim Obj As New IPROSetMaterial.SetMaterial
                Obj.ApplyMaterialToSelection(zSelElements)
                Obj = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Disables the button first, then re-enables it only when the first selected element is an
    ''' assembly, part or sheet-metal part; a part followed by a face enables it, because only index
    ''' 0 is inspected.
    ''' </summary>
    Private Sub cButtonSetMaterial_OnUpdate() Handles cButtonSetMaterial.OnUpdate
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        ' On Error Resume Next keeps COM failures, such as an active document that is not a scene
        ' document, from being raised to the host during its frequent UI refreshes.
        On Error Resume Next
        Me.cButtonSetMaterial.Enabled = False
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then

            Dim zSelElements As ICApiIronCAD.IZArray
            zSelElements = zSelMgr.GetSelectedElementsZArray
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                ' Only index 0 is fetched; the type test below decides the enabled state from that
                ' single element.
                zSelElements.Get(0, zSelectedElement)
                If zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                    zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                    zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Me.cButtonSetMaterial.Enabled = True
                End If
            End If
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Launches the catalog-set tool with the host reference; its OnUpdate always enables the
    ''' button.
    ''' </summary>
    Private Sub cButtonCtlogSet_OnClick() Handles cButtonCtlogSet.OnClick
        Dim objManageIPROCatalogSet As IPROCatalogSet.PROCatalogSet
        objManageIPROCatalogSet = New IPROCatalogSet.PROCatalogSet

        'Start IPROCatalogSet option generated by Button1 on Form1
        objManageIPROCatalogSet.StartIPROCatalogSet(m_cICapp)

        'Clean up memory space for IPROButton
        objManageIPROCatalogSet = Nothing
    End Sub

    Private Sub cButtonCtlogSet_OnUpdate() Handles cButtonCtlogSet.OnUpdate
        Me.cButtonCtlogSet.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the explorer tool in its open mode; StartIPROExplorerToInsert and
    ''' StartIPROExplorerToSave are the other modes, used by the Insert, Save and Save As buttons.
    ''' </summary>
    Private Sub cButtonExplorer_OnClick() Handles cButtonExplorer.OnClick
        Dim objManageIPROExplorer As IPROExplorer.IPROExplorer
        objManageIPROExplorer = New IPROExplorer.IPROExplorer
        'Start Mechanical Part ToolBar option generated by Mechanical Minipart Button
        objManageIPROExplorer.StartIPROExplorerToOpen(m_cICapp)
    End Sub

    Private Sub cButtonExplorer_OnUpdate() Handles cButtonExplorer.OnUpdate
        cButtonExplorer.Enabled = True
    End Sub

    ''' <summary>
    ''' Starts the export manager with the host reference; the button is always enabled.
    ''' </summary>
    Private Sub cButtonExport_OnClick() Handles cButtonExport.OnClick
        Dim objManageIPROExport As IPROExport.IPROExport
        objManageIPROExport = New IPROExport.IPROExport
        'start Export window
        objManageIPROExport.StartExportManager(m_cICapp)
    End Sub

    Private Sub cButtonExport_OnUpdate() Handles cButtonExport.OnUpdate
        cButtonExport.Enabled = True
    End Sub

    ''' <summary>
    ''' Import works the same way as export: one manager started with the host reference and an
    ''' always-enabled button.
    ''' </summary>
    Private Sub cButtonImport_OnClick() Handles cButtonImport.OnClick
        Dim objManageIPROImport As IPROImport.IPROImport
        objManageIPROImport = New IPROImport.IPROImport
        objManageIPROImport.StartImportManager(m_cICapp)
    End Sub

    Private Sub cButtonImport_OnUpdate() Handles cButtonImport.OnUpdate
        cButtonImport.Enabled = True
    End Sub

    Private Sub cButtonInsert_OnClick() Handles cButtonInsert.OnClick
        Dim objManageIPROExplorer As IPROExplorer.IPROExplorer
        objManageIPROExplorer = New IPROExplorer.IPROExplorer
        'Start Mechanical Part ToolBar option generated by Mechanical Minipart Button
        objManageIPROExplorer.StartIPROExplorerToInsert(m_cICapp)
    End Sub

    Private Sub cButtonInsert_OnUpdate() Handles cButtonInsert.OnUpdate
        cButtonInsert.Enabled = True
    End Sub

    ''' <summary>
    ''' The document Name is treated as a full file path: if a file exists there the document is
    ''' saved in place, otherwise, for example when Name is not an existing file path, the
    ''' explorer's save flow opens instead.
    ''' </summary>
    Private Sub cButtonSave_OnClick() Handles cButtonSave.OnClick
        Dim strFileFullName As String

        strFileFullName = Me.m_cICapp.ActiveDoc.Name

        If File.Exists(strFileFullName) = True Then
            Me.m_cICapp.ActiveDoc.Save()
        Else
            Dim objManageIPROExplorer As IPROExplorer.IPROExplorer = New IPROExplorer.IPROExplorer
            'Start Mechanical Part ToolBar option generated by Mechanical Minipart Button
            objManageIPROExplorer.StartIPROExplorerToSave(m_cICapp)
        End If

    End Sub

    Private Sub cButtonSave_OnUpdate() Handles cButtonSave.OnUpdate
        ' Save is available whenever a document is active, saved before or not; OnClick decides
        ' between an in-place save and the explorer.
        cButtonSave.Enabled = Not Me.m_cICapp.ActiveDoc Is Nothing
    End Sub

    ''' <summary>
    ''' Save As always goes through the explorer's save flow, whether or not the file already
    ''' exists.
    ''' </summary>
    Private Sub cButtonSaveAS_OnClick() Handles cButtonSaveAs.OnClick
        Dim objManageIPROExplorer As IPROExplorer.IPROExplorer
        objManageIPROExplorer = New IPROExplorer.IPROExplorer
        'Start Mechanical Part ToolBar option generated by Mechanical Minipart Button
        objManageIPROExplorer.StartIPROExplorerToSave(m_cICapp)
    End Sub

    Private Sub cButtonSaveAs_OnUpdate() Handles cButtonSaveAs.OnUpdate
        cButtonSaveAs.Enabled = True
    End Sub

    'Parameter List Exspeadsheet module Calling...
    Private Sub ccButtonPROActiveMgr_OnClick() Handles cButtonPROActiveMgr.OnClick

        ' The tool object is created outside the Try, so only failures from StartApplication are
        ' swallowed.
        Dim IPROActiveMGR As IPROActiveManager.IPROActiveManager = New IPROActiveManager.IPROActiveManager

        Try
            ' The wait cursor signals that the tool is starting; it is set before StartApplication
            ' so it shows during its startup.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            IPROActiveMGR.StartApplication(m_cICapp)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, this enables the active-manager command, always.
    ''' </summary>
    Private Sub cButtonTolTable_OnUpdate() Handles cButtonPROActiveMgr.OnUpdate
        Me.cButtonPROActiveMgr.Enabled = True
    End Sub

    ''' <summary>
    ''' Any exception from the code generator is swallowed, so a failed start gives no message.
    ''' </summary>
    Private Sub cButtonIPROCodeGen_OnClick() Handles cButtonIPROCodeGen.OnClick

        Dim IPROCodeGenerator As IPROCodeGen.IPROCodeGen = New IPROCodeGen.IPROCodeGen

        Try
            IPROCodeGenerator.StartAddEDOCodeGen(m_cICapp)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same first-element type test as the material button: enabled only for an assembly, part or
    ''' sheet-metal part at selection index 0.
    ''' </summary>
    Private Sub cButtonIPROCodeGen_OnUpdate() Handles cButtonIPROCodeGen.OnUpdate
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        cButtonIPROCodeGen.Enabled = False
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then

            Dim zSelElements As ICApiIronCAD.IZArray
            zSelElements = zSelMgr.GetSelectedElementsZArray
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                zSelElements.Get(0, zSelectedElement)
                If zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                    zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                    zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Me.cButtonIPROCodeGen.Enabled = True
                End If
            End If
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Starts the external-link manager with the host reference; exceptions are swallowed and the
    ''' button is always enabled.
    ''' </summary>
    Private Sub cButtonIPROExternLinkMgr_OnClick() Handles cButtonIPROExternLinkMgr.OnClick
        Dim ExtLink As IPROExtLinkMgr.ExtLinkMgr = New IPROExtLinkMgr.ExtLinkMgr

        Try
            ExtLink.StartExternalLinkMgr(m_cICapp)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub cButtonIPROExternLinkMgr_OnUpdate() Handles cButtonIPROExternLinkMgr.OnUpdate
        cButtonIPROExternLinkMgr.Enabled = True
    End Sub

    ''' <summary>
    ''' Saves the active document's file package through the external-link tool; OnUpdate enables
    ''' this only when direct links exist.
    ''' </summary>
    Private Sub cButtonIPROSaveExtLinks_OnClick() Handles cButtonIPROSaveExtLinks.OnClick
        Dim objExtLink As IPROExtLinkMgr.ExtLinkMgr = New IPROExtLinkMgr.ExtLinkMgr

        Try
            objExtLink.SaveFileToPackage(m_cICapp)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enabled only when the active scene document reports at least one direct link. No active
    ''' document, a document that is not a scene document, or a failing call all end in the catch
    ''' with the button left disabled.
    ''' </summary>
    Private Sub cButtonIPROSaveExtLinks_OnUpdate() Handles cButtonIPROSaveExtLinks.OnUpdate
        cButtonIPROSaveExtLinks.Enabled = False
        Try
            Dim doc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
            Dim SDoc As ICApiIronCAD.IZSceneDoc = CType(doc, ICApiIronCAD.IZSceneDoc)
            Dim aLinks As Object = SDoc.GetDirectLinksInfo
            If aLinks IsNot Nothing Then
                ' length is resolved late-bound on the returned Object, and VB name lookup ignores
                ' case, so it binds to the array's Length.
                If aLinks.length > 0 Then
                    cButtonIPROSaveExtLinks.Enabled = True
                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Starts the kernel manager with the host reference; exceptions are swallowed and the button
    ''' is always enabled.
    ''' </summary>
    Private Sub cButtonIPROKernelMgr_OnClick() Handles cButtonIPROKernelMgr.OnClick
        Dim KrnlmgrObj As IPROKernelMgr.KernelMgr = New IPROKernelMgr.KernelMgr

        Try
            KrnlmgrObj.StartKernelMgr(m_cICapp)

        Catch ex As Exception

        End Try


    End Sub

    Private Sub cButtonIPROKernelMgr_OnUpdate() Handles cButtonIPROKernelMgr.OnUpdate
        cButtonIPROKernelMgr.Enabled = True
    End Sub

    ''' <summary>
    ''' The sheet-metal file table editor is started the same way: host reference in, exceptions
    ''' swallowed, button always enabled.
    ''' </summary>
    Private Sub cButtonIPROEditSMTable_OnClick() Handles cButtonIPROEditSMTable.OnClick
        Dim EditSMFileTable As IPROSMFeatures.SMEditFileTable = New IPROSMFeatures.SMEditFileTable

        Try
            EditSMFileTable.StartEditSMFileTable(m_cICapp)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cButtonIPROEditSMTable_OnUpdate() Handles cButtonIPROEditSMTable.OnUpdate
        cButtonIPROEditSMTable.Enabled = True
    End Sub

    ''' <summary>
    ''' Starts the 2D creation tool without a Try, so an exception here propagates out of the
    ''' handler.
    ''' </summary>
    Private Sub cButton2D_TMC_OnClick() Handles cButton2D_TMC.OnClick
        Dim Create2D As PROActive.TMCCreate2D = New PROActive.TMCCreate2D
        Create2D.StartCreate2D(m_cICapp)
        Create2D = Nothing
    End Sub

    Private Sub cButton2D_TMC_OnUpdate() Handles cButton2D_TMC.OnUpdate
        cButton2D_TMC.Enabled = True
    End Sub

    ''' <summary>
    ''' Edits the fields of the selected title-block text; OnUpdate enables it only when a drawing
    ''' text element is selected.
    ''' </summary>
    Private Sub cButtonTitleBlockField_OnClick() Handles cButtonTitleBlockField.OnClick
        Dim cTBEdit As New IPROTitleBlock.TitleBlockEditor

        Try
            cTBEdit.SetTitleBlockFields(m_cICapp)

        Catch ex As Exception

        End Try

        cTBEdit = Nothing
    End Sub

    ''' <summary>
    ''' Works only on drawing documents: ActiveDoc is converted to the drawing interface and the
    ''' active sheet's own selection manager is read. A non-drawing document, a missing sheet or a
    ''' Nothing selection throws into the catch and leaves the button disabled; otherwise the first
    ''' text element found enables it.
    ''' </summary>
    Private Sub cButtonTitleBlockField_OnUpdate() Handles cButtonTitleBlockField.OnUpdate
        cButtonTitleBlockField.Enabled = False

        Try
            Dim Doc As ICApiIronCAD.IZDrawingDoc = m_cICapp.ActiveDoc
            Dim SheetActive As ICApiIronCAD.IZTDSheet = Doc.ActiveSheet
            Dim SheetSelMgr As ICApiIronCAD.IZSelectionMgr = SheetActive.SelectionMgr
            Dim arrSelected As Object = SheetSelMgr.GetSelectedElements
            ' Late-bound Length on the Object returned by GetSelectedElements; Exit For stops at
            ' the first match, since one text element is enough.
            For Val1 As Integer = 0 To arrSelected.Length - 1
                Dim ele As ICApiIronCAD.IZElement = arrSelected(Val1)
                If ele.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_TECHDWG_TEXT Then
                    cButtonTitleBlockField.Enabled = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Purges 2D styles through the title-block editor using the host reference; errors are
    ''' swallowed and the button is always enabled.
    ''' </summary>
    Private Sub cButtonPurge2DStyles_OnClick() Handles cButtonPurge2DStyles.OnClick

        Dim cTBEdit As New IPROTitleBlock.TitleBlockEditor

        Try
            cTBEdit.PurgeStyles(m_cICapp)

        Catch ex As Exception

        End Try

        cTBEdit = Nothing

    End Sub

    Private Sub cButtonPurge2DStyles_OnUpdate() Handles cButtonPurge2DStyles.OnUpdate
        cButtonPurge2DStyles.Enabled = True
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this gets the running host through GetObject with an empty path
    ''' and the ProgID, and passes that object instead of m_cICapp; if no such instance is
    ''' registered, GetObject raises an error that the catch absorbs.
    ''' </summary>
    Private Sub cButtonTitleBlock_OnClick() Handles cButtonTitleBlock.OnClick

        Dim cTBEdit As IPROTitleBlock.TitleBlockEditor = New IPROTitleBlock.TitleBlockEditor

        Try
            Dim objIC As Object = GetObject(, "IronCAD.Application")
            If Not objIC Is Nothing Then

                cTBEdit.StartTitleBlockEditor(objIC)
            End If

        Catch ex As Exception

        End Try

        cTBEdit = Nothing


    End Sub

    Private Sub cButtonTitleBlock_OnUpdate() Handles cButtonTitleBlock.OnUpdate
        cButtonTitleBlock.Enabled = True
    End Sub


    ''' <summary>
    ''' Starts the scene-capture tool without a Try; the button is always enabled.
    ''' </summary>
    Private Sub cButtonIPROExportImg_OnClick() Handles cButtonIPROExportImg.OnClick
        Dim fImg As SelraTro.IPROCaptureScene = New SelraTro.IPROCaptureScene

        fImg.StartApplication(m_cICapp)
        fImg = Nothing
    End Sub

    Private Sub cButtonIPROExportImg_OnUpdate() Handles cButtonIPROExportImg.OnUpdate
        cButtonIPROExportImg.Enabled = True
    End Sub

    ''' <summary>
    ''' Adds an attachment to the first selected element only, ignoring the rest of the selection;
    ''' OnUpdate limits this to assemblies, parts and sheet-metal parts.
    ''' </summary>
    Private Sub cButtonIPROAddAttachment_OnClick() Handles cButtonIPROAddAttachment.OnClick
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then
            Dim zSelElements As ICApiIronCAD.IZArray = zSelMgr.GetSelectedElementsZArray
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                Dim zFirstElement As ICApiIronCAD.IZElement = Nothing
                zSelElements.Get(0, zFirstElement)
                Dim objAttachment As New IPROAttachment.IPROAttachment
                objAttachment.CmdAddAttachmentToElement(zFirstElement)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same first-element filter as the other selection-based buttons, under On Error Resume Next.
    ''' </summary>
    Private Sub cButtonIPROAddAttachment_OnUpdate() Handles cButtonIPROAddAttachment.OnUpdate
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        Me.cButtonIPROAddAttachment.Enabled = False
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then
            Dim zSelElements As ICApiIronCAD.IZArray = zSelMgr.GetSelectedElementsZArray
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                zSelElements.Get(0, zSelectedElement)
                If zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                    zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                    zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    cButtonIPROAddAttachment.Enabled = True
                End If
            End If
        End If
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Opens the attachment dialog for the first selected element; OnUpdate enables this only when
    ''' that element already has attachments.
    ''' </summary>
    Private Sub cButtonIPROOpenAttachment_OnClick() Handles cButtonIPROOpenAttachment.OnClick
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then
            Dim zSelElements As ICApiIronCAD.IZArray = zSelMgr.GetSelectedElementsZArray
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                Dim zFirstElement As ICApiIronCAD.IZElement = Nothing
                zSelElements.Get(0, zFirstElement)
                Dim objAttachment As New IPROAttachment.IPROAttachment
                objAttachment.CmdOpenAttachmentDialog(zFirstElement)
            End If
        End If

    End Sub

    ''' <summary>
    ''' After the type filter, the enabled state is whatever AreThereAttachements reports for the
    ''' element, so a part without attachments keeps the button disabled.
    ''' </summary>
    Private Sub cButtonIPROOpenAttachment_OnUpdate() Handles cButtonIPROOpenAttachment.OnUpdate
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        Me.cButtonIPROOpenAttachment.Enabled = False
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then
            Dim zSelElements As ICApiIronCAD.IZArray = zSelMgr.GetSelectedElementsZArray
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                zSelElements.Get(0, zSelectedElement)
                If zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                    zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                    zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Dim zElement As Object = zSelectedElement
                    cButtonIPROOpenAttachment.Enabled = IPROAttachment.IPROAttachment.AreThereAttachements(zElement)
                End If
            End If
        End If
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Replacement acts on the first selected element and is skipped when Get returns Nothing; only
    ''' the replace call itself is wrapped in Try.
    ''' </summary>
    Private Sub cButtonIPROReplaceElms_OnClick() Handles cButtonIPROReplaceElms.OnClick
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then
            Dim zSelElements As ICApiIronCAD.IZArray = zSelMgr.GetSelectedElementsZArray
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                Dim zFirstElement As ICApiIronCAD.IZElement = Nothing
                zSelElements.Get(0, zFirstElement)
                If Not zFirstElement Is Nothing Then
                    Dim objReplace As New IPROExtLinkMgr.ExtLinkMgr
                    Try
                        objReplace.ReplaceSelectedElementCMD(zFirstElement)
                    Catch ex As Exception

                    End Try

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A broader filter than the other buttons: facet and profile parts qualify too, besides
    ''' assemblies, parts and sheet-metal parts. It uses Try instead of On Error, so an exception
    ''' after the reset leaves the button disabled.
    ''' </summary>
    Private Sub cButtonIPROReplaceElms_OnUpdate() Handles cButtonIPROReplaceElms.OnUpdate
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        Try
            Me.cButtonIPROReplaceElms.Enabled = False
            Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
            If Not zActiveDoc Is Nothing Then
                Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
                If Not zActiveSceneDoc Is Nothing Then
                    zSelMgr = zActiveSceneDoc.SelectionMgr
                End If
            End If

            If Not zSelMgr Is Nothing Then

                Dim zSelElements As ICApiIronCAD.IZArray = zSelMgr.GetSelectedElementsZArray
                zSelElements.Count(lNumSelectedItems)
                If lNumSelectedItems > 0 Then
                    zSelElements.Get(0, zSelectedElement)
                    If zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                        zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or _
                        zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                        zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or _
                        zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        cButtonIPROReplaceElms.Enabled = True
                    End If

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the whole selection into an IZElement array and hands it to the numbering component
    ''' in one call; errors while collecting or numbering are swallowed.
    ''' </summary>
    Private Sub cButtonNumbering_OnClick() Handles cButtonTalreNia.OnClick

        Dim lNumSelectedItems As Long
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        Dim ActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc

        If Not ActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = ActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then
            Try
                Dim iSelElements As ICApiIronCAD.IZElement = Nothing
                Dim zSelElements As ICApiIronCAD.IZArray
                zSelElements = zSelMgr.GetSelectedElementsZArray
                zSelElements.Count(lNumSelectedItems)

                If lNumSelectedItems > 0 Then
                    ' VB array bounds are inclusive, so the array has one more slot than the
                    ' selection: with 3 selected elements it has indices 0 to 3, and index 3 stays
                    ' Nothing.
                    Dim execSelAssembly(lNumSelectedItems) As ICApiIronCAD.IZElement
                    For Val1 As Integer = 0 To lNumSelectedItems - 1
                        ' Get overwrites iSelElements on every pass, and the reference is stored
                        ' into the array before the next call.
                        zSelElements.Get(Val1, iSelElements)
                        execSelAssembly(Val1) = iSelElements
                    Next
                    'Pass the proper object or array element
                    TalreNia.TalreNia.ApplyNumberingToElements(execSelAssembly)
                End If

            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Enables numbering only when the first selected element is an assembly, part or sheet-metal
    ''' part.
    ''' </summary>
    Private Sub cButtonNumbering_OnUpdate() Handles cButtonTalreNia.OnUpdate
        Dim lNumSelectedItems As Long
        Dim zSelectedElement As ICApiIronCAD.IZElement = Nothing
        Dim zSelMgr As ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        Me.cButtonTalreNia.Enabled = False
        Dim zActiveDoc As ICApiIronCAD.IZDoc = Me.m_cICapp.ActiveDoc
        If Not zActiveDoc Is Nothing Then
            Dim zActiveSceneDoc As ICApiIronCAD.IZSceneDoc = zActiveDoc
            If Not zActiveSceneDoc Is Nothing Then
                zSelMgr = zActiveSceneDoc.SelectionMgr
            End If
        End If

        If Not zSelMgr Is Nothing Then
            Dim zSelElements As ICApiIronCAD.IZArray
            zSelElements = zSelMgr.GetSelectedElementsZArray
            zSelElements.Count(lNumSelectedItems)
            If lNumSelectedItems > 0 Then
                zSelElements.Get(0, zSelectedElement)
                If zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                 zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                 zSelectedElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Me.cButtonTalreNia.Enabled = True
                End If
            End If
        End If
        On Error GoTo 0
    End Sub

#End Region

#Region "Application Folder Management..."
    ''' <summary>
    ''' Walks HKCU\Software one level at a time to read ApplDir; a missing key at any level or an
    ''' empty value falls back to the hard-coded default folder, which already ends with a
    ''' separator.
    ''' </summary>
    Private Function GetAppFolder() As String
        Dim strAppFolder As String
        Dim regKey As RegistryKey
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        strAppFolder = Nothing
        If Not regKey Is Nothing Then
            regKey = regKey.OpenSubKey("Prirevo")
            If Not regKey Is Nothing Then
                regKey = regKey.OpenSubKey("IronPROXT")
                If Not regKey Is Nothing Then
                    strAppFolder = CStr(regKey.GetValue("ApplDir"))
                End If
            End If
        End If
        ' In VB, comparing Nothing with "" gives True, so this also covers a value that is
        ' missing.
        If strAppFolder = "" Then
            strAppFolder = "C:\IronPROXT\"
        End If
        GetAppFolder = strAppFolder
    End Function

    ''' <summary>
    ''' Returns the ProductVersion string from the user key, or Nothing when the key is absent.
    ''' </summary>
    Public Function GetIronPROVersion() As String
        Dim strAppVersion As String
        Dim regKey As RegistryKey
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT")
        strAppVersion = Nothing
        If Not regKey Is Nothing Then
            strAppVersion = CStr(regKey.GetValue("ProductVersion"))
        End If

        GetIronPROVersion = strAppVersion
    End Function

#End Region

#Region "Init Dialog..."
    ''' <summary>
    ''' Advances the splash progress bar, shows the tool title and repaints before creating the
    ''' component, so the label is visible while a slow CreateObject runs. Creation and InitStartUP
    ''' failures are both swallowed, letting the splash sequence continue with the next tool.
    ''' </summary>
    Private Sub InitDialogOfTool(ByVal cDlg As dlgIPROSplash, ByVal strTitle As String, ByVal strObject As String)
        cDlg.UltraProgressBar.Value += 1
        cDlg.lblInit.Text = strTitle
        cDlg.Refresh()

        Dim obj As Object = Nothing
        Try
            ' CreateObject looks the ProgID up in the COM registry; an unregistered tool leaves
            ' obj as Nothing and InitStartUP is not attempted.
            obj = CreateObject(strObject)
        Catch ex As Exception

        End Try

        If Not obj Is Nothing Then
            Try
                ' A late-bound call resolved at run time; a component without InitStartUP raises
                ' an error that the catch absorbs.
                obj.InitStartUP()
            Catch ex As Exception

            End Try
        End If

        obj = Nothing
    End Sub


#End Region

#Region "User settings managed .."



    ''' <summary>
    ''' Sets the UI culture of the calling thread only, from the Language value; matching ignores
    ''' case, so "it" selects Italian, any other non-empty value selects English, and a missing or
    ''' empty value leaves the current culture unchanged.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim Val As String = ""
        Dim regKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not regKey Is Nothing Then
            Val = regKey.GetValue("Language")
        End If
        If Not Val = "" Then
            Select Case Val.ToUpper
                Case "EN"
                    CurrentThread.CurrentUICulture = New CultureInfo("En")
                Case "IT"
                    CurrentThread.CurrentUICulture = New CultureInfo("It")
                Case "DE"
                    CurrentThread.CurrentUICulture = New CultureInfo("De")
                Case "PL"
                    CurrentThread.CurrentUICulture = New CultureInfo("Pl")
                Case Else
                    CurrentThread.CurrentUICulture = New CultureInfo("En")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Same mapping as setActiveLanguage, but returns the normalised code; a missing or empty value
    ''' falls through to the "En" default.
    ''' </summary>
    Private Function GetActiveLanguage() As String
        Dim Val As String = ""
        Dim sDefaultVal As String = "En"
        Dim regKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not regKey Is Nothing Then
            Val = regKey.GetValue("Language")
        End If
        If Not Val = "" Then
            Select Case Val.ToUpper
                Case "EN"
                    Return "En"
                Case "IT"
                    Return "It"
                Case "DE"
                    Return "De"
                Case "PL"
                    Return "Pl"
                Case Else
                    Return "En"
            End Select
        Else
        End If
        Return sDefaultVal
    End Function

    ''' <summary>
    ''' Decides whether to copy the machine-wide settings tree into the user's key, then copies it.
    ''' Copying is the default; it is skipped only when the user key has a non-empty ApplDir and the
    ''' same NameVersion as HKLM, unless the product version is below the threshold, which forces
    ''' both copying and overwriting of folder values. The user's ProductVersion is also synced to
    ''' the machine value.
    ''' </summary>
    Private Sub setUserRegisters()
        Dim bCopyUserRegistries As Boolean = True
        Dim bOverwriteAppData As Boolean = False
        Try
            'Look First in the HK_LM
            Dim regKeySource As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            'Look First in the HK_CU
            Dim regKeyDest As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

            ' When the user key is missing or has no ApplDir, both flags keep their defaults:
            ' copy, without overwriting folder values.
            If regKeyDest IsNot Nothing Then
                Dim strSourceApplDir As String = ""
                strSourceApplDir = regKeyDest.GetValue("ApplDir")
                If strSourceApplDir <> "" Then
                    Dim strDestNameVersion As String = regKeyDest.GetValue("NameVersion")
                    ' If the HKLM key is absent, regKeySource is Nothing and this throws; the
                    ' catch keeps the flags as set so far, and the second phase then fails inside
                    ' its own Try when it reads the source.
                    Dim strSouceNameVersion As String = regKeySource.GetValue("NameVersion")
                    If strDestNameVersion = strSouceNameVersion Then
                        bCopyUserRegistries = False
                    End If

                    ' ProductVersion is written from machine to user only when the strings differ,
                    ' so GetIronPROVersion reports the installed version after this runs.
                    Dim strSourceProdVer As String = regKeySource.GetValue("ProductVersion")
                    Dim strTargetProdVer As String = regKeyDest.GetValue("ProductVersion")
                    If strSourceProdVer <> strTargetProdVer Then
                        regKeyDest.SetValue("ProductVersion", strSourceProdVer)
                    End If
                    ' Dots are stripped and the rest read as a number: "18.05.00" becomes 180500,
                    ' below the threshold, so copying and folder overwriting are forced;
                    ' "18.07.00" becomes 180700 and leaves the earlier decision alone. A missing
                    ' source value makes Replace throw, and the catch keeps the flags as they
                    ' were.
                    strSourceProdVer = strSourceProdVer.Replace(".", "")
                    If Val(strSourceProdVer) < 180600 Then
                        bCopyUserRegistries = True
                        bOverwriteAppData = True
                    End If
                End If
            End If


        Catch ex As Exception

        End Try

        Try
            If bCopyUserRegistries Then
                'Look First in the HK_LM
                Dim regKeySource As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

                'Look First in the HK_CU
                Dim regKeyDest As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)
                ' Creates the user key when it is absent, so the copy has a destination.
                If regKeyDest Is Nothing Then
                    regKeyDest = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
                    regKeyDest = regKeyDest.CreateSubKey("Prirevo\IronPROXT")
                End If
                CopyKey(regKeySource, regKeyDest, bOverwriteAppData)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Thin wrapper that starts the recursive copy at the root of both keys.
    ''' </summary>
    Private Sub CopyKey(ByVal cSKeySource As RegistryKey, ByVal cSKeyDest As RegistryKey, ByVal bOverWriteFolder As Boolean)
        RecurseCopyKey(cSKeySource, cSKeyDest, bOverWriteFolder)
    End Sub

    ''' <summary>
    ''' Copies every value, then every subkey recursively, from source to destination, keeping each
    ''' value's registry kind. Folder values (ArchDir, MelneToDir, MaterialDir, NormeDir,
    ''' IPROUserLibraryDir) replace existing user values only when bOverWriteFolder is set;
    ''' NumberingDir is never replaced once present; all other values are always overwritten.
    ''' </summary>
    Private Sub RecurseCopyKey(ByVal cSKeySource As RegistryKey, ByVal cSKeyDest As RegistryKey, ByVal bOverWriteFolder As Boolean)

        ' Copy sKeyName value from cSKeySource.
        Dim strValueNames() As String
        strValueNames = cSKeySource.GetValueNames
        Dim Value As Object
        Dim ValueDest As Object
        Dim ValueKind As RegistryValueKind
        For Each strValueName As String In strValueNames
            Value = cSKeySource.GetValue(strValueName)
            ValueDest = cSKeyDest.GetValue(strValueName)
            ' The kind is read from the source so that DWORD, string and other value types are
            ' written back unchanged.
            ValueKind = cSKeySource.GetValueKind(strValueName)
            If strValueName = "ArchDir" Or _
               strValueName = "MelneToDir" Or _
               strValueName = "MaterialDir" Or _
               strValueName = "NormeDir" Or _
               strValueName = "IPROUserLibraryDir" Then
                If bOverWriteFolder Then
                    cSKeyDest.SetValue(strValueName, Value, ValueKind)
                Else
                    ' Without overwrite, a folder value is written only if the user has none, so
                    ' paths the user already set survive an update.
                    If ValueDest Is Nothing Then
                        cSKeyDest.SetValue(strValueName, Value, ValueKind)
                    End If
                End If
            ElseIf strValueName = "NumberingDir" Then
                If ValueDest Is Nothing Then
                    cSKeyDest.SetValue(strValueName, Value, ValueKind)
                End If
            Else
                ' Any other value, including version and feature flags, is always overwritten with
                ' the machine copy.
                cSKeyDest.SetValue(strValueName, Value, ValueKind)
            End If
        Next
        Dim strSubKeys() As String
        ' Subkeys are handled after the values, depth first.
        strSubKeys = cSKeySource.GetSubKeyNames
        For Each strSubKey As String In strSubKeys

            Dim KeySubSource As RegistryKey
            Dim KeySubDest As RegistryKey

            ' Source subkeys are opened read-only; CreateSubKey opens or creates the matching
            ' destination subkey writable.
            KeySubSource = cSKeySource.OpenSubKey(strSubKey)
            ' Open cSKeyDest target matching sKeyName.
            'Create the subkey: if not already exist, it is created
            KeySubDest = cSKeyDest.CreateSubKey(strSubKey)
            ' Recurse and copy all children of cSKeySource into cSKeyDest.
            Try
                ' A failure inside one subtree is absorbed here, so sibling subkeys are still
                ' copied.
                RecurseCopyKey(KeySubSource, KeySubDest, bOverWriteFolder)
            Catch ex As Exception

            End Try


        Next

    End Sub


#Region "NOT USED..."

    ''' <summary>
    ''' Copies the bundled Prefs and Templates files into their user folders.
    ''' </summary>
    Private Sub SetAppDataFolder()
        SetAppDataFileFolder("Prefs")
        SetAppDataFileFolder("Templates")
    End Sub

    ''' <summary>
    ''' Copies files from ApplDir\AppData\&lt;strFolder&gt; into the folder named by PrefsDir or
    ''' TemplateDir, expanding a literal %APPDATA% token to the roaming application-data path. Only
    ''' files missing at the target are copied, so existing user files are never replaced;
    ''' subfolders are reproduced under the target.
    ''' </summary>
    Private Sub SetAppDataFileFolder(ByVal strFolder As String)

        'Get the Source Folder
        Dim strSourceFolder As String
        strSourceFolder = GetAppFolder()
        ' Ensures a separator before AppData\ is appended, whether ApplDir ends with one or not.
        If Not strSourceFolder.EndsWith("\") Then
            strSourceFolder = strSourceFolder & "\"
        End If
        strSourceFolder = strSourceFolder & "AppData\" & strFolder

        'get the dest folder
        Dim strTargetFolder As String = ""
        Try
            Dim regKey As RegistryKey
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            Select Case strFolder
                Case "Prefs"
                    strTargetFolder = regKey.GetValue("PrefsDir")
                    '21-10-2014
                    'check if the folder has APPDATA and substitute with the right one
                    Dim strAppDataRealPlacement As String
                    ' For Prefs the expansion is guarded by a Contains test; for Templates the
                    ' Replace is applied unconditionally, which has the same effect.
                    If strTargetFolder.Contains("%APPDATA%") Then
                        strAppDataRealPlacement = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                        strTargetFolder = strTargetFolder.Replace("%APPDATA%", strAppDataRealPlacement)
                    End If
                    If Not strTargetFolder.EndsWith("\") Then
                        strTargetFolder = strTargetFolder & "\"
                    End If
                Case "Templates"
                    strTargetFolder = regKey.GetValue("TemplateDir")
                    'check if the folder has APPDATA and substitute with the right one
                    Dim strAppDataRealPlacement As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                    strTargetFolder = strTargetFolder.Replace("%APPDATA%", strAppDataRealPlacement)

                    If Not strTargetFolder.EndsWith("\") Then
                        strTargetFolder = strTargetFolder & "\"
                    End If

            End Select

        Catch ex As Exception
            ' A missing key or value, or an unrecognised folder name, ends with an empty target,
            ' and nothing is copied.
            strTargetFolder = ""
        End Try


        If strTargetFolder <> "" Then
            ' Copying is skipped when source and target resolve to the same string.
            If Not strSourceFolder = strTargetFolder Then
                Try
                    If System.IO.Directory.Exists(strSourceFolder) Then
                        Dim list As String() = System.IO.Directory.GetFiles(strSourceFolder, "*.*", IO.SearchOption.AllDirectories)
                        For Each item As String In list
                            Dim itemInfo As FileInfo
                            Try
                                itemInfo = New FileInfo(item)
                                ' The part of the file's directory beyond the source root is
                                ' appended to the target, so a file in the source's "sub" folder
                                ' lands in the target's "sub" folder.
                                Dim strTargetFileFolder As String = strTargetFolder & "\" & itemInfo.DirectoryName.Substring(strSourceFolder.Length) & "\"
                                If Not System.IO.File.Exists(strTargetFileFolder & itemInfo.Name) Then
                                    If Not System.IO.Directory.Exists(strTargetFileFolder) Then
                                        System.IO.Directory.CreateDirectory(strTargetFileFolder)
                                    End If
                                    System.IO.File.Copy(item, strTargetFileFolder & itemInfo.Name, True)
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' One-time seeding: copies the whole ApplDir\AppData tree into a folder under roaming
    ''' application data, but only when that folder does not exist yet; once it exists, later calls
    ''' copy nothing.
    ''' </summary>
    Private Sub SetAppDataFolderOLD()

        'First Get the Source Folder
        Dim strSourceFolder As String
        strSourceFolder = GetAppFolder()
        If Not strSourceFolder.EndsWith("\") Then
            strSourceFolder = strSourceFolder & "\"
        End If
        strSourceFolder = strSourceFolder & "AppData"

        Dim strTargetFolder As String
        ' The target is fixed under the roaming application-data folder, not read from the
        ' registry.
        strTargetFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        strTargetFolder = strTargetFolder & "\IronPROXT"

        Try

            If System.IO.Directory.Exists(strSourceFolder) Then

                ' The existence of the target folder is the only gate: if even an empty folder is
                ' present, no file is copied.
                If Not System.IO.Directory.Exists(strTargetFolder) Then
                    Dim list As String() = System.IO.Directory.GetFiles(strSourceFolder, "*.*", IO.SearchOption.AllDirectories)

                    For Each item As String In list
                        Dim itemInfo As FileInfo
                        Try
                            itemInfo = New FileInfo(item)
                            Dim strTargetFileFolder As String = strTargetFolder & "\" & itemInfo.DirectoryName.Substring(strSourceFolder.Length) & "\"
                            If Not System.IO.Directory.Exists(strTargetFileFolder) Then
                                System.IO.Directory.CreateDirectory(strTargetFileFolder)
                            End If
                            ' Each file is copied with overwrite, and a failure on one file is
                            ' absorbed so the rest still copy.
                            System.IO.File.Copy(item, strTargetFileFolder & itemInfo.Name, True)
                        Catch ex As Exception

                        End Try

                    Next

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the four data-file folders, Library, Materials, Norme and Arch, from the
    ''' installation folder.
    ''' </summary>
    Private Sub SetDataFileFolders()
        SetDataFileFolder("Library")
        SetDataFileFolder("Materials")
        SetDataFileFolder("Norme")
        SetDataFileFolder("Arch")
    End Sub


    ''' <summary>
    ''' Syncs ApplDir\DataFiles\&lt;strFolder&gt; into the folder named by MelneToDir, MaterialDir,
    ''' NormeDir or ArchDir. New files are copied; a target file older than its source, by UTC
    ''' last-write time, is renamed to a dated .bak and replaced; files that are as new or newer are
    ''' kept. Afterwards an optional ToOverwrite.dat list forces specific files to be copied
    ''' regardless of dates.
    ''' </summary>
    Private Sub SetDataFileFolder(ByVal strFolder As String)

        'Check if the TargetFolder has to be writedown
        Dim strSourceFolder As String
        ' The source root has no trailing separator, so the relative part cut from each file's
        ' directory below starts with a backslash or is empty.
        strSourceFolder = GetAppFolder()
        If Not strSourceFolder.EndsWith("\") Then
            strSourceFolder = strSourceFolder & "\"
        End If
        strSourceFolder = strSourceFolder & "DataFiles\" & strFolder


        'Now get the Target Folder
        Dim strTargetFolder As String = ""
        Try
            Dim regKey As RegistryKey
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            Select Case strFolder
                Case "Library"
                    strTargetFolder = regKey.GetValue("MelneToDir")
                    If Not strTargetFolder.EndsWith("\") Then
                        strTargetFolder = strTargetFolder & "\"
                    End If
                Case "Materials"
                    strTargetFolder = regKey.GetValue("MaterialDir")
                    If Not strTargetFolder.EndsWith("\") Then
                        strTargetFolder = strTargetFolder & "\"
                    End If
                Case "Norme"
                    strTargetFolder = regKey.GetValue("NormeDir")
                    If Not strTargetFolder.EndsWith("\") Then
                        strTargetFolder = strTargetFolder & "\"
                    End If
                    ' Norme is the only case that adds a fixed subfolder, so its files go one
                    ' level below NormeDir.
                    strTargetFolder = strTargetFolder & "Norme\"
                Case "Arch"
                    strTargetFolder = regKey.GetValue("ArchDir")
                    If Not strTargetFolder.EndsWith("\") Then
                        strTargetFolder = strTargetFolder & "\"
                    End If
            End Select

        Catch ex As Exception
            strTargetFolder = ""
        End Try

        If Not strTargetFolder = "" Then
            Try
                If System.IO.Directory.Exists(strSourceFolder) Then
                    ' The listing covers every file in every subfolder, ToOverwrite.dat included,
                    ' so that file is synced into the target like the others.
                    Dim list As String() = System.IO.Directory.GetFiles(strSourceFolder, "*.*", IO.SearchOption.AllDirectories)
                    For Each item As String In list
                        Dim itemInfo As FileInfo
                        Try
                            itemInfo = New FileInfo(item)
                            Dim strTargetFileFolder As String = strTargetFolder & "\" & itemInfo.DirectoryName.Substring(strSourceFolder.Length) & "\"
                            If Not System.IO.File.Exists(strTargetFileFolder & itemInfo.Name) Then
                                If Not System.IO.Directory.Exists(strTargetFileFolder) Then
                                    System.IO.Directory.CreateDirectory(strTargetFileFolder)
                                End If
                                System.IO.File.Copy(item, strTargetFileFolder & itemInfo.Name, True)
                            Else
                                Dim fiItemDest As FileInfo
                                fiItemDest = New FileInfo(strTargetFileFolder & itemInfo.Name)
                                ' Timestamps decide replacement: only a strictly older target is
                                ' backed up and overwritten.
                                If fiItemDest.LastWriteTimeUtc < itemInfo.LastWriteTimeUtc Then
                                    Try
                                        ' The backup name appends the current day, month and year,
                                        ' without zero padding, plus ".bak". If that name already
                                        ' exists, MoveTo fails and the catch lets the copy below
                                        ' overwrite the file without a backup.
                                        fiItemDest.MoveTo(fiItemDest.FullName & "_" & Now.Day.ToString & "-" & Now.Month.ToString & "-" & Now.Year.ToString & ".bak")
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        System.IO.File.Copy(item, strTargetFileFolder & itemInfo.Name, True)
                                    Catch ex As Exception

                                    End Try

                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    Next
                    'NOW CHECK AGAIN THE FOLDER TO CHECK IF THERE IS THE ToOverWrite.dat file .. if yes do copy of the files 
                    Dim strFileOverwriteFileName As String = strSourceFolder & "\ToOverwrite.dat"
                    ' The list is read in the system's default ANSI code page; each line not
                    ' starting with # must be a full path to a file inside the source folder,
                    ' since its directory is cut at the source folder's length to find the target
                    ' subfolder. Lines that fail, blank ones included, are skipped one by one.
                    If File.Exists(strFileOverwriteFileName) Then
                        Try
                            Dim sr As New StreamReader(strFileOverwriteFileName, System.Text.Encoding.Default)
                            Dim strFileSource As String
                            Do
                                strFileSource = sr.ReadLine
                                If Not strFileSource Is Nothing Then
                                    ' Lines starting with # are comments in the list and are
                                    ' skipped.
                                    If Not strFileSource.StartsWith("#") Then
                                        Try
                                            Dim itemInfo As FileInfo
                                            itemInfo = New FileInfo(strFileSource)
                                            Dim strTargetFileFolder As String = strTargetFolder & "\" & itemInfo.DirectoryName.Substring(strSourceFolder.Length) & "\"
                                            If Not System.IO.Directory.Exists(strTargetFileFolder) Then
                                                System.IO.Directory.CreateDirectory(strTargetFileFolder)
                                            End If
                                            ' Copied with overwrite, with no date check and no
                                            ' backup.
                                            System.IO.File.Copy(strFileSource, strTargetFileFolder & itemInfo.Name, True)
                                        Catch ex As Exception

                                        End Try

                                    End If
                                End If
                            Loop Until strFileSource Is Nothing
                            ' The reader is closed before the rename, so the list file is no
                            ' longer open when it is moved.
                            sr.Close()
                            ' Renaming the list to ToOverwrite.bak makes it run only once; if the
                            ' rename fails, the catch leaves the .dat in place and the forced
                            ' copies repeat on the next call.
                            System.IO.File.Move(strFileOverwriteFileName, strSourceFolder & "\ToOverwrite.bak")

                        Catch ex As Exception

                        End Try
                    End If
                End If
            Catch ex As Exception

            End Try


        End If

    End Sub

#End Region

End Class
