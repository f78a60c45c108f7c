' Part of the IronCAD stand-in (see Program.vb): drawing sheets, views and linked scenes, printing
' and drawing export. A print or an export writes a plain file that lists what it printed or
' exported (prints go to the application's PrintFolder, the temp folder by default); a print of a
' drawing also goes to the chosen printer of the machine (CUPS), one page a sheet.
Imports interop.ICApiIronCAD

Partial Public Class HostSheet
    Implements IZTDSheet

    Private ReadOnly Property ZLabel As String Implements IZTDSheet.Label
        Get
            Return Label
        End Get
    End Property

    Private Property ZZeroWidthLines As Boolean Implements IZTDSheet.ZeroWidthLines
        Get
            Return ZeroWidthLines
        End Get
        Set(value As Boolean)
            ZeroWidthLines = value
        End Set
    End Property

    Private ReadOnly Property ZDefaultCurveType As eZTDExportCurveRepresentation Implements IZTDSheet.DefaultCurveType
        Get
            Return CType(0, eZTDExportCurveRepresentation)
        End Get
    End Property

    Private ReadOnly Property ZSelectionMgr As IZSelectionMgr Implements IZTDSheet.SelectionMgr
        Get
            Return New HostSelectionMgr(Doc)
        End Get
    End Property

    Private ReadOnly Property ZTDExportControl As IZTDExportControl Implements IZTDSheet.TDExportControl
        Get
            Return Doc.ExportSettings
        End Get
    End Property

    Private Function ZGetTDViews() As Object Implements IZTDSheet.GetTDViews
        Return Views.Cast(Of Object)().ToArray()
    End Function

    ' The old automation API's sheet.
    Public ReadOnly Property PrinterControl As HostPrintControl
        Get
            Return New HostPrintControl(Doc) With {.Sheet = Me, .OneBased = True}
        End Get
    End Property

    Public ReadOnly Property ExportDrawingControl As HostExportControl
        Get
            Return New HostExportControl(Doc) With {.Sheet = Me}
        End Get
    End Property
End Class

Partial Public Class HostView
    Implements IZTDView

    Private ReadOnly Property ZLabel As String Implements IZTDView.Label
        Get
            Return Label
        End Get
    End Property

    Private ReadOnly Property ZScale As Double Implements IZTDView.Scale
        Get
            Return Scale
        End Get
    End Property

    Public Sub Update(flag As Boolean) Implements IZTDView.Update
        UpdateCount += 1
    End Sub
End Class

Public Class HostLinkedScene
    Implements IZTDLinkedScene

    Private ReadOnly m_doc As HostDoc
    Private ReadOnly m_i As Integer

    Public Sub New(doc As HostDoc, i As Integer)
        m_doc = doc
        m_i = i
    End Sub

    Public ReadOnly Property FullPathName As String Implements IZTDLinkedScene.FullPathName
        Get
            Return m_doc.LinkedScenes(m_i)
        End Get
    End Property

    Public Sub ChangeSource(file As String, flag As Boolean) Implements IZTDLinkedScene.ChangeSource
        m_doc.LinkedScenes(m_i) = file
        m_doc.Modified = True
    End Sub
End Class

