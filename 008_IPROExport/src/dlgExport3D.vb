' A modal export dialog that writes the active 3D document, or its selected elements, to one or
' more neutral formats, each with options kept in the per-user settings store. Each entry of the
' checked format list matches the tab page at the same index, and that index also picks the branch
' in ExportElement. getDialogSettings pushes stored values into the controls with m_bDontUpdate
' raised, so the change handlers do not write them straight back. Export runs ExportElement once
' per element. For each checked format it reloads that format's settings, configures the
' application's export setups, picks a free file name and temporarily renames or repositions the
' element around the export call.
Imports CIAOCAD = Interop.ICApiIronCAD
Imports ICAOCommon
Imports ICAOCommon.ICMatrix4d
Imports System.Math
Imports System.Convert
Imports System.Runtime.InteropServices.Marshal

Public Class dlgExport3D
    ''' <summary>
    ''' Raised only inside getDialogSettings; while it is True the change handlers skip SaveSetting,
    ''' so loading a stored value never rewrites the store or files an output folder under the wrong
    ''' format index.
    ''' </summary>
    Private m_bDontUpdate As Boolean

    Private m_objICApp As Object
    ''' <summary>
    ''' Host application object; Load and every export read ActiveDoc from it, so it must be
    ''' assigned through ICBaseApp before the form is shown.
    ''' </summary>
    Private m_cIZBaseApp As CIAOCAD.IZBaseApp

    ''' <summary>
    ''' Write-only injection point for the host application; the dialog never creates one itself.
    ''' </summary>
    Public WriteOnly Property ICBaseApp() As CIAOCAD.IZBaseApp
        Set(ByVal value As CIAOCAD.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    ''' <summary>
    ''' Runs before InitializeComponent, so any language it selects is already in effect when the
    ''' designer code builds the controls.
    ''' </summary>
    Sub New()

        ' Translate interface
        Utils.setActiveLanguage()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Order matters: the combos are filled before getDialogSettings(0) assigns their SelectedIndex
    ''' values, and the format list must exist before its check states are read to pick the first
    ''' tab.
    ''' </summary>
    Private Sub dlgExport3D_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strFilePath As String
        Dim i As Integer

        ' A stored position past the right or bottom edge of every screen is moved to half the
        ' primary screen's width or height. A position above or left of every screen is pulled
        ' back inside them.
        Me.Top = Val(GetSetting("IronPROXT-IPROExport", "DialogExport", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROExport", "DialogExport", "Left", Me.Left))
        '  Check if 0 then will be in OutSideWindows
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        ' The fallback uses the primary screen size, so a window saved on a detached monitor
        ' reopens roughly mid-screen on the primary one.
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        ' The virtual screen origin can be negative when a monitor sits left of or above the
        ' primary one, so the clamp compares against X and Y rather than zero.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y


        ' Populate the combo datafield and datavalue
        ComboACISVersion.Items.Clear()
        ' Each item pairs the API enum value (read back later as SelectedItem.DataValue) with its
        ' display text. Only SelectedIndex is persisted, so reordering or inserting items here
        ' silently remaps every stored choice.
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_20, "ACIS 2.0")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_21, "ACIS 2.1")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_30, "ACIS 3.0")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_40, "ACIS 4.0")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_50, "ACIS 5.0")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_60, "ACIS 6.0")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_70, "ACIS 7.0")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_R12, "ACIS R12")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_R14, "ACIS R14")
        'version 8
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_R16, "ACIS R16")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_R17, "ACIS R17")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_R18, "ACIS R18")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_R19, "ACIS R19")
        ComboACISVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_SAT_R21, "ACIS R21")

        ' Same scheme as the first combo: the saved ParasolidVersion setting is a position in this
        ' list, not the enum value.
        ComboParasolidVersion.Items.Clear()
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_80, "Parasolid  8.0")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_90, "Parasolid  9.0")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_100, "Parasolid 10.0")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_110, "Parasolid 11.0")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_120, "Parasolid 12.0")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_132, "Parasolid 13.2")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_151, "Parasolid 15.1")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_160, "Parasolid 16.0")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_171, "Parasolid 17.1")
        'Version 8
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_190, "Parasolid 19.0")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_191, "Parasolid 19.1")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_210, "Parasolid 21.0")
        ComboParasolidVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_X_T_221, "Parasolid 22.1")


        ' Index 0 (AP203) is the default when no STEPVersion has been stored.
        ComboStepVersion.Items.Clear()
        ComboStepVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_STEP, "STEP AP203")
        ComboStepVersion.Items.Add(CIAOCAD.eZModelType.Z_MODEL_STEP214, "STEP AP214")

        '---step Unit
        ComboStepUnit.Items.Clear()
        ' ExportElement copies the DataValue of the chosen unit into StepExportSetup.ExportUnit;
        ' index 0, millimetres, is the default.
        ComboStepUnit.Items.Add(CIAOCAD.eZSTEPExportUnit.Z_STEPUnitLngMillimeter, "mm")
        ComboStepUnit.Items.Add(CIAOCAD.eZSTEPExportUnit.Z_STEPUnitLngCentimeter, "cm")
        ComboStepUnit.Items.Add(CIAOCAD.eZSTEPExportUnit.Z_STEPUnitLngMeter, "m")
        ComboStepUnit.Items.Add(CIAOCAD.eZSTEPExportUnit.Z_STEPUnitLngFoot, "ft")
        ComboStepUnit.Items.Add(CIAOCAD.eZSTEPExportUnit.Z_STEPUnitLngInch, "inches")

        ' The DataValue is passed to IgesExportSetup.CustomizationFavor; display texts are free
        ' labels and do not affect the value.
        ComboCustomIGES.Items.Clear()
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_STANDARD, "Standard")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_ANSYS, "ANSYS")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_AUTOCAD, "AutoCAD")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_COSMOS, "Cosmos")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_ESPRIT, "Esprit")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_JAMA_IS, "JAMA IS")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_MASTERCAM, "MasterCAM")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_MSC_NASTRAN, "MSC NAstran")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_PROCAM, "PROCam")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_PROE, "PRO-E")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_SDRC, "SDRC")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_SMARTCAM, "StartCAM")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_SURFCAM, "SurfCAM")
        ComboCustomIGES.Items.Add(CIAOCAD.eZIgesCustomizationFavor.Z_IGES_WORKING_MODEL, "Working Model")

        ' Display texts come from resources, so this list is translated while the enum values stay
        ' fixed.
        ComboVRMLConvert.Items.Clear()
        ComboVRMLConvert.Items.Add(CIAOCAD.eZTextureConvertType.Z_CONVERT_ALL, My.Resources.SN_ALL)
        ComboVRMLConvert.Items.Add(CIAOCAD.eZTextureConvertType.Z_CONVERT_UNSUPPORTED, My.Resources.SN_UNSUPPORTED)

        ComboImgFormat.Items.Clear()
        ComboImgFormat.Items.Add(CIAOCAD.eZVRMImageExportType.Z_VRM_TO_JPEG, "JPEG")
        ComboImgFormat.Items.Add(CIAOCAD.eZVRMImageExportType.Z_VRM_TO_GIF, "GIF")
        ComboImgFormat.Items.Add(CIAOCAD.eZVRMImageExportType.Z_VRM_TO_PNG, "PNG")

        ' populate Listview
        populateListFormat()

        ' Get the registry params
        getDialogSettings(0)

        ' Selects the tab of the first checked format and enables Export; with nothing checked,
        ' Export keeps its designer state and the tab stays where it was.
        For i = 0 To ListFormat.Items.Count - 1
            If ListFormat.GetItemCheckState(i) = CheckState.Checked Then
                btnExport.Enabled = True
                TabFormat.SelectedIndex = i
                Exit For
            End If
        Next

        ' The document name is used as a file path; only a name containing ".ics" is treated as
        ' saved to a native file, which is what keeping output beside it needs.
        strFilePath = m_cIZBaseApp.ActiveDoc.Name

        ' Without a native file there is no folder to export beside, so the toggle is forced off
        ' and locked, and ExportElement will always use txtDir.
        If strFilePath.Contains(".ics") Then
            ToggleKeepInNativeFolder.Enabled = True
        Else
            ToggleKeepInNativeFolder.Checked = False
            ToggleKeepInNativeFolder.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Only the window position is saved on close; option values are saved as they change and
    ''' format check states only when Export runs.
    ''' </summary>
    Private Sub dlgExport3D_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        SaveSetting("IronPROXT-IPROExport", "DialogExport", "Top", Me.Top)
        SaveSetting("IronPROXT-IPROExport", "DialogExport", "Left", Me.Left)
    End Sub

    ''' <summary>
    ''' Recomputes whether any format will be checked once this change lands, and enables Export
    ''' only in that case.
    ''' </summary>
    Private Sub ListFormat_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListFormat.ItemCheck
        Dim i As Integer

        btnExport.Enabled = False

        ' Example: three formats with only item 1 checked; unchecking item 1 finds item 0
        ' unchecked, sees NewValue Unchecked for item 1 and item 2 unchecked, so Export stays
        ' disabled.
        For i = 0 To ListFormat.Items.Count - 1
            '-- The next call will not yet take account of the item being checked
            If i = e.Index Then
                ' ItemCheck fires before the list updates its state, so the pending value has to
                ' come from e.NewValue for the item being changed.
                If e.NewValue = CheckState.Checked Then
                    btnExport.Enabled = True
                    Exit For
                End If
            Else
                If ListFormat.GetItemCheckState(i) = CheckState.Checked Then
                    btnExport.Enabled = True
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads the controls for the selected format, which matters for the two per-format keys
    ''' (output folder and keep-in-native-folder), then brings the matching tab forward.
    ''' </summary>
    Private Sub ListFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListFormat.SelectedIndexChanged
        getDialogSettings(ListFormat.SelectedIndex)
        TabFormat.SelectedIndex = ListFormat.SelectedIndex
    End Sub

    ''' <summary>
    ''' Mirrors the list selection so clicking a tab also reloads that format's settings through
    ''' ListFormat_SelectedIndexChanged.
    ''' </summary>
    Private Sub TabFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabFormat.SelectedIndexChanged
        ListFormat.SelectedIndex = TabFormat.SelectedIndex
    End Sub

    ''' <summary>
    ''' The combo handlers store SelectedIndex as text in the shared "DlgExport" section;
    ''' getDialogSettings reads it back with Val.
    ''' </summary>
    Private Sub ComboACISVersion_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboACISVersion.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "ACISVersion", CStr(ComboACISVersion.SelectedIndex))
    End Sub

    Private Sub ComboParasolidVersion_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboParasolidVersion.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "ParasolidVersion", CStr(ComboParasolidVersion.SelectedIndex))
    End Sub

    Private Sub ComboStepVersion_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboStepVersion.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPVersion", CStr(ComboStepVersion.SelectedIndex))
    End Sub

    Private Sub ComboStepUnit_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboStepUnit.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPUnit", CStr(ComboStepUnit.SelectedIndex))
    End Sub

    Private Sub ToggleSTEPFixNames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleSTEPFixNames.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        ' The toggle handlers store Val of the Boolean; getDialogSettings reads it with
        ' CBool(Val(...)), so any nonzero stored value comes back as checked.
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPFixNames", Val(ToggleSTEPFixNames.Checked))
    End Sub

    Private Sub ToggleSTEPAbsolutePosition_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleSTEPAbsolutePosition.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STEPAbsolutePosition", Val(ToggleSTEPAbsolutePosition.Checked))
    End Sub

    Private Sub ToggleIGESAbsolutePosition_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleIGESAbsolutePosition.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESAbsolutePosition", Val(ToggleIGESAbsolutePosition.Checked))
    End Sub

    Private Sub ComboCustomIGES_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomIGES.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESCustom", CStr(ComboCustomIGES.SelectedIndex))
    End Sub

    Private Sub OptionIGESExportTrimSurf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionIGESExportTrimSurf.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportTrimmedSurfaces", Val(OptionIGESExportTrimSurf.Checked))
    End Sub
    Private Sub OptionIGESExportCurves_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionIGESExportCurves.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportCurves", Val(OptionIGESExportCurves.Checked))
    End Sub
    Private Sub OptionIGESExportSolid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionIGESExportSolid.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportSolid", Val(OptionIGESExportSolid.Checked))
    End Sub

    Private Sub ToggleExportAsNurbs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleIGESExportNURBS.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportAsNURBS", Val(ToggleIGESExportNURBS.Checked))
    End Sub

    Private Sub OptionSTL_PC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionSTL_PC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STLExportPC", Val(OptionSTL_PC.Checked))
    End Sub

    Private Sub OptionSTL_UNIX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionSTL_UNIX.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STLExportUNIX", Val(OptionSTL_UNIX.Checked))
    End Sub

    Private Sub OptionSTL_MAC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionSTL_MAC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STLExportMAC", Val(OptionSTL_MAC.Checked))
    End Sub

    Private Sub ToggleSTLInBinary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleSTLInBinary.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "STLExportBinary", Val(ToggleSTLInBinary.Checked))
    End Sub

    Private Sub ToggleVRML2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRML2.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExport2", Val(ToggleVRML2.Checked))
    End Sub

    Private Sub OptionVRML_PC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionVRML_PC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportPC", Val(OptionVRML_PC.Checked))
    End Sub

    Private Sub OptionVRML_UNIX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionVRML_UNIX.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportUNIX", Val(OptionVRML_UNIX.Checked))
    End Sub

    Private Sub OptionVRML_MAC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionVRML_MAC.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportMAC", Val(OptionVRML_MAC.Checked))
    End Sub

    Private Sub ToggleVRMLCamera_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLCamera.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLCamera", Val(ToggleVRMLCamera.Checked))
    End Sub

    Private Sub ToggleVRMLLights_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLLights.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLLights", Val(ToggleVRMLLights.Checked))
    End Sub

    Private Sub ToggleVRMLBackground_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLBackground.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLBackground", Val(ToggleVRMLBackground.Checked))
    End Sub

    Private Sub ToggleVRMLConvex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLConvex.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLConvex", Val(ToggleVRMLConvex.Checked))
    End Sub

    Private Sub ToggleVRMLGroupBymaterial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLGroupBymaterial.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLGroupByMaterial", Val(ToggleVRMLGroupBymaterial.Checked))
    End Sub

    Private Sub ToggleVRMLMinFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLMinFile.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLMinFile", Val(ToggleVRMLMinFile.Checked))
    End Sub

    Private Sub ToggleVRMLGZIP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLGZIP.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLGZIP", Val(ToggleVRMLGZIP.Checked))
    End Sub

    Private Sub ToggleVRMLTextures_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLTextures.CheckedChanged
        ' The save is guarded, but the enabling below is not, so getDialogSettings still sets the
        ' texture sub-controls to match the loaded value.
        If Not m_bDontUpdate Then SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTextures", Val(ToggleVRMLTextures.Checked))
        ToggleVRMLImagesDirectory.Enabled = ToggleVRMLTextures.Checked
        ToggleVRMLRedimPixel.Enabled = ToggleVRMLTextures.Checked
        ' The pixel box needs both textures and resizing: textures off always disables it, and
        ' with textures on it follows the resize toggle.
        If ToggleVRMLTextures.Checked = False Then txtPixel.Enabled = False Else txtPixel.Enabled = ToggleVRMLRedimPixel.Checked
        ToggleVRMLList.Enabled = ToggleVRMLTextures.Checked
        lblConvert.Enabled = ToggleVRMLTextures.Checked
        ComboVRMLConvert.Enabled = ToggleVRMLTextures.Checked
        lblImagesTo.Enabled = ToggleVRMLTextures.Checked
        ComboImgFormat.Enabled = ToggleVRMLTextures.Checked
        lblQuality.Enabled = ToggleVRMLTextures.Checked
        txtQuality.Enabled = ToggleVRMLTextures.Checked
        lblPixelSquare.Enabled = ToggleVRMLTextures.Checked
    End Sub

    Private Sub ToggleVRMLImagesDirectory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLImagesDirectory.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLImagesDirectory", Val(ToggleVRMLImagesDirectory.Checked))
    End Sub

    Private Sub ToggleVRMLRedimPixel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLRedimPixel.CheckedChanged
        ' Enabling runs even during loading so the pixel box follows the stored resize state; the
        ' textures handler applies the extra textures condition.
        If Not m_bDontUpdate Then SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLRedimPixel", Val(ToggleVRMLRedimPixel.Checked))
        txtPixel.Enabled = ToggleVRMLRedimPixel.Checked
        lblPixelSquare.Enabled = ToggleVRMLRedimPixel.Checked
    End Sub

    Private Sub ToggleVRMLList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleVRMLList.CheckedChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTxtList", Val(ToggleVRMLList.Checked))
    End Sub

    Private Sub ComboVRMLConvert_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboVRMLConvert.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLConvert", CStr(ComboVRMLConvert.SelectedIndex))
    End Sub

    Private Sub ComboImgFormat_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboImgFormat.ValueChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "VRMLImgFormat", CStr(ComboImgFormat.SelectedIndex))
    End Sub

    Private Sub txtPixel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPixel.TextChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "PixelSquare", txtPixel.Text)
    End Sub

    Private Sub txtQuality_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQuality.TextChanged
        If m_bDontUpdate Then Exit Sub
        SaveSetting("IronPROXT-IPROExport", "DlgExport", "QualityImg", txtQuality.Text)
    End Sub

    Private Sub txtDir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDir.TextChanged
        If m_bDontUpdate Then Exit Sub
        ' An empty folder is never stored. The key section carries the selected format index, e.g.
        ' "DlgExport3" for IGES, so each format keeps its own output folder.
        If txtDir.Text <> "" Then SaveSetting("IronPROXT-IPROExport", "DlgExport" & ListFormat.SelectedIndex, "OutputDir", txtDir.Text)
    End Sub

    Private Sub ToggleKeepInNativeFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleKeepInNativeFolder.CheckedChanged
        ' The folder box and Browse button are disabled whenever output goes beside the native
        ' file, including when the value is being loaded.
        If ToggleKeepInNativeFolder.Checked Then
            txtDir.Enabled = False
            BtnBrowse.Enabled = False
        Else
            txtDir.Enabled = True
            BtnBrowse.Enabled = True
        End If

        If m_bDontUpdate Then Exit Sub
        ' Stored per format next to OutputDir; getDialogSettings only honours it while the toggle
        ' is enabled.
        SaveSetting("IronPROXT-IPROExport", "DlgExport" & ListFormat.SelectedIndex, "UseOutputDir", CStr(Val(ToggleKeepInNativeFolder.Checked)))
    End Sub

    ''' <summary>
    ''' A cancelled dialog or an empty path leaves txtDir unchanged; a new path raises
    ''' txtDir_TextChanged, which saves it for the current format.
    ''' </summary>
    Private Sub BtnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        Dim strDirSaveTo As String

        FolderBrowserDialog.Description = My.Resources.SN_EXPORTFOLDER
        If FolderBrowserDialog.ShowDialog() = DialogResult.OK Then
            strDirSaveTo = FolderBrowserDialog.SelectedPath
            If strDirSaveTo <> "" Then txtDir.Text = strDirSaveTo
        End If
    End Sub

    ''' <summary>
    ''' Shows license information for the add-in, using the license file found in the folder that
    ''' GetAppFolder returns.
    ''' </summary>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim objLic As IPROMain.IPROLic

        objLic = New IPROMain.IPROLic(m_cIZBaseApp)
        objLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        objLic = Nothing
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Exports, saves the format check states and closes the dialog, all in one click; the close
    ''' happens whatever the exports did.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim cIZSceneDoc As CIAOCAD.IZSceneDoc
        Dim cIZSelMgr As CIAOCAD.IZSelectionMgr
        Dim cIZElement As CIAOCAD.IZElement
        Dim cIZElementArray As CIAOCAD.IZArray
        Dim iElementArraySize As Long
        Dim i As Integer

        cIZSceneDoc = m_cIZBaseApp.ActiveDoc
        cIZSelMgr = cIZSceneDoc.SelectionMgr
        Me.Cursor = Cursors.WaitCursor

        ' With no selection manager nothing is exported, but the settings are still saved and the
        ' dialog still closes.
        If cIZSelMgr Is Nothing = False Then

            iElementArraySize = 0
            cIZElement = Nothing

            ' Count and Get fill their arguments by reference instead of returning values.
            cIZElementArray = cIZSelMgr.GetSelectedElementsZArray()
            cIZElementArray.Count(iElementArraySize)

            ' Each selected element is exported separately, and each gets its own file per checked
            ' format.
            If iElementArraySize > 0 Then
                For i = 0 To iElementArraySize - 1
                    cIZElementArray.Get(i, cIZElement)
                    ExportElement(cIZElement)
                Next i
            Else ' if nothing was selected we take the assembly/part...
                ' With an empty selection the document's top element is exported, so the whole
                ' part or assembly becomes one file per format.
                cIZElement = cIZSceneDoc.GetTopElement()

                ExportElement(cIZElement)
            End If


        End If

        ' Check states are saved only here, so formats checked and then cancelled are not
        ' remembered.
        SaveSettings()
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes each format's CheckState as its numeric text, e.g. Checked becomes "1", which
    ''' populateListFormat turns back into True with CBool.
    ''' </summary>
    Private Sub SaveSettings()
        Dim i As Integer

        For i = 0 To ListFormat.Items.Count - 1
            SaveSetting("IronPROXT-IPROExport", "DlgExport", "Type" & i, CStr(ListFormat.GetItemCheckState(i)))
        Next i

    End Sub

    ''' <summary>
    ''' Loads stored values into every option control; iindex only selects the section for the
    ''' output folder and the keep-in-native-folder toggle, all other options are shared across
    ''' formats.
    ''' </summary>
    Private Sub getDialogSettings(ByVal iindex As Integer)
        ' Raised for the whole load so the change handlers raised by these assignments do not save
        ' the values back.
        m_bDontUpdate = True
        Try
            ' Defaults to "C:\Temp" when the format has no stored folder yet.
            txtDir.Text = GetSetting("IronPROXT-IPROExport", "DlgExport" & iindex, "OutputDir", "C:\Temp")
            ' Load disables the toggle for a document without a file; it then stays cleared.
            ToggleKeepInNativeFolder.Checked = ToggleKeepInNativeFolder.Enabled AndAlso CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport" & iindex, "UseOutputDir", "0")))

            ' A stored index outside the combo's range raises an exception; the Catch below then
            ' skips every later assignment, leaving those controls as they were.
            ComboACISVersion.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "ACISVersion", "0"))
            ComboParasolidVersion.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "ParasolidVersion", "0"))
            ComboStepVersion.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STEPVersion", "0"))
            ComboStepUnit.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STEPUnit", "0"))
            ToggleSTEPFixNames.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STEPFixNames", "0")))
            ToggleSTEPAbsolutePosition.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STEPAbsolutePosition", "0")))
            ComboCustomIGES.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESCustom", "0"))
            OptionIGESExportCurves.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportCurves", "0")))
            OptionIGESExportSolid.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportSolid", "0")))
            OptionIGESExportTrimSurf.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportTrimmedSurfaces", "0")))
            ToggleIGESExportNURBS.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESExportAsNURBS", "0")))
            ToggleIGESAbsolutePosition.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "IGESAbsolutePosition", "0")))
            OptionSTL_MAC.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STLExportMAC", "0")))
            OptionSTL_PC.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STLExportPC", "0")))
            OptionSTL_UNIX.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STLExportUNIX", "0")))
            ToggleSTLInBinary.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "STLExportBinary", "0")))
            OptionVRML_MAC.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportMAC", "0")))
            OptionVRML_PC.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportPC", "0")))
            OptionVRML_UNIX.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExportUNIX", "0")))
            ToggleVRML2.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLExport2", "0")))
            ToggleVRMLCamera.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLCamera", "0")))
            ToggleVRMLLights.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLLights", "0")))
            ToggleVRMLBackground.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLBackground", "0")))
            ToggleVRMLConvex.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLConvex", "0")))
            ToggleVRMLMinFile.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLMinFile", "0")))
            ToggleVRMLGroupBymaterial.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLGroupByMaterial", "0")))
            ToggleVRMLGZIP.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLGZIP", "0")))
            ' Setting this raises the textures handler, which enables or disables the texture
            ' sub-controls even while saving is suppressed.
            ToggleVRMLTextures.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTextures", "0")))
            ToggleVRMLImagesDirectory.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLImagesDirectory", "0")))
            ToggleVRMLRedimPixel.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLRedimPixel", "0")))
            ToggleVRMLList.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLTxtList", "0")))

            ' Text defaults: 128 for the pixel box and 50 for image quality; ExportElement
            ' converts both with Val, so non-numeric text becomes 0.
            txtPixel.Text = GetSetting("IronPROXT-IPROExport", "DlgExport", "PixelSquare", "128")
            txtQuality.Text = GetSetting("IronPROXT-IPROExport", "DlgExport", "QualityImg", "50")

            ComboVRMLConvert.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLConvert", "0"))
            ComboImgFormat.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport", "DlgExport", "VRMLImgFormat", "0"))

        Catch ex As Exception

        End Try
        ' Reset after the Try so later user changes are saved again even when loading failed part
        ' way.
        m_bDontUpdate = False
    End Sub

    ''' <summary>
    ''' Builds the format list from the tab captions, one entry per tab in the same order, which is
    ''' what lets list index, tab index and ExportElement's Select Case share one numbering.
    ''' </summary>
    Private Sub populateListFormat()
        Dim i As Integer

        For i = 0 To TabFormat.TabCount - 1
            With Me.ListFormat
                .Items.Add(TabFormat.TabPages.Item(i).Text)
            End With
        Next

        For i = 0 To ListFormat.Items.Count - 1
            ' The default "0" makes a never-saved format unchecked; a stored "1" from SaveSettings
            ' comes back checked.
            ListFormat.SetItemChecked(i, CBool(GetSetting("IronPROXT-IPROExport", "DlgExport", "Type" & i, CStr(0))))
        Next i
    End Sub

    ''' <summary>
    ''' Returns the add-in install folder from the per-user registry "ApplDir" value, or a fixed
    ''' fallback when any key along the path is missing or the value is empty.
    ''' </summary>
    Private Function GetAppFolder() As String
        Dim objSoftWare As Microsoft.Win32.RegistryKey
        Dim objFR As Microsoft.Win32.RegistryKey
        Dim objIPRO As Microsoft.Win32.RegistryKey
        Dim strFolder As String

        objSoftWare = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        ' Init folder
        strFolder = Nothing
        ' Each key level is opened only if the one above exists, so a missing key leaves strFolder
        ' as Nothing, which the empty-string test below treats as empty.
        If objSoftWare Is Nothing = False Then
            objFR = objSoftWare.OpenSubKey("Prirevo")
            If objFR Is Nothing = False Then
                objIPRO = objFR.OpenSubKey("IronPROXT")
                If objIPRO Is Nothing = False Then
                    strFolder = objIPRO.GetValue("ApplDir")
                End If
            End If
        End If

        ' If no filefolder in regitery, try the normal location
        If strFolder = "" Then strFolder = "C:\IronPROXT\"

        ' Return folder
        GetAppFolder = strFolder

    End Function

    ''' <summary>
    ''' Exports one element to every checked format. It returns False for an element type it cannot
    ''' export. Otherwise it returns True once any checked format has been processed, even if the
    ''' export call itself showed an error.
    ''' </summary>
    Private Function ExportElement(ByVal cIZElm As CIAOCAD.IZElement) As Boolean
        Dim strDirSaveTo As String
        Dim iType As Integer
        Dim imp As CIAOCAD.eZModelType
        Dim extension As String = ""
        Dim strBasename As String
        Dim extFile As String
        Dim iNbElement As Integer

        Dim cIZPart As CIAOCAD.IZPart = Nothing
        Dim cIZAssembly As CIAOCAD.IZAssembly = Nothing
        Dim strDirTarget As String = ""

        Dim bFixValue As Boolean
        Dim bAbsPosition As Boolean

        ' Assemblies and elements of unknown type go through the assembly interface and parts
        ' through the part interface; exactly one of the two references is set for the later
        ' Export call.
        If cIZElm.Type = CIAOCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            cIZAssembly = cIZElm
            strBasename = cIZElm.Name
        ElseIf cIZElm.Type = CIAOCAD.eZElementType.Z_ELEMENT_UNKNOWN Then
            ' extract the old way all
            '  - the Part joint to parts, position  (SAT and PART)
            ' and put it in a IZAssembly
            cIZAssembly = cIZElm
            ' An element of unknown type has no usable name, so the owning document's file name is
            ' used, e.g. "C:\Work\Frame.ics" gives "Frame".
            strBasename = IO.Path.GetFileNameWithoutExtension(cIZElm.OwningDoc.Name)

        ElseIf (cIZElm.Type = CIAOCAD.eZElementType.Z_ELEMENT_PART) Or (cIZElm.Type = CIAOCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART) Then
            ' Sheet-metal parts are exported through the same part interface as plain parts.
            cIZPart = cIZElm
            strBasename = cIZElm.Name
        Else
            ' Any other element type, e.g. a single feature, produces no file and reports False to
            ' the caller.
            ExportElement = False
            Exit Function
        End If

        'Cleanup of the name of element
        strBasename = strBasename.Replace(".", "")
        ' Removes the characters not allowed in Windows file names; dots are removed too. Example:
        ' "Bracket v1.2: left" becomes "Bracket v12 left".
        strBasename = strBasename.Replace("/", "")
        strBasename = strBasename.Replace(":", "")
        strBasename = strBasename.Replace("*", "")
        strBasename = strBasename.Replace("?", "")
        strBasename = strBasename.Replace(">", "")
        strBasename = strBasename.Replace("<", "")
        strBasename = strBasename.Replace("|", "")
        strBasename = strBasename.Replace("\", "")
        strBasename = strBasename.Replace("""", "")

        ' Formats are walked in list order, so one element can produce several files, one per
        ' checked format.
        For iType = 0 To ListFormat.Items.Count - 1
            bFixValue = False
            bAbsPosition = False

            If ListFormat.GetItemCheckState(iType) = CheckState.Checked Then

                ' Reloads this format's stored settings into the controls, so the output folder
                ' and keep-in-native-folder choice below are the ones saved for iType, not for the
                ' tab on screen.
                getDialogSettings(iType)
                ' Set value according to which type we use (consecutive dialog pages)
                Select Case iType
                    Case 0
                        ' DataValue holds the enum value given when the combo was filled; Val
                        ' turns it into the model type passed to Export.
                        imp = Val(ComboACISVersion.SelectedItem.DataValue)
                        extension = ".Sat"
                    Case 1
                        'Parasolid Combo
                        imp = Val(ComboParasolidVersion.SelectedItem.DataValue)
                        extension = ".x_t"
                    Case 2
                        imp = Val(ComboStepVersion.SelectedItem.DataValue)
                        extension = ".stp"
                        bFixValue = ToggleSTEPFixNames.Checked
                        bAbsPosition = ToggleSTEPAbsolutePosition.Checked
                        ' STEP options are written into the application's shared export setup
                        ' before Export; SilentMode is turned on and is not turned off again here.
                        With CType(m_cIZBaseApp, CIAOCAD.IZBaseAppSetups)
                            .SilentMode = True
                            .StepExportSetup.ExportUnit = Val(ComboStepUnit.SelectedItem.DataValue)
                        End With
                    Case 3
                        imp = CIAOCAD.eZModelType.Z_MODEL_IGES
                        extension = ".igs"
                        With CType(m_cIZBaseApp, CIAOCAD.IZBaseAppSetups)
                            .SilentMode = True
                            .IgesExportSetup.AllSurfaceAsNurbs = ToggleIGESExportNURBS.Checked
                            .IgesExportSetup.CustomizationFavor = Val(ComboCustomIGES.SelectedItem.DataValue)
                            'Please note that Accis will output IGES file of desired type in returned IGES data
                            If OptionIGESExportSolid.Checked Then
                                ' Solid wins over trimmed surfaces, and curves is the fallback
                                ' when neither radio is checked.
                                .IgesExportSetup.OutputFormat = CIAOCAD.eZIgesOutputFormat.Z_IGES_SOLID
                            ElseIf OptionIGESExportTrimSurf.Checked Then
                                .IgesExportSetup.OutputFormat = CIAOCAD.eZIgesOutputFormat.Z_IGES_TRIMMED_SURFACE
                            Else
                                .IgesExportSetup.OutputFormat = CIAOCAD.eZIgesOutputFormat.Z_IGES_CURVE
                            End If
                            bAbsPosition = ToggleIGESAbsolutePosition.Checked
                        End With
                    ' Index 5 is STL and index 4 is VRML; the case order here is free, but the
                    ' numbers must match the tab order.
                    Case 5
                        imp = CIAOCAD.eZModelType.Z_MODEL_STEREOLITHOGRAPHY
                        extension = ".stl"
                        With CType(m_cIZBaseApp, CIAOCAD.IZBaseAppSetups)
                            .SilentMode = True
                            .StlExportSetup.Binary = ToggleSTLInBinary.Checked
                            ' End-of-line priority is PC, then Mac, with Unix as the fallback when
                            ' neither is checked.
                            If OptionSTL_PC.Checked Then
                                .StlExportSetup.EndOfLine = CIAOCAD.eZEndOfLineType.Z_PC
                            ElseIf OptionSTL_MAC.Checked Then
                                .StlExportSetup.EndOfLine = CIAOCAD.eZEndOfLineType.Z_MAC
                            Else
                                .StlExportSetup.EndOfLine = CIAOCAD.eZEndOfLineType.Z_UNIX
                            End If
                        End With
                    Case 4
                        imp = CIAOCAD.eZModelType.Z_MODEL_VRML
                        extension = ".wrl"
                        With CType(m_cIZBaseApp, CIAOCAD.IZBaseAppSetups)

                            .SilentMode = True

                            ' Same end-of-line priority as STL: PC, then Mac, otherwise Unix.
                            If OptionVRML_PC.Checked Then
                                .WrlExportSetup.EndOfLine = CIAOCAD.eZEndOfLineType.Z_PC
                            ElseIf OptionVRML_MAC.Checked Then
                                .WrlExportSetup.EndOfLine = CIAOCAD.eZEndOfLineType.Z_MAC
                            Else
                                .WrlExportSetup.EndOfLine = CIAOCAD.eZEndOfLineType.Z_UNIX
                            End If

                            ' Every VRML option is copied from the controls as getDialogSettings
                            ' just loaded them, whether or not the texture controls are enabled.
                            .WrlExportSetup.ConvertedImageType = Val(ComboImgFormat.SelectedItem.DataValue)
                            .WrlExportSetup.ExportGZIP = ToggleVRMLGZIP.Checked
                            .WrlExportSetup.GroupObjectsByMaterial = ToggleVRMLGroupBymaterial.Checked
                            ' Val of the text box, so "75" gives 75 and an empty or non-numeric
                            ' entry gives 0.
                            .WrlExportSetup.JpegQuality = Val(txtQuality.Text)
                            .WrlExportSetup.MakeAllPolygonsVertex = ToggleVRMLConvex.Checked
                            .WrlExportSetup.MaxPixelNumForResizeImage = Val(txtPixel.Text)
                            .WrlExportSetup.MinimizeFileSize = ToggleVRMLMinFile.Checked
                            .WrlExportSetup.OutputBackground = ToggleVRMLBackground.Checked
                            .WrlExportSetup.OutputCamera = ToggleVRMLCamera.Checked
                            .WrlExportSetup.OutputLights = ToggleVRMLLights.Checked
                            .WrlExportSetup.OutputTextureData = ToggleVRMLTextures.Checked
                            .WrlExportSetup.OutputTextureImage = ToggleVRMLImagesDirectory.Checked
                            .WrlExportSetup.OutputTextureManifest = ToggleVRMLList.Checked
                            .WrlExportSetup.ResizeImage = ToggleVRMLRedimPixel.Checked
                            .WrlExportSetup.TextureConvertType = Val(ComboVRMLConvert.SelectedItem.DataValue)
                            .WrlExportSetup.VRML20 = ToggleVRML2.Checked
                        End With
                    Case 6
                        ' 3D PDF needs an API version above 17; e.g. "18" passes and "17" does
                        ' not.
                        If Val(m_cIZBaseApp.ApiVersion) > 17 Then
                            imp = CIAOCAD.eZModelType.Z_MODEL_3DPDF
                            extension = ".pdf"
                        Else
                            ' Skips the file for this format entirely, so no folder is created and
                            ' no name is reserved.
                            Continue For
                        End If
                End Select

                ' Where to save the file
                If Not ToggleKeepInNativeFolder.Checked Then
                    ' The stored folder is created, including missing parent folders, when it does
                    ' not exist yet.
                    strDirTarget = txtDir.Text
                    If Not IO.Directory.Exists(strDirTarget) Then IO.Directory.CreateDirectory(strDirTarget)
                Else
                    strDirTarget = ""
                End If

                ' With which name
                Dim strFullfile As String

                ' With an empty target, FileInfo treats the document name as a path and its
                ' DirectoryName becomes the output folder.
                strFullfile = m_cIZBaseApp.ActiveDoc.Name

                If strDirTarget = "" Then
                    Dim objFileInfo As System.IO.FileInfo
                    objFileInfo = New System.IO.FileInfo(strFullfile)
                    strDirSaveTo = objFileInfo.DirectoryName
                Else
                    strDirSaveTo = strDirTarget
                End If

                ' Finds a free name by appending _1, _2, …; e.g. if "Frame.stp" and "Frame_1.stp"
                ' exist, extFile becomes "_2".
                iNbElement = 0
                extFile = ""
                ' The extension is used only for this existence check; Export receives the path
                ' without it.
                Do While IO.File.Exists(strDirSaveTo & "\" & strBasename & extFile & extension)
                    iNbElement = iNbElement + 1
                    extFile = "_" & iNbElement
                Loop

                Dim cIZMatrixPos As CIAOCAD.IZMathMatrix

                ' Renaming happens only for STEP with its fix-names toggle, and is undone after
                ' the export below.
                If bFixValue Then FixElementName(cIZElm)

                cIZMatrixPos = Nothing
                ' Absolute positioning applies to STEP and IGES; the returned matrix is the prior
                ' parent transform needed to undo it.
                If bAbsPosition Then
                    cIZMatrixPos = SetAbsolutePosition(cIZElm)
                End If

                'Export formats
                Try
                    ' Only one of the two references is set, so only one Export call runs per
                    ' format.
                    If cIZAssembly Is Nothing = False Then cIZAssembly.Export(strDirSaveTo & "\" & strBasename & extFile, imp)
                    If cIZPart Is Nothing = False Then cIZPart.Export(strDirSaveTo & "\" & strBasename & extFile, imp)
                Catch ex As Exception
                    ' An export error is shown, and the loop continues with the cleanup below and
                    ' the next format.
                    MessageBox.Show(ex.Message, "IPROExport", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                ' Runs even after a failed export because the Try above catches the error, so the
                ' element never keeps the temporary names.
                If bFixValue Then RestoreElementName(cIZElm)

                ' A Nothing matrix means SetAbsolutePosition failed before or while moving the
                ' element, so there is nothing to restore.
                If bAbsPosition Then
                    If cIZMatrixPos Is Nothing = False Then RestoreOriginalPosition(cIZElm, cIZMatrixPos)
                End If

                ' Set for each processed format; only a run where no checked format reaches this
                ' line leaves the result False.
                ExportElement = True

            End If

        Next iType

    End Function

    ''' <summary>
    ''' Moves the element so that its parent-relative transform equals its current world transform,
    ''' and returns the previous parent-relative transform so the caller can put it back.
    ''' </summary>
    Private Function SetAbsolutePosition(ByVal cIZElement As CIAOCAD.IZElement) As CIAOCAD.IZMathMatrix
        Dim cIZSceneElm As CIAOCAD.IZSceneElement
        Dim cIZMatrixElm As CIAOCAD.IZMathMatrix
        Dim cIZMatrixPos As CIAOCAD.IZMathMatrix

        cIZMatrixPos = Nothing

        Try
            ' The element must also be a scene element; if the cast or a transform call throws,
            ' the function returns Nothing.
            cIZSceneElm = cIZElement
            'ON PASSE DANS LE REPERE DE L'ASSEMBLAGE PARENT
            ' Donc si pièce déssinée dans l'assemblage elle doit garder la meme position qu'avant SANS JAMAIS CHANGER SA POSITION ABSOLUE DANS L'ESPACE
            cIZMatrixElm = cIZSceneElm.GetTransformToGlobal() 'MATRICE ABSOLUE(celle qu'on doit donner a notre pièce/assemblage)

            '-ON RECUPERE LA MATRICE DE TRANSFO ACTUELLE AVANT INTERVENTION.
            cIZMatrixPos = cIZSceneElm.GetTransformToParent()

            '-ON DONNE LA NOUVELLE POSITION RELATIVEMENT AU PARENT
            cIZSceneElm.SetTransformToParent(cIZMatrixElm)

        Catch ex As Exception
            ' Leaving here returns the function's default value, Nothing, even if the original
            ' matrix was already read.
            Exit Function
        End Try

        ' The caller passes this to RestoreOriginalPosition after the export.
        Return cIZMatrixPos

    End Function

    ''' <summary>
    ''' Puts back the parent-relative transform saved by SetAbsolutePosition; any error is
    ''' swallowed, so a failed restore is silent.
    ''' </summary>
    Private Sub RestoreOriginalPosition(ByVal cIZElement As CIAOCAD.IZElement, ByVal cIZMatrixPos As CIAOCAD.IZMathMatrix)
        Dim cIZSceneElm As CIAOCAD.IZSceneElement
        Try
            cIZSceneElm = cIZElement
            cIZSceneElm.SetTransformToParent(cIZMatrixPos)
        Catch ex As Exception
            'On ne fait rien
        End Try
    End Sub

    ''' <summary>
    ''' Replaces characters not wanted in STEP names with "_" on this element and, for assemblies
    ''' and unknown elements, on every descendant. Each renamed element keeps its old name in an
    ''' attribute so RestoreElementName can undo it.
    ''' </summary>
    Private Sub FixElementName(ByVal cIZElement As CIAOCAD.IZElement)
        Dim cIZAttrSet As CIAOCAD.IZAttributeSet = Nothing
        Dim cIZAttrMgr As CIAOCAD.IZAttributeMgr
        Dim strName As String
        Dim strNewName As String

        ' Elements whose name contains none of these characters are left untouched and get no
        ' attribute set, so the restore pass skips them.
        If cIZElement.Name.Contains("\") Or cIZElement.Name.Contains("<") Or cIZElement.Name.Contains(">") Or _
            cIZElement.Name.Contains("/") Or cIZElement.Name.Contains("?") Or cIZElement.Name.Contains(":") Or _
                cIZElement.Name.Contains(";") Or cIZElement.Name.Contains("*") Or cIZElement.Name.Contains("|") Or _
                    cIZElement.Name.Contains(",") Or cIZElement.Name.Contains("=") Or cIZElement.Name.Contains("'") Or cIZElement.Name.Contains("""") Then
            strName = cIZElement.Name
            strNewName = strName
            strNewName = strNewName.Replace("\", "_")
            strNewName = strNewName.Replace(">", "_")
            strNewName = strNewName.Replace("<", "_")
            strNewName = strNewName.Replace("/", "_")
            strNewName = strNewName.Replace("?", "_")
            strNewName = strNewName.Replace(":", "_")
            strNewName = strNewName.Replace(";", "_")
            strNewName = strNewName.Replace("*", "_")
            strNewName = strNewName.Replace("|", "_")
            strNewName = strNewName.Replace(",", "_")
            strNewName = strNewName.Replace("=", "_")
            strNewName = strNewName.Replace("'", "_")
            strNewName = strNewName.Replace("""", "_")

            ' Example: "A/B:1" becomes "A_B_1". Unlike the file base name, characters are replaced
            ' rather than removed, and dots are kept.
            cIZElement.Name = strNewName

            ' The original name is stored under the set "IPRO_NameOrg", key "IPRO_ElmName", which
            ' RestoreElementName reads back and then removes.
            cIZAttrMgr = cIZElement.AttributeMgr

            Try
                ' Looking up a set that does not exist may throw; the error is ignored and the set
                ' is created below.
                cIZAttrSet = cIZAttrMgr.GetAttributeSet("IPRO_NameOrg")
            Catch ex As Exception
            End Try

            If cIZAttrSet Is Nothing = True Then
                cIZAttrSet = cIZAttrMgr.CreateAttributeSet("IPRO_NameOrg")
            End If

            If cIZAttrSet Is Nothing = False Then
                ' Adds the original name to the set; the third argument is passed as False.
                cIZAttrSet.Add("IPRO_ElmName", strName, False)
            End If

        End If

        ' Only assemblies and unknown elements are walked into; a part's children are left as they
        ' are.
        If (cIZElement.Type = CIAOCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Or (cIZElement.Type = CIAOCAD.eZElementType.Z_ELEMENT_UNKNOWN) Then
            Dim cIZChildren
            Dim cIZChildElement As CIAOCAD.IZElement
            Dim i As Integer

            ' The children come back late-bound, so the length and item access below are resolved
            ' at run time.
            cIZChildren = cIZElement.GetChildren()

            If Not cIZChildren Is Nothing Then
                For i = 0 To cIZChildren.length - 1
                    cIZChildElement = cIZChildren(i)
                    FixElementName(cIZChildElement)
                Next i
            End If
        End If

    End Sub

    ''' <summary>
    ''' Undoes FixElementName over the same tree: it restores the stored original name, drops the
    ''' attribute set, then recurses into assembly and unknown-type children.
    ''' </summary>
    Private Sub RestoreElementName(ByVal cIZElement As CIAOCAD.IZElement)
        Dim cIZAttrSet As CIAOCAD.IZAttributeSet = Nothing
        Dim cIZAttrMgr As CIAOCAD.IZAttributeMgr
        Dim strOrgName As String

        ' Reads the same attribute set that FixElementName writes.
        cIZAttrMgr = cIZElement.AttributeMgr

        Try
            cIZAttrSet = cIZAttrMgr.GetAttributeSet("IPRO_NameOrg")
        Catch ex As Exception
        End Try

        ' Elements FixElementName did not rename have no set, so their names are left alone.
        If cIZAttrSet Is Nothing = False Then
            strOrgName = GetAttributeValue(cIZAttrSet, "IPRO_ElmName")
            ' A missing value comes back as Nothing, which compares equal to "", so the current
            ' name is kept.
            If strOrgName <> "" Then cIZElement.Name = strOrgName
            ' Removing the set means a later fix pass starts clean instead of finding an old
            ' original name.
            cIZAttrMgr.RemoveAttributeSet("IPRO_NameOrg")
        End If

        ' Walks the same element types as FixElementName so every renamed descendant is reached.
        If (cIZElement.Type = CIAOCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Or (cIZElement.Type = CIAOCAD.eZElementType.Z_ELEMENT_UNKNOWN) Then
            Dim cIZChildren
            Dim cIZChildElement As CIAOCAD.IZElement
            Dim i As Integer

            cIZChildren = cIZElement.GetChildren()

            If Not cIZChildren Is Nothing Then
                For i = 0 To cIZChildren.length - 1
                    cIZChildElement = cIZChildren(i)
                    RestoreElementName(cIZChildElement)
                Next i
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the value stored under strAttrName, or Nothing if the attribute is missing or the
    ''' lookup throws.
    ''' </summary>
    Private Function GetAttributeValue(ByVal cIZAttrSet As CIAOCAD.IZAttributeSet, ByVal strAttrName As String) As Object
        Dim cIZAttr As CIAOCAD.IZAttribute

        GetAttributeValue = Nothing

        Try
            cIZAttr = cIZAttrSet.Item(strAttrName)
            If cIZAttr Is Nothing = False Then
                ' AttributeValue is returned as Object; callers convert it as they need.
                GetAttributeValue = cIZAttr.AttributeValue()
                Exit Function
            End If
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Builds a 4x4 matrix from a flat array of at least 16 doubles read row by row: element
    ''' mtx(4*r + c) goes to row r, column c.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double) As ICMatrix4d
        ' Our matrix
        Dim Matrix As Double(,) = New Double(3, 3) {}
        ' Conversion class
        Dim uuTmp As UnitUtils = New UnitUtils()
        ' New matrix (perhaps converting UOM)
        Dim icMtx As ICMatrix4d = New ICMatrix4d()

        ' Row 0 takes mtx(0..3); e.g. mtx(3) goes to the last column of the first row.
        Matrix(0, 0) = mtx(0)
        Matrix(0, 1) = mtx(1)
        Matrix(0, 2) = mtx(2)
        Matrix(0, 3) = mtx(3)

        Matrix(1, 0) = mtx(4)
        Matrix(1, 1) = mtx(5)
        Matrix(1, 2) = mtx(6)
        Matrix(1, 3) = mtx(7)

        Matrix(2, 0) = mtx(8)
        Matrix(2, 1) = mtx(9)
        Matrix(2, 2) = mtx(10)
        Matrix(2, 3) = mtx(11)

        Matrix(3, 0) = mtx(12)
        Matrix(3, 1) = mtx(13)
        Matrix(3, 2) = mtx(14)
        ' The last element, mtx(15), fills the bottom-right cell; an array shorter than 16 throws
        ' before the matrix is set.
        Matrix(3, 3) = mtx(15)

        ' set it
        icMtx.SetMatrix(Matrix)

        ' Return it
        GetMatrix4dFromArray = icMtx
    End Function

End Class
