' Sets up the 3D export dialog and keeps its option controls in sync with the Visual Basic
' settings store (GetSetting/SaveSetting). Load restores the saved window position and keeps it on
' the visible screens. It then checks the licence, fills the file list and the per-format combos,
' and loads the settings of the first format. Each option handler writes its control's value under
' the "DlgExport" section as soon as it changes. While m_bDontUpdate is true those writes are
' skipped, so code that sets that flag can change controls without writing them back. ListFormat
' and TabFormat select each other's index, and both decide again whether export is allowed.
Option Strict Off
Option Explicit On

Imports IPROMain
Imports interop.ICApiIronCAD
Imports Infragistics.Win.UltraWinEditors

Partial Public Class dlgExport3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once before the dialog is first shown. The order of steps matters: licence state is
    ''' known before the export button is evaluated, and the file list and format list are filled
    ''' before the loop that checks them.
    ''' </summary>
    Private Sub dlgExport3D_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The current designer position is passed as the default, so on first run the form stays
        ' where it is. Val turns a missing or non-numeric stored value into 0, and Option Strict
        ' Off lets the Double be assigned to the Integer property.
        Me.Top = Val(GetSetting("IronPROXT-IPROExport", "DialogExport", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-IPROExport", "DialogExport", "Left", CStr(Me.Left)))

        ' The area of all screens together is checked. A saved left edge beyond the right edge of
        ' every screen is moved to the middle of the primary one, e.g. a width of 1920 gives
        ' Left = 960.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If

        ' Same rule as for Left: a height of 1080 gives Top = 540.
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' A position left of every screen is pulled back to their left edge.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X 'Left corner of the screens
        End If
        ' VirtualScreen.X and Y can be negative when a monitor sits left of or above the primary
        ' one, so these clamps can move the form to negative coordinates.
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        ' The licence is checked only outside the add-in build. The result is kept in bLicPassed,
        ' which later decides whether the export button may be enabled.
        Dim iproLicense As New IPROLic
        Dim lSerial As Long
        Dim lTimeVal1 As Long
        lSerial = 0
        lTimeVal1 = 0
        Dim bLicPassed As Boolean = False

        ' In the add-in version no licence file is read and the check counts as passed.
        If iproLicense.IsIronCADAddinVersion = False Then
            iproLicense.SilentMode = False
            ' SilentMode is set to False before the check. The licence file is looked for next to
            ' the application, and the returned serial is compared together with lTimeVal1 in the
            ' next step.
            lSerial = iproLicense.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lTimeVal1)
            ' The check passes only when the serial minus lTimeVal1 equals this fixed constant.
            ' Any other result, including both values staying 0, fails.
            If CLng(lSerial - lTimeVal1) <> CLng(15061985) Then
                bLicPassed = False
            Else
                bLicPassed = True
            End If
        Else
            bLicPassed = True
        End If

        iproLicense = Nothing
        ' On failure the format list, the tabs, browsing and export are all disabled. Later
        ' handlers take ListFormat.Enabled as the licence result, so export stays off after that.
        If Not bLicPassed Then
            ListFormat.Enabled = False
            TabFormat.Enabled = False
            BtnBrowse.Enabled = False
            btnExport.Enabled = False
            tLblStatus.Text = "License Expired..."
        Else
            ListFormat.Enabled = True
        End If

        ' The list view is prepared before files are added to it.
        initListToExport(LvFilesToExport)

        ' Files named on the command line take the place of the default list; the two fills are
        ' never both used.
        If My.Application.CommandLineArgs.Count > 0 Then
            populateLViewFilesToExportUsingArgs(My.Application.CommandLineArgs)
        Else
            populateLViewFilesToExport()
        End If

        ' Each item pairs the export API enum value with display text. The handlers save
        ' SelectedIndex, not the value, so a stored setting is only as stable as the item order:
        ' inserting an entry in the middle shifts what every saved index points to.
        ComboACISVersion.Items.Clear()
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_20, "ACIS 2.0")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_21, "ACIS 2.1")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_30, "ACIS 3.0")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_40, "ACIS 4.0")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_50, "ACIS 5.0")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_60, "ACIS 6.0")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_70, "ACIS 7.0")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R12, "ACIS R12")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R14, "ACIS R14")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R16, "ACIS R16")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R17, "ACIS R17")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R18, "ACIS R18")
        'ADV 9.0
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R19, "ACIS R19")
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R21, "ACIS R21")
        'ADV 11.0
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R23, "ACIS R23")
        'ADV 12.0
        ComboACISVersion.Items.Add(eZModelType.Z_MODEL_SAT_R24, "ACIS R24")

        ' Same index-based saving applies to the Parasolid list, so new versions go at the end to
        ' keep stored selections valid.
        ComboParasolidVersion.Items.Clear()
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_80, "Parasolid  8.0")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_90, "Parasolid  9.0")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_100, "Parasolid 10.0")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_110, "Parasolid 11.0")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_120, "Parasolid 12.0")
        '"Added Parasolid 13.2, 15.1 as a supported version"
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_132, "Parasolid 13.2")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_151, "Parasolid 15.1")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_160, "Parasolid 16.0")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_171, "Parasolid 17.1")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_190, "Parasolid 19.0")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_191, "Parasolid 19.1")
        'ADV 11.0
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_210, "Parasolid 21.0")
        'ADV 12.0
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_221, "Parasolid 22.1")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_240, "Parasolid 24.0")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_251, "Parasolid 25.1")
        ComboParasolidVersion.Items.Add(eZModelType.Z_MODEL_X_T_261, "Parasolid 26.1")

        ' Two STEP protocols; the saved STEPVersion index is 0 or 1.
        ComboStepVersion.Items.Clear()
        ComboStepVersion.Items.Add(eZModelType.Z_MODEL_STEP, "STEP AP203")
        ComboStepVersion.Items.Add(eZModelType.Z_MODEL_STEP214, "STEP AP214")

        ' The saved STEPUnit index follows this order, e.g. 3 means feet.
        ComboStepUnit.Items.Clear()
        ComboStepUnit.Items.Add(eZSTEPExportUnit.Z_STEPUnitLngMillimeter, "mm")
        ComboStepUnit.Items.Add(eZSTEPExportUnit.Z_STEPUnitLngCentimeter, "cm")
        ComboStepUnit.Items.Add(eZSTEPExportUnit.Z_STEPUnitLngMeter, "m")
        ComboStepUnit.Items.Add(eZSTEPExportUnit.Z_STEPUnitLngFoot, "ft")
        ComboStepUnit.Items.Add(eZSTEPExportUnit.Z_STEPUnitLngInch, "inches")

        ' Saved as IGESCustom by index, so index 0 is Standard.
        ComboCustomIGES.Items.Clear()
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_STANDARD, "Standard")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_ANSYS, "ANSYS")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_AUTOCAD, "AutoCAD")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_COSMOS, "Cosmos")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_ESPRIT, "Esprit")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_JAMA_IS, "JAMA IS")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_MASTERCAM, "MasterCAM")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_MSC_NASTRAN, "MSC NAstran")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_PROCAM, "PROCam")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_PROE, "PRO-E")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_SDRC, "SDRC")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_SMARTCAM, "StartCAM")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_SURFCAM, "SurfCAM")
        ComboCustomIGES.Items.Add(eZIgesCustomizationFavor.Z_IGES_WORKING_MODEL, "Working Model")

        ' Texts come from resources, but the saved VRMLConvert value is still the index.
        ComboVRMLConvert.Items.Clear()
        ComboVRMLConvert.Items.Add(eZTextureConvertType.Z_CONVERT_ALL, My.Resources.SN_ALL)
        ComboVRMLConvert.Items.Add(eZTextureConvertType.Z_CONVERT_UNSUPPORTED, My.Resources.SN_UNSUPPORTED)

        ComboImgFormat.Items.Clear()
        ComboImgFormat.Items.Add(eZVRMImageExportType.Z_VRM_TO_JPEG, "JPEG")
        ComboImgFormat.Items.Add(eZVRMImageExportType.Z_VRM_TO_GIF, "GIF")
        ComboImgFormat.Items.Add(eZVRMImageExportType.Z_VRM_TO_PNG, "PNG")

        ' The format list is filled before getDialogSettings(0) loads the settings of the first
        ' format and before the loop below reads check states.
        populateListFormat()
        getDialogSettings(0)
        ' Export is enabled only when the licence check passed, at least one format is checked and
        ' at least one file is listed. The tab of the first checked format is shown. With nothing
        ' checked, the export button and the tab are left as they are.
        Dim numItems As Integer = ListFormat.Items.Count - 1
        For ind As Integer = 0 To numItems
            If ListFormat.GetItemCheckState(ind) = CheckState.Checked Then
                If LvFilesToExport.Items.Count > 0 Then btnExport.Enabled = bLicPassed
                TabFormat.SelectedIndex = ind
                Exit For
            End If
        Next

        ' The application combo is filled first. If no application was stored (negative index),
        ' the last entry is selected, e.g. 3 items give index 2. That assignment also raises
        ' ComboApplications_SelectedIndexChanged, which stores the index again.
        populateComboApplication()

        If ComboApplications.Items.Count > 0 Then
            Dim ind As Integer
            ind = GetSelectedApplication()
            If ind < 0 Then
                ComboApplications.SelectedIndex = ComboApplications.Items.Count - 1
            Else
                ComboApplications.SelectedIndex = ind
            End If
        End If

    End Sub

    ''' <summary>
    ''' The window position is stored under "DialogExport", the section Load reads, while the
    ''' options use "DlgExport". SetOkToStopIPROAddin(0) runs after the position is saved.
    ''' </summary>
    Private Sub dlgExport3D_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        SaveSetting("IronPROXT-IPROExport", "DialogExport", "Top", CStr(Me.Top))
        SaveSetting("IronPROXT-IPROExport", "DialogExport", "Left", CStr(Me.Left))

        SetOkToStopIPROAddin(0)

    End Sub

    ''' <summary>
    ''' Selecting a row loads that format's settings and shows its tab.
    ''' </summary>
    Private Sub ListFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFormat.SelectedIndexChanged
        getDialogSettings(ListFormat.SelectedIndex)
        TabFormat.SelectedIndex = ListFormat.SelectedIndex

        ' Export is re-evaluated from scratch: it stays off unless a format is checked and a file
        ' is listed, and the licence check passed (only a passed check leaves ListFormat enabled).
        btnExport.Enabled = False

        Dim numItems As Integer = ListFormat.Items.Count - 1
        For ind As Integer = 0 To numItems
            If ListFormat.GetItemCheckState(ind) = CheckState.Checked Then
                If LvFilesToExport.Items.Count > 0 Then btnExport.Enabled = ListFormat.Enabled
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Selecting a tab selects the same row in ListFormat. When that index differs,
    ''' ListFormat_SelectedIndexChanged runs and loads the settings for the format.
    ''' </summary>
    Private Sub TabFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabFormat.SelectedIndexChanged
        ListFormat.SelectedIndex = TabFormat.SelectedIndex

        ' Same rule as in ListFormat_SelectedIndexChanged: export needs a checked format and a
        ' listed file, and ListFormat.Enabled stands for the licence result.
        btnExport.Enabled = False

        Dim numItems As Integer = ListFormat.Items.Count - 1
        For ind2 As Integer = 0 To numItems
            If ListFormat.GetItemCheckState(ind2) = CheckState.Checked Then
                If LvFilesToExport.Items.Count > 0 Then btnExport.Enabled = ListFormat.Enabled
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' The application choice is stored on every selection change, including the one made in Load.
    ''' </summary>
    Private Sub ComboApplications_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboApplications.SelectedIndexChanged
        SetSelectedApplication(ComboApplications.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Like every combo handler below, this one returns early while m_bDontUpdate is set and
    ''' otherwise stores the selected index as text.
    ''' </summary>
    Private Sub ComboACISVersion_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboACISVersion.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "ACISVersion", CStr(ComboACISVersion.SelectedIndex))
    End Sub

    Private Sub ComboParasolidVersion_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboParasolidVersion.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "ParasolidVersion", CStr(ComboParasolidVersion.SelectedIndex))
    End Sub

    Private Sub ComboStepVersion_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboStepVersion.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPVersion", CStr(ComboStepVersion.SelectedIndex))
    End Sub

    Private Sub ComboStepUnit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboStepUnit.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPUnit", CStr(ComboStepUnit.SelectedIndex))
    End Sub

    ''' <summary>
    ''' Check boxes are stored as CStr(Val(Checked)), one key per control.
    ''' </summary>
    Private Sub ToggleSTEPFixNames_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleSTEPFixNames.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPFixNames", CStr(Val(ToggleSTEPFixNames.Checked)))
    End Sub

    Private Sub ComboCustomIGES_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomIGES.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESCustom", CStr(ComboCustomIGES.SelectedIndex))
    End Sub

    Private Sub OptionIGESExportTrimSurf_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionIGESExportTrimSurf.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportTrimmedSurfaces", CStr(Val(OptionIGESExportTrimSurf.Checked)))
    End Sub

    Private Sub OptionIGESExportCurves_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionIGESExportCurves.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportCurves", CStr(Val(OptionIGESExportCurves.Checked)))
    End Sub

    Private Sub OptionIGESExportSolid_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionIGESExportSolid.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportSolid", CStr(Val(OptionIGESExportSolid.Checked)))
    End Sub

    ''' <summary>
    ''' The method name differs from the control it serves; the Handles clause binds it to
    ''' ToggleIGESExportNURBS, and the key is IGESExportAsNURBS.
    ''' </summary>
    Private Sub ToggleExportAsNurbs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleIGESExportNURBS.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportAsNURBS", CStr(Val(ToggleIGESExportNURBS.Checked)))
    End Sub

    ''' <summary>
    ''' The PC, UNIX and MAC choices each have their own key, so reading them back needs all three
    ''' values.
    ''' </summary>
    Private Sub OptionSTL_PC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionSTL_PC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STLExportPC", CStr(Val(OptionSTL_PC.Checked)))
    End Sub

    Private Sub OptionSTL_UNIX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionSTL_UNIX.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STLExportUNIX", CStr(Val(OptionSTL_UNIX.Checked)))
    End Sub

    Private Sub OptionSTL_MAC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionSTL_MAC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STLExportMAC", CStr(Val(OptionSTL_MAC.Checked)))
    End Sub

    Private Sub ToggleSTLInBinary_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleSTLInBinary.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STLExportBinary", CStr(Val(ToggleSTLInBinary.Checked)))
    End Sub

    Private Sub ToggleVRML2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRML2.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExport2", CStr(Val(ToggleVRML2.Checked)))
    End Sub

    Private Sub OptionVRML_PC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionVRML_PC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportPC", CStr(Val(OptionVRML_PC.Checked)))
    End Sub

    Private Sub OptionVRML_UNIX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionVRML_UNIX.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportUNIX", CStr(Val(OptionVRML_UNIX.Checked)))
    End Sub

    Private Sub OptionVRML_MAC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionVRML_MAC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportMAC", CStr(Val(OptionVRML_MAC.Checked)))
    End Sub

    Private Sub ToggleVRMLCamera_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLCamera.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLCamera", CStr(Val(ToggleVRMLCamera.Checked)))
    End Sub

    Private Sub ToggleVRMLLights_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLLights.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLLights", CStr(Val(ToggleVRMLLights.Checked)))
    End Sub

    Private Sub ToggleVRMLBackground_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLBackground.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLBackground", CStr(Val(ToggleVRMLBackground.Checked)))
    End Sub

    Private Sub ToggleVRMLConvex_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLConvex.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLConvex", CStr(Val(ToggleVRMLConvex.Checked)))
    End Sub

    Private Sub ToggleVRMLGroupBymaterial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLGroupBymaterial.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLGroupByMaterial", CStr(Val(ToggleVRMLGroupBymaterial.Checked)))
    End Sub

    Private Sub ToggleVRMLMinFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLMinFile.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLMinFile", CStr(Val(ToggleVRMLMinFile.Checked)))
    End Sub


    ''' <summary>
    ''' Stored under VRMLGZIP, separately from VRMLMinFile.
    ''' </summary>
    Private Sub ToggleVRMLGZIP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLGZIP.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLGZIP", CStr(Val(ToggleVRMLGZIP.Checked)))
    End Sub


    ''' <summary>
    ''' Unlike most handlers, only the write is skipped under m_bDontUpdate. The enabling below
    ''' still runs, so controls that depend on the textures option follow its state even while
    ''' settings are being loaded.
    ''' </summary>
    Private Sub ToggleVRMLTextures_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLTextures.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTextures", CStr(Val(ToggleVRMLTextures.Checked)))
        End If

        ToggleVRMLImagesDirectory.Enabled = ToggleVRMLTextures.Checked
        ToggleVRMLRedimPixel.Enabled = ToggleVRMLTextures.Checked
        ' The pixel box needs both options: textures on and resizing on. With textures off it is
        ' disabled whatever ToggleVRMLRedimPixel holds.
        If ToggleVRMLTextures.Checked = False Then
            txtPixel.Enabled = False
        Else
            txtPixel.Enabled = ToggleVRMLRedimPixel.Checked
        End If

        ToggleVRMLList.Enabled = ToggleVRMLTextures.Checked
        lblConvert.Enabled = ToggleVRMLTextures.Checked
        ComboVRMLConvert.Enabled = ToggleVRMLTextures.Checked
        lblImagesTo.Enabled = ToggleVRMLTextures.Checked
        ComboImgFormat.Enabled = ToggleVRMLTextures.Checked
        lblQuality.Enabled = ToggleVRMLTextures.Checked
        txtQuality.Enabled = ToggleVRMLTextures.Checked
        lblPixelSquare.Enabled = ToggleVRMLTextures.Checked

    End Sub

    ''' <summary>
    ''' Stored under VRMLImagesDirectory; this control is enabled only while textures are on.
    ''' </summary>
    Private Sub ToggleVRMLImagesDirectory_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLImagesDirectory.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLImagesDirectory", CStr(Val(ToggleVRMLImagesDirectory.Checked)))
    End Sub

    ''' <summary>
    ''' The write is skipped under m_bDontUpdate, but the pixel box and its label still follow the
    ''' resizing option.
    ''' </summary>
    Private Sub ToggleVRMLRedimPixel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLRedimPixel.CheckedChanged
        If Not m_bDontUpdate Then
            SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLRedimPixel", CStr(Val(ToggleVRMLRedimPixel.Checked)))
        End If
        txtPixel.Enabled = ToggleVRMLRedimPixel.Checked

        lblPixelSquare.Enabled = ToggleVRMLRedimPixel.Checked
    End Sub

    ''' <summary>
    ''' The key name VRMLTxtList differs from the control name.
    ''' </summary>
    Private Sub ToggleVRMLList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleVRMLList.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTxtList", CStr(Val(ToggleVRMLList.Checked)))
    End Sub

    Private Sub ComboVRMLConvert_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboVRMLConvert.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLConvert", CStr(ComboVRMLConvert.SelectedIndex))
    End Sub

    Private Sub ComboImgFormat_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboImgFormat.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLImgFormat", CStr(ComboImgFormat.SelectedIndex))
    End Sub

    ''' <summary>
    ''' The raw text is stored without parsing, and each change, including each keystroke, writes
    ''' the whole current text.
    ''' </summary>
    Private Sub txtPixel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPixel.TextChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "PixelSquare", txtPixel.Text)
    End Sub

    ''' <summary>
    ''' Stored as typed, like PixelSquare; no range check happens here.
    ''' </summary>
    Private Sub txtQuality_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuality.TextChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "QualityImg", txtQuality.Text)
    End Sub

    'OBJ Export (Change)
    Private Sub ToggleOBJ_OutputMaterialFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleOBJ_OutputMaterialFile.CheckedChanged
        ' The manifest option depends on the material file option and is cleared when that option
        ' is off. This runs before the m_bDontUpdate check, so loaded settings also apply it.
        ' Clearing the manifest check raises that control's own CheckedChanged event.
        ToggleOBJ_WriteManifest.Enabled = ToggleOBJ_OutputMaterialFile.Checked
        If ToggleOBJ_OutputMaterialFile.Checked = False Then ToggleOBJ_WriteManifest.Checked = False
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJOutputMaterialFile", CStr(Val(ToggleOBJ_OutputMaterialFile.Checked)))
    End Sub

    ''' <summary>
    ''' The OBJ PC, UNIX and MAC choices are stored under separate keys, like those for STL and
    ''' VRML.
    ''' </summary>
    Private Sub OptionOBJ_PC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionOBJ_PC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJExportPC", CStr(Val(OptionOBJ_PC.Checked)))
    End Sub

    Private Sub OptionOBJ_UNIX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionOBJ_UNIX.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJExportUNIX", CStr(Val(OptionOBJ_UNIX.Checked)))
    End Sub

    Private Sub OptionOBJ_MAC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionOBJ_MAC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJExportMAC", CStr(Val(OptionOBJ_MAC.Checked)))
    End Sub

    ''' <summary>
    ''' Stored under OBJGroupByMaterial, apart from the VRMLGroupByMaterial key of the VRML tab.
    ''' </summary>
    Private Sub ToggleOBJ_GroupByMaterial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleOBJ_GroupByMaterial.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "OBJGroupByMaterial", CStr(Val(ToggleOBJ_GroupByMaterial.Checked)))
    End Sub
End Class
