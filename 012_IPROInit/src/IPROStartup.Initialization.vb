Option Strict Off
Option Explicit On

Imports interop

Partial Public Class IPROStartup

#Region "Initialization..."

    ''' <summary>
    ''' Called by IronCAD when it loads the add-in. Keeps the application and its events, runs the
    ''' start-up steps behind the splash, then creates the toolbar commands. Nothing starts when
    ''' DontStartUpAddIn is set.
    ''' </summary>
    Public Sub InitSelf(ByVal piAddinSite As ICApiIronCAD.ZAddinSite) Implements ICApiIronCAD.IZAddinServer.InitSelf
        ' Stored before the start-up check, so the application reference is kept even when the
        ' add-in does not go on.
        m_cICapp = piAddinSite.Application

        ' Returning here also skips the splash and the creation of the command handlers below.
        If ISOkToStartIPROAddin() = False Then Exit Sub

        setActiveLanguage()

        Dim cSplash As System.Windows.Forms.Form
        Dim cProgress As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        ' The three splash forms are different types that share a version label and a progress
        ' bar, so each branch fills its own typed variable and then hands the form and the bar to
        ' the shared variables used below.
        If IsICMechanical() = True Then
            Dim cDlg As New dlgICMechSplash
            cDlg.lblVersionInstalled.Text = GetIronPROVersion()
            cProgress = cDlg.UltraProgressBar
            cSplash = cDlg
        ElseIf IsICVellavik() = True Then
            Dim cDlg As New dlgICVellavik
            cDlg.lblVersionInstalled.Text = GetIronPROVersion()
            cProgress = cDlg.UltraProgressBar
            cSplash = cDlg
        Else
            Dim cDlg As New dlgIPROSplash
            cDlg.lblVersionInstalled.Text = GetIronPROVersion()
            cProgress = cDlg.UltraProgressBar
            cSplash = cDlg
        End If
        cSplash.Show()
        ' The form is shown modelessly while the steps below block this same thread, so Refresh
        ' paints it at once.
        cSplash.Refresh()

        Try
            setUserRegisters()
            ' Each finished step adds 10, four steps in all, so the bar gains 40 over the
            ' start-up.
            cProgress.Value += 10
            SetDataFileFolders()
            cProgress.Value += 10
            setThreadCosmeticToIronCADRegistry()
            cProgress.Value += 10

            ' Only the IronPRO splash initializes the tool dialogs; the two other splash forms
            ' skip these ten calls.
            If TypeOf cSplash Is dlgIPROSplash Then
                ' Option Strict Off allows this implicit narrowing from Form, and the TypeOf test
                ' above makes it succeed.
                Dim cDlg As dlgIPROSplash = cSplash
                InitDialogOfTool(cDlg, "Fasteners", "Fasteners.Bolt")
                InitDialogOfTool(cDlg, "Gears", "PROGear.Spur")
                InitDialogOfTool(cDlg, "Bearings", "Cuscinetti.IPBallBearing")
                InitDialogOfTool(cDlg, "Holes", "Holes.HoleSimple")
                InitDialogOfTool(cDlg, "Retaining rings", "Ixtavan.Seeger")
                InitDialogOfTool(cDlg, "Grooves", "LanteVo.Grooves")
                InitDialogOfTool(cDlg, "Threads", "BossThread.PShape")
                InitDialogOfTool(cDlg, "Seals", "AnelliTenuta.ANTenuta")
                InitDialogOfTool(cDlg, "Drilling", "IPRODrill.IPRODrill")
                InitDialogOfTool(cDlg, "Revisions", "IPRORevisionMgr.IPRORevisionMgr")
            End If

            ' The application object also raises the application events.
            m_cAppEvents = m_cICapp

            ' The toolbar commands; IronCAD raises OnUpdate and OnClick on them.
            cButtonSetMaterial = New ICApiIronCAD.ZCommandHandler
            ' These are created after the other steps inside Try, so an exception earlier leaves
            ' them uncreated; with no Catch here, the exception reaches the caller once Finally
            ' has run.
            cButtonCtlogSet = New ICApiIronCAD.ZCommandHandler
            cButtonExplorer = New ICApiIronCAD.ZCommandHandler
            cButtonInsert = New ICApiIronCAD.ZCommandHandler
            cButtonSave = New ICApiIronCAD.ZCommandHandler
            cButtonSaveAs = New ICApiIronCAD.ZCommandHandler
            cButtonExport = New ICApiIronCAD.ZCommandHandler
            cButtonImport = New ICApiIronCAD.ZCommandHandler
            cButtonPROActiveMgr = New ICApiIronCAD.ZCommandHandler
            cButtonIPROCodeGen = New ICApiIronCAD.ZCommandHandler
            cButtonIPROExternLinkMgr = New ICApiIronCAD.ZCommandHandler
            cButtonIPROSaveExtLinks = New ICApiIronCAD.ZCommandHandler
            cButtonIPROReplaceElms = New ICApiIronCAD.ZCommandHandler
            cButtonIPROKernelMgr = New ICApiIronCAD.ZCommandHandler
            cButtonIPROEditSMTable = New ICApiIronCAD.ZCommandHandler
            cButton2D_TMC = New ICApiIronCAD.ZCommandHandler
            cButtonTitleBlockField = New ICApiIronCAD.ZCommandHandler
            cButtonPurge2DStyles = New ICApiIronCAD.ZCommandHandler
            cButtonTitleBlock = New ICApiIronCAD.ZCommandHandler
            cButtonIPROExportImg = New ICApiIronCAD.ZCommandHandler
            cButtonTalreNia = New ICApiIronCAD.ZCommandHandler
            cButtonIPROAddAttachment = New ICApiIronCAD.ZCommandHandler
            cButtonIPROOpenAttachment = New ICApiIronCAD.ZCommandHandler
            cProgress.Value += 10
        Finally
            ' Closes the splash whether the steps succeed or throw; an exception still propagates
            ' after this.
            cSplash.Close()
        End Try
    End Sub

#End Region

End Class
