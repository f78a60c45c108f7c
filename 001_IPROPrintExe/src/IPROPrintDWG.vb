' Prints one DWG or DXF drawing to a named printer without a dialog, and keeps a timestamped text
' log in Status. The constructor does all the work. It loads the file, builds the GDI drawables
' and the model's bounding box, and picks landscape when the drawing is wider than it is tall. It
' then calls Print, which raises the PrintPage handler to draw through a transform that fits the
' bounds onto the page.
Imports WW.Cad.Drawing
Imports WW.Cad.Drawing.GDI
Imports WW.Cad.Base
Imports WW.Math
Imports WW.Cad.Model
Imports WW.Cad.IO
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Public Class IPROPrintDWG

    Private m_strFileToPrint As String
    ''' <summary>
    ''' Gains one timestamped line for each stage or error and is never cleared, so it is the
    ''' caller's only record of the outcome.
    ''' </summary>
    Private m_strStatus As String
    Private m_cModel As dxfModel
    Private m_cGDIGraphics3D As GDIGraphics3D
    Private m_cModelBounds As WW.Math.Bounds3D

    Public ReadOnly Property Status() As String
        Get
            Return m_strStatus
        End Get
    End Property

    ' /<name> This Sub prints AutoCAD Drawing in a specific printer
    ' writing for specific printer without dialog.
    ' sets the printer in desideratum without pop up.
    '
    Sub New(ByVal strfile As String, ByVal strPrinterName As String)
        Dim cPrintDocument1 As New PrintDocument
        AddHandler cPrintDocument1.PrintPage, AddressOf cPrintDocument_PrintPage
        cPrintDocument1.PrinterSettings.PrinterName = strPrinterName
        Try
            m_strStatus = Now() & "    Start elaboration of " & strfile & vbCrLf
            m_strFileToPrint = strfile
            Dim strExt As String = Path.GetExtension(m_strFileToPrint)
            ' The extension test ignores case, so ".DWG" is read as DWG; any other extension goes
            ' to the DXF reader.
            If String.Compare(strExt, ".dwg", True) = 0 Then
                m_cModel = DwgReader.Read(m_strFileToPrint)
            Else
                m_cModel = DxfReader.Read(m_strFileToPrint)
            End If
            m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
            m_cGDIGraphics3D.CreateDrawables(m_cModel)
            m_cModelBounds = New WW.Math.Bounds3D
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds)
            If m_cModelBounds.Delta.X > m_cModelBounds.Delta.Y Then   ' gestione orizzontale.
                cPrintDocument1.DefaultPageSettings.Landscape = True
            End If
            ' Runs the PrintPage handler registered above before returning, so the model,
            ' drawables and bounds must already be set; a drawing failure is logged by the handler
            ' instead of the catch below.
            cPrintDocument1.Print()
        Catch ex As Exception
            m_strStatus &= Now() & "      Error during elaboration of :" & strfile & "Error: " & ex.Message & vbCrLf
        End Try
    End Sub

    Private Sub cPrintDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Try
            m_cGDIGraphics3D.Draw(e.Graphics, e.MarginBounds, CalculateTo2DTransform(e.PageSettings))
            m_strStatus &= Now() & "      Print Completed   of :" & m_strFileToPrint & vbCrLf
            ' One page is enough because the whole drawing is scaled to fit it.
            e.HasMorePages = False
        Catch ex As Exception
            m_strStatus &= Now() & "      Error during print of :" & m_strFileToPrint & "Error: " & ex.Message & vbCrLf
        End Try
    End Sub

    ' <name> This function calculates the final scale over the printable area of the page
    ' and return a Matrix4D scale and translation transform objects.
    '
    '   <remarks>
    '       <tuning>Modify others constants scale to best performance</tuning>
    '   </remarks>
    '</name>

    Private Function CalculateTo2DTransform(ByVal cPageSettings As PageSettings) As Matrix4D
        Dim MMToPixelFactor As Double = 3.779527559
        Dim dZeroDist As Double = 0       ' minimum distance from margin
        Dim To2DTransform As Matrix4D = Matrix4D.Identity
        If Not m_cGDIGraphics3D Is Nothing Then
            If Not m_cModel Is Nothing And Not m_cModelBounds Is Nothing Then
                Dim cPaperSizeA4 As Drawing.Printing.PaperSize = PaperSizes.GetPaperSize(Drawing.Printing.PaperKind.A4)

                Dim dHeight, dWidth
                Dim rPrintableArea As RectangleF = cPageSettings.PrintableArea
                ' Mono reports no printable area: the whole paper is taken instead.
                If rPrintableArea.IsEmpty Then rPrintableArea = New RectangleF(0, 0, cPageSettings.PaperSize.Width, cPageSettings.PaperSize.Height)
                ' PrintableArea is in hundredths of an inch, and this converts it to millimetres
                ' and then applies the factor. For example, 827 becomes 8.27 in, then 210.058 mm,
                ' then about 793.9.
                dWidth = rPrintableArea.Width * 0.01F * 25.4F * MMToPixelFactor
                dHeight = rPrintableArea.Height * 0.01F * 25.4F * MMToPixelFactor
                ' The swap makes the target box follow the sides of the rotated page.
                If cPageSettings.Landscape Then
                    Dim h As Double = dWidth
                    dWidth = dHeight
                    dHeight = h
                End If

                ' Maps the first bounds corner to the bottom-left and the second to the top-right
                ' of the box, and places the model centre at the page centre. Y is flipped because
                ' GDI y grows downward.
                To2DTransform = DxfUtil.GetScaleTransform(m_cModelBounds.Corner1,
                m_cModelBounds.Corner2, m_cModelBounds.Center, New Point3D(dZeroDist, dHeight - dZeroDist, 0),
                New Point3D(dWidth - dZeroDist, dZeroDist, 0),
                New Point3D(dWidth / 2, dHeight / 2, 0))

                ' The transform is stored on the graphics as well as returned, since Draw also
                ' receives it.
                m_cGDIGraphics3D.To2DTransform = To2DTransform
                CalculateTo2DTransform = To2DTransform
            End If
        End If
    End Function
End Class
