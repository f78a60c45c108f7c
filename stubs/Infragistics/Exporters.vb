' Stands in for the Infragistics grid exporters (UltraWinGrid.ExcelExport, .WordWriter,
' .DocumentExport) and the page settings of Infragistics.Documents.Reports they take: each
' writes the grid's visible columns (captions first) and rows to a file.

Imports System.IO
Imports System.Text
Imports Infragistics.Win.UltraWinGrid

Namespace Infragistics.Documents.Reports.Report

    Public Enum PageOrientation
        [Default] = 0
        Portrait
        Landscape
    End Enum

    ''' <summary>A paper size in points.</summary>
    Public Class PageSize
        Public Sub New(ByVal width As Single, ByVal height As Single)
            Me.Width = width
            Me.Height = height
        End Sub

        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single
    End Class

    Public NotInheritable Class PageSizes
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property A4 As New PageSize(595, 842)
        Public Shared ReadOnly Property A3 As New PageSize(842, 1191)
        Public Shared ReadOnly Property Letter As New PageSize(612, 792)
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid.ExcelExport

    ''' <summary>Writes a grid to an Excel workbook (.xls or .xlsx by the file's extension).</summary>
    Public Class UltraGridExcelExporter
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' This stub writes only the captions and raw values to a single sheet named "Sheet1", with
        ''' no cell formats, column widths or grid appearance, and turns DBNull into an empty cell.
        ''' Infragistics carries the grid's formatting into the workbook.
        ''' </summary>
        Public Function Export(ByVal grid As UltraGrid, ByVal fileName As String) As Infragistics.Documents.Excel.Workbook
            Dim captions As List(Of String) = Nothing
            Dim rows As List(Of Object()) = grid.GetTable(captions)
            Dim book As New Infragistics.Documents.Excel.Workbook()
            Dim sheet As Infragistics.Documents.Excel.Worksheet = book.Worksheets.Add("Sheet1")
            For j As Integer = 0 To captions.Count - 1
                sheet.Rows(0).Cells(j).Value = captions(j)
            Next
            For i As Integer = 0 To rows.Count - 1
                For j As Integer = 0 To rows(i).Length - 1
                    Dim v As Object = rows(i)(j)
                    sheet.Rows(i + 1).Cells(j).Value = If(TypeOf v Is DBNull, Nothing, v)
                Next
            Next
            book.Save(fileName)
            Return book
        End Function
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid.WordWriter

    ''' <summary>Writes a grid as a table of a Word document (.docx).</summary>
    Public Class UltraGridWordWriter
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' This stub produces a plain text table with no styling, and the table keeps one column
        ''' even when the grid has no visible columns. The Infragistics writer reproduces the grid's
        ''' appearance in the document.
        ''' </summary>
        Public Sub Export(ByVal grid As UltraGrid, ByVal fileName As String)
            Dim captions As List(Of String) = Nothing
            Dim rows As List(Of Object()) = grid.GetTable(captions)
            Dim doc As New NPOI.XWPF.UserModel.XWPFDocument()
            Dim t As NPOI.XWPF.UserModel.XWPFTable = doc.CreateTable(rows.Count + 1, Math.Max(1, captions.Count))
            For j As Integer = 0 To captions.Count - 1
                t.GetRow(0).GetCell(j).SetText(captions(j))
            Next
            For i As Integer = 0 To rows.Count - 1
                For j As Integer = 0 To rows(i).Length - 1
                    Dim v As Object = rows(i)(j)
                    t.GetRow(i + 1).GetCell(j).SetText(If(v Is Nothing OrElse TypeOf v Is DBNull, "", v.ToString()))
                Next
            Next
            Dim ms As New MemoryStream()
            doc.Write(ms)
            File.WriteAllBytes(fileName, ms.ToArray())
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid.DocumentExport

    Public Enum GridExportFileFormat
        PDF = 0
        XPS
    End Enum

    ''' <summary>Writes a grid as a table on the pages of a PDF or XPS document.</summary>
    Public Class UltraGridDocumentExporter
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property TargetPaperOrientation As Infragistics.Documents.Reports.Report.PageOrientation
        Public Property TargetPaperSize As Infragistics.Documents.Reports.Report.PageSize = Infragistics.Documents.Reports.Report.PageSizes.A4

        ''' <summary>
        ''' The layout here is much simpler than the Infragistics document exporter, which renders
        ''' the grid's appearance. Columns have equal widths, one fixed font size is used, cell text
        ''' is cut to its column with no wrapping, and a page holds a fixed number of lines. Only
        ''' Landscape swaps width and height, so Default counts as portrait.
        ''' </summary>
        Public Sub Export(ByVal grid As UltraGrid, ByVal fileName As String, ByVal format As GridExportFileFormat)
            Dim captions As List(Of String) = Nothing
            Dim rows As List(Of Object()) = grid.GetTable(captions)
            Dim w As Single = TargetPaperSize.Width
            Dim h As Single = TargetPaperSize.Height
            If TargetPaperOrientation = Infragistics.Documents.Reports.Report.PageOrientation.Landscape Then
                Dim x As Single = w : w = h : h = x
            End If
            Dim lines As New List(Of String())
            lines.Add(captions.ToArray())
            For Each r As Object() In rows
                lines.Add(Array.ConvertAll(r, Function(v) If(v Is Nothing OrElse TypeOf v Is DBNull, "", v.ToString())))
            Next
            Dim pages As List(Of List(Of String())) = Paginate(lines, h)
            If format = GridExportFileFormat.XPS Then
                XpsWriter.Write(fileName, pages, w, h, captions.Count)
            Else
                PdfWriter.Write(fileName, pages, w, h, captions.Count)
            End If
        End Sub

        Friend Const Margin As Single = 36
        Friend Const FontSize As Single = 9
        Friend Const LineHeight As Single = 12

        ''' <summary>Splits the lines into pages; each page repeats the caption line.</summary>
        Private Shared Function Paginate(ByVal lines As List(Of String()), ByVal pageHeight As Single) As List(Of List(Of String()))
            Dim perPage As Integer = Math.Max(2, CInt(Math.Floor((pageHeight - 2 * Margin) / LineHeight)))
            Dim pages As New List(Of List(Of String()))
            Dim i As Integer = 1
            Do
                Dim p As New List(Of String()) From {lines(0)}
                While i < lines.Count AndAlso p.Count < perPage
                    p.Add(lines(i))
                    i += 1
                End While
                pages.Add(p)
            Loop While i < lines.Count
            Return pages
        End Function

        ''' <summary>The text of a cell cut to what fits its column width.</summary>
        Friend Shared Function Fit(ByVal s As String, ByVal colWidth As Single) As String
            Dim maxChars As Integer = Math.Max(1, CInt(Math.Floor((colWidth - 4) / (FontSize * 0.5))))
            If s.Length > maxChars Then Return s.Substring(0, maxChars)
            Return s
        End Function
    End Class

    ''' <summary>A plain PDF: Helvetica text placed in columns, one content stream per page.</summary>
    Friend NotInheritable Class PdfWriter
        Private Sub New()
        End Sub

        Friend Shared Sub Write(ByVal fileName As String, ByVal pages As List(Of List(Of String())), ByVal w As Single, ByVal h As Single, ByVal nCols As Integer)
            Dim enc As Encoding = Encoding.GetEncoding(1252)
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim objs As New List(Of Byte())
            ' 1 catalog, 2 pages, 3 font, then page and content objects in pairs.
            Dim kids As New StringBuilder()
            For p As Integer = 0 To pages.Count - 1
                kids.Append((4 + 2 * p).ToString(inv) & " 0 R ")
            Next
            objs.Add(enc.GetBytes("<< /Type /Catalog /Pages 2 0 R >>"))
            objs.Add(enc.GetBytes("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & pages.Count & " >>"))
            objs.Add(enc.GetBytes("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"))
            Dim colW As Single = (w - 2 * UltraGridDocumentExporter.Margin) / Math.Max(1, nCols)
            For p As Integer = 0 To pages.Count - 1
                Dim cs As New StringBuilder()
                cs.Append("BT /F1 " & UltraGridDocumentExporter.FontSize.ToString(inv) & " Tf" & vbLf)
                Dim y As Single = h - UltraGridDocumentExporter.Margin - UltraGridDocumentExporter.FontSize
                For Each line As String() In pages(p)
                    For j As Integer = 0 To line.Length - 1
                        Dim x As Single = UltraGridDocumentExporter.Margin + j * colW
                        cs.Append("1 0 0 1 " & x.ToString("0.##", inv) & " " & y.ToString("0.##", inv) & " Tm (" & Escape(UltraGridDocumentExporter.Fit(line(j), colW)) & ") Tj" & vbLf)
                    Next
                    y -= UltraGridDocumentExporter.LineHeight
                Next
                cs.Append("ET" & vbLf)
                Dim content() As Byte = enc.GetBytes(cs.ToString())
                objs.Add(enc.GetBytes("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & w.ToString("0.##", inv) & " " & h.ToString("0.##", inv) & "] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + 2 * p) & " 0 R >>"))
                Dim s As New MemoryStream()
                Dim head() As Byte = enc.GetBytes("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf)
                s.Write(head, 0, head.Length)
                s.Write(content, 0, content.Length)
                Dim tail() As Byte = enc.GetBytes(vbLf & "endstream")
                s.Write(tail, 0, tail.Length)
                objs.Add(s.ToArray())
            Next
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Dim offsets As New List(Of Long)
                Dim put = Sub(str As String)
                              Dim b() As Byte = enc.GetBytes(str)
                              fs.Write(b, 0, b.Length)
                          End Sub
                put("%PDF-1.4" & vbLf)
                For i As Integer = 0 To objs.Count - 1
                    offsets.Add(fs.Position)
                    put((i + 1) & " 0 obj" & vbLf)
                    fs.Write(objs(i), 0, objs(i).Length)
                    put(vbLf & "endobj" & vbLf)
                Next
                Dim xref As Long = fs.Position
                put("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o As Long In offsets
                    put(o.ToString("0000000000", inv) & " 00000 n " & vbLf)
                Next
                put("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub

        Private Shared Function Escape(ByVal s As String) As String
            Return s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)").Replace(vbCr, " ").Replace(vbLf, " ")
        End Function
    End Class

    ''' <summary>A plain XPS package: one fixed page per page of lines, the text in Glyphs of a TrueType font of the system.</summary>
    Friend NotInheritable Class XpsWriter
        Private Sub New()
        End Sub

        Private Shared Function FindFont() As String
            Dim candidates() As String = {
                "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf",
                "/usr/share/fonts/truetype/liberation/LiberationSans-Regular.ttf",
                Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "arial.ttf")}
            For Each f As String In candidates
                If File.Exists(f) Then Return f
            Next
            Return Nothing
        End Function

        Friend Shared Sub Write(ByVal fileName As String, ByVal pages As List(Of List(Of String())), ByVal w As Single, ByVal h As Single, ByVal nCols As Integer)
            ' XPS works in 1/96 inch; the page sizes are in points (1/72 inch).
            Dim k As Single = 96.0F / 72.0F
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim font As String = FindFont()
            If File.Exists(fileName) Then File.Delete(fileName)
            Using zip As Compression.ZipArchive = Compression.ZipFile.Open(fileName, Compression.ZipArchiveMode.Create)
                Dim put = Sub(name As String, text As String)
                              Using sw As New StreamWriter(zip.CreateEntry(name).Open(), New UTF8Encoding(False))
                                  sw.Write(text)
                              End Using
                          End Sub
                put("[Content_Types].xml", "<?xml version=""1.0"" encoding=""utf-8""?><Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""fdseq"" ContentType=""application/vnd.ms-package.xps-fixeddocumentsequence+xml""/><Default Extension=""fdoc"" ContentType=""application/vnd.ms-package.xps-fixeddocument+xml""/><Default Extension=""fpage"" ContentType=""application/vnd.ms-package.xps-fixedpage+xml""/><Default Extension=""ttf"" ContentType=""application/vnd.ms-opentype""/></Types>")
                put("_rels/.rels", "<?xml version=""1.0"" encoding=""utf-8""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Type=""http://schemas.microsoft.com/xps/2005/06/fixedrepresentation"" Target=""/FixedDocSeq.fdseq"" Id=""R0""/></Relationships>")
                put("FixedDocSeq.fdseq", "<FixedDocumentSequence xmlns=""http://schemas.microsoft.com/xps/2005/06""><DocumentReference Source=""/Documents/1/FixedDoc.fdoc""/></FixedDocumentSequence>")
                Dim fdoc As New StringBuilder("<FixedDocument xmlns=""http://schemas.microsoft.com/xps/2005/06"">")
                For p As Integer = 1 To pages.Count
                    fdoc.Append("<PageContent Source=""/Documents/1/Pages/" & p & ".fpage""/>")
                Next
                fdoc.Append("</FixedDocument>")
                put("Documents/1/FixedDoc.fdoc", fdoc.ToString())
                If font IsNot Nothing Then Compression.ZipFileExtensions.CreateEntryFromFile(zip, font, "Resources/Font.ttf")
                Dim colW As Single = (w - 2 * UltraGridDocumentExporter.Margin) / Math.Max(1, nCols)
                For p As Integer = 0 To pages.Count - 1
                    Dim sb As New StringBuilder()
                    sb.Append("<FixedPage xmlns=""http://schemas.microsoft.com/xps/2005/06"" xml:lang=""und"" Width=""" & (w * k).ToString("0.##", inv) & """ Height=""" & (h * k).ToString("0.##", inv) & """>")
                    Dim y As Single = UltraGridDocumentExporter.Margin + UltraGridDocumentExporter.FontSize
                    For Each line As String() In pages(p)
                        For j As Integer = 0 To line.Length - 1
                            Dim s As String = UltraGridDocumentExporter.Fit(line(j), colW)
                            ' When none of the candidate font files exists, every Glyphs element
                            ' is skipped and each XPS page comes out blank. Infragistics renders
                            ' the text regardless.
                            If s = "" OrElse font Is Nothing Then Continue For
                            Dim x As Single = UltraGridDocumentExporter.Margin + j * colW
                            sb.Append("<Glyphs Fill=""#FF000000"" FontUri=""/Resources/Font.ttf"" FontRenderingEmSize=""" & (UltraGridDocumentExporter.FontSize * k).ToString("0.##", inv) & """ OriginX=""" & (x * k).ToString("0.##", inv) & """ OriginY=""" & (y * k).ToString("0.##", inv) & """ UnicodeString=""" & Security.SecurityElement.Escape(If(s.StartsWith("{"), "{}" & s, s)) & """/>")
                        Next
                        y += UltraGridDocumentExporter.LineHeight
                    Next
                    sb.Append("</FixedPage>")
                    put("Documents/1/Pages/" & (p + 1) & ".fpage", sb.ToString())
                    If font IsNot Nothing Then
                        put("Documents/1/Pages/_rels/" & (p + 1) & ".fpage.rels", "<?xml version=""1.0"" encoding=""utf-8""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Type=""http://schemas.microsoft.com/xps/2005/06/required-resource"" Target=""/Resources/Font.ttf"" Id=""F0""/></Relationships>")
                    End If
                Next
            End Using
        End Sub
    End Class

End Namespace
