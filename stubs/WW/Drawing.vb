' Stands in for the WW.Cad.Drawing, WW.Cad.Drawing.GDI and WW.Cad.Base namespaces of the CadLib
' DXF/DWG library: the drawables made from a model's visible entities (lines and curves as point
' lists, text, images, with the block inserts resolved), their bounds, GDIGraphics3D that draws them
' onto a System.Drawing.Graphics through a model-to-device transform, the standard paper sizes, and
' DxfUtil's scale transform.
Imports System.Drawing.Drawing2D
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Math

Namespace WW.Cad.Drawing

    ''' <summary>Colours for drawing: the background, and a foreground that overrides all colours.</summary>
    Public Class GraphicsConfig
        Public Shared ReadOnly BlackBackgroundCorrectForBackColor As New GraphicsConfig(System.Drawing.Color.Black)
        Public Shared ReadOnly WhiteBackgroundCorrectForBackColor As New GraphicsConfig(System.Drawing.Color.White)

        Friend ReadOnly BackColor As System.Drawing.Color

        Public Sub New(ByVal backColor As System.Drawing.Color)
            Me.BackColor = backColor
        End Sub

        Public Property FixedForegroundColor As System.Drawing.Color?

        ''' <summary>The colour of an AutoCAD colour index; one close to the background is inverted.</summary>
        Friend Function ColorOf(ByVal iAci As Short) As System.Drawing.Color
            If FixedForegroundColor.HasValue Then Return FixedForegroundColor.Value
            Dim c = AciColor(iAci)
            Dim bDarkBack = BackColor.GetBrightness() < 0.5
            If System.Math.Abs(c.GetBrightness() - BackColor.GetBrightness()) < 0.15 OrElse iAci = 7 Then
                c = If(bDarkBack, System.Drawing.Color.White, System.Drawing.Color.Black)
            End If
            Return c
        End Function

        Private Shared Function AciColor(ByVal i As Short) As System.Drawing.Color
            Select Case i
                Case 1 : Return System.Drawing.Color.FromArgb(255, 0, 0)
                Case 2 : Return System.Drawing.Color.FromArgb(255, 255, 0)
                Case 3 : Return System.Drawing.Color.FromArgb(0, 255, 0)
                Case 4 : Return System.Drawing.Color.FromArgb(0, 255, 255)
                Case 5 : Return System.Drawing.Color.FromArgb(0, 0, 255)
                Case 6 : Return System.Drawing.Color.FromArgb(255, 0, 255)
                Case 8 : Return System.Drawing.Color.FromArgb(128, 128, 128)
                Case 9 : Return System.Drawing.Color.FromArgb(192, 192, 192)
                Case 10 To 249
                    ' Hue in steps of 15 degrees; even indices full, odd pale; darker down each ten.
                    Dim h = ((i - 10) \ 10) * 15.0
                    Dim v = {1.0, 0.8, 0.6, 0.5, 0.3}((i Mod 10) \ 2)
                    Dim sat = If(i Mod 2 = 0, 1.0, 0.5)
                    Return Hsv(h, sat, v)
                Case 250 To 255
                    Dim g = {51, 91, 132, 173, 214, 255}(i - 250)
                    Return System.Drawing.Color.FromArgb(g, g, g)
                Case Else : Return System.Drawing.Color.White
            End Select
        End Function

        Private Shared Function Hsv(ByVal h As Double, ByVal s As Double, ByVal v As Double) As System.Drawing.Color
            Dim c = v * s, x = c * (1 - System.Math.Abs((h / 60) Mod 2 - 1)), m = v - c
            Dim r, g, b As Double
            Select Case CInt(System.Math.Floor(h / 60)) Mod 6
                Case 0 : r = c : g = x
                Case 1 : r = x : g = c
                Case 2 : g = c : b = x
                Case 3 : g = x : b = c
                Case 4 : r = x : b = c
                Case Else : r = c : b = x
            End Select
            Return System.Drawing.Color.FromArgb(CInt((r + m) * 255), CInt((g + m) * 255), CInt((b + m) * 255))
        End Function
    End Class

    ''' <summary>The standard paper sizes, in hundredths of an inch as PrinterSettings gives them.</summary>
    Public NotInheritable Class PaperSizes
        Private Sub New()
        End Sub

        Public Shared Function GetPaperSize(ByVal kind As System.Drawing.Printing.PaperKind) As System.Drawing.Printing.PaperSize
            Dim w, h As Integer
            Select Case kind
                Case System.Drawing.Printing.PaperKind.A3 : w = 1169 : h = 1654
                Case System.Drawing.Printing.PaperKind.A4 : w = 827 : h = 1169
                Case System.Drawing.Printing.PaperKind.A5 : w = 583 : h = 827
                Case System.Drawing.Printing.PaperKind.Letter : w = 850 : h = 1100
                Case System.Drawing.Printing.PaperKind.Legal : w = 850 : h = 1400
                Case Else : Throw New ArgumentException("Unknown paper kind " & kind.ToString())
            End Select
            Return New System.Drawing.Printing.PaperSize(kind.ToString(), w, h) With {.RawKind = CInt(kind)}
        End Function
    End Class

    ''' <summary>Computes the bounds of a model's visible entities.</summary>
    Public Class BoundsCalculator
        Private m_cBounds As New Bounds3D

        Public ReadOnly Property Bounds As Bounds3D
            Get
                Return m_cBounds
            End Get
        End Property

        Public Sub GetBounds(ByVal model As DxfModel)
            m_cBounds = New Bounds3D
            Call New DrawableSet(model).AddBounds(m_cBounds, Matrix4D.Identity)
        End Sub
    End Class

    ''' <summary>What a model shows, in model coordinates, with inserts and dimensions resolved.</summary>
    Friend Class DrawableSet
        Friend ReadOnly Items As New List(Of Drawable)
        Friend Depth As Integer
        Private ReadOnly m_cModel As DxfModel

        Friend Sub New(ByVal model As DxfModel)
            m_cModel = model
            If model Is Nothing Then Exit Sub
            For Each e In model.Entities
                If e.Visible Then e.AddGeometry(Me, Matrix4D.Identity, 7, 0)
            Next
        End Sub

        Friend Function LayerColor(ByVal strLayer As String) As Short
            Return m_cModel.LayerColor(strLayer)
        End Function

        Friend Sub AddBounds(ByVal b As Bounds3D, ByVal m As Matrix4D)
            For Each d In Items
                For Each p In d.Corners()
                    b.Update(m.Transform(p))
                Next
            Next
        End Sub

        Friend Sub AddPolyline(ByVal m As Matrix4D, ByVal pts As List(Of Point3D), ByVal bClosed As Boolean, ByVal iColor As Short)
            Dim l As New List(Of Point3D)
            For Each p In pts
                l.Add(m.Transform(p))
            Next
            Items.Add(New PolylineDrawable With {.Points = l, .Closed = bClosed, .Color = iColor})
        End Sub

        ''' <summary>Text at p (rotation in degrees); attachment 1..9 as MTEXT: top/middle/bottom x left/centre/right.</summary>
        Friend Sub AddText(ByVal m As Matrix4D, ByVal strText As String, ByVal p As Point3D, ByVal dRotation As Double, ByVal dHeight As Double, ByVal iAttachment As Integer, ByVal iColor As Short)
            If String.IsNullOrEmpty(strText) Then Exit Sub
            Dim a = dRotation * System.Math.PI / 180
            Items.Add(New TextDrawable With {
                .Lines = strText.Split(ChrW(10)), .Origin = m.Transform(p),
                .XDir = m.Transform(New Vector3D(System.Math.Cos(a) * dHeight, System.Math.Sin(a) * dHeight, 0)),
                .YDir = m.Transform(New Vector3D(-System.Math.Sin(a) * dHeight, System.Math.Cos(a) * dHeight, 0)),
                .Attachment = If(iAttachment < 1 OrElse iAttachment > 9, 1, iAttachment), .Color = iColor})
        End Sub

        Friend Sub AddImage(ByVal m As Matrix4D, ByVal strFile As String, ByVal ins As Point3D, ByVal u As Vector3D, ByVal v As Vector3D, ByVal sz As Size2D, ByVal bShow As Boolean, ByVal iColor As Short)
            Dim o = m.Transform(ins)
            Dim du = m.Transform(u * sz.X), dv = m.Transform(v * sz.Y)
            If bShow AndAlso strFile <> "" Then
                Items.Add(New ImageDrawable With {.File = strFile, .Origin = o, .U = du, .V = dv, .Color = iColor})
            Else
                Items.Add(New PolylineDrawable With {.Points = New List(Of Point3D) From {o, o + du, o + du + dv, o + dv}, .Closed = True, .Color = iColor})
            End If
        End Sub
    End Class

    Friend MustInherit Class Drawable
        Friend Color As Short

        Friend MustOverride Function Corners() As IEnumerable(Of Point3D)
        Friend MustOverride Sub Draw(ByVal g As System.Drawing.Graphics, ByVal m As Matrix4D, ByVal c As System.Drawing.Color)

        Friend Shared Function ToPointF(ByVal m As Matrix4D, ByVal p As Point3D) As System.Drawing.PointF
            Dim r = m.Transform(p)
            Return New System.Drawing.PointF(CSng(r.X), CSng(r.Y))
        End Function
    End Class

    Friend Class PolylineDrawable
        Inherits Drawable
        Friend Points As List(Of Point3D)
        Friend Closed As Boolean

        Friend Overrides Function Corners() As IEnumerable(Of Point3D)
            Return Points
        End Function

        Friend Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal m As Matrix4D, ByVal c As System.Drawing.Color)
            If Points.Count < 2 Then Exit Sub
            Dim pts = Points.Select(Function(p) ToPointF(m, p)).ToArray()
            Using pen As New System.Drawing.Pen(c, 0)
                If Closed AndAlso pts.Length > 2 Then
                    g.DrawPolygon(pen, pts)
                Else
                    g.DrawLines(pen, pts)
                End If
            End Using
        End Sub
    End Class

    Friend Class TextDrawable
        Inherits Drawable
        Friend Lines As String()
        Friend Origin As Point3D
        ''' <summary>One text height along the baseline, and one text height upwards.</summary>
        Friend XDir As Vector3D
        Friend YDir As Vector3D
        Friend Attachment As Integer
        Private Const LineSpacing As Double = 1.6
        Private Const CharWidth As Double = 0.7

        ''' <summary>Left and top of the text box in text heights from the origin (Y up).</summary>
        Private Sub Box(ByVal w As Double, ByRef x0 As Double, ByRef y0 As Double, ByRef h As Double)
            h = 1 + (Lines.Length - 1) * LineSpacing
            Dim iCol = (Attachment - 1) Mod 3, iRow = (Attachment - 1) \ 3
            x0 = -w * iCol / 2
            y0 = h * iRow / 2
        End Sub

        Friend Overrides Function Corners() As IEnumerable(Of Point3D)
            ' Bounds count every character as 0.7 text heights wide and each further line as 1.6
            ' heights down, whatever the font, so the box is an estimate; CadLib takes text bounds
            ' from the glyphs of the text style's font.
            Dim w = Lines.Max(Function(s) s.Length) * CharWidth
            Dim x0, y0, h As Double
            Box(w, x0, y0, h)
            Return {Origin + x0 * XDir + y0 * YDir, Origin + (x0 + w) * XDir + y0 * YDir,
                    Origin + x0 * XDir + (y0 - h) * YDir, Origin + (x0 + w) * XDir + (y0 - h) * YDir}
        End Function

        Friend Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal m As Matrix4D, ByVal c As System.Drawing.Color)
            ' Text is always drawn in the generic sans-serif font, sized so that its cap height
            ' matches the transformed text height, and is skipped when that height is under half a
            ' device unit or over 100000; CadLib draws text in the font of its text style.
            Dim o = ToPointF(m, Origin)
            Dim sx = m.Transform(XDir), sy = m.Transform(YDir)
            Dim dH = sy.Length
            If dH < 0.5 OrElse Double.IsNaN(dH) OrElse dH > 100000 Then Exit Sub
            Dim state = g.Save()
            Try
                g.TranslateTransform(o.X, o.Y)
                g.RotateTransform(CSng(System.Math.Atan2(sx.Y, sx.X) * 180 / System.Math.PI))
                ' Cap height is about 0.72 of the em size of a sans-serif font.
                Using f As New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, CSng(dH / 0.72), System.Drawing.GraphicsUnit.World)
                    Using br As New System.Drawing.SolidBrush(c)
                        Dim fmt = System.Drawing.StringFormat.GenericTypographic
                        Dim w = Lines.Max(Function(s) g.MeasureString(s, f, New System.Drawing.PointF(0, 0), fmt).Width) / dH
                        Dim x0, y0, h As Double
                        Box(w, x0, y0, h)
                        Dim ascent = f.Size * f.FontFamily.GetCellAscent(f.Style) / f.FontFamily.GetEmHeight(f.Style)
                        For k = 0 To Lines.Length - 1
                            ' Screen Y runs down: the baseline of line k lies (1 + k * spacing) heights below the box top.
                            Dim yBase = (-y0 + 1 + k * LineSpacing) * dH
                            g.DrawString(Lines(k), f, br, CSng(x0 * dH), CSng(yBase - ascent), fmt)
                        Next
                    End Using
                End Using
            Finally
                g.Restore(state)
            End Try
        End Sub
    End Class

    Friend Class ImageDrawable
        Inherits Drawable
        Friend File As String
        Friend Origin As Point3D
        Friend U As Vector3D
        Friend V As Vector3D
        Private m_cBitmap As System.Drawing.Image
        Private m_bTried As Boolean

        Friend Overrides Function Corners() As IEnumerable(Of Point3D)
            Return {Origin, Origin + U, Origin + V, Origin + U + V}
        End Function

        Friend Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal m As Matrix4D, ByVal c As System.Drawing.Color)
            If Not m_bTried Then
                m_bTried = True
                Try
                    m_cBitmap = System.Drawing.Image.FromFile(File)
                Catch ex As Exception
                    m_cBitmap = Nothing
                End Try
            End If
            ' The bitmap's top-left pixel lies at the insertion point plus the V side.
            Dim ul = ToPointF(m, Origin + V), ur = ToPointF(m, Origin + U + V), ll = ToPointF(m, Origin)
            If m_cBitmap IsNot Nothing Then
                g.DrawImage(m_cBitmap, {ul, ur, ll})
            Else
                Using pen As New System.Drawing.Pen(c, 0)
                    g.DrawPolygon(pen, {ll, ToPointF(m, Origin + U), ur, ul})
                End Using
            End If
        End Sub
    End Class