''' <summary>Drawing export (smart API's TDExportControl, old API's ExportDrawingControl).</summary>
Public Class HostExportControl
    Implements IZTDExportControl

    Private ReadOnly m_doc As HostDoc
    Public Property Sheet As HostSheet

    Public Sub New(doc As HostDoc)
        m_doc = doc
    End Sub

    Public Property DPI As Integer = 96 Implements IZTDExportControl.DPI
    Public Property Width As Integer Implements IZTDExportControl.Width
    Public Property Height As Integer Implements IZTDExportControl.Height
    Public Property ColorDepth As eZTDExportColorDepth Implements IZTDExportControl.ColorDepth
    Public Property JPGQuality As eZTDExportJPGQuality Implements IZTDExportControl.JPGQuality
    Public Property CurveRepresentation As eZTDExportCurveRepresentation Implements IZTDExportControl.CurveRepresentation
    Public Property ExportColors As Boolean Implements IZTDExportControl.ExportColors
    Public Property Transparency As Boolean Implements IZTDExportControl.Transparency
    Public Property ICPrefix As Boolean Implements IZTDExportControl.ICPrefix
    Public Property IgnoreViewScale As Boolean Implements IZTDExportControl.IgnoreViewScale
    Public Property ViewScale As Double = 1

    Public Sub SetDwgDxfBasedOnViewScale(flag As Boolean, scale As Double) Implements IZTDExportControl.SetDwgDxfBasedOnViewScale
        ViewScale = scale
    End Sub

    Public Sub ExportSheet(s As IZTDSheet, file As String, t As eZExportDrawingType) Implements IZTDExportControl.ExportSheet
        Dim hs As HostSheet = CType(s, HostSheet)
        Dim what As String = "drawing " & t.ToString() & " of sheet " & hs.Label & " (" & hs.Views.Count & " views, " & DPI & " dpi)"
        Dim ext As String = IO.Path.GetExtension(file).ToLowerInvariant()
        If ext = ".dxf" OrElse ext = ".dwg" Then
            ' A CAD file is a DXF text file (DWG too, as the CAD library stand-in reads it): the
            ' sheet's A3 frame and a text saying what was exported.
            Dim dxf As New List(Of String) From {"0", "SECTION", "2", "ENTITIES"}
            Dim c() As Double = {0, 0, 420, 0, 420, 297, 0, 297, 0, 0}
            For i As Integer = 0 To 6 Step 2
                dxf.AddRange({"0", "LINE", "8", "0", "10", CStr(c(i)), "20", CStr(c(i + 1)), "30", "0", "11", CStr(c(i + 2)), "21", CStr(c(i + 3)), "31", "0"})
            Next
            dxf.AddRange({"0", "TEXT", "8", "0", "10", "10", "20", "10", "30", "0", "40", "5", "1", what, "0", "ENDSEC", "0", "EOF"})
            Dim dir As String = IO.Path.GetDirectoryName(file)
            If dir <> "" AndAlso Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
            IO.File.WriteAllLines(file, dxf)
            m_doc.Outputs.Add(what & " -> " & file)
        ElseIf t = eZExportDrawingType.Z_TD_EXPORT_JPG Then
            m_doc.WriteImage(file, what, Width, Height)
        Else
            m_doc.WriteOutput(file, what)
        End If
    End Sub

    ''' <summary>The old API's export of its sheet (all sheets without one).</summary>
    Public Sub Export(file As String, Optional t As Object = Nothing)
        m_doc.WriteOutput(file, "drawing type " & CStr(If(t, "")) & " of sheet " & If(Sheet Is Nothing, "(all)", Sheet.Label) & " (" & DPI & " dpi)")
    End Sub
End Class

