' Stands in for the WW.Cad.Model.Entities namespace of the CadLib DXF/DWG library: the entities a
' drawing holds (LINE, CIRCLE, ARC, LWPOLYLINE, TEXT, MTEXT, INSERT, DIMENSION, IMAGE), each with
' its DXF group codes, its clone and its geometry for drawing and bounds. Any other entity of a file
' read is kept as its group codes and written back as read.
Imports System.Globalization
Imports WW.Cad.Drawing
Imports WW.Cad.IO
Imports WW.Cad.Model.Objects
Imports WW.Cad.Model.Tables
Imports WW.Math

Namespace WW.Cad.Model.Entities

    ''' <summary>An AutoCAD colour index (0 = by block, 256 = by layer).</summary>
    Public Structure EntityColor
        Friend ReadOnly Index As Short

        Friend Sub New(ByVal index As Short)
            Me.Index = index
        End Sub

        Friend Shared ReadOnly Property ByLayer As EntityColor
            Get
                Return New EntityColor(256)
            End Get
        End Property

        Friend Shared ReadOnly Property ByBlockColor As EntityColor
            Get
                Return New EntityColor(0)
            End Get
        End Property
    End Structure

    Public NotInheritable Class EntityColors
        Private Sub New()
        End Sub

        Public Shared ReadOnly Red As New EntityColor(1)
    End Class

    <Flags>
    Public Enum ImageDisplayFlags
        ShowImage = 1
    End Enum

    Public Class DxfEntityCollection
        Inherits System.Collections.ObjectModel.Collection(Of DxfEntity)
    End Class

    Public MustInherit Class DxfEntity
        Public MustOverride ReadOnly Property EntityType As String
        Public Property Visible As Boolean = True
        Public Property Color As EntityColor = EntityColor.ByLayer
        Friend Layer As String = "0"

        ''' <summary>A deep copy whose references are resolved in the context's target model.</summary>
        Public Function Clone(ByVal context As CloneContext) As DxfEntity
            Dim e = CType(MemberwiseClone(), DxfEntity)
            If context IsNot Nothing Then context.MapLayer(Layer)
            e.CloneMembers(context)
            Return e
        End Function

        Friend Overridable Sub CloneMembers(ByVal context As CloneContext)
        End Sub

        ''' <summary>Takes one group code of the entity's own data; False when it is not one.</summary>
        Friend Overridable Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Return False
        End Function

        Friend MustOverride Sub WriteData(ByVal w As DxfTextWriter)

        ''' <summary>Adds what the entity shows, under transform m, to the set.</summary>
        Friend Overridable Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
        End Sub

        Friend Function ResolveColor(ByVal s As DrawableSet, ByVal iParentColor As Short) As Short
            Dim c = Color.Index
            If c = 0 Then Return iParentColor
            If c = 256 Then
                If iParentColor > 0 AndAlso Layer = "0" AndAlso s.Depth > 0 Then Return iParentColor
                Return s.LayerColor(Layer)
            End If
            Return c
        End Function

        Friend Shared Function D(ByVal value As String) As Double
            Return Double.Parse(value.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function I(ByVal value As String) As Integer
            Return CInt(Long.Parse(value.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture))
        End Function

        ''' <summary>Sets X, Y or Z of p from a code of the 10/20/30 family given by baseCode.</summary>
        Friend Shared Function ReadCoord(ByRef p As Point3D, ByVal baseCode As Integer, ByVal code As Integer, ByVal value As String) As Boolean
            If code = baseCode Then
                p.X = D(value)
            ElseIf code = baseCode + 10 Then
                p.Y = D(value)
            ElseIf code = baseCode + 20 Then
                p.Z = D(value)
            Else
                Return False
            End If
            Return True
        End Function

        Friend Shared Function ReadVector(ByRef v As Vector3D, ByVal baseCode As Integer, ByVal code As Integer, ByVal value As String) As Boolean
            Dim p As New Point3D(v.X, v.Y, v.Z)
            If Not ReadCoord(p, baseCode, code, value) Then Return False
            v = New Vector3D(p.X, p.Y, p.Z)
            Return True
        End Function

        ''' <summary>Points of an arc (angles in radians, counter-clockwise sweep when positive).</summary>
        Friend Shared Function ArcPoints(ByVal c As Point3D, ByVal r As Double, ByVal a0 As Double, ByVal sweep As Double) As List(Of Point3D)
            Dim n = System.Math.Max(2, CInt(System.Math.Ceiling(System.Math.Abs(sweep) / (2 * System.Math.PI) * 72)))
            Dim l As New List(Of Point3D)
            For k = 0 To n
                Dim a = a0 + sweep * k / n
                l.Add(New Point3D(c.X + r * System.Math.Cos(a), c.Y + r * System.Math.Sin(a), c.Z))
            Next
            Return l
        End Function

        ''' <summary>The transform from an object coordinate system with extrusion Z below 0.</summary>
        Friend Shared Function Ocs(ByVal m As Matrix4D, ByVal dNormalZ As Double) As Matrix4D
            If dNormalZ < 0 Then Return m * Transformation4D.Scaling(-1, 1, -1)
            Return m
        End Function
    End Class

    Public Class DxfLine
        Inherits DxfEntity
        Friend Start As Point3D
        Friend [End] As Point3D

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "LINE"
            End Get
        End Property

        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Return ReadCoord(Start, 10, code, value) OrElse ReadCoord([End], 11, code, value)
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            w.Write(100, "AcDbLine")
            w.Write(10, Start)
            w.Write(11, [End])
        End Sub

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            s.AddPolyline(m, New List(Of Point3D) From {Start, [End]}, False, ResolveColor(s, iParentColor))
        End Sub
    End Class

    Public Class DxfCircle
        Inherits DxfEntity
        Friend Center As Point3D
        Friend Radius As Double
        Friend NormalZ As Double = 1

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "CIRCLE"
            End Get
        End Property

        ''' <summary>
        ''' Of the extrusion, only its Z (code 230) is read here; codes 210 and 220 miss the
        ''' centre's 10/20/30 family and return False. A tilted extrusion is therefore drawn as if
        ''' along +Z, or mirrored when Z is negative, while the CadLib circle keeps its full
        ''' extrusion direction as ZAxis.
        ''' </summary>
        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            If code = 40 Then
                Radius = D(value)
            ElseIf code = 230 Then
                NormalZ = D(value)
            Else
                Return ReadCoord(Center, 10, code, value)
            End If
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            w.Write(100, "AcDbCircle")
            w.Write(10, Center)
            w.Write(40, Radius)
            If NormalZ < 0 Then w.Write(210, New Point3D(0, 0, -1))
        End Sub

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            s.AddPolyline(Ocs(m, NormalZ), ArcPoints(Center, Radius, 0, 2 * System.Math.PI), True, ResolveColor(s, iParentColor))
        End Sub
    End Class

    Public Class DxfArc
        Inherits DxfCircle
        ''' <summary>Degrees, counter-clockwise from StartAngle to EndAngle.</summary>
        Friend StartAngle As Double
        Friend EndAngle As Double

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "ARC"
            End Get
        End Property

        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            If code = 50 Then
                StartAngle = D(value)
            ElseIf code = 51 Then
                EndAngle = D(value)
            ElseIf code = 100 Then
                Return True
            Else
                Return MyBase.ReadCode(code, value)
            End If
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            MyBase.WriteData(w)
            w.Write(100, "AcDbArc")
            w.Write(50, StartAngle)
            w.Write(51, EndAngle)
        End Sub

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            Dim sweep = EndAngle - StartAngle
            While sweep <= 0
                sweep += 360
            End While
            s.AddPolyline(Ocs(m, NormalZ), ArcPoints(Center, Radius, StartAngle * System.Math.PI / 180, sweep * System.Math.PI / 180), False, ResolveColor(s, iParentColor))
        End Sub
    End Class

    Public Class DxfLwPolyline
        Inherits DxfEntity

        Public Class Vertex
            Friend Position As Point2D
            Friend Bulge As Double

            Friend Sub New(ByVal p As Point2D)
                Position = p
            End Sub
        End Class

        Public Class VertexCollection
            Inherits List(Of Vertex)

            Public Overloads Sub Add(ByVal p As Point2D)
                Add(New Vertex(p))
            End Sub
        End Class

        Private m_cVertices As New VertexCollection
        Friend Elevation As Double
        Friend NormalZ As Double = 1

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "LWPOLYLINE"
            End Get
        End Property

        Public Property Closed As Boolean

        Public ReadOnly Property Vertices As VertexCollection
            Get
                Return m_cVertices
            End Get
        End Property

        Friend Overrides Sub CloneMembers(ByVal context As CloneContext)
            Dim l As New VertexCollection
            For Each v In m_cVertices
                l.Add(New Vertex(v.Position) With {.Bulge = v.Bulge})
            Next
            m_cVertices = l
        End Sub

        ''' <summary>
        ''' Like the circle in this stub, only the extrusion's Z (code 230) is kept. Codes 210 and
        ''' 220 fall to Case Else, whereas the CadLib polyline keeps the whole extrusion direction.
        ''' </summary>
        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Select Case code
                Case 10
                    m_cVertices.Add(New Point2D(D(value), 0))
                Case 20
                    If m_cVertices.Count > 0 Then m_cVertices(m_cVertices.Count - 1).Position.Y = D(value)
                Case 42
                    If m_cVertices.Count > 0 Then m_cVertices(m_cVertices.Count - 1).Bulge = D(value)
                Case 70
                    Closed = (I(value) And 1) = 1
                Case 38
                    Elevation = D(value)
                Case 230
                    NormalZ = D(value)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            w.Write(100, "AcDbPolyline")
            w.Write(90, m_cVertices.Count)
            w.Write(70, If(Closed, 1, 0))
            If Elevation <> 0 Then w.Write(38, Elevation)
            For Each v In m_cVertices
                w.Write(10, v.Position.X)
                w.Write(20, v.Position.Y)
                If v.Bulge <> 0 Then w.Write(42, v.Bulge)
            Next
            If NormalZ < 0 Then w.Write(210, New Point3D(0, 0, -1))
        End Sub

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            Dim n = m_cVertices.Count
            If n = 0 Then Exit Sub
            Dim l As New List(Of Point3D)
            Dim iLast = If(Closed, n - 1, n - 2)
            l.Add(New Point3D(m_cVertices(0).Position.X, m_cVertices(0).Position.Y, Elevation))
            For k = 0 To iLast
                Dim p1 = m_cVertices(k).Position
                Dim p2 = m_cVertices((k + 1) Mod n).Position
                Dim b = m_cVertices(k).Bulge
                If b <> 0 Then
                    ' Bulge = tan(sweep / 4); the centre lies left of p1->p2 for a positive bulge.
                    Dim dx = p2.X - p1.X, dy = p2.Y - p1.Y
                    Dim dd = System.Math.Sqrt(dx * dx + dy * dy)
                    If dd > 0 Then
                        Dim sg = b * dd / 2
                        Dim h = (dd * dd / 4 + sg * sg) / (2 * sg) - sg
                        Dim c As New Point3D((p1.X + p2.X) / 2 - dy / dd * h, (p1.Y + p2.Y) / 2 + dx / dd * h, Elevation)
                        Dim r = System.Math.Sqrt((p1.X - c.X) ^ 2 + (p1.Y - c.Y) ^ 2)
                        Dim a0 = System.Math.Atan2(p1.Y - c.Y, p1.X - c.X)
                        Dim arc = ArcPoints(c, r, a0, 4 * System.Math.Atan(b))
                        arc.RemoveAt(0)
                        l.AddRange(arc)
                        Continue For
                    End If
                End If
                l.Add(New Point3D(p2.X, p2.Y, Elevation))
            Next
            s.AddPolyline(Ocs(m, NormalZ), l, False, ResolveColor(s, iParentColor))
        End Sub
    End Class

    Public Class DxfText
        Inherits DxfEntity
        Friend Position As Point3D
        Friend AlignPoint As Point3D
        Friend Height As Double = 2.5
        Friend Text As String = ""
        Friend Rotation As Double
        Friend HAlign As Integer
        Friend VAlign As Integer
        Friend Style As String

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "TEXT"
            End Get
        End Property

        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Select Case code
                Case 40 : Height = D(value)
                Case 1 : Text = value
                Case 50 : Rotation = D(value)
                Case 72 : HAlign = I(value)
                Case 73 : VAlign = I(value)
                Case 7 : Style = value
                Case Else
                    Return ReadCoord(Position, 10, code, value) OrElse ReadCoord(AlignPoint, 11, code, value)
            End Select
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            w.Write(100, "AcDbText")
            w.Write(10, Position)
            w.Write(40, Height)
            w.Write(1, Text)
            If Rotation <> 0 Then w.Write(50, Rotation)
            If Style IsNot Nothing Then w.Write(7, Style)
            If HAlign <> 0 Then w.Write(72, HAlign)
            If HAlign <> 0 OrElse VAlign <> 0 Then w.Write(11, AlignPoint)
            w.Write(100, "AcDbText")
            If VAlign <> 0 Then w.Write(73, VAlign)
        End Sub

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            ' Alignment as an MTEXT attachment: 1..3 top, 4..6 middle, 7..9 bottom; left/centre/right.
            Dim iCol = If(HAlign = 1 OrElse HAlign = 4, 1, If(HAlign = 2, 2, 0))
            Dim iRow = If(HAlign = 4 OrElse VAlign = 2, 1, If(VAlign = 3, 0, 2))
            Dim p = If(HAlign <> 0 OrElse VAlign <> 0, AlignPoint, Position)
            s.AddText(m, Text, p, Rotation, Height, iRow * 3 + iCol + 1, ResolveColor(s, iParentColor))
        End Sub
    End Class

    Public Class DxfMText
        Inherits DxfEntity
        Friend InsertionPoint As Point3D
        Friend RefWidth As Double
        Friend Attachment As Integer = 1
        Friend Text As String = ""
        Friend Rotation As Double
        Friend XAxis As Vector3D
        Friend Style As String
        Private m_bChunk As Boolean

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "MTEXT"
            End Get
        End Property

        Public Property Height As Double = 2.5

        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Select Case code
                Case 40 : Height = D(value)
                Case 41 : RefWidth = D(value)
                Case 71 : Attachment = I(value)
                Case 3
                    Text = If(m_bChunk, Text, "") & value
                    m_bChunk = True
                Case 1
                    Text = If(m_bChunk, Text, "") & value
                    m_bChunk = False
                Case 50 : Rotation = D(value)
                Case 7 : Style = value
                Case Else
                    Return ReadCoord(InsertionPoint, 10, code, value) OrElse ReadVector(XAxis, 11, code, value)
            End Select
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            w.Write(100, "AcDbMText")
            w.Write(10, InsertionPoint)
            w.Write(40, Height)
            w.Write(41, RefWidth)
            w.Write(71, Attachment)
            Dim t = Text
            While t.Length > 250
                w.Write(3, t.Substring(0, 250))
                t = t.Substring(250)
            End While
            w.Write(1, t)
            If Style IsNot Nothing Then w.Write(7, Style)
            If XAxis.X <> 0 OrElse XAxis.Y <> 0 Then
                w.Write(11, New Point3D(XAxis.X, XAxis.Y, XAxis.Z))
            ElseIf Rotation <> 0 Then
                w.Write(50, Rotation)
            End If
        End Sub

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            Dim dRot = Rotation
            If XAxis.X <> 0 OrElse XAxis.Y <> 0 Then dRot = System.Math.Atan2(XAxis.Y, XAxis.X) * 180 / System.Math.PI
            s.AddText(m, PlainText(Text), InsertionPoint, dRot, Height, Attachment, ResolveColor(s, iParentColor))
        End Sub

        ''' <summary>The MTEXT string without its format codes; \P becomes a line break.</summary>
        Friend Shared Function PlainText(ByVal t As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim k = 0
            While k < t.Length
                Dim ch = t(k)
                If ch = "\"c AndAlso k + 1 < t.Length Then
                    Dim n = t(k + 1)
                    Select Case n
                        Case "P"c, "X"c
                            sb.Append(vbLf)
                            k += 2
                        Case "\"c, "{"c, "}"c
                            sb.Append(n)
                            k += 2
                        Case "~"c
                            sb.Append(" ")
                            k += 2
                        Case "f"c, "F"c, "H"c, "W"c, "Q"c, "T"c, "A"c, "C"c, "c"c, "p"c
                            Dim e = t.IndexOf(";"c, k)
                            k = If(e < 0, t.Length, e + 1)
                        Case "S"c
                            Dim e = t.IndexOf(";"c, k)
                            If e < 0 Then e = t.Length
                            sb.Append(t.Substring(k + 2, e - k - 2).Replace("^", "/").Replace("#", "/"))
                            k = e + 1
                        Case Else
                            k += 2
                    End Select
                ElseIf ch = "{"c OrElse ch = "}"c Then
                    k += 1
                Else
                    sb.Append(ch)
                    k += 1
                End If
            End While
            Return sb.ToString().Replace("%%c", "Ø").Replace("%%d", "°").Replace("%%p", "±")
        End Function
    End Class

    Public Class DxfInsert
        Inherits DxfEntity
        Friend InsertionPoint As Point3D
        Friend ScaleFactor As New Vector3D(1, 1, 1)
        Friend Rotation As Double
        Friend BlockName As String
        ''' <summary>The ATTRIB entities and SEQEND that follow the INSERT in a file, as read.</summary>
        Friend Followers As New List(Of DxfEntity)

        Public Sub New(ByVal block As DxfBlock, ByVal insertionPoint As Point3D)
            Me.Block = block
            Me.InsertionPoint = insertionPoint
        End Sub

        Friend Sub New()
        End Sub

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "INSERT"
            End Get
        End Property

        Public Property Block As DxfBlock

        Friend Overrides Sub CloneMembers(ByVal context As CloneContext)
            If context IsNot Nothing Then Block = context.MapBlock(Block)
            ScaleFactor = New Vector3D(ScaleFactor.X, ScaleFactor.Y, ScaleFactor.Z)
            Dim l As New List(Of DxfEntity)
            For Each f In Followers
                l.Add(f.Clone(context))
            Next
            Followers = l
        End Sub

        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Select Case code
                Case 2 : BlockName = value
                Case 41 : ScaleFactor.X = D(value)
                Case 42 : ScaleFactor.Y = D(value)
                Case 43 : ScaleFactor.Z = D(value)
                Case 50 : Rotation = D(value)
                Case 66
                Case Else
                    Return ReadCoord(InsertionPoint, 10, code, value)
            End Select
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            w.Write(100, "AcDbBlockReference")
            If Followers.Count > 0 Then w.Write(66, 1)
            w.Write(2, w.BlockName(Block, BlockName))
            w.Write(10, InsertionPoint)
            If ScaleFactor.X <> 1 Then w.Write(41, ScaleFactor.X)
            If ScaleFactor.Y <> 1 Then w.Write(42, ScaleFactor.Y)
            If ScaleFactor.Z <> 1 Then w.Write(43, ScaleFactor.Z)
            If Rotation <> 0 Then w.Write(50, Rotation)
        End Sub

        Friend Function BlockTransform() As Matrix4D
            Dim b = If(Block Is Nothing, New Point3D, Block.BasePoint)
            Return Transformation4D.Translation(InsertionPoint.X, InsertionPoint.Y, InsertionPoint.Z) *
                Transformation4D.RotateZ(Rotation * System.Math.PI / 180) *
                Transformation4D.Scaling(ScaleFactor.X, ScaleFactor.Y, ScaleFactor.Z) *
                Transformation4D.Translation(-b.X, -b.Y, -b.Z)
        End Function

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            If Block Is Nothing OrElse iDepth > 16 Then Exit Sub
            Dim c = ResolveColor(s, iParentColor)
            Dim bm = m * BlockTransform()
            s.Depth += 1
            For Each e In Block.Entities
                If e.Visible Then e.AddGeometry(s, bm, c, iDepth + 1)
            Next
            s.Depth -= 1
            For Each f In Followers
                If f.Visible Then f.AddGeometry(s, m, c, iDepth + 1)
            Next
        End Sub
    End Class

    Public Class DxfDimensionStyleOverrides
        Friend HasTextHeight As Boolean
        Private m_dTextHeight As Double = 2.5

        Public Property TextHeight As Double
            Get
                Return m_dTextHeight
            End Get
            Set(ByVal value As Double)
                m_dTextHeight = value
                HasTextHeight = True
            End Set
        End Property
    End Class

    Public Class DxfDimension
        Inherits DxfEntity
        Friend BlockName As String
        Friend StyleName As String
        Friend DefinitionPoint As Point3D
        Friend TextMiddlePoint As Point3D
        Friend DimensionType As Integer
        Friend Text As String = ""
        Friend Point13 As Point3D
        Friend Point14 As Point3D
        Friend Point15 As Point3D
        Friend Point16 As Point3D
        Friend Rotation As Double
        Friend LeaderLength As Double
        Private m_cOverrides As New DxfDimensionStyleOverrides
        Private m_iXDataCode As Integer

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "DIMENSION"
            End Get
        End Property

        Public Property Block As DxfBlock

        Public ReadOnly Property DimensionStyleOverrides As DxfDimensionStyleOverrides
            Get
                Return m_cOverrides
            End Get
        End Property

        Friend Overrides Sub CloneMembers(ByVal context As CloneContext)
            If context IsNot Nothing Then Block = context.MapBlock(Block)
            Dim o As New DxfDimensionStyleOverrides
            If m_cOverrides.HasTextHeight Then o.TextHeight = m_cOverrides.TextHeight
            m_cOverrides = o
        End Sub

        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Select Case code
                Case 2 : BlockName = value
                Case 3 : StyleName = value
                Case 70 : DimensionType = I(value)
                Case 1 : Text = value
                Case 50 : Rotation = D(value)
                Case 40 : LeaderLength = D(value)
                Case 1070 : m_iXDataCode = I(value)
                Case 1040
                    If m_iXDataCode = 140 Then m_cOverrides.TextHeight = D(value)
                    m_iXDataCode = 0
                Case Else
                    Return ReadCoord(DefinitionPoint, 10, code, value) OrElse ReadCoord(TextMiddlePoint, 11, code, value) OrElse
                        ReadCoord(Point13, 13, code, value) OrElse ReadCoord(Point14, 14, code, value) OrElse
                        ReadCoord(Point15, 15, code, value) OrElse ReadCoord(Point16, 16, code, value)
            End Select
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            w.Write(100, "AcDbDimension")
            w.Write(2, w.BlockName(Block, BlockName))
            w.Write(10, DefinitionPoint)
            w.Write(11, TextMiddlePoint)
            w.Write(70, DimensionType)
            If Text <> "" Then w.Write(1, Text)
            w.Write(3, If(StyleName, "Standard"))
            Select Case DimensionType And 7
                Case 0, 1
                    w.Write(100, "AcDbAlignedDimension")
                    w.Write(13, Point13)
                    w.Write(14, Point14)
                    If (DimensionType And 7) = 0 Then
                        w.Write(50, Rotation)
                        w.Write(100, "AcDbRotatedDimension")
                    End If
                Case 3, 4
                    w.Write(100, If((DimensionType And 7) = 3, "AcDbDiametricDimension", "AcDbRadialDimension"))
                    w.Write(15, Point15)
                    w.Write(40, LeaderLength)
                Case Else
                    w.Write(100, "AcDb3PointAngularDimension")
                    w.Write(13, Point13)
                    w.Write(14, Point14)
                    w.Write(15, Point15)
                    w.Write(16, Point16)
            End Select
            If m_cOverrides.HasTextHeight Then
                w.Write(1001, "ACAD")
                w.Write(1000, "DSTYLE")
                w.Write(1002, "{")
                w.Write(1070, 140)
                w.Write(1040, m_cOverrides.TextHeight)
                w.Write(1002, "}")
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the entities of Block from the dimension's points: extension lines, dimension
        ''' line with arrow ticks and the measurement text (MTEXT) at the style's text height.
        ''' </summary>
        Public Sub GenerateBlock()
            If Block Is Nothing Then Block = New DxfBlock("*D")
            Dim l = Block.Entities
            l.Clear()
            Dim h = m_cOverrides.TextHeight
            Dim dMeasure As Double
            Dim cText As Point3D
            Dim dTextRot As Double
            Dim iType = DimensionType And 7
            If iType = 0 OrElse iType = 1 Then
                Dim ux, uy As Double
                If iType = 0 Then
                    ux = System.Math.Cos(Rotation * System.Math.PI / 180)
                    uy = System.Math.Sin(Rotation * System.Math.PI / 180)
                Else
                    Dim dl = System.Math.Sqrt((Point14.X - Point13.X) ^ 2 + (Point14.Y - Point13.Y) ^ 2)
                    If dl = 0 Then dl = 1
                    ux = (Point14.X - Point13.X) / dl
                    uy = (Point14.Y - Point13.Y) / dl
                End If
                Dim t1 = (Point13.X - DefinitionPoint.X) * ux + (Point13.Y - DefinitionPoint.Y) * uy
                Dim t2 = (Point14.X - DefinitionPoint.X) * ux + (Point14.Y - DefinitionPoint.Y) * uy
                Dim d1 As New Point3D(DefinitionPoint.X + ux * t1, DefinitionPoint.Y + uy * t1, 0)
                Dim d2 As New Point3D(DefinitionPoint.X + ux * t2, DefinitionPoint.Y + uy * t2, 0)
                l.Add(NewLine(Point13, d1))
                l.Add(NewLine(Point14, d2))
                l.Add(NewLine(d1, d2))
                Dim sg = System.Math.Sign(t2 - t1)
                For Each e In {New Object() {d1, sg}, New Object() {d2, -sg}}
                    Dim p = CType(e(0), Point3D), k = CInt(e(1))
                    l.Add(NewLine(p, New Point3D(p.X + k * h * (ux - uy / 3), p.Y + k * h * (uy + ux / 3), 0)))
                    l.Add(NewLine(p, New Point3D(p.X + k * h * (ux + uy / 3), p.Y + k * h * (uy - ux / 3), 0)))
                Next
                dMeasure = System.Math.Abs(t2 - t1)
                cText = New Point3D((d1.X + d2.X) / 2 - uy * h * 0.75, (d1.Y + d2.Y) / 2 + ux * h * 0.75, 0)
                dTextRot = System.Math.Atan2(uy, ux) * 180 / System.Math.PI
                If dTextRot > 90.001 OrElse dTextRot <= -90 Then dTextRot += If(dTextRot > 0, -180, 180)
            ElseIf iType = 3 OrElse iType = 4 Then
                l.Add(NewLine(Point15, DefinitionPoint))
                dMeasure = System.Math.Sqrt((Point15.X - DefinitionPoint.X) ^ 2 + (Point15.Y - DefinitionPoint.Y) ^ 2)
                cText = DefinitionPoint
            Else
                cText = DefinitionPoint
            End If
            If TextMiddlePoint.X <> 0 OrElse TextMiddlePoint.Y <> 0 Then cText = TextMiddlePoint
            Dim strValue = dMeasure.ToString("0.##", CultureInfo.InvariantCulture)
            Dim strText = If(Text = "" OrElse Text = "<>", strValue, Text.Replace("<>", strValue))
            If Text <> " " Then
                l.Add(New DxfMText With {.InsertionPoint = cText, .Height = h, .Attachment = 5, .Text = strText, .Rotation = dTextRot, .Color = EntityColor.ByBlockColor})
            End If
        End Sub

        Private Shared Function NewLine(ByVal a As Point3D, ByVal b As Point3D) As DxfLine
            Return New DxfLine With {.Start = a, .[End] = b, .Color = EntityColor.ByBlockColor}
        End Function

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            If Block Is Nothing OrElse iDepth > 16 Then Exit Sub
            Dim c = ResolveColor(s, iParentColor)
            s.Depth += 1
            For Each e In Block.Entities
                If e.Visible Then e.AddGeometry(s, m, c, iDepth + 1)
            Next
            s.Depth -= 1
        End Sub
    End Class

    Public Class DxfImage
        Inherits DxfEntity
        Friend ImageDefHandle As String
        Friend SizeInPixels As Size2D
        Friend Boundary As New List(Of Point2D)
        Friend ClippingState As Integer

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return "IMAGE"
            End Get
        End Property

        Public Property ImageDef As DxfImageDef
        Public Property ImageDisplayFlags As ImageDisplayFlags
        Public Property InsertionPoint As Point3D
        Public Property XAxis As Vector3D = New Vector3D(1, 0, 0)
        Public Property YAxis As Vector3D = New Vector3D(0, 1, 0)

        ''' <summary>The clip boundary around the whole image, in pixel coordinates.</summary>
        Public Sub SetDefaultBoundaryVertices()
            Dim sz = PixelSize()
            Boundary = New List(Of Point2D) From {New Point2D(-0.5, -0.5), New Point2D(sz.X - 0.5, sz.Y - 0.5)}
        End Sub

        Private Function PixelSize() As Size2D
            If ImageDef IsNot Nothing Then Return ImageDef.Size
            Return SizeInPixels
        End Function

        Friend Overrides Sub CloneMembers(ByVal context As CloneContext)
            Boundary = New List(Of Point2D)(Boundary)
            If context IsNot Nothing AndAlso context.TargetModel IsNot Nothing AndAlso ImageDef IsNot Nothing AndAlso Not context.TargetModel.Images.Contains(ImageDef) Then
                context.TargetModel.Images.Add(ImageDef)
            End If
        End Sub

        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Dim v As Point3D
            Select Case code
                Case 340 : ImageDefHandle = value.Trim()
                Case 70 : ImageDisplayFlags = CType(I(value), ImageDisplayFlags)
                Case 280 : ClippingState = I(value)
                Case 13 : SizeInPixels.X = D(value)
                Case 23 : SizeInPixels.Y = D(value)
                Case 14 : Boundary.Add(New Point2D(D(value), 0))
                Case 24
                    If Boundary.Count > 0 Then Boundary(Boundary.Count - 1) = New Point2D(Boundary(Boundary.Count - 1).X, D(value))
                Case 10, 20, 30
                    v = InsertionPoint
                    ReadCoord(v, 10, code, value)
                    InsertionPoint = v
                Case 11, 21, 31
                    Dim x = XAxis
                    ReadVector(x, 11, code, value)
                    XAxis = x
                Case 12, 22, 32
                    Dim y = YAxis
                    ReadVector(y, 12, code, value)
                    YAxis = y
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            Dim sz = PixelSize()
            w.Write(100, "AcDbRasterImage")
            w.Write(10, InsertionPoint)
            w.Write(11, New Point3D(XAxis.X, XAxis.Y, XAxis.Z))
            w.Write(12, New Point3D(YAxis.X, YAxis.Y, YAxis.Z))
            w.Write(13, sz.X)
            w.Write(23, sz.Y)
            If ImageDef IsNot Nothing Then w.Write(340, w.HandleOf(ImageDef))
            w.Write(70, CInt(ImageDisplayFlags))
            w.Write(280, ClippingState)
            If Boundary.Count > 0 Then
                w.Write(71, If(Boundary.Count = 2, 1, 2))
                w.Write(91, Boundary.Count)
                For Each p In Boundary
                    w.Write(14, p.X)
                    w.Write(24, p.Y)
                Next
            End If
        End Sub

        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            Dim sz = PixelSize()
            Dim strFile = If(ImageDef Is Nothing, "", ImageDef.Filename)
            s.AddImage(m, strFile, InsertionPoint, XAxis, YAxis, sz, (ImageDisplayFlags And ImageDisplayFlags.ShowImage) <> 0, ResolveColor(s, iParentColor))
        End Sub
    End Class

    ''' <summary>An entity of a type not modelled here, kept as the group codes read.</summary>
    Friend Class DxfRawEntity
        Inherits DxfEntity
        Private ReadOnly m_strType As String
        Friend Codes As New List(Of KeyValuePair(Of Integer, String))
        Friend Followers As New List(Of DxfEntity)

        Friend Sub New(ByVal strType As String)
            m_strType = strType
        End Sub

        Public Overrides ReadOnly Property EntityType As String
            Get
                Return m_strType
            End Get
        End Property

        Friend Overrides Sub CloneMembers(ByVal context As CloneContext)
            Codes = New List(Of KeyValuePair(Of Integer, String))(Codes)
            Dim l As New List(Of DxfEntity)
            For Each f In Followers
                l.Add(f.Clone(context))
            Next
            Followers = l
        End Sub

        Friend Overrides Function ReadCode(ByVal code As Integer, ByVal value As String) As Boolean
            Codes.Add(New KeyValuePair(Of Integer, String)(code, value))
            Return True
        End Function

        Friend Overrides Sub WriteData(ByVal w As DxfTextWriter)
            For Each c In Codes
                w.Write(c.Key, c.Value)
            Next
        End Sub

        ''' <summary>Draws the kept types a drawing shows: POLYLINE (from its VERTEX), ATTRIB, SOLID and TRACE.</summary>
        Friend Overrides Sub AddGeometry(ByVal s As DrawableSet, ByVal m As Matrix4D, ByVal iParentColor As Short, ByVal iDepth As Integer)
            Select Case EntityType
                Case "POLYLINE"
                    Dim iFlags = 0
                    For Each c In Codes
                        If c.Key = 70 Then iFlags = I(c.Value)
                    Next
                    If (iFlags And (16 Or 64)) <> 0 Then Exit Sub
                    Dim p As New DxfLwPolyline With {.Layer = Layer, .Color = Color, .Closed = (iFlags And 1) = 1}
                    For Each f In Followers
                        If f.EntityType = "VERTEX" Then
                            For Each c In CType(f, DxfRawEntity).Codes
                                If c.Key = 10 OrElse c.Key = 20 OrElse c.Key = 42 Then p.ReadCode(c.Key, c.Value)
                            Next
                        End If
                    Next
                    p.AddGeometry(s, m, iParentColor, iDepth)
                Case "ATTRIB"
                    Dim t As New DxfText With {.Layer = Layer, .Color = Color}
                    For Each c In Codes
                        If c.Key = 70 AndAlso (I(c.Value) And 1) = 1 Then Exit Sub
                        ' ATTRIB keeps its vertical alignment in 74 (73 is the field length).
                        If c.Key = 74 Then
                            t.ReadCode(73, c.Value)
                        ElseIf c.Key <> 73 AndAlso c.Key <> 7 Then
                            t.ReadCode(c.Key, c.Value)
                        End If
                    Next
                    t.AddGeometry(s, m, iParentColor, iDepth)
                Case "SOLID", "TRACE"
                    Dim q(3) As Point3D
                    Dim bFourth = False
                    For Each c In Codes
                        If c.Key >= 10 AndAlso c.Key <= 33 AndAlso c.Key Mod 10 <= 3 Then ReadCoord(q(c.Key Mod 10), 10 + c.Key Mod 10, c.Key, c.Value)
                        If c.Key = 13 Then bFourth = True
                    Next
                    If Not bFourth Then q(3) = q(2)
                    s.AddPolyline(m, New List(Of Point3D) From {q(0), q(1), q(3), q(2)}, True, ResolveColor(s, iParentColor))
            End Select
        End Sub
    End Class

End Namespace