End Namespace

Namespace WW.Cad.Drawing.GDI

    ''' <summary>Draws a model's drawables onto a Graphics through To2DTransform (model to device).</summary>
    Public Class GDIGraphics3D
        Private ReadOnly m_cConfig As GraphicsConfig
        Private m_cSet As DrawableSet

        Public Sub New(ByVal config As GraphicsConfig)
            m_cConfig = If(config, GraphicsConfig.WhiteBackgroundCorrectForBackColor)
        End Sub

        Public Property To2DTransform As Matrix4D = Matrix4D.Identity

        ''' <summary>Takes what the model's visible entities show now; later changes need a new call.</summary>
        Public Sub CreateDrawables(ByVal model As DxfModel)
            m_cSet = New DrawableSet(model)
        End Sub

        Public Sub BoundingBox(ByVal bounds As Bounds3D)
            BoundingBox(bounds, Matrix4D.Identity)
        End Sub

        Public Sub BoundingBox(ByVal bounds As Bounds3D, ByVal transform As Matrix4D)
            If m_cSet IsNot Nothing Then m_cSet.AddBounds(bounds, transform)
        End Sub

        Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal rect As System.Drawing.Rectangle)
            Draw(g, rect, To2DTransform)
        End Sub

        Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal rect As System.Drawing.Rectangle, ByVal transform As Matrix4D)
            If m_cSet Is Nothing Then Exit Sub
            g.SmoothingMode = SmoothingMode.AntiAlias
            For Each d In m_cSet.Items
                d.Draw(g, transform, m_cConfig.ColorOf(d.Color))
            Next
        End Sub
    End Class

