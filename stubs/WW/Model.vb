' Stands in for the WW.Cad.Model, WW.Cad.Model.Tables and WW.Cad.Model.Objects namespaces of the
' CadLib DXF/DWG library: the drawing model (header units, entities, blocks, image definitions,
' the layers read from a file) and the clone context that copies entities between models.
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Objects
Imports WW.Cad.Model.Tables
Imports WW.Math

Namespace WW.Cad.Model

    ''' <summary>The $INSUNITS values of DXF.</summary>
    Public Enum DrawingUnits
        Unitless = 0
        Inches = 1
        Feet = 2
        Millimeters = 4
        Centimeters = 5
        Meters = 6
        Yards = 10
    End Enum

    Public Enum ReferenceResolutionType
        CloneMissing = 1
    End Enum

    Public Class DxfHeader
        Public Property InsUnits As DrawingUnits = DrawingUnits.Unitless
    End Class

    Public Class DxfModel
        Private ReadOnly m_cHeader As New DxfHeader
        Private ReadOnly m_cEntities As New DxfEntityCollection
        Private ReadOnly m_cBlocks As New DxfBlockCollection
        Private ReadOnly m_cImages As New List(Of DxfImageDef)
        ''' <summary>Layer name -> colour index, from the LAYER table of a file read.</summary>
        Friend ReadOnly Layers As New Dictionary(Of String, Short)(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property Header As DxfHeader
            Get
                Return m_cHeader
            End Get
        End Property

        Public ReadOnly Property Entities As DxfEntityCollection
            Get
                Return m_cEntities
            End Get
        End Property

        Public ReadOnly Property Blocks As DxfBlockCollection
            Get
                Return m_cBlocks
            End Get
        End Property

        Public ReadOnly Property Images As List(Of DxfImageDef)
            Get
                Return m_cImages
            End Get
        End Property

        Friend Function LayerColor(ByVal strLayer As String) As Short
            Dim c As Short
            If strLayer IsNot Nothing AndAlso Layers.TryGetValue(strLayer, c) Then Return System.Math.Abs(c)
            Return 7
        End Function
    End Class

    ''' <summary>
    ''' Carries the source and target model while entities are cloned from one to the other. A block
    ''' an entity refers to is taken from the target by name, or cloned into it when it is missing
    ''' there; anonymous blocks are always cloned. Layers missing in the target are copied.
    ''' </summary>
    Public Class CloneContext
        Friend ReadOnly SourceModel As DxfModel
        Friend ReadOnly TargetModel As DxfModel
        Friend ReadOnly Resolution As ReferenceResolutionType
        Private ReadOnly m_cBlockMap As New Dictionary(Of DxfBlock, DxfBlock)

        Public Sub New(ByVal sourceModel As DxfModel, ByVal targetModel As DxfModel, ByVal resolution As ReferenceResolutionType)
            Me.SourceModel = sourceModel
            Me.TargetModel = targetModel
            Me.Resolution = resolution
        End Sub

        Friend Function MapBlock(ByVal b As DxfBlock) As DxfBlock
            If b Is Nothing Then Return Nothing
            Dim r As DxfBlock = Nothing
            If m_cBlockMap.TryGetValue(b, r) Then Return r
            If TargetModel Is Nothing Then Return b
            If TargetModel.Blocks.Contains(b) Then Return b
            If Not b.IsAnonymous Then
                r = TargetModel.Blocks(b.Name)
                If r IsNot Nothing Then
                    m_cBlockMap(b) = r
                    Return r
                End If
            End If
            r = New DxfBlock(b.Name) With {.IsAnonymous = b.IsAnonymous, .BasePoint = b.BasePoint}
            m_cBlockMap(b) = r
            TargetModel.Blocks.Add(r)
            For Each e In b.Entities
                r.Entities.Add(e.Clone(Me))
            Next
            Return r
        End Function

        Friend Sub MapLayer(ByVal strLayer As String)
            If TargetModel Is Nothing OrElse SourceModel Is Nothing OrElse TargetModel.Layers.ContainsKey(strLayer) Then Exit Sub
            Dim c As Short
            If SourceModel.Layers.TryGetValue(strLayer, c) Then TargetModel.Layers(strLayer) = c
        End Sub
    End Class

End Namespace

Namespace WW.Cad.Model.Tables

    Public Class DxfBlock
        Private ReadOnly m_cEntities As New DxfEntityCollection

        Public Sub New(ByVal name As String)
            Me.Name = name
            IsAnonymous = name IsNot Nothing AndAlso name.StartsWith("*")
        End Sub

        Public Property Name As String
        Public Property IsAnonymous As Boolean
        Friend Property BasePoint As Point3D

        Public ReadOnly Property Entities As DxfEntityCollection
            Get
                Return m_cEntities
            End Get
        End Property
    End Class

    Public Class DxfBlockCollection
        Inherits System.Collections.ObjectModel.Collection(Of DxfBlock)

        ''' <summary>The block of that name (case ignored), or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As DxfBlock
            Get
                For Each b In Me
                    If String.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase) Then Return b
                Next
                Return Nothing
            End Get
        End Property
    End Class

End Namespace

Namespace WW.Cad.Model.Objects

    ''' <summary>An image file an IMAGE entity shows: its path, size in pixels and pixel size.</summary>
    Public Class DxfImageDef
        Public Sub New(ByVal model As DxfModel)
        End Sub

        Public Property Filename As String = ""
        Public Property Size As Size2D
        Public Property DefaultPixelSize As Size2D = New Size2D(1, 1)
        Public Property ImageIsLoaded As Boolean
    End Class

End Namespace
