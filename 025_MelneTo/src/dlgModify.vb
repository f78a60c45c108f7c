' Dialog that changes the table-driven parameters of the selected shapes in an IronCAD document.
' On load and after Apply it reads a data table from the normative directory into GridData. It
' fills the key combo from the table's first column and up to three sub-key combos from bracketed
' option lists, then shows the chosen row in GridParams. Changing a combo rebuilds the sub-keys
' and then GridParams, so the grid follows the current selections. On Apply or OK each selected
' shape is recognised as a MelneTo element or an active part and is rewritten from GridParams. The
' actions object must be set before the form is shown because Load reads it at once, and the
' selection must be set before Apply or OK.
Option Strict Off
Option Explicit On
Imports MelneTo.Utils
Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports IronCADCOMInterop

Public Class dlgModify

    ''' <summary>
    ''' Actions object supplied by the caller. It provides the table path (NormativeDir and
    ''' FileData), key codes, unit, shape and application object that Load, Apply and the grid
    ''' updates use.
    ''' </summary>
    Private m_cLibActions As MelneToActions
    ''' <summary>
    ''' Late-bound selection collection, read with a 1-based Count/item pair, where each item
    ''' exposes instanceshape. Only ModifySelectedElements reads it.
    ''' </summary>
    Private m_objTActiveSelection As Object
    ''' <summary>
    ''' Key code of m_cLibActions at Load or after the last Apply. ModifyMelneToElement compares
    ''' each element's key code with it to decide whether the selected key must be looked up again
    ''' by its X-separated part.
    ''' </summary>
    Private m_strPreviousKey As String

    ''' <summary>
    ''' Bold font shared by every editable "@" value cell. PopulateGridParams creates it on first
    ''' need and it is disposed with the form.
    ''' </summary>
    Private m_fontBold As Font

    ''' <summary>
    ''' Add-on class identifier that IsIPROActivePart compares with the class of a shape's first
    ''' add-on component.
    ''' </summary>
    Const CLASS_PROACTIVEPART_ID As String = "{FA748AB7-1C1B-4F4A-B29B-7779DD4C786A}"

    ''' <summary>
    ''' Utils.setActiveLanguage runs before InitializeComponent, so whatever language it sets is
    ''' already in place when the designer code builds the controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Utils.setActiveLanguage()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Must be set before the form loads, because Load dereferences this object with no Nothing
    ''' check.
    ''' </summary>
    Public WriteOnly Property IPROActions() As MelneToActions
        Set(ByVal value As MelneToActions)
            m_cLibActions = value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before Apply or OK, because ModifySelectedElements walks this collection.
    ''' </summary>
    Public WriteOnly Property ActiveSelection() As Object
        Set(ByVal value As Object)
            m_objTActiveSelection = value
        End Set
    End Property
    ''' <summary>
    ''' Restores the saved window position, then builds the grids from the actions object's table.
    ''' Selecting a ComboKey item raises ComboKey_SelectedIndexChanged, which fills the sub-key
    ''' combos and GridParams. For that reason UpdateDialogItems and the shape-parameter pass must
    ''' come after the key selection.
    ''' </summary>
    Private Sub dlgModify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' The saved position is read back as text, with the current position as the default. The
        ' checks below pull a position off every screen back inside their bounds.
        Top = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "Top", Top))
        Left = Val(GetSetting("IronPROXT-MelneTo", "Dialog", "Left", Left))

        ' Example: a Left of 5000 saved on a wider desktop, with a virtual screen ending at 1920,
        ' becomes half the primary screen width, such as 960 on a 1920-pixel screen.
        If Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            Left = My.Computer.Screen.Bounds.Width / 2
        End If

        If Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Top = My.Computer.Screen.Bounds.Height / 2
        End If

        If Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If

        If Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If


        Dim strNormativeDir As String
        Dim strLibraryPath As String

        ' Gives GridParams its two named columns before any combo event tries to write rows into
        ' it.
        initGridParams()

        m_strPreviousKey = m_cLibActions.KeyCode

        strNormativeDir = m_cLibActions.NormativeDir
        strLibraryPath = GetLibraryFolder()
        If Not strLibraryPath.EndsWith("\"c) Then
            strLibraryPath = strLibraryPath & "\"
        End If
        GridData.Rows.Clear()
        ' The table file is NormativeDir\FileData, read in the actions object's unit. When
        ' populateGridData returns False nothing below runs, and the combos and GridParams stay
        ' empty.
        If DataUtils.populateGridData(strNormativeDir & "\" & m_cLibActions.FileData, GridData, m_cLibActions.UnitOfMeasure) Then
            ' The first table column is the key column, so its header becomes the key label.
            lblKey.Text = GridData.Columns(0).Name
            Call populateComboKey()

            Dim strCode As String

            strCode = m_cLibActions.KeyCode
            If ComboKey.Items.Count > 0 Then
                If strCode <> "" Then
                    Dim iPos As Integer

                    ' FindString returns the first item that begins with the code, ignoring case,
                    ' or -1 when none does. An unknown or empty code falls back to the first row.
                    iPos = ComboKey.FindString(strCode)
                    If iPos >= 0 Then
                        ComboKey.SelectedIndex = iPos
                    Else
                        ComboKey.SelectedIndex = 0
                    End If
                Else
                    ComboKey.SelectedIndex = 0
                End If
            End If

            ' Applies the stored sub-key codes now that the key selection has built the sub-key
            ' combos.
            UpdateDialogItems()

            ' Overwrites GridParams values with the current parameter values of the actions
            ' object's shape, matched by parameter name.
            updateDialogGridByShapeParameters(m_cLibActions.Shape, m_cLibActions.UnitOfMeasure)

        End If


    End Sub
    ''' <summary>
    ''' Releases the shared bold font, which is Nothing when no editable cell was ever shown.
    ''' </summary>
    Private Sub dlgModify_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        If m_fontBold IsNot Nothing Then
            m_fontBold.Dispose()
            m_fontBold = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Writes the grid to every selected element first, then reloads the actions object and
    ''' rebuilds the dialog from its refreshed data. ModifySelectedElements leaves GridData and the
    ''' combos holding the last modified element's table, so everything is cleared and rebuilt here.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ModifySelectedElements()

        Dim strNormativeDir As String
        Dim strLibraryPath As String

        strNormativeDir = m_cLibActions.NormativeDir
        strLibraryPath = GetLibraryFolder()
        If Not strLibraryPath.EndsWith("\"c) Then
            strLibraryPath = strLibraryPath & "\"
        End If
        GridData.Rows.Clear()
        ' Refreshes the actions object so that the key code, table and shape read below reflect
        ' what was just written.
        m_cLibActions.UpdateData()

        ' Taken after UpdateData, so the next Apply compares element keys with the key now
        ' applied.
        m_strPreviousKey = m_cLibActions.KeyCode

        If DataUtils.populateGridData(strNormativeDir & "\" & m_cLibActions.FileData, GridData, m_cLibActions.UnitOfMeasure) Then
            ' Unlike Load, the params grid is reset only when the table loads, clearing the old
            ' rows before the key selection refills them.
            initGridParams()
            lblKey.Text = GridData.Columns(0).Name
            Call populateComboKey()

            Dim strCode As String

            strCode = m_cLibActions.KeyCode
            If ComboKey.Items.Count > 0 Then
                If strCode <> "" Then
                    Dim iPos As Integer

                    iPos = ComboKey.FindString(strCode)
                    If iPos >= 0 Then
                        ComboKey.SelectedIndex = iPos
                    Else
                        ComboKey.SelectedIndex = 0
                    End If
                Else
                    ComboKey.SelectedIndex = 0
                End If
            End If

            updateDialogGridByShapeParameters(m_cLibActions.Shape, m_cLibActions.UnitOfMeasure)
        End If

    End Sub
    ''' <summary>
    ''' Applies the grid to the selection and closes, with no reload because the form goes away.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ModifySelectedElements()

        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' Applies the current key and grid to each selected shape in turn. Any exception ends the loop
    ''' and is discarded, so the elements after the failing one are left unchanged.
    ''' </summary>
    Private Sub ModifySelectedElements()
        Try
            Dim strKey As String
            Dim iElem As Integer = 0
            Dim objTShape2Update As Object
            Dim objSelElemShape As Object

            ' Read once before the loop, because ModifyMelneToElement reloads ComboKey for
            ' every element and would otherwise hand the next element the previous element's
            ' selection.
            strKey = ComboKey.SelectedItem

            ' The collection is 1-based, so the loop runs from 1 to Count, and an empty selection
            ' does nothing.
            iElem = m_objTActiveSelection.Count

            For i As Integer = 1 To iElem

                objTShape2Update = m_objTActiveSelection.item(i)
                objSelElemShape = objTShape2Update.instanceshape

                ' MelneTo elements are tested first, and a shape that is neither kind is skipped.
                If IsMelneToElement(objSelElemShape) Then
                    ModifyMelneToElement(objTShape2Update, strKey)
                Else
                    If IsIPROActivePart(objSelElemShape) Then
                        ModifyIPROActivePartElement(objTShape2Update, strKey)
                    End If
                End If
            Next i

        Catch Ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loads this element's own table into GridData, selects the matching key, rebuilds GridParams
    ''' and lays the shape's current values over it. It then writes the grid back through a new
    ''' actions object built for that element. It reuses the dialog's controls, so after it returns
    ''' they show this element's state rather than the dialog's original one.
    ''' </summary>
    Private Sub ModifyMelneToElement(ByVal objTShape As Object, ByVal strSelKey As String)
        Dim objBaseApp As IZBaseApp
        Dim objShape As Object
        Dim objElement As IZElement
        Dim cMelneToActions As MelneToActions

        objBaseApp = CType(m_cLibActions.ICBaseApp, IZBaseApp)

        ' Converts the selection item into the IZElement form that the MelneToActions constructor
        ' takes, using the active document.
        objElement = Utils.XFormTShapeToIZElement(objBaseApp.ActiveDoc, objTShape)

        objShape = objTShape.instanceshape

        cMelneToActions = New MelneToActions(objElement, objShape)

        Dim strNormativeDir As String
        Dim strLibraryPath As String

        strNormativeDir = cMelneToActions.NormativeDir
        strLibraryPath = GetLibraryFolder()
        If Not strLibraryPath.EndsWith("\"c) Then
            strLibraryPath = strLibraryPath & "\"
        End If
        GridData.Rows.Clear()
        ' When this element's table cannot be loaded, the element is left untouched.
        If DataUtils.populateGridData(strNormativeDir & "\" & cMelneToActions.FileData, GridData, cMelneToActions.UnitOfMeasure) Then
            initGridParams()

            lblKey.Text = GridData.Columns(0).Name
            Call populateComboKey()

            Dim strCode As String

            strCode = strSelKey
            ' A key containing an X gets special handling when the element's key does not start
            ' with the previous key. In that case the selected key's number is matched against the
            ' second X-separated part of each item in this element's table.
            If cMelneToActions.KeyCode.Contains("x") Or cMelneToActions.KeyCode.Contains("X") Then

                If (Not cMelneToActions.KeyCode.StartsWith(Me.m_strPreviousKey)) Then
                    ' cerco il codice corretto perchè di tipo "x"
                    For i As Integer = 0 To ComboKey.Items.Count - 1
                        Dim s As String
                        Dim strings() As String
                        Dim separators() As Char = New Char() {"X"c}
                        s = ComboKey.Items(i).ToString
                        s = s.Replace("x", "X")
                        strings = s.Split(separators)
                        ' Val reads the leading number, so a selected key of "30x20" gives 30. An
                        ' item "50x30" becomes "50X30" and splits to "50" and "30", and since 30 =
                        ' 30, "50x30" is chosen.
                        If Val(strings(1)) = Val(strSelKey) Then
                            strCode = ComboKey.Items(i).ToString
                            Exit For
                        End If
                    Next
                End If
            End If

            ' The selection uses strCode, which may have been replaced above, but the empty test
            ' is on the key passed in. An empty selected key therefore always picks the first row.
            If ComboKey.Items.Count > 0 Then
                If strSelKey <> "" Then
                    Dim iPos As Integer

                    iPos = ComboKey.FindString(strCode)
                    If iPos >= 0 Then
                        ComboKey.SelectedIndex = iPos
                    Else
                        ComboKey.SelectedIndex = 0
                    End If
                Else
                    ComboKey.SelectedIndex = 0
                End If
            End If

            ' The first pass fills GridParams with this element's table values and sub-key texts.
            PopulateGridParams()

            ' Writes the shape's current parameter values into the matching rows.
            updateDialogGridByShapeParameters(objShape, cMelneToActions.UnitOfMeasure)

            ' The second pass rewrites the read-only rows from the table but keeps any nonzero
            ' value in an editable "@" row. The shape's values therefore survive while the table
            ' rows are refreshed.
            PopulateGridParams()

            Dim arrParamsInShape As New ArrayList

            ' Collects the shape's parameter sets for ApplyParameterUsingGrid, and the list is
            ' cleared after use.
            Utils.GetParamsInShape(objShape, arrParamsInShape, True)
            ' The key and sub-key texts are copied into the new actions object before the grid is
            ' applied, so the element is written with this dialog's choices.
            cMelneToActions.KeyCode = ComboKey.SelectedItem
            cMelneToActions.SubKeyCode1 = ComboSubKey1.Text
            cMelneToActions.SubKeyCode2 = ComboSubKey2.Text
            cMelneToActions.SubKeyCode3 = ComboSubKey3.Text
            cMelneToActions.ApplyParameterUsingGrid(GridParams, arrParamsInShape)
            cMelneToActions.SetBOMInformations(False)
            arrParamsInShape.Clear()
            ' Regenerates the shape after its parameters and BOM information change.
            objShape.update()
        End If
    End Sub
    ''' <summary>
    ''' Active parts take only the grid's D value, and the selected key is not used here.
    ''' </summary>
    Private Sub ModifyIPROActivePartElement(ByVal objTShape As Object, ByVal strSelKey As String)
        Dim objShape As Object

        objShape = objTShape.instanceshape
        updateIPROActiveParametersUsingGrid(objShape)
    End Sub
    ''' <summary>
    ''' Rebuilds the sub-key combos for the new key while trying to keep the sub-key values already
    ''' chosen, then rebuilds GridParams. The old selections are read first because
    ''' populateComboSubKey clears all three combos.
    ''' </summary>
    Private Sub ComboKey_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboKey.SelectedIndexChanged

        Dim strSubKey1, strSubKey2, strSubKey3 As String

        strSubKey1 = ""
        strSubKey2 = ""
        strSubKey3 = ""
        If ComboSubKey1.SelectedItem Is Nothing = False Then
            strSubKey1 = ComboSubKey1.SelectedItem
        End If
        If ComboSubKey2.SelectedItem Is Nothing = False Then
            strSubKey2 = ComboSubKey2.SelectedItem
        End If
        If ComboSubKey3.SelectedItem Is Nothing = False Then
            strSubKey3 = ComboSubKey3.SelectedItem
        End If

        ' When the new key has no bracketed options, nothing is restored and only GridParams is
        ' rebuilt.
        If populateComboSubKey() Then
            'riposizionaento su keycode 1
            If strSubKey1 <> "" Then
                Dim iPos As Integer

                ' A previous value that also exists for the new key is kept, and otherwise the
                ' first option is taken. Example: with 16.0 chosen and options 10.0, 16.0 and 20.0
                ' for the new key, 16.0 stays selected.
                iPos = ComboSubKey1.FindString(strSubKey1)
                If iPos >= 0 Then
                    ComboSubKey1.SelectedIndex = iPos
                Else
                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.SelectedIndex = 0
                    End If
                End If
            Else
                ' With nothing chosen before, a list-only combo selects its first item, while an
                ' editable combo just receives the first item's text.
                If ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.SelectedIndex = 0
                    End If
                Else
                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.Text = ComboSubKey1.Items(0)
                    End If
                End If
            End If


            'riposizionaento su keycode 2
            If strSubKey2 <> "" Then
                Dim iPos As Integer

                iPos = ComboSubKey2.FindString(strSubKey2)
                If iPos >= 0 Then
                    ComboSubKey2.SelectedIndex = iPos
                Else
                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.SelectedIndex = 0
                    End If
                End If
            Else
                If ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.SelectedIndex = 0
                    End If
                Else
                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.Text = ComboSubKey2.Items(0)
                    End If
                End If
            End If

            'riposizionaento su keycode 3
            If strSubKey3 <> "" Then
                Dim iPos As Integer

                iPos = ComboSubKey3.FindString(strSubKey3)
                If iPos >= 0 Then
                    ComboSubKey3.SelectedIndex = iPos
                Else
                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.SelectedIndex = 0
                    End If
                End If
            Else
                If ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.SelectedIndex = 0
                    End If
                Else
                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.Text = ComboSubKey3.Items(0)
                    End If
                End If
            End If


        End If
        PopulateGridParams()
    End Sub
    ''' <summary>
    ''' GridParams reads the combos' Text, so a list-only combo copies its selection into Text
    ''' before the grid is rebuilt. Editable combos are refreshed in ComboSubKeys_Validating
    ''' instead, and exceptions are discarded.
    ''' </summary>
    Private Sub ComboSubKeys_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSubKey1.SelectedIndexChanged, ComboSubKey2.SelectedIndexChanged, ComboSubKey3.SelectedIndexChanged
        Try
            Dim cCombo As System.Windows.Forms.ComboBox
            cCombo = CType(sender, System.Windows.Forms.ComboBox)
            If cCombo.DropDownStyle = ComboBoxStyle.DropDownList Then
                cCombo.Text = CStr(cCombo.SelectedItem)
                PopulateGridParams()
            End If
        Catch Ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' For editable combos this runs when focus leaves. The typed text is pushed into SelectedItem,
    ''' which selects the matching option when the text is one of them, and GridParams is rebuilt
    ''' from the Text.
    ''' </summary>
    Private Sub ComboSubKeys_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboSubKey1.Validating, ComboSubKey2.Validating, ComboSubKey3.Validating
        Try
            Dim cCombo As System.Windows.Forms.ComboBox
            cCombo = CType(sender, System.Windows.Forms.ComboBox)
            If cCombo.DropDownStyle = ComboBoxStyle.DropDown Then
                cCombo.SelectedItem = cCombo.Text
                PopulateGridParams()
            End If
        Catch Ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resets GridParams to an empty two-column name/value grid. Both columns are read-only here,
    ''' and PopulateGridParams unlocks individual "@" value cells.
    ''' </summary>
    Private Sub initGridParams()

        With GridParams
            .ColumnCount = 2
            .Rows.Clear()
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .Columns(0).Name = My.Resources.SN_PARAMETERS
            .Columns(1).Name = My.Resources.SN_VALUES
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True

            .ClearSelection()
            .Refresh()
        End With

    End Sub
    ''' <summary>
    ''' Fills ComboKey with the first-column value of every GridData row, in row order, adding
    ''' duplicates as they appear. Clearing the items drops the selection, so callers select an item
    ''' afterwards.
    ''' </summary>
    Private Sub populateComboKey()
        Dim i As Integer

        ComboKey.Items.Clear()
        For i = 0 To GridData.Rows.Count - 1
            ComboKey.Items.Add(GridData.Rows(i).Cells(0).Value)
        Next
    End Sub
    ''' <summary>
    ''' Builds up to three sub-key combos from the selected key's GridData row. Each cell whose text
    ''' starts with "[" is a list of options separated by ";". The first such cell feeds
    ''' ComboSubKey1, the second ComboSubKey2 and the third ComboSubKey3, while later ones are
    ''' counted but not used. Returns True when at least one option was added.
    ''' </summary>
    Private Function populateComboSubKey() As Boolean
        Dim i, iPos, iCont As Integer
        Dim strCode As String

        Dim res As Boolean
        res = False

        ComboSubKey1.Items.Clear()
        ComboSubKey2.Items.Clear()
        ComboSubKey3.Items.Clear()
        strCode = ComboKey.SelectedItem
        If strCode <> "" Then
            iPos = -1
            For i = 0 To GridData.Rows.Count - 1
                ' The first row whose key cell equals the selected key is used. With no match the
                ' combos stay empty and False is returned.
                If GridData.Rows(i).Cells(0).Value = strCode Then
                    iPos = i
                    Exit For
                End If
            Next i
            If iPos >= 0 Then
                iCont = 1
                Dim separators() As Char = New Char() {";"c}
                Dim strArray() As String
                For j As Integer = 0 To GridData.Columns.Count - 1
                    If GridData.Rows(iPos).Cells(j).Value IsNot Nothing AndAlso GridData.Rows(iPos).Cells(j).Value.ToString.StartsWith("[") Then
                        Dim s As String
                        s = GridData.Rows(iPos).Cells(j).Value
                        s = s.Replace("[", "")
                        s = s.Replace("]", "")
                        strArray = s.Split(separators, StringSplitOptions.None)
                        Select Case iCont
                            Case 1
                                lblSubKey1.Text = GridData.Columns(j).Name
                                For l As Integer = 0 To strArray.Length - 1
                                    Dim valueToAdd As String
                                    valueToAdd = strArray(l).Trim
                                    ' Example: "[10; 12.5 ;16]" gives the options "10.0", "12.5"
                                    ' and "16.0". The brackets are removed, the parts are trimmed,
                                    ' and ".0" is added where no "." appears.
                                    If Not valueToAdd.Contains(".") Then
                                        valueToAdd &= ".0"
                                    End If
                                    ComboSubKey1.Items.Add(valueToAdd)
                                    res = True
                                Next
                                ' A column tagged "@" gives an editable combo, so values outside
                                ' the list can be typed. Any other tag gives a list-only combo.
                                If GridData.Columns(j).Tag = "@" Then
                                    ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDown
                                Else
                                    ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                            Case 2
                                lblSubKey2.Text = GridData.Columns(j).Name
                                For l As Integer = 0 To strArray.Length - 1
                                    Dim valueToAdd As String
                                    valueToAdd = strArray(l).Trim
                                    If Not valueToAdd.Contains(".") Then
                                        valueToAdd &= ".0"
                                    End If
                                    ComboSubKey2.Items.Add(valueToAdd)
                                    res = True
                                Next
                                If GridData.Columns(j).Tag = "@" Then
                                    ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDown
                                Else
                                    ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                            Case 3
                                lblSubKey3.Text = GridData.Columns(j).Name
                                For l As Integer = 0 To strArray.Length - 1
                                    Dim valueToAdd As String
                                    valueToAdd = strArray(l).Trim
                                    If Not valueToAdd.Contains(".") Then
                                        valueToAdd &= ".0"
                                    End If
                                    ComboSubKey3.Items.Add(valueToAdd)
                                    res = True
                                Next
                                If GridData.Columns(j).Tag = "@" Then
                                    ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDown
                                Else
                                    ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                        End Select
                        iCont = iCont + 1
                    End If
                Next j
                ' Combos are shown in order: the second only when the first has options, and the
                ' third only when the second also has them. With no options all three are hidden.
                If ComboSubKey1.Items.Count = 0 Then
                    lblSubKey1.Visible = False
                    lblSubKey2.Visible = False
                    lblSubKey3.Visible = False
                    ComboSubKey1.Visible = False
                    ComboSubKey2.Visible = False
                    ComboSubKey3.Visible = False
                    ComboSubKey1.Visible = False
                Else
                    lblSubKey1.Visible = True
                    ComboSubKey1.Visible = True
                    lblSubKey2.Visible = False
                    lblSubKey3.Visible = False
                    ComboSubKey2.Visible = False
                    ComboSubKey3.Visible = False
                    If ComboSubKey2.Items.Count > 0 Then
                        lblSubKey2.Visible = True
                        ComboSubKey2.Visible = True
                        If ComboSubKey3.Items.Count > 0 Then
                            lblSubKey3.Visible = True
                            ComboSubKey3.Visible = True

                        End If
                    End If
                End If
            End If
        End If

        populateComboSubKey = res

    End Function

    ''' <summary>
    ''' Rebuilds GridParams from the selected key's GridData row. A column with an empty Tag gives a
    ''' read-only row with the table value, a column tagged "@" gives an editable bold row, and
    ''' columns with any other tag are not shown. A bracketed cell shows the matching sub-key
    ''' combo's Text instead of the option list. Existing rows are overwritten in place, and new
    ''' rows are added only as needed.
    ''' </summary>
    Private Sub PopulateGridParams()
        Dim j, i As Integer
        Dim iPos As Integer
        Dim strCode As String

        With GridParams
            ' With no selected key, or a key not in GridData, the grid is left as it is.
            strCode = ComboKey.SelectedItem
            iPos = -1
            For i = 0 To GridData.Rows.Count - 1
                If GridData.Rows(i).Cells(0).Value = strCode Then
                    iPos = i
                    Exit For
                End If
            Next i
            If iPos >= 0 Then
                j = 0

                ' Counts bracketed cells to pair them with ComboSubKey1 to 3. It is declared
                ' String, so with Option Strict Off the additions and the "1" to "3" cases work
                ' through conversion.
                Dim iCont As String = 1

                For i = 0 To GridData.Columns.Count - 1
                    If GridData.Columns(i).Tag = "" Then 'visibile in Modifica
                        If j >= .Rows.Count Then
                            .Rows.Add(1)
                        End If
                        .Rows(j).Cells(0).Value = GridData.Columns(i).Name
                        Dim strRowCellValue As String
                        strRowCellValue = GridData.Rows(iPos).Cells(i).Value()
                        ' A cell with no value adds no row, and the next shown column reuses row
                        ' j.
                        If Not strRowCellValue Is Nothing Then
                            If strRowCellValue.StartsWith("[") Then
                                Select Case iCont
                                    Case "1"
                                        .Rows(j).Cells(1).Value = ComboSubKey1.Text
                                    Case "2"
                                        .Rows(j).Cells(1).Value = ComboSubKey2.Text
                                    Case "3"
                                        .Rows(j).Cells(1).Value = ComboSubKey3.Text
                                End Select
                                iCont += 1
                            Else
                                .Rows(j).Cells(1).Value = GridData.Rows(iPos).Cells(i).Value()
                            End If
                            .Rows(j).Cells(1).ReadOnly = True
                            j = j + 1
                        End If
                    Else
                        If GridData.Columns(i).Tag = "@" Then 'obbligatorio e prendo valore da dwf
                            If j >= .Rows.Count Then
                                .Rows.Add(1)
                            End If
                            .Rows(j).Cells(0).Value = GridData.Columns(i).Name

                            Dim strRowCellValue As String

                            strRowCellValue = GridData.Rows(iPos).Cells(i).Value

                            If Not strRowCellValue Is Nothing Then
                                If strRowCellValue.StartsWith("[") Then
                                    Select Case iCont
                                        Case "1"
                                            .Rows(j).Cells(1).Value = ComboSubKey1.Text
                                        Case "2"
                                            .Rows(j).Cells(1).Value = ComboSubKey2.Text
                                        Case "3"
                                            .Rows(j).Cells(1).Value = ComboSubKey3.Text
                                    End Select
                                    iCont += 1
                                    .Rows(j).Cells(1).ReadOnly = True
                                    j = j + 1
                                Else

                                    If j >= .Rows.Count Then
                                        .Rows.Add(1)
                                    End If

                                    .Rows(j).Cells(0).Value = GridData.Columns(i).Name
                                    ' Val of empty text is 0, so a blank cell gets the table
                                    ' value. A nonzero value already in the cell, such as one
                                    ' written from the shape by updateDialogGridByShapeParameters,
                                    ' is kept. Example: a cell holding 25 stays 25 even when the
                                    ' table says 20.
                                    If Val(.Rows(j).Cells(1).Value) = 0 Then
                                        .Rows(j).Cells(1).Value = GridData.Rows(iPos).Cells(i).Value
                                    End If
                                    MoveColumnLockToCells(.Rows(j).Cells(1))
                                    .Rows(j).Cells(1).ReadOnly = False
                                    ' One bold font is shared by all editable cells and disposed
                                    ' in dlgModify_Disposed.
                                    If m_fontBold Is Nothing Then m_fontBold = New Font(.Font, FontStyle.Bold)
                                    .Rows(j).Cells(1).Style.Font = m_fontBold
                                    j = j + 1
                                End If
                            End If

                        End If

                        'nulla xchè l'utente non lo deve vedere
                    End If
                Next i
                .Refresh()
            End If
        End With


    End Sub
    ''' <summary>
    ''' Stored numeric sub-keys are in the table's unit, as the sub-key combos and the drop write
    ''' them, and are matched as they are. "," is replaced because Val only reads "." as the decimal
    ''' sign. Editable combos get the stored text. An exception leaves the remaining sub-keys unset.
    ''' </summary>
    Private Sub UpdateDialogItems()

        Try
            ' Selecting the key raises ComboKey_SelectedIndexChanged, which rebuilds the sub-key
            ' combos and sets their DropDownStyle. The checks below therefore see the styles for
            ' this key.
            ComboKey.SelectedItem = m_cLibActions.KeyCode
            If m_cLibActions.SubKeyCode1 <> "" Then
                If ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey1.Items.Count > 0 Then
                        Dim dValue As Double
                        Dim iPos As Integer

                        ' Example: a stored "12,5" becomes "12.5", and Val gives 12.5, which
                        ' SynchCombo matches against the item "12.5".
                        dValue = Val(m_cLibActions.SubKeyCode1.Replace(",", ".")) 'convert the system decimal separator to '.'

                        ' SynchCombo returns 0 when no item matches, so an unknown stored value
                        ' selects the first option.
                        iPos = SynchCombo(ComboSubKey1, dValue)
                        If iPos >= 0 Then
                            ComboSubKey1.SelectedIndex = iPos
                        End If
                    End If
                Else
                    ComboSubKey1.Text = m_cLibActions.SubKeyCode1
                End If
            End If
            If m_cLibActions.SubKeyCode2 <> "" Then
                If ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey2.Items.Count > 0 Then
                        Dim dValue As Double
                        Dim iPos As Integer

                        dValue = Val(m_cLibActions.SubKeyCode2.Replace(",", ".")) 'convert the system decimal separator to '.'

                        iPos = SynchCombo(ComboSubKey2, dValue)

                        If iPos >= 0 Then
                            ComboSubKey2.SelectedIndex = iPos
                        End If
                    End If
                Else
                    ComboSubKey2.Text = m_cLibActions.SubKeyCode2
                End If
            End If
            If m_cLibActions.SubKeyCode3 <> "" Then
                If ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey3.Items.Count > 0 Then
                        Dim dValue As Double
                        Dim iPos As Integer

                        dValue = Val(m_cLibActions.SubKeyCode3.Replace(",", ".")) 'convert the system decimal separator to '.'


                        iPos = SynchCombo(ComboSubKey3, dValue)
                        If iPos >= 0 Then
                            ComboSubKey3.SelectedIndex = iPos
                        End If
                    End If
                Else
                    ComboSubKey3.Text = m_cLibActions.SubKeyCode3
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the index of the first item whose numeric value equals dValue after rounding both to
    ''' 5 decimals, and 0 when none matches. Example: with items "10.0" and "12.5", a value of
    ''' 12.500001 returns 1 while 13 returns 0.
    ''' </summary>
    Private Function SynchCombo(ByVal cCombo As ComboBox, ByVal dValue As Double) As Integer
        Dim i As Integer
        For i = 0 To cCombo.Items.Count - 1
            If Math.Round(Val(cCombo.Items(i)), 5) = Math.Round(dValue, 5) Then
                Return i
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Copies the shape's parameter values into the GridParams rows whose first cell equals the
    ''' parameter name, returning True when at least one row was written. Values are rounded to the
    ''' application's dialog precision, and distance parameters are then converted from page units.
    ''' Parameters without a matching row are ignored.
    ''' </summary>
    Private Function updateDialogGridByShapeParameters(ByVal objShape As Object, ByVal iUnit As ICUnit) As Boolean
        Dim i As Integer = 0
        Dim iCont As Integer = 0
        Dim lParamID As Long
        Dim lPrecision As Integer
        Dim strParamName As String
        Dim dValue As Double
        Dim bRes As Boolean = False

        Dim objBaseAppOptions As IZBaseAppOptions
        objBaseAppOptions = CType(m_cLibActions.ICBaseApp, IZBaseAppOptions)
        lPrecision = objBaseAppOptions.General.DialogPrecision
        Dim al As New ArrayList
        If ParamUtils.GetParamsInShape(objShape, al, True) Then
            Dim i1 As Integer = 0
            Dim j As Integer = 0
            Dim iParams As Integer
            For i = 0 To al.Count - 1
                Dim objParamSet As Object
                Dim iRow As Integer

                objParamSet = al(i)

                iParams = objParamSet.NumberOfParameters
                For j = 1 To iParams
                    lParamID = objParamSet.GetParameterAt(j)
                    strParamName = objParamSet.ParameterName(lParamID)
                    For iRow = 0 To GridParams.Rows.Count - 1
                        If strParamName = GridParams.Rows(iRow).Cells(iCont).Value Then
                            ' Example: with a dialog precision of 2, a value of 0.123456 becomes
                            ' 0.12 before any unit conversion.
                            dValue = Math.Round(objParamSet.Parametervalue(lParamID), lPrecision)
                            If objParamSet.ParameterType(lParamID) = EyeParameterTypes.eyePrmTypeDistance Then
                                Dim cUnitUtils As New UnitUtils()
                                ' Distances are converted from page units, through the shape's
                                ' page, to iUnit, the unit the table was loaded in.
                                dValue = cUnitUtils.ConvertUnits(objShape.page, dValue, ICUnit.icPage, iUnit)
                            End If
                            GridParams.Rows(iRow).Cells(iCont + 1).Value = dValue
                            i1 = i1 + 1
                            bRes = True
                            Exit For
                        End If

                    Next
                Next
            Next
        End If

        Return bRes
    End Function
    ''' <summary>
    ''' Writes the grid's D value into an active part. The first parameter named D, in any case,
    ''' that has a GridParams row of exactly the same name receives the Val of that row's value
    ''' cell. The part is then updated through NorveNix.IPROActivePart.UpdateParamsUsingKey and True
    ''' is returned at once. With no such parameter or row it returns False and assigns nothing.
    ''' </summary>
    Private Function updateIPROActiveParametersUsingGrid(ByVal objShape As Object) As Boolean
        Dim i As Integer = 0
        Dim iCont As Integer = 0
        Dim lParamID As Long
        Dim lPrecision As Integer
        Dim strParamName As String

        Dim bRes As Boolean = False

        Dim objBaseAppOptions As IZBaseAppOptions
        objBaseAppOptions = CType(m_cLibActions.ICBaseApp, IZBaseAppOptions)
        lPrecision = objBaseAppOptions.General.DialogPrecision
        Dim al As New ArrayList
        If ParamUtils.GetParamsInShape(objShape, al, True) Then
            Dim i1 As Integer = 0
            Dim j As Integer = 0
            Dim iParams As Integer

            For i = 0 To al.Count - 1
                Dim objParamSet As Object
                Dim iRow As Integer

                objParamSet = al(i)

                iParams = objParamSet.NumberOfParameters
                For j = 1 To iParams
                    lParamID = objParamSet.GetParameterAt(j)
                    strParamName = objParamSet.ParameterName(lParamID)
                    If strParamName.ToUpper = "D" Then
                        For iRow = 0 To GridParams.Rows.Count - 1
                            If strParamName = GridParams.Rows(iRow).Cells(iCont).Value Then
                                ' Val reads the leading number of the cell text, so empty or
                                ' non-numeric text sets 0.
                                objParamSet.Parametervalue(lParamID) = Val(GridParams.Rows(iRow).Cells(iCont + 1).Value)
                                bRes = True
                                Exit For
                            End If

                        Next
                        If bRes Then
                            Dim activePart As New NorveNix.IPROActivePart
                            activePart.UpdateParamsUsingKey(objShape)
                            Return bRes
                        End If
                    End If
                Next
            Next
        End If

        Return bRes
    End Function

    ''' <summary>
    ''' Only the first variable component is examined, and its first value must equal "MelneTo".
    ''' </summary>
    Private Function IsMelneToElement(ByVal objShape As Object) As Boolean
        Dim res As Boolean = False
        Dim objVarComp As Object 'oggetto varcomponent

        ' The component collections are 1-based, so Item(1) is the first component. A shape
        ' without variable components is not a MelneTo element.
        If objShape.Components(EyeShapeComponentTypes.eyeVariableComponents).Count > 0 Then
            objVarComp = objShape.Components(EyeShapeComponentTypes.eyeVariableComponents).Item(1)
            If objVarComp.Variable(EyeVariableComponentVariables.EyeVariableComponentvalue, 1).Value = "MelneTo" Then
                res = True
            Else
                Return False
            End If

        Else
            Return False
        End If

        Return res
    End Function
    ''' <summary>
    ''' Recognises an active part by the class of its first add-on component, and a shape with no
    ''' add-on components returns False.
    ''' </summary>
    Private Function IsIPROActivePart(ByVal objShape As Object) As Boolean
        Dim res As Boolean = False
        Dim objAddonComp As Object 'oggetto AddOnComponent

        If objShape.Components(EyeShapeComponentTypes.eyeAddOnComponents).count > 0 Then
            objAddonComp = objShape.Components(EyeShapeComponentTypes.eyeAddOnComponents).Item(1)
            If objAddonComp.Variable(EyeAddOnComponentVariables.eyeAddOnClass).Value = CLASS_PROACTIVEPART_ID Then
                res = True
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return res
    End Function

End Class