''' <summary>Printing (smart API's PrintControl, old API's PrinterControl).</summary>
Public Class HostPrintControl
    Implements IZPrintControl

    Private ReadOnly m_doc As HostDoc
    Public Property Sheet As HostSheet

    Public Sub New(doc As HostDoc)
        m_doc = doc
    End Sub

    Public Property Printer As Integer Implements IZPrintControl.Printer
    Public Property Copies As Integer = 1 Implements IZPrintControl.Copies
    Public Property PrintMethod As Integer Implements IZPrintControl.PrintMethod
    Public Property PrintQuality As Integer Implements IZPrintControl.PrintQuality
    Public Property PrintRangeType As eZPrintRange Implements IZPrintControl.PrintRangeType
    Public Property PrintRangeString As String = "" Implements IZPrintControl.PrintRangeString
    Public Property ScaleToFitPage As Boolean Implements IZPrintControl.ScaleToFitPage
    Public Property UseZeroWidthLines As Boolean Implements IZPrintControl.UseZeroWidthLines
    Public Property PrintMode As Integer
    Public Property FittedPagePrint As Boolean

    ''' <summary>The printers of the machine (the installed ones known to .NET), by name.</summary>
    Public Function GetAvailablePrinters() As Object Implements IZPrintControl.GetAvailablePrinters
        Dim names As New List(Of Object)
        Try
            For Each p As String In Drawing.Printing.PrinterSettings.InstalledPrinters
                names.Add(New HostPrinter With {.Name = p})
            Next
        Catch
        End Try
        Return names.ToArray()
    End Function

    ''' <summary>Writes the print job as a plain file in the application's print folder.</summary>
    Public Sub PrintDocument() Implements IZPrintControl.PrintDocument
        Dim what As String = If(Sheet Is Nothing, "all sheets", "sheet " & Sheet.Label)
        Dim file As String = IO.Path.Combine(m_doc.App.Main.PrintFolder, m_doc.Name & "_" & If(Sheet Is Nothing, "all", Sheet.Label) & ".print.txt")
        m_doc.WriteOutput(file, "print of " & what & " on printer " & Printer & ", " & Copies & " copies, method " & PrintMethod & ", mode " & PrintMode & If(ScaleToFitPage OrElse FittedPagePrint, ", fitted", ""),
                          If(m_doc.Kind = "scene", m_doc.AllElements(), Nothing))
        ' The PDF printer (Bullzip's) takes the job when its run-once settings wait for it: it prints
        ' into the output file they name, then removes them.
        Dim runOnce As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Bullzip", "PDF Printer", "runonce.ini")
        If IO.File.Exists(runOnce) Then
            Dim output As String = IO.File.ReadAllLines(runOnce).Where(Function(l) l.StartsWith("output=", StringComparison.OrdinalIgnoreCase)).Select(Function(l) l.Substring(7)).FirstOrDefault()
            If Not String.IsNullOrEmpty(output) Then m_doc.WriteOutput(output, "PDF of " & what & " (" & Copies & " copies)")
            IO.File.Delete(runOnce)
        End If
        PrintPages(If(Sheet Is Nothing, m_doc.Sheets_, New List(Of HostSheet) From {Sheet}))
    End Sub

    ''' <summary>True for the old API's control, whose printers count from 1 (the smart API's from 0).</summary>
    Public Property OneBased As Boolean

    ''' <summary>
    ''' Prints the sheets on the chosen printer of the machine, one landscape page each: the sheet's
    ''' views as labelled frames and a title with the drawing and the sheet. A printer number past
    ''' the list prints nothing.
    ''' </summary>
    Private Sub PrintPages(sheets As List(Of HostSheet))
        Dim names As Drawing.Printing.PrinterSettings.StringCollection = Drawing.Printing.PrinterSettings.InstalledPrinters
        Dim index As Integer = If(OneBased, Printer - 1, Printer)
        If sheets.Count = 0 OrElse index < 0 OrElse index >= names.Count Then Exit Sub
        Dim page As Integer = 0
        Using pd As New Drawing.Printing.PrintDocument
            pd.PrinterSettings.PrinterName = names(index)
            pd.PrinterSettings.Copies = CShort(Math.Max(1, Copies))
            pd.DefaultPageSettings.Landscape = True
            pd.DocumentName = m_doc.Name
            AddHandler pd.PrintPage,
                Sub(sender As Object, e As Drawing.Printing.PrintPageEventArgs)
                    Dim sh As HostSheet = sheets(page)
                    Dim r As Drawing.Rectangle = e.MarginBounds
                    Using pen As New Drawing.Pen(Drawing.Color.Black, If(UseZeroWidthLines OrElse sh.ZeroWidthLines, 0, 2)),
                          font As New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 12)
                        e.Graphics.DrawRectangle(pen, r)
                        ' Mono misplaces text drawn at a point of a landscape page: it is drawn at
                        ' the origin of a moved page instead.
                        Dim text = Sub(t As String, x As Single, y As Single)
                                       Dim st = e.Graphics.Save()
                                       e.Graphics.TranslateTransform(x, y)
                                       e.Graphics.DrawString(t, font, Drawing.Brushes.Black, 0, 0)
                                       e.Graphics.Restore(st)
                                   End Sub
                        Dim n As Integer = Math.Max(1, sh.Views.Count)
                        Dim w As Integer = (r.Width - 20 * (n + 1)) \ n
                        For i As Integer = 0 To sh.Views.Count - 1
                            Dim v As New Drawing.Rectangle(r.Left + 20 + i * (w + 20), r.Top + 20, w, r.Height - 100)
                            e.Graphics.DrawRectangle(pen, v)
                            text(sh.Views(i).Label & "  (scale " & sh.Views(i).Scale & ")", v.Left + 5, v.Top + 5)
                        Next
                        text(m_doc.Name & " - " & sh.Label, r.Left + 20, r.Bottom - 50)
                    End Using
                    page += 1
                    e.HasMorePages = page < sheets.Count
                End Sub
            pd.Print()
        End Using
    End Sub
End Class

Public Class HostPrinter
    Implements IZPrinter

    Public Property Name As String Implements IZPrinter.Name
End Class
