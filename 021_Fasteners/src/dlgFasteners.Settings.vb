Imports System.Data.Common
Imports CX_ICAOCommon.clsCollectorObject
Imports System.Math

Imports Infragistics

Partial Public Class dlgFasteners
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Restores the fastener choices from the settings saved by saveSettings, using the same
  ''' application name, section and keys. Every step shares one Try with an empty Catch, so the
  ''' first failing assignment silently leaves that control and every later one at its current
  ''' value.
  ''' </summary>
  Private Sub getSettings()
    ' Carica le informazioni sulle viti, rondelle e dadi (norma, tipo e famiglia) dal file di registro
    '---------------------------------------------------------------------------------------------------
    Try
      ' Val turns the stored string into a number, and a non-numeric value gives 0. With no stored
      ' value the default 0 selects the first standard.
      Me.ComboNorma.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "Norme", 0))
      Dim LastTab As Integer = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "Family", 0))
      ' Family holds the tab index written by saveSettings. An index beyond the tab count throws,
      ' which ends the whole load at this point.
      Me.TabTypes.SelectedTab = Me.TabTypes.Tabs(LastTab)

      ' The Tags hold 1-based component numbers, but the image getters take 0-based indexes. For
      ' example, a stored "3" asks for image 2. With no saved value the default "1" gives image 0.
      Me.dropBtnScrew1.Tag = GetSetting("IronPROXT-Fasteners", "Fasteners", "Component1", "1")
      Me.dropBtnScrew1.Appearance.Image = Me.getBoltImage(Val(Me.dropBtnScrew1.Tag) - 1)
      Me.dropBtnScrew2.Tag = GetSetting("IronPROXT-Fasteners", "Fasteners", "Component2", "1")
      Me.dropBtnScrew2.Appearance.Image = Me.getScrewImage(Val(Me.dropBtnScrew2.Tag) - 1)
      Me.dropBtnScrewND.Tag = GetSetting("IronPROXT-Fasteners", "Fasteners", "Component3", "1")
      Me.dropBtnScrewND.Appearance.Image = Me.getScrewNDImage(Val(Me.dropBtnScrewND.Tag) - 1)
      Me.dropBtnWasher.Tag = GetSetting("IronPROXT-Fasteners", "Fasteners", "Component4", "1")
      Me.dropBtnWasher.Appearance.Image = Me.getWasherImage(Val(Me.dropBtnWasher.Tag) - 1)
      Me.dropBtnNuts.Tag = GetSetting("IronPROXT-Fasteners", "Fasteners", "Component5", "1")
      Me.dropBtnNuts.Appearance.Image = Me.getNutImage(Val(Me.dropBtnNuts.Tag) - 1)

      ' The active component is stored as text and converted implicitly to the field's type.
      Me.m_iIDComponent = GetSetting("IronPROXT-Fasteners", "Fasteners", "ComponentAct", "1")

      Me.populateComboNormative()
      ' In this case the length is typed in txtLength rather than picked from ComboLength. The
      ' hidden combo then skips its IDLength restore below, and saveSettings skips saving it as
      ' well.
      If Me.m_iIDFamily = 0 And Me.m_iIDComponent = 5 Then
        ' Deve essere inserita manualmente la lung
        Me.ComboLength.Visible = False
        Me.txtLength.Visible = True
      End If
      Me.ComboNormative.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "IDNormative", 0))
      Me.ComboMeasure.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "IDMeasure", 0))
      If Me.ComboLength.Visible Then
        Me.ComboLength.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "IDLength", 0))
      End If
      ' The typed length is restored whatever the visible control. It defaults to "50" when
      ' nothing is stored.
      Me.txtLength.Text = GetSetting("IronPROXT-Fasteners", "Fasteners", "LengthMan", "50")
      Me.ComboMaterial.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "IDMaterial", 0))

      ' Booleans are saved as CInt of the checked state, which gives -1 for True. Any nonzero
      ' value reads back as checked. BOM defaults to on (1), and the prefix defaults to off (0).
      Me.TogglePNPrefix.Checked = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "AddPrefix", 0)) <> 0
      Me.ToggleBOM.Checked = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "AddToBOM", 1)) <> 0
      Me.ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "PNMode", 0))
      Me.txtBOMPrefix.Text = GetSetting("IronPROXT-Fasteners", "Fasteners", "PNPrefix", "")
      Me.ComboPartName.SelectedIndex = GetSetting("IronPROXT-Fasteners", "Fasteners", "PartNameMode", 0)
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Loads the hole types into member fields, then the hole text, tolerance and pitch controls, and
  ''' finally lets UpdateHoleItesDialog redraw the hole buttons. Each control group has its own Try,
  ''' so a bad value in one group does not stop the others from loading.
  ''' </summary>
  Private Sub GetHoleSettings()
    ' These run outside any Try. A non-numeric stored value gives 0 through Val rather than
    ' throwing.
    m_iHoleScrewND = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "HoleScrewND", 0))
    m_iHoleStart = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "HoleFirst", 0))
    m_iHoleInter = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "HoleInter", 0))
    m_iHoleLast = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "HoleLast", 0))
    ' The flag is saved as "-1" or "0" and converts implicitly to True or False.
    m_bHoleLenAsScrew = GetSetting("IronPROXT-Fasteners", "Fasteners", "HoleLengthAsScrew", 0)
    Try
      txtHoleLength.Text = GetSetting("IronPROXT-Fasteners", "Fasteners", "HoleLength", "10")
      ComboToll1.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "HoleToll", 0))
      ToggleToll1.Checked = GetSetting("IronPROXT-Fasteners", "Fasteners", "TollActive", 0)
    Catch ex As Exception
    End Try
    Try
      ' Pitch indexes default to 1, the second entry of each pitch list.
      ComboPitch2.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "Pitch2", 1))
      ComboPitch3.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "Pitch3", 1))
    Catch ex As Exception
    End Try
    Try
      ComboToll2.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "Toll2", 0))
      ComboToll3.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "Toll3", 0))
      ToggleToll2.Checked = GetSetting("IronPROXT-Fasteners", "Fasteners", "Toll2Active", 0)
      ToggleToll3.Checked = GetSetting("IronPROXT-Fasteners", "Fasteners", "Toll3Active", 0)
    Catch ex As Exception
    End Try
    Try
      ComboPitch1.SelectedIndex = Val(GetSetting("IronPROXT-Fasteners", "Fasteners", "Pitch1", 1))
    Catch ex As Exception
    End Try
    ' Runs last so the buttons and enabled states match the hole types just read.
    Me.UpdateHoleItesDialog()
  End Sub

  ''' <summary>
  ''' Pushes the hole-type fields into the three hole buttons and the screw hole button. Each type
  ''' is both the image index in ImageListHoles and the button Tag. It then shows or enables the
  ''' pitch, tolerance and length controls each type allows. One Try covers everything, so an image
  ''' index outside the list stops all later updates.
  ''' </summary>
  Private Sub UpdateHoleItesDialog()

    Try
      Me.dropBtnHoleScrewND.Appearance.Image = Me.ImageListHoles.Images(m_iHoleScrewND)
      Me.dropBtnHoleScrewND.Tag = m_iHoleScrewND
      ' A blind threaded hole is the only screw hole type whose depth can be typed.
      If m_iHoleScrewND = HoleType.THREADBLIND Then
        Me.lblLenHole.Enabled = True
        Me.txtHoleLength.Enabled = True
      Else
        Me.lblLenHole.Enabled = False
        Me.txtHoleLength.Enabled = False
      End If

      Me.dropBtnHole1.Appearance.Image = Me.ImageListHoles.Images(m_iHoleStart)
      Me.dropBtnHole1.Tag = m_iHoleStart
      Me.dropBtnHole2.Appearance.Image = Me.ImageListHoles.Images(m_iHoleInter)
      Me.dropBtnHole2.Tag = m_iHoleInter
      If m_iHoleStart = HoleType.THREAD Then
        Me.ComboPitch1.Visible = True
      Else
        Me.ComboPitch1.Visible = False
      End If
      ' This check follows the THREAD check so that NOHOLE wins. It hides the pitch and clears the
      ' tolerance, since there is no hole to toleranced.
      If m_iHoleStart = HoleType.NOHOLE Then
        Me.ToggleToll1.Enabled = False
        Me.ToggleToll1.Checked = False
        Me.ComboPitch1.Visible = False
      Else
        Me.ToggleToll1.Enabled = True
      End If

      If m_iHoleInter = HoleType.THREAD Then
        Me.ComboPitch2.Visible = True
      Else
        Me.ComboPitch2.Visible = False
      End If
      If m_iHoleInter = HoleType.NOHOLE Then
        Me.ToggleToll2.Enabled = False
        Me.ToggleToll2.Checked = False
        Me.ComboToll2.Visible = False
        Me.ComboPitch2.Visible = False
      Else
        Me.ToggleToll2.Enabled = True
      End If

      Me.dropBtnHole3.Appearance.Image = Me.ImageListHoles.Images(m_iHoleLast)
      Me.dropBtnHole3.Tag = m_iHoleLast
      ' The last hole shows its pitch list for every type except SIMPLE, and the NOHOLE branch
      ' below then hides it again.
      If m_iHoleLast = HoleType.SIMPLE Then
        Me.ComboPitch3.Visible = False
      Else
        Me.ComboPitch3.Visible = True
      End If
      If m_iHoleLast = HoleType.NOHOLE Then
        Me.ToggleToll3.Enabled = False
        Me.ToggleToll3.Checked = False
        Me.ComboToll3.Visible = False
        Me.ComboPitch3.Visible = False
      Else
        Me.ToggleToll3.Enabled = True
      End If

      ' Shows the stored flag that makes the first hole's length follow the screw length.
      Me.ToggleHole1ScrewLen.Checked = m_bHoleLenAsScrew
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Writes back every key that getSettings and GetHoleSettings read, plus the dialog position
  ''' under a separate "Dialog" section. SaveSetting stores text, so indexes convert implicitly and
  ''' booleans go through CInt as -1 or 0. The empty Catch means a failure part-way keeps the keys
  ''' already written and drops the rest.
  ''' </summary>
  Private Sub saveSettings()
    'Salva nel file settings le impostazioni usate nella dialog 
    '------------------------------------------------------------
    Try
      SaveSetting("IronPROXT-Fasteners", "Dialog", "Top", Me.Top)
      SaveSetting("IronPROXT-Fasteners", "Dialog", "Left", Me.Left)

      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Norme", Me.ComboNorma.SelectedIndex)
      ' The tab's index is saved, matching the Tabs(index) lookup on load.
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Family", Me.TabTypes.SelectedTab.Index)

      SaveSetting("IronPROXT-Fasteners", "Fasteners", "ComponentAct", Me.m_iIDComponent)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Component1", Me.dropBtnScrew1.Tag)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Component2", Me.dropBtnScrew2.Tag)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Component3", Me.dropBtnScrewND.Tag)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Component4", Me.dropBtnWasher.Tag)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Component5", Me.dropBtnNuts.Tag)

      SaveSetting("IronPROXT-Fasteners", "Fasteners", "IDNormative", Me.ComboNormative.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "IDMeasure", Me.ComboMeasure.SelectedIndex)
      ' When the length is typed by hand, the previous IDLength is left in place. Switching back
      ' to list mode then restores the earlier list choice.
      If Me.ComboLength.Visible Then
        SaveSetting("IronPROXT-Fasteners", "Fasteners", "IDLength", Me.ComboLength.SelectedIndex)
      End If
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "LengthMan", Me.txtLength.Text)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "IDMaterial", Me.ComboMaterial.SelectedIndex)

      SaveSetting("IronPROXT-Fasteners", "Fasteners", "AddPrefix", CInt(Me.TogglePNPrefix.Checked))
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "AddToBOM", CInt(Me.ToggleBOM.Checked))
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "PNMode", Me.ComboPNMode.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "PNPrefix", Me.txtBOMPrefix.Text)

      ' Hole types come from the member fields rather than the button Tags, and are converted to
      ' text explicitly.
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "HoleScrewND", CStr(m_iHoleScrewND))
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "HoleFirst", CStr(m_iHoleStart))
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "HoleInter", CStr(m_iHoleInter))
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "HoleLast", CStr(m_iHoleLast))
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "HoleLength", Me.txtHoleLength.Text)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "HoleToll", Me.ComboToll1.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "TollActive", CInt(Me.ToggleToll1.Checked))
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "PartNameMode", Me.ComboPartName.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "HoleLengthAsScrew", CInt(m_bHoleLenAsScrew))

      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Pitch1", Me.ComboPitch1.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Pitch2", Me.ComboPitch2.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Pitch3", Me.ComboPitch3.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Toll2", Me.ComboToll2.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Toll3", Me.ComboToll3.SelectedIndex)
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Toll2Active", CInt(Me.ToggleToll2.Checked))
      SaveSetting("IronPROXT-Fasteners", "Fasteners", "Toll3Active", CInt(Me.ToggleToll3.Checked))
    Catch ex As Exception
    End Try
  End Sub


End Class