End Namespace

Namespace WW.Cad.Base

    Public NotInheritable Class DxfUtil
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The transform that maps the box from1-from2 into the box to1-to2 with one scale for both
        ''' axes (the smaller ratio, so the whole box fits), each axis keeping the direction the two
        ''' boxes give it (to1 above to2 flips Y), and fromCenter onto toCenter.
        ''' </summary>
        Public Shared Function GetScaleTransform(ByVal from1 As Point3D, ByVal from2 As Point3D, ByVal fromCenter As Point3D, ByVal to1 As Point3D, ByVal to2 As Point3D, ByVal toCenter As Point3D) As Matrix4D
            Dim fdx = from2.X - from1.X, fdy = from2.Y - from1.Y
            Dim tdx = to2.X - to1.X, tdy = to2.Y - to1.Y
            Dim s = Double.MaxValue
            If fdx <> 0 Then s = System.Math.Min(s, System.Math.Abs(tdx / fdx))
            If fdy <> 0 Then s = System.Math.Min(s, System.Math.Abs(tdy / fdy))
            If s = Double.MaxValue OrElse s = 0 Then s = 1
            Dim sx = If(System.Math.Sign(fdx) * System.Math.Sign(tdx) < 0, -s, s)
            Dim sy = If(System.Math.Sign(fdy) * System.Math.Sign(tdy) < 0, -s, s)
            If fdy = 0 AndAlso tdy < 0 Then sy = -s
            Return Transformation4D.Translation(toCenter.X, toCenter.Y, toCenter.Z) *
                Transformation4D.Scaling(sx, sy, s) *
                Transformation4D.Translation(-fromCenter.X, -fromCenter.Y, -fromCenter.Z)
        End Function
    End Class

End Namespace
