' Lets the dialog assign a material to parts and read it back, and writes its data grid out to
' files. Material lists come from .dat files in the material folder: populateTreeMaterial turns
' each file into a top-level tree node, and populateMaterialNode adds one child per material line,
' holding its density in DataKey and its third field in Tag. UpdateMaterialInfo reads the current
' element's material name or density and finds the matching tree node by name or by density, so
' the tree must be filled before it runs. SetDensityInChildrenParts pushes a density and a
' material name down through an assembly. Each export function asks for a path when none is given,
' writes band 0 of the grid, reports success in the status label and then tries to open the file.
Imports System.IO
Imports System.Text

Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.DocumentExport
Imports Infragistics.Win.UltraWinGrid.WordWriter
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Documents.Reports
Imports System.Reflection

Imports interop.ICApiIronCAD
Imports IPROMain.clsObjResult

Imports IPRODrill.clsIPROFilters
Imports IPROHoles.clsIPROHoles
Imports IPROBossThread

Imports WW

Imports CX_ICAOCommon.clsUtilsUnit
Imports CX_ICAOCommon.clsToolShapeInfo
Imports CX_ICAOCommon.clsToolSideDir
Imports Infragistics.Documents.Excel

Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "Controls"
#End Region

#Region "Subs"
    ''' <summary>
    ''' Sets density and material name on each part, sheet metal part or facet part reached from the
    ''' given element. An assembly is walked child by child, and each child recurses, so nested
    ''' assemblies are covered at any depth. Error handling is set to resume, so a failing CAD call
    ''' is skipped instead of raising.
    ''' </summary>
    Private Sub SetDensityInChildrenParts(cIZelem As IZElement, dblDensity As Double, strMaterial As String)
        On Error Resume Next
        If Not cIZelem Is Nothing Then
            If cIZelem.Type = eZElementType.Z_ELEMENT_PART Or cIZelem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Or cIZelem.Type = eZElementType.Z_ELEMENT_FACET_PART Then
                Dim cIZpart As IZPart = cIZelem
                Dim cIZPartProperty As IZPartProperty = cIZelem
                cIZPartProperty.MassDensity = dblDensity 'mass density in kg/m3, as the caller gives it
                ' Val reads the leading number of the version text, e.g. "10.2" gives 10.2 and
                ' passes while "9" is skipped. Material names are therefore set only from version
                ' 10 up, while the density above is set either way.
                If Val(cIZelem.Application.ApiVersion) >= 10 Then
                    On Error Resume Next
                    cIZPartProperty.SetMaterialName(strMaterial, False)
                    On Error GoTo 0
                End If
            End If
            If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZElemChild As IZElement = cIZelem.GetFirstChild
                Do While cIZElemChild IsNot Nothing
                    SetDensityInChildrenParts(cIZElemChild, dblDensity, strMaterial)
                    ' The next sibling is asked of the parent element, and the loop ends when it
                    ' returns Nothing.
                    cIZElemChild = cIZelem.GetNextChild
                Loop
            End If
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Rebuilds the material tree from scratch: one top-level node per .dat file in the material
    ''' folder, named after the file, with that file's materials added beneath it by
    ''' populateMaterialNode. A missing folder leaves the tree empty. An exception while listing or
    ''' adding stops the loop silently and keeps the nodes already added.
    ''' </summary>
    Private Sub populateTreeMaterial()
        'Clear tree and list
        TreeMaterial.Nodes.Clear()

        'Get directory of materials dat
        Dim strMaterialFolder As String
        strMaterialFolder = Utils.GetMaterialFolder()

        If My.Computer.FileSystem.DirectoryExists(strMaterialFolder) Then
            Dim cDirInfo As New DirectoryInfo(strMaterialFolder)
            If Not cDirInfo Is Nothing Then
                Try
                    Dim listFiles() As FileInfo = cDirInfo.GetFiles("*.dat")
                    Dim x As Integer
                    For x = 0 To listFiles.Length - 1 'dat of materials
                        Dim fi As FileInfo = listFiles(x)
                        'set name wothout dat
                        Dim strNodeName As String = fi.Name
                        ' Replace removes every occurrence of the extension text in the name, not
                        ' only the trailing one, e.g. Steel.dat becomes "Steel".
                        strNodeName = strNodeName.Replace(fi.Extension, "")

                        'populate treeview of material, load dat files in it
                        Dim cUltraTreeNode1 As UltraTreeNode
                        cUltraTreeNode1 = TreeMaterial.Nodes.Add(strNodeName)
                        ' Image 0 marks file nodes and image 1 marks material nodes, so
                        ' ImageListMaterial needs at least two images.
                        cUltraTreeNode1.LeftImages.Add(ImageListMaterial.Images(0))
                        populateMaterialNode(cUltraTreeNode1, fi.FullName)

                    Next
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds one child node per material line of a .dat file. Lines starting with # are skipped, tab
    ''' characters are removed, and the rest is split on the | character. Lines with fewer than
    ''' three fields are ignored, and fields beyond the third are dropped. A read error shows the
    ''' full exception text and keeps any nodes added before it.
    ''' </summary>
    Private Sub populateMaterialNode(cMatNode As UltraTreeNode, strPathFile As String)
        Dim strLine As String
        If My.Computer.FileSystem.FileExists(strPathFile) Then
            Try
                'Check if there is dat of materials for that technology
                Using cSR As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
                Do
                    strLine = cSR.ReadLine
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then 'eliminate comment lines
                            strLine = strLine.Replace(Chr(9), "")
                            Dim strSeparator() As String
                            ReDim strSeparator(0)
                            strSeparator(0) = "|"
                            Dim strValues() As String
                            strValues = strLine.Split(strSeparator, StringSplitOptions.None)
                            If strValues.Length >= 3 Then
                                'populate material node
                                Dim cUltraTreeNode2 As UltraTreeNode
                                ' For the line "Steel |7,85| tex" this gives text "Steel", DataKey
                                ' 7.85 and Tag "tex". The comma becomes a dot because Val only
                                ' reads a dot as a decimal point: "7,85" would read as 7, and a
                                ' field not starting with a number reads as 0.
                                cUltraTreeNode2 = cMatNode.Nodes.Add("", strValues(0).Trim)
                                cUltraTreeNode2.LeftImages.Add(ImageListMaterial.Images(1))
                                cUltraTreeNode2.DataKey = Val(strValues(1).Trim.Replace(",", "."))
                                cUltraTreeNode2.Tag = strValues(2).Trim
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                'Closing file of materials
                cSR.Close()
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "NorveNix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Selects and scrolls to the first node whose text equals the name, and returns True when one
    ''' is found. It starts at the first top-level node, steps on through NextVisibleNode and
    ''' searches each visited node's whole subtree with SearchMaterialeInNodes, so materials under
    ''' collapsed nodes are still found. An empty tree makes Nodes(0) throw, which the Catch turns
    ''' into False.
    ''' </summary>
    Private Function SearchMaterialByName(strMaterialName As String) As Boolean
        Dim bRes As Boolean = False
        Try

            Dim cUltraTreeNode As UltraTreeNode
            cUltraTreeNode = TreeMaterial.Nodes(0)

            If Not cUltraTreeNode Is Nothing Then
                Dim cUltraTreeNodeTemp As UltraTreeNode
                cUltraTreeNodeTemp = cUltraTreeNode
                Do
                    If Not cUltraTreeNodeTemp Is Nothing Then
                        Dim cUltraTreeNodeResult As UltraTreeNode
                        cUltraTreeNodeResult = SearchMaterialeInNodes(cUltraTreeNodeTemp, strMaterialName)
                        If Not cUltraTreeNodeResult Is Nothing Then
                            cUltraTreeNodeResult.BringIntoView()
                            If Not TreeMaterial.SelectedNodes Is Nothing Then
                                ' The earlier selection is cleared first, so only the found
                                ' material stays selected.
                                TreeMaterial.SelectedNodes.Clear()
                            End If
                            cUltraTreeNodeResult.Selected = True
                            bRes = True
                            Exit Do
                        End If
                    End If
                    cUltraTreeNodeTemp = cUltraTreeNodeTemp.NextVisibleNode
                Loop Until cUltraTreeNodeTemp Is Nothing
            End If
        Catch ex As Exception

        End Try
        Return bRes
    End Function
    ''' <summary>
    ''' Depth-first search that checks the node's own text, then recurses into each child in order
    ''' and returns the first match. It returns Nothing when nothing matches or an exception occurs.
    ''' The function name serves as the result variable, so a child's Nothing result lets the loop
    ''' go on to the next child.
    ''' </summary>
    Private Function SearchMaterialeInNodes(cNode As UltraTreeNode, strMaterialName As String) As UltraTreeNode
        SearchMaterialeInNodes = Nothing
        Try
            If cNode.Text = strMaterialName Then
                SearchMaterialeInNodes = cNode
                Exit Function
            End If

            If cNode.Nodes.Count > 0 Then
                Dim cUltraTreeNodeEnumerator As NodeEnumerator
                cUltraTreeNodeEnumerator = cNode.Nodes.GetEnumerator
                Do While cUltraTreeNodeEnumerator.MoveNext = True
                    Dim cUltraTreeNodeTemp As UltraTreeNode
                    cUltraTreeNodeTemp = cUltraTreeNodeEnumerator.Current
                    SearchMaterialeInNodes = SearchMaterialeInNodes(cUltraTreeNodeTemp, strMaterialName)
                    If Not SearchMaterialeInNodes Is Nothing Then
                        Exit Function
                    End If
                Loop
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Fills txtMaterial for the current element. An assembly shows the inherit-from-children text.
    ''' A part or sheet metal part shows its stored material name and selects that name in the tree;
    ''' when no name is stored, it shows the name of the first tree material whose density equals
    ''' the part's. Other element types, facet parts included, and a missing element leave the text
    ''' unchanged.
    ''' </summary>
    Private Sub UpdateMaterialInfo()
        Dim strMaterialName As String = ""
        Dim strTexture As String = ""

        If Not m_cIZElement Is Nothing Then
            Dim cIZBaseAppOptions As IZBaseAppOptions
            cIZBaseAppOptions = m_cIZElement.Application
            Dim cIZGeneralOptions As IZGeneralOptions
            cIZGeneralOptions = cIZBaseAppOptions.General
            Dim nReadPrecision As Integer
            nReadPrecision = cIZGeneralOptions.DialogPrecision

            'Recognize that mass density is assembly property
            If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                txtMaterial.Text = My.Resources.SN_INHERIT_FROM_CHILDREN
            ElseIf (m_cIZElement.Type = eZElementType.Z_ELEMENT_PART) Or (m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART) Then
                Dim dblMassOFPart As Double
                Dim dblMassDensityOfPart As Double

                Dim cIZPartProperty As IZPartProperty
                ' The API density is divided by 1000 below to compare it with the tree's values,
                ' e.g. 7850 kg/m3 becomes 7.85 and matches a material listed as 7,85.
                cIZPartProperty = m_cIZElement
                '1. Considering metals and other solid material the Mass Density is measured in g/cm3 (or the equivalent kg/dm3)
                dblMassDensityOfPart = cIZPartProperty.MassDensity / 1000

                'get name of material
                Dim bIsStandardMaterial As Boolean
                cIZPartProperty.GetMaterialName(strMaterialName, bIsStandardMaterial)
                'write str material in TXT
                If strMaterialName <> "" Then
                    txtMaterial.Text = strMaterialName
                    SearchMaterialByName(strMaterialName)
                Else
                    ' When no density matches, getMaterialNameUsingDensity returns Nothing, and
                    ' assigning Nothing leaves the text box empty.
                    txtMaterial.Text = getMaterialNameUsingDensity(dblMassDensityOfPart, strTexture)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans each node of TreeMaterial.Nodes.All and its direct children, comparing Val of each
    ''' child's DataKey with the density by exact equality. It returns the first match's text and
    ''' hands back that node's Tag through strTexture. With no match it returns Nothing and leaves
    ''' strTexture unchanged.
    ''' </summary>
    Private Function getMaterialNameUsingDensity(dblMassDensity As Double, Optional ByRef strTexture As String = "") As String
        Dim strMaterialName As String = Nothing
        For Each cUltraTreeNodeFolder As UltraTreeNode In TreeMaterial.Nodes.All
            'search the material in node
            For i As Integer = 0 To cUltraTreeNodeFolder.Nodes.Count - 1
                Dim cUltraTreeNodeMaterial As UltraTreeNode
                cUltraTreeNodeMaterial = cUltraTreeNodeFolder.Nodes(i)

                If ((Val(cUltraTreeNodeMaterial.DataKey)) = dblMassDensity) Then
                    strMaterialName = cUltraTreeNodeMaterial.Text
                    strTexture = cUltraTreeNodeMaterial.Tag
                    Return strMaterialName
                End If
            Next
        Next
        Return strMaterialName
    End Function

    Private Sub tsBtnPreviewPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnPreviewPrint.Click
        ultraGridData.PrintPreview()
    End Sub

    Private Sub tsBtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnPrint.Click
        ultraGridData.Print()
    End Sub

    Private Sub ExportToMSExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToMSExcelToolStripMenuItem.Click
        ExportToExcel(ultraGridData)
    End Sub
    Private Sub ExportToCSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToCSVToolStripMenuItem.Click
        ExportToCSV(ultraGridData)
    End Sub
    ''' <summary>
    ''' Writes band 0 of the grid to a workbook: captions in the first sheet row, then each grid
    ''' row's cell values. With no path given, it asks for one and suggests the element name plus
    ''' .xls. A cancelled dialog gives an empty path, so nothing is written and the result is False.
    ''' The result is True once the file is saved, after which the file is opened with its
    ''' associated application.
    ''' </summary>
    Public Function ExportToExcel(cGrid As UltraGrid, Optional strXSLFile As String = "") As Boolean
        ExportToExcel = False

        If strXSLFile = "" Then
            strXSLFile = SelectFileExcelToSave(m_cIZElement.Name & ".xls")
        End If

        ' Any error while building the workbook is swallowed by the outer Catch, and the function
        ' returns False without a message.
        Try
            If strXSLFile <> "" Then
                ' Set the name of worksheet
                Dim strWorkSheetName As String
                strWorkSheetName = m_cIZElement.Name
                ' A name longer than 31 characters is cut to its first 30, e.g. a 40-character
                ' name keeps 30 while a 31-character name is kept whole. The listed characters are
                ' removed afterwards, which can shorten the name further.
                If m_cIZElement.Name.Length > 31 Then
                    strWorkSheetName = m_cIZElement.Name.Substring(0, 30)
                End If
                strWorkSheetName = strWorkSheetName.Replace("[", "")
                strWorkSheetName = strWorkSheetName.Replace("]", "")
                strWorkSheetName = strWorkSheetName.Replace("?", "")
                strWorkSheetName = strWorkSheetName.Replace("*", "")
                strWorkSheetName = strWorkSheetName.Replace(":", "")
                strWorkSheetName = strWorkSheetName.Replace("\", "")
                strWorkSheetName = strWorkSheetName.Replace("/", "")
                strWorkSheetName = strWorkSheetName.Replace("""", "")

                Dim book As New Workbook

                ' Set the Worksheet name
                Dim sheet As Worksheet = book.Worksheets.Add(strWorkSheetName)

                Dim nRowOffSet As Integer = 0
                Dim i As Integer
                For i = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1

                    Dim strCaption As String = cGrid.DisplayLayout.Bands(0).Columns(i).Header.Caption
                    ' Put the column caption data into the first row
                    sheet.Rows(0).Cells(i).Value = strCaption
                Next

                ' Data rows start one below the captions, so grid row j goes to sheet row j + 1,
                ' e.g. grid row 0 lands in sheet row 1.
                nRowOffSet = nRowOffSet + 1

                Dim j As Integer
                'For each row of gird
                For j = 0 To cGrid.Rows.Count - 1
                    'fill each column
                    For i = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1
                        Dim oTempObject As Object
                        ' The cell's Value is copied rather than its displayed Text, so the sheet
                        ' gets the underlying value and not its formatting; the CSV export uses
                        ' Text instead.
                        oTempObject = cGrid.Rows(j).Cells(i).Value
                        sheet.Rows(nRowOffSet + j).Cells(i).Value = oTempObject
                    Next
                Next

                ' A failed save shows its error, returns False and skips opening the file.
                Try
                    'Save File
                    book.Save(strXSLFile)

                    tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED

                    ExportToExcel = True
                Catch ex As Exception
                    MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ExportToExcel = False
                    Exit Function
                End Try

                Try
                    ' Opening the saved file is best effort, and a failure here leaves the True
                    ' result in place.
                    System.Diagnostics.Process.Start(strXSLFile)
                Catch ex As Exception

                End Try

            End If


        Catch ex As Exception
        End Try


    End Function
    ''' <summary>
    ''' Shows a save dialog for .xls files and returns the chosen path, or an empty string when
    ''' cancelled. Characters that file names cannot hold are removed from the suggested name, path
    ''' separators included, before it goes into the dialog.
    ''' </summary>
    Private Function SelectFileExcelToSave(strSuggestedFile As String) As String
        Dim cSaveFileDlg As New SaveFileDialog()

        'Suggestion name
        If strSuggestedFile <> "" Then
            'remove not possible caracter of file name
            strSuggestedFile = strSuggestedFile.Replace("/", "")
            strSuggestedFile = strSuggestedFile.Replace(":", "")
            strSuggestedFile = strSuggestedFile.Replace("*", "")
            strSuggestedFile = strSuggestedFile.Replace("?", "")
            strSuggestedFile = strSuggestedFile.Replace(">", "")
            strSuggestedFile = strSuggestedFile.Replace("<", "")
            strSuggestedFile = strSuggestedFile.Replace("|", "")
            strSuggestedFile = strSuggestedFile.Replace("\", "")
            strSuggestedFile = strSuggestedFile.Replace("""", "")
            cSaveFileDlg.FileName = strSuggestedFile  'set file name and path
            cSaveFileDlg.RestoreDirectory = False 'restore previously selected directory, or use current
            cSaveFileDlg.InitialDirectory = Path.GetDirectoryName(strSuggestedFile) 'remove the filename and assign the path to restore
        Else
            cSaveFileDlg.RestoreDirectory = True
        End If

        cSaveFileDlg.Title = My.Resources.SN_EXPORT_XLS
        cSaveFileDlg.Filter = "MSExcel files (*.xls)|*.xls"

        If cSaveFileDlg.ShowDialog() = DialogResult.OK Then
            Return cSaveFileDlg.FileName
        End If

        Return ""
    End Function
    ''' <summary>
    ''' Exports the grid to a .docx file through UltraGridWordWriter and asks for a path when none
    ''' is given, as the Excel export does. Errors show their message and return False, and opening
    ''' the file afterwards is best effort.
    ''' </summary>
    Public Function ExportToWord(cGrid As UltraGrid, Optional strWordFile As String = "") As Boolean
        ExportToWord = False

        If strWordFile = "" Then
            strWordFile = SelectFileWordToSave(m_cIZElement.Name & ".docx")
        End If

        Try
            If strWordFile <> "" Then
                UltraGridWordWriter.Export(cGrid, strWordFile)
                tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                ExportToWord = True

                Try
                    System.Diagnostics.Process.Start(strWordFile)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Follows the same dialog pattern as the Excel one, for .docx, but uses the suggested name as
    ''' given, without removing characters.
    ''' </summary>
    Private Function SelectFileWordToSave(strSuggestedFile As String) As String
        Dim cSaveFileDlg As New SaveFileDialog()
        cSaveFileDlg.FileName = strSuggestedFile 'set file name and path
        If strSuggestedFile <> "" Then
            cSaveFileDlg.RestoreDirectory = False 'restore previously selected directory, or use current
            cSaveFileDlg.InitialDirectory = Path.GetDirectoryName(strSuggestedFile) 'remove the filename and assign the path to restore
        Else
            cSaveFileDlg.RestoreDirectory = True
        End If

        cSaveFileDlg.Title = "NorveNix - Select MSWord file to save"
        cSaveFileDlg.Filter = "MSWord files (*.docx)|*.docx"

        If cSaveFileDlg.ShowDialog() = DialogResult.OK Then
            Return cSaveFileDlg.FileName
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Exports the grid as PDF through UltraGridDocumentExporter, with the same path prompt, status
    ''' update, error message and open steps as the Word export.
    ''' </summary>
    Public Function ExportToPDF(cGrid As UltraGrid, Optional strPDFFile As String = "") As Boolean
        ExportToPDF = False

        If strPDFFile = "" Then
            strPDFFile = SelectFilePDFToSave(m_cIZElement.Name & ".pdf")
        End If

        Try
            If strPDFFile <> "" Then
                ' Orientation and paper size are set on the shared exporter before each export, so
                ' the PDF and XPS exports both get landscape A4 whatever was set on it before.
                UltraGridDocumentExporter.TargetPaperOrientation = Report.PageOrientation.Landscape
                UltraGridDocumentExporter.TargetPaperSize = Report.PageSizes.A4
                UltraGridDocumentExporter.Export(cGrid, strPDFFile, GridExportFileFormat.PDF)
                tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                ExportToPDF = True

                Try
                    System.Diagnostics.Process.Start(strPDFFile)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    Private Function SelectFilePDFToSave(strSuggestedFile As String) As String
        Dim cSaveFileDlg As New SaveFileDialog()
        cSaveFileDlg.FileName = strSuggestedFile 'set file name and path
        If strSuggestedFile <> "" Then
            cSaveFileDlg.RestoreDirectory = False 'restore previously selected directory, or use current
            cSaveFileDlg.InitialDirectory = Path.GetDirectoryName(strSuggestedFile) 'remove the filename and assign the path to restore
        Else
            cSaveFileDlg.RestoreDirectory = True
        End If

        cSaveFileDlg.Title = "NorveNix - Select PDF file to save"
        cSaveFileDlg.Filter = "PDF files (*.pdf)|*.pdf"

        If cSaveFileDlg.ShowDialog() = DialogResult.OK Then
            Return cSaveFileDlg.FileName
        End If
        Return ""
    End Function
    ''' <summary>
    ''' XPS counterpart of the PDF export, differing only in the file format, extension and dialog.
    ''' </summary>
    Public Function ExportToXPS(cGrid As UltraGrid, Optional strXPSFile As String = "") As Boolean
        ExportToXPS = False

        If strXPSFile = "" Then
            strXPSFile = SelectFileXPSToSave(m_cIZElement.Name & ".xps")
        End If

        Try
            If strXPSFile <> "" Then
                UltraGridDocumentExporter.TargetPaperOrientation = Report.PageOrientation.Landscape
                UltraGridDocumentExporter.TargetPaperSize = Report.PageSizes.A4
                UltraGridDocumentExporter.Export(cGrid, strXPSFile, GridExportFileFormat.XPS)
                tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                ExportToXPS = True

                Try
                    System.Diagnostics.Process.Start(strXPSFile)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Dialog for .xps files that follows the PDF dialog step for step.
    ''' </summary>
    Private Function SelectFileXPSToSave(strSuggestedFile As String) As String
        Dim cSaveFileDlg As New SaveFileDialog()
        cSaveFileDlg.FileName = strSuggestedFile 'set file name and path
        If strSuggestedFile <> "" Then
            cSaveFileDlg.RestoreDirectory = False 'restore previously selected directory, or use current
            cSaveFileDlg.InitialDirectory = Path.GetDirectoryName(strSuggestedFile) 'remove the filename and assign the path to restore
        Else
            cSaveFileDlg.RestoreDirectory = True
        End If

        cSaveFileDlg.Title = "NorveNix - Select XPS file to save"
        cSaveFileDlg.Filter = "XPS files (*.xps)|*.xps"

        If cSaveFileDlg.ShowDialog() = DialogResult.OK Then
            Return cSaveFileDlg.FileName
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Writes band 0 of the grid as comma-separated text: a caption line, then one line per
    ''' top-level grid row of displayed cell text, with no separator after the last column. An
    ''' existing file is overwritten, not appended to. On success the status label is updated and
    ''' True is returned.
    ''' </summary>
    Public Function ExportToCSV(cGrid As UltraGrid, Optional strCSVFile As String = "") As Boolean
        ExportToCSV = False

        If strCSVFile = "" Then
            strCSVFile = SelectFileCSVToSave(m_cIZElement.Name & ".csv")
        End If

        Dim strValSeparator As String = ","

        If strCSVFile <> "" Then

            ' Declared outside the Try, so the Catch can close a writer that was opened before the
            ' error.
            Dim cSW As System.IO.StreamWriter = Nothing
            Try
                'set encoding to default the standard ANSI code page.
                cSW = New StreamWriter(strCSVFile, False, System.Text.Encoding.Default)

                'Write colons
                Dim i As Integer
                For i = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1
                    Dim strTemp As String
                    strTemp = cGrid.DisplayLayout.Bands(0).Columns(i).Header.Caption
                    cSW.Write(strTemp)
                    If i < cGrid.DisplayLayout.Bands(0).Columns.Count - 1 Then
                        cSW.Write(strValSeparator)
                    End If
                Next

                cSW.WriteLine()

                'Write data
                Dim j As Integer
                For j = 0 To cGrid.Rows.Count - 1
                    For i = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1
                        Dim strTemp As String
                        strTemp = cGrid.Rows(j).Cells(i).Text
                        ' Commas in cell text become dots so they cannot be read as extra
                        ' separators, e.g. a row showing "Hole 1" and "3,5" is written as Hole
                        ' 1,3.5.
                        strTemp = strTemp.Replace(",", ".")
                        cSW.Write(strTemp)
                        If i < cGrid.DisplayLayout.Bands(0).Columns.Count - 1 Then
                            cSW.Write(strValSeparator)
                        End If
                    Next
                    cSW.WriteLine()
                Next

                cSW.Flush()
                cSW.Close()

                tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                ExportToCSV = True
            Catch ex As Exception
                ' Any write error shows its message and returns False. Unlike the other exports,
                ' the CSV file is not opened afterwards.
                MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ExportToCSV = False
                Try
                    ' Closing in the error path releases the file handle, and a failure while
                    ' closing is ignored so the first error is the one reported.
                    If cSW IsNot Nothing Then cSW.Close()
                Catch
                End Try
            End Try

        End If
    End Function
    ''' <summary>
    ''' Unlike the other dialogs, this one always restores the previous directory, never sets an
    ''' initial directory and uses the suggested name as given.
    ''' </summary>
    Private Function SelectFileCSVToSave(strSuggestedFile As String) As String
        Dim cSaveFileDlg As New SaveFileDialog()
        cSaveFileDlg.FileName = strSuggestedFile 'set file name and path
        cSaveFileDlg.RestoreDirectory = True 'restore previously selected directory, or use current

        cSaveFileDlg.Title = My.Resources.SN_EXPORT_CSV
        cSaveFileDlg.Filter = "CSV files (*.csv)|*.csv"

        If cSaveFileDlg.ShowDialog() = DialogResult.OK Then
            Return cSaveFileDlg.FileName
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Both import handlers pass ultraGridData, the same grid the exports read from, to the import
    ''' routines.
    ''' </summary>
    Private Sub ImportFromMSExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportFromMSExcelToolStripMenuItem.Click
        ImportFromExcel(ultraGridData)
    End Sub
    Private Sub ImportFromCSVFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportFromCSVFileToolStripMenuItem.Click
        ImportFromCSV(ultraGridData)
    End Sub
#End Region


End Class
