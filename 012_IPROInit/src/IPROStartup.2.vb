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
        m_cICapp = piAddinSite.Application

        If ISOkToStartIPROAddin() = False Then Exit Sub

        setActiveLanguage()

        Dim cSplash As System.Windows.Forms.Form
        Dim cProgress As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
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
        cSplash.Refresh()

        Try
            setUserRegisters()
            cProgress.Value += 10
            SetDataFileFolders()
            cProgress.Value += 10
            setThreadCosmeticToIronCADRegistry()
            cProgress.Value += 10

            If TypeOf cSplash Is dlgIPROSplash Then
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

            cButtonSetMaterial = CreateCommand(piAddinSite, "SetMaterial", "Set Material", "Applies a material to the selected parts")
            cButtonCtlogSet = CreateCommand(piAddinSite, "CtlogSet", "Catalog Set", "Chooses the catalogs of the suite")
            cButtonExplorer = CreateCommand(piAddinSite, "Explorer", "Open", "Opens a document")
            cButtonInsert = CreateCommand(piAddinSite, "Insert", "Insert", "Inserts a document into the active scene")
            cButtonSave = CreateCommand(piAddinSite, "Save", "Save", "Saves the active document")
            cButtonSaveAs = CreateCommand(piAddinSite, "SaveAs", "Save As", "Saves the active document under a new name")
            cButtonExport = CreateCommand(piAddinSite, "Export", "Export Manager", "Exports documents to other formats")
            cButtonImport = CreateCommand(piAddinSite, "Import", "Import Manager", "Imports models into the active scene")
            cButtonPROActiveMgr = CreateCommand(piAddinSite, "PROActiveMgr", "Active Manager", "Edits the properties of the scene's parts")
            cButtonIPROCodeGen = CreateCommand(piAddinSite, "IPROCodeGen", "Code Generator", "Gives the selected element a code")
            cButtonIPROExternLinkMgr = CreateCommand(piAddinSite, "IPROExternLinkMgr", "External Links", "Lists the external links of the scene")
            cButtonIPROSaveExtLinks = CreateCommand(piAddinSite, "IPROSaveExtLinks", "Save with Links", "Saves the scene with its linked files into a folder")
            cButtonIPROReplaceElms = CreateCommand(piAddinSite, "IPROReplaceElms", "Replace", "Replaces the selected element with a file")
            cButtonIPROKernelMgr = CreateCommand(piAddinSite, "IPROKernelMgr", "Kernel Manager", "Sets the modeling kernel of the parts")
            cButtonIPROEditSMTable = CreateCommand(piAddinSite, "IPROEditSMTable", "Sheet Metal Table", "Edits the sheet metal table")
            cButton2D_TMC = CreateCommand(piAddinSite, "2D_TMC", "Create 2D", "Creates the drawing of the active scene")
            cButtonTitleBlockField = CreateCommand(piAddinSite, "TitleBlockField", "Title Block Field", "Turns the selected text into a title block field")
            cButtonPurge2DStyles = CreateCommand(piAddinSite, "Purge2DStyles", "Purge Styles", "Removes the unused styles of the drawing")
            cButtonTitleBlock = CreateCommand(piAddinSite, "TitleBlock", "Title Block", "Edits the title block of the drawing")
            cButtonIPROExportImg = CreateCommand(piAddinSite, "IPROExportImg", "Export Image", "Exports an image of the scene")
            cButtonTalreNia = CreateCommand(piAddinSite, "TalreNia", "Numbering", "Numbers the selected parts")
            cButtonIPROAddAttachment = CreateCommand(piAddinSite, "IPROAddAttachment", "Add Attachment", "Attaches a file to the selected element")
            cButtonIPROOpenAttachment = CreateCommand(piAddinSite, "IPROOpenAttachment", "Open Attachment", "Opens a file attached to the selected element")
            cProgress.Value += 10
        Finally
            cSplash.Close()
        End Try
    End Sub

    Private Function CreateCommand(ByVal piAddinSite As ICApiIronCAD.ZAddinSite, ByVal strName As String, ByVal strCaption As String, ByVal strTip As String) As ICApiIronCAD.ZCommandHandler
        Return piAddinSite.CreateCommandHandler(strName, strCaption, strTip, strTip)
    End Function

#End Region

End Class
