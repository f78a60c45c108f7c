' A dialog lists coordinate rows in an Infragistics grid, with global X/Y/Z, local X/Y/Z and an
' element column, and works with the IPROSceneCoordinates object passed in through IPROGetCoords.
' Loading restores the saved window bounds from the registry and builds the grid columns and
' groups. Closing saves the bounds and calls Terminate, but only when the scene object was set.
' Toolbar buttons delete the selected row, show or hide the column groups, and export to Excel or
' to a DXF built from a template. An arrow toggle draws an arrow at the active row's global point,
' using direction and angle values packed into the row's Tag.
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports System.Math
Public Class dlgCoords
    ''' <summary>
    ''' Utils.setActiveLanguage runs before InitializeComponent, so whatever language it selects is
    ''' already in effect while the designer code builds the controls.
    ''' </summary>
    Sub New()
        Utils.setActiveLanguage()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stays Nothing until the IPROGetCoords setter runs. FormClosed tests it to decide whether to
    ''' save bounds and call Terminate.
    ''' </summary>
    Private m_cIPROGetCoord As IPROSceneCoordinates

    ''' <summary>
    ''' Write-only, so the dialog can receive the scene object but never hands it back out.
    ''' </summary>
    WriteOnly Property IPROGetCoords() As IPROSceneCoordinates
        Set(ByVal value As IPROSceneCoordinates)
            m_cIPROGetCoord = value
        End Set
    End Property
    Private Sub dlgCoords_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The current value is passed as the default, so the designer position is kept until a
        ' value has been saved. Val returns 0 for a stored string that is not numeric, and CInt
        ' then rounds the result.
        Me.Top = CInt(Val(GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Top", Me.Top)))
        Me.Left = CInt(Val(GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Left", Me.Left)))
        Me.Width = CInt(Val(GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Width", Me.Width)))
        Me.Height = CInt(Val(GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Height", Me.Height)))

        ' This keeps the form on the screens. A saved Left beyond the right edge of every screen
        ' becomes half the primary screen width.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        ' Same rule as for Left: with a virtual screen 1080 tall on a 1080-tall primary screen, a
        ' saved Top of 1500 becomes 540.
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        ' Values are compared with the virtual screen origin, not with 0, so a window on a monitor
        ' left of or above the primary screen keeps its negative coordinates.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        ' Runs after positioning. It defines the data source columns that the arrow and DXF code
        ' later read by key.
        initDataGrid()

    End Sub

    Private Sub dlgCoords_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Bounds are saved first and Terminate is called last. A dialog shown without a scene
        ' object leaves the stored settings untouched.
        If m_cIPROGetCoord IsNot Nothing Then
            SaveSetting("IronPROXT-PROGetCoordinates", "Dialog", "Top", Me.Top)
            SaveSetting("IronPROXT-PROGetCoordinates", "Dialog", "Left", Me.Left)
            SaveSetting("IronPROXT-PROGetCoordinates", "Dialog", "Width", Me.Width)
            SaveSetting("IronPROXT-PROGetCoordinates", "Dialog", "Height", Me.Height)
            m_cIPROGetCoord.Terminate()
        End If
    End Sub

    Private Sub tsBtnDeleteRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnDeleteRows.Click
        ' The band is kept read-only, so deletion is allowed only for this one call. False
        ' suppresses the grid's confirmation prompt.
        UltraDataSource.Band.ReadOnly = Infragistics.Win.DefaultableBoolean.False
        GridCoords.DeleteSelectedRows(False)
        UltraDataSource.Band.ReadOnly = Infragistics.Win.DefaultableBoolean.True
    End Sub

    Private Sub tsDisplayArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsDisplayArrow.Click

        Try

            ' The button's checked state is copied to the scene object. An arrow is requested only
            ' when the toggle turns on; turning it off only clears the flag here.
            m_cIPROGetCoord.DisplayArrow = tsDisplayArrow.Checked

            If m_cIPROGetCoord.DisplayArrow Then

                If Not GridCoords.ActiveRow Is Nothing Then

                    If m_cIPROGetCoord.DisplayArrow Then
                        With GridCoords


                            Dim mX As Double
                            Dim mY As Double
                            Dim mZ As Double

                            Dim separator() As Char = {";"c}
                            Dim tagText() As String
                            ' The Tag is expected to hold "dX;dY;dZ;angle". With fewer than four
                            ' parts, tagText(3) throws, the empty Catch swallows it, and no arrow
                            ' is drawn. Val reads a leading number and gives 0 for anything else,
                            ' so a Tag of "0;0;1;45" yields direction (0,0,1) and angle 45.
                            tagText = DirectCast(GridCoords.ActiveRow, Infragistics.Shared.SubObjectBase).Tag.Split(separator, StringSplitOptions.None)

                            Dim dX As Double
                            Dim dY As Double
                            Dim dZ As Double
                            Dim angle As Double

                            dX = Val(tagText(0))
                            dY = Val(tagText(1))
                            dZ = Val(tagText(2))

                            angle = Val(tagText(3))

                            ' The arrow is placed at the global coordinates; the local columns are
                            ' not used.
                            mX = CType(GridCoords.ActiveRow.Cells("GX").Value, Double)
                            mY = CType(GridCoords.ActiveRow.Cells("GY").Value, Double)
                            mZ = CType(GridCoords.ActiveRow.Cells("GZ").Value, Double)

                            m_cIPROGetCoord.createArrow(mX, mY, mZ, dX, dY, dZ, angle)

                        End With
                    End If
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Both buttons share this handler, and each click re-evaluates both, so each group's Hidden
    ''' state always mirrors its own button.
    ''' </summary>
    Private Sub tsShowGlobal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    tsBtnShowGlobal.Click, _
    tsBtnShowLocal.Click

        With GridCoords
            If tsBtnShowGlobal.Checked Then
                .DisplayLayout.Bands(0).Groups("Global").Hidden = False
            Else
                .DisplayLayout.Bands(0).Groups("Global").Hidden = True
            End If

            If tsBtnShowLocal.Checked Then
                .DisplayLayout.Bands(0).Groups("Local").Hidden = False
            Else
                .DisplayLayout.Bands(0).Groups("Local").Hidden = True
            End If

        End With

    End Sub

    Private Sub tsExportTOExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExportTOExcel.Click

        'Select file
        Dim xlsFile As String
        ' An empty string means the user cancelled, and then nothing is exported.
        xlsFile = SelectFileExcelToSave()

        'File module
        If xlsFile <> "" Then
            UltraGridExcelExporter.Export(GridCoords, xlsFile)
        End If


    End Sub

    Private Sub tsExportTODXF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExportTODXF.Click

        exportToDXF()

    End Sub

    Private Sub GridCoords_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCoords.AfterRowActivate

        ' Repeats the steps of tsDisplayArrow_Click whenever another row becomes active, so the
        ' arrow follows the selection while DisplayArrow is on. There is no Try block here, so an
        ' exception from parsing the Tag or converting a cell propagates out of the event.
        If m_cIPROGetCoord.DisplayArrow Then
            If Not GridCoords.ActiveRow Is Nothing Then

                If m_cIPROGetCoord.DisplayArrow Then
                    With GridCoords
                        Dim mX As Double
                        Dim mY As Double
                        Dim mZ As Double

                        Dim separator() As Char = {";"c}
                        Dim tagText() As String
                        tagText = DirectCast(GridCoords.ActiveRow, Infragistics.Shared.SubObjectBase).Tag.Split(separator, StringSplitOptions.None)

                        Dim dX As Double
                        Dim dY As Double
                        Dim dZ As Double
                        Dim angle As Double

                        dX = Val(tagText(0))
                        dY = Val(tagText(1))
                        dZ = Val(tagText(2))

                        angle = Val(tagText(3))

                        mX = CType(GridCoords.ActiveRow.Cells("GX").Value, Double)
                        mY = CType(GridCoords.ActiveRow.Cells("GY").Value, Double)
                        mZ = CType(GridCoords.ActiveRow.Cells("GZ").Value, Double)

                        m_cIPROGetCoord.createArrow(mX, mY, mZ, dX, dY, dZ, angle)
                    End With

                End If
            End If
        End If

    End Sub

    '***************************************************************************
    'methods
    '***************************************************************************

    Private Sub initDataGrid()

        With GridCoords

            ' The grid is bound before the columns are added, and band 0 of its layout then
            ' carries those columns for the group setup below.
            .DataSource = UltraDataSource

            'DataSource
            UltraDataSource.Band.ReadOnly = Infragistics.Win.DefaultableBoolean.True
            ' These keys are looked up by name in the arrow handlers and the DXF export, so
            ' renaming one means changing those lookups too.
            UltraDataSource.Band.Columns.Add("GX", GetType(Double))
            UltraDataSource.Band.Columns.Add("GY", GetType(Double))
            UltraDataSource.Band.Columns.Add("GZ", GetType(Double))
            UltraDataSource.Band.Columns.Add("LX", GetType(Double))
            UltraDataSource.Band.Columns.Add("LY", GetType(Double))
            UltraDataSource.Band.Columns.Add("LZ", GetType(Double))
            UltraDataSource.Band.Columns.Add("ELM", GetType(String))

            Dim basBand As Infragistics.Win.UltraWinGrid.UltraGridBand

            basBand = .DisplayLayout.Bands(0)

            ' GroupLayout is what makes the groups and ParentGroup assignments below take effect.
            basBand.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout
            .DisplayLayout.Override.AllowRowLayoutColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None

            'Grid Setting
            .DisplayLayout.GroupByBox.Hidden = True
            .DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
            .DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed

            ' Single row selection means DeleteSelectedRows removes at most one row per click.
            .DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single

            Dim globalGroup As Infragistics.Win.UltraWinGrid.UltraGridGroup
            Dim LocalGroup As Infragistics.Win.UltraWinGrid.UltraGridGroup
            Dim elementGroup As Infragistics.Win.UltraWinGrid.UltraGridGroup

            ' The keys "Global" and "Local" are the ones tsShowGlobal_Click looks up to hide the
            ' groups.
            globalGroup = basBand.Groups.Add("Global", My.Resources.SNGLOBAL)
            LocalGroup = basBand.Groups.Add("Local", My.Resources.SNLOCAL)
            ' A single space as the caption gives the element group a blank header.
            elementGroup = basBand.Groups.Add("Element", " ")

            basBand.Columns("GX").Header.Caption = "X"
            basBand.Columns("GY").Header.Caption = "Y"
            basBand.Columns("GZ").Header.Caption = "Z"

            basBand.Columns("LX").Header.Caption = "X"
            basBand.Columns("LY").Header.Caption = "Y"
            basBand.Columns("LZ").Header.Caption = "Z"

            basBand.Columns("ELM").Header.Caption = My.Resources.SNPATHNAME


            ' Each column is placed under its group header, so X/Y/Z appear twice, told apart only
            ' by the group caption.
            basBand.Columns("GX").RowLayoutColumnInfo.ParentGroup = globalGroup
            basBand.Columns("GY").RowLayoutColumnInfo.ParentGroup = globalGroup
            basBand.Columns("GZ").RowLayoutColumnInfo.ParentGroup = globalGroup
            basBand.Columns("LX").RowLayoutColumnInfo.ParentGroup = LocalGroup
            basBand.Columns("LY").RowLayoutColumnInfo.ParentGroup = LocalGroup
            basBand.Columns("LZ").RowLayoutColumnInfo.ParentGroup = LocalGroup
            basBand.Columns("ELM").RowLayoutColumnInfo.ParentGroup = elementGroup

        End With

    End Sub
    Private Sub exportToDXF()

        ' A trailing backslash is added when missing, so "Templates" becomes
        ' "Templates\Drawing\DXFTemplate.dxf".
        Dim TemplatePath As String = Utils.GetTemplateFolder()
        If Not TemplatePath.EndsWith("\") Then TemplatePath = TemplatePath & "\"
        Dim tempNameFile As String = TemplatePath & "Drawing\DXFTemplate.dxf"


        'Get name of file to Save
        Dim dxfFileSelected As String = SelectFileDXFToSave()

        If dxfFileSelected <> "" Then

            ' The template is checked only after a target file has been chosen. If it is missing,
            ' a message box is shown and nothing is written.
            If Not My.Computer.FileSystem.FileExists(tempNameFile) Then

                System.Windows.Forms.MessageBox.Show("File " & tempNameFile & " not found !!", "IPROExport", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Any exception while reading or writing ends the export silently, with no message.
            Try
                ' False overwrites an existing file. Encoding.Default is the system ANSI code
                ' page, for both output and template.
                Dim sfwFile As New System.IO.StreamWriter(dxfFileSelected, False, System.Text.Encoding.Default)

                Dim sfrTemplateFile As New System.IO.StreamReader(tempNameFile, System.Text.Encoding.Default)
                Dim tempLine As String

                ' Copies the template line by line. The test comes after the read, and the Nothing
                ' returned at end of file is skipped by the If, so it is never written.
                Do
                    tempLine = sfrTemplateFile.ReadLine()

                    Dim indexHandle As Integer

                    If Not tempLine Is Nothing Then

                        ' At a line starting with "ENTITIES", that line is written, then a "0"
                        ' group code, then one POINT per grid row. The template's remaining lines
                        ' follow unchanged after the last "0".
                        If tempLine.StartsWith("ENTITIES") Then

                            sfwFile.WriteLine(tempLine)

                            'POINTS
                            '0
                            ' entity
                            '5
                            ' HandleSeed
                            '330
                            '1F
                            '100
                            'AcDbEntity
                            '8
                            'INTERSECTION
                            '100
                            'AcDbPoint
                            '10
                            '0.000
                            '20
                            '0.000
                            '30
                            '0.000
                            '0

                            sfwFile.WriteLine("0")

                            ' Handles start at 60 and rise by one per row; Hex gives uppercase
                            ' digits with no prefix, so row 0 gets "3C" and row 1 gets "3D".
                            indexHandle = 60

                            For irow As Integer = 0 To GridCoords.Rows.Count - 1

                                sfwFile.WriteLine("POINT")
                                sfwFile.WriteLine("5")
                                sfwFile.WriteLine(Hex(indexHandle + irow))
                                sfwFile.WriteLine("330")
                                sfwFile.WriteLine("1F")
                                sfwFile.WriteLine("100")
                                sfwFile.WriteLine("AcDbEntity")
                                sfwFile.WriteLine("8")
                                ' Every point goes on the INTERSECTION layer (group code 8), with
                                ' a fixed owner handle under code 330.
                                sfwFile.WriteLine("INTERSECTION")
                                sfwFile.WriteLine("100")
                                sfwFile.WriteLine("AcDbPoint")
                                sfwFile.WriteLine("10")
                                ' Codes 10, 20 and 30 carry X, Y and Z. ToString uses the current
                                ' culture, so a comma decimal separator is turned into a period:
                                ' "12,5" becomes "12.5". An empty cell makes ToString throw, which
                                ' aborts the export through the Catch.
                                sfwFile.WriteLine(GridCoords.Rows(irow).Cells("GX").Value.ToString.Replace(",", "."))
                                sfwFile.WriteLine("20")
                                sfwFile.WriteLine(GridCoords.Rows(irow).Cells("GY").Value.ToString.Replace(",", "."))
                                sfwFile.WriteLine("30")
                                sfwFile.WriteLine(GridCoords.Rows(irow).Cells("GZ").Value.ToString.Replace(",", "."))
                                sfwFile.WriteLine("0")

                            Next

                        Else
                            sfwFile.WriteLine(tempLine)
                        End If


                    End If

                Loop Until tempLine Is Nothing

                sfrTemplateFile.Close()
                sfwFile.Close()
            Catch ex As Exception

            End Try

        End If


    End Sub
    ''' <summary>
    ''' Returns the chosen path, or "" when the dialog is cancelled. The shown callers pass no
    ''' suggested name.
    ''' </summary>
    Private Function SelectFileDXFToSave(Optional ByVal strSuggestedFile As String = "") As String

        Dim fsdDXF As New Windows.Forms.SaveFileDialog
        fsdDXF.FileName = strSuggestedFile
        ' RestoreDirectory puts the process's current directory back after the dialog closes.
        fsdDXF.RestoreDirectory = True
        fsdDXF.Title = "IPROGetCoordinates - Select DXF file to save"
        fsdDXF.Filter = "DXF files (*.dxf)|*.dxf"

        If fsdDXF.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return fsdDXF.FileName
        End If

        Return ""

    End Function
    Private Function SelectFileExcelToSave(Optional ByVal strSuggestedFile As String = "") As String


        Dim fsdExcel As New Windows.Forms.SaveFileDialog
        fsdExcel.FileName = strSuggestedFile
        fsdExcel.RestoreDirectory = True
        fsdExcel.Title = "IPROGetCoordinates - Select XLS file to save"
        ' Only .xls is offered. The path chosen is passed as-is to UltraGridExcelExporter.Export.
        fsdExcel.Filter = "MSExcel files (*.xls)|*.xls"

        If fsdExcel.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return fsdExcel.FileName
        End If

        Return ""


    End Function


End Class
