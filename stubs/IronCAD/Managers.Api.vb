' Part of the IronCAD stand-in (see Program.vb): the smart API's small objects on the model: arrays,
' custom properties, attributes, parameters, surface finish.
Imports interop.ICApiIronCAD

''' <summary>IZArray: 0-based, Count through its argument.</summary>
Public Class HostArray
    Implements IZArray

    Public ReadOnly Items As List(Of Object)

    Public Sub New(items As IEnumerable(Of Object))
        Me.Items = items.ToList()
    End Sub

    Public Sub Count(ByRef n As Integer) Implements IZArray.Count
        n = Items.Count
    End Sub

    Public Sub [Get](i As Integer, ByRef o As Object) Implements IZArray.Get
        o = If(i >= 0 AndAlso i < Items.Count, Items(i), Nothing)
    End Sub
End Class

''' <summary>The custom properties of an element: GetAt 0-based, RemoveAt 1-based (as the callers clear them).</summary>
Public Class HostCustomPropMgr
    Implements IZCustomPropMgr

    Private ReadOnly m_s As HostShape

    Public Sub New(s As HostShape)
        m_s = s
    End Sub

    Public ReadOnly Property Count As Integer Implements IZCustomPropMgr.Count
        Get
            Return m_s.CustomProps.Count
        End Get
    End Property

    Public Sub AddCustomProp(name As String, value As Object, Optional overwrite As Boolean = True) Implements IZCustomPropMgr.AddCustomProp
        Dim p As HostProp = m_s.CustomProps.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        If p Is Nothing Then
            m_s.CustomProps.Add(New HostProp With {.Name = name, .Value = value})
        ElseIf overwrite Then
            p.Value = value
        End If
        m_s.Doc.Modified = True
    End Sub

    Public Sub GetAt(i As Integer, ByRef name As String, ByRef value As Object) Implements IZCustomPropMgr.GetAt
        name = m_s.CustomProps(i).Name
        value = m_s.CustomProps(i).Value
    End Sub

    Public Function GetValueByName(name As String) As Object Implements IZCustomPropMgr.GetValueByName
        Dim p As HostProp = m_s.CustomProps.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        Return If(p Is Nothing, Nothing, p.Value)
    End Function

    Public Sub RemoveAt(i As Integer) Implements IZCustomPropMgr.RemoveAt
        If i >= 1 AndAlso i <= m_s.CustomProps.Count Then m_s.CustomProps.RemoveAt(i - 1)
        m_s.Doc.Modified = True
    End Sub
End Class

''' <summary>The attribute sets of an element (or of the application, kept on the active scene's top).</summary>
Public Class HostAttributeMgr
    Implements ZAttributeMgr

    Private ReadOnly m_sets As List(Of HostAttributeSet)
    Private ReadOnly m_doc As HostDoc

    Public Sub New(sets As List(Of HostAttributeSet), doc As HostDoc)
        m_sets = sets
        m_doc = doc
    End Sub

    Public Function CreateAttributeSet(name As String) As IZAttributeSet Implements IZAttributeMgr.CreateAttributeSet
        Dim s As HostAttributeSet = m_sets.FirstOrDefault(Function(x) x.Name = name)
        If s Is Nothing Then
            s = New HostAttributeSet With {.Name = name}
            m_sets.Add(s)
            If m_doc IsNot Nothing Then m_doc.Modified = True
        End If
        Return New HostAttributeSetApi(s, m_doc)
    End Function

    Public Function GetAttributeSet(name As String) As IZAttributeSet Implements IZAttributeMgr.GetAttributeSet
        Dim s As HostAttributeSet = m_sets.FirstOrDefault(Function(x) x.Name = name)
        Return If(s Is Nothing, Nothing, New HostAttributeSetApi(s, m_doc))
    End Function

    Public Sub RemoveAttributeSet(name As String) Implements IZAttributeMgr.RemoveAttributeSet
        m_sets.RemoveAll(Function(x) x.Name = name)
        If m_doc IsNot Nothing Then m_doc.Modified = True
    End Sub
End Class

Public Class HostAttributeSetApi
    Implements IZAttributeSet

    Public ReadOnly Data As HostAttributeSet
    Private ReadOnly m_doc As HostDoc

    Public Sub New(data As HostAttributeSet, doc As HostDoc)
        Me.Data = data
        m_doc = doc
    End Sub

    Public ReadOnly Property Doc As HostDoc
        Get
            Return m_doc
        End Get
    End Property

    Public Sub Add(name As String, value As Object, Optional isSet As Boolean = False) Implements IZAttributeSet.Add
        Dim a As HostProp = Data.Items.FirstOrDefault(Function(x) x.Name = name)
        If a Is Nothing Then
            a = New HostProp With {.Name = name, .Value = value}
            Data.Items.Add(a)
        Else
            a.Value = value
        End If
        If isSet AndAlso a.SubSet Is Nothing Then a.SubSet = New HostAttributeSet With {.Name = name}
        If m_doc IsNot Nothing Then m_doc.Modified = True
    End Sub

    Default Public ReadOnly Property ByName(name As String) As ZAttribute Implements IZAttributeSet.ByName
        Get
            Dim a As HostProp = Data.Items.FirstOrDefault(Function(x) x.Name = name)
            Return If(a Is Nothing, Nothing, New HostAttribute(a, Me))
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements IZAttributeSet.Count
        Get
            Return Data.Items.Count
        End Get
    End Property

    ''' <summary>1 to Count, as the declarations say and the callers loop.</summary>
    Public Function ByIndex(i As Integer) As IZAttribute Implements IZAttributeSet.ByIndex, IZAttributeSet.get_ByIndex
        If i < 1 OrElse i > Data.Items.Count Then Return Nothing
        Return New HostAttribute(Data.Items(i - 1), Me)
    End Function

    ''' <summary>By name, or by index (1 to Count).</summary>
    Public Function Item(index As Object) As IZAttribute Implements IZAttributeSet.Item
        If TypeOf index Is String Then Return ByName(CStr(index))
        Return ByIndex(CInt(index))
    End Function

    Public Sub Delete(name As String) Implements IZAttributeSet.Delete
        Data.Items.RemoveAll(Function(x) x.Name = name)
        If m_doc IsNot Nothing Then m_doc.Modified = True
    End Sub
End Class

Public Class HostAttribute
    Implements ZAttribute

    Private ReadOnly m_a As HostProp
    Private ReadOnly m_set As HostAttributeSetApi

    Public Sub New(a As HostProp, s As HostAttributeSetApi)
        m_a = a
        m_set = s
    End Sub

    Public ReadOnly Property AttributeName As String Implements IZAttribute.AttributeName
        Get
            Return m_a.Name
        End Get
    End Property

    Public Property AttributeValue As Object Implements IZAttribute.AttributeValue
        Get
            Return m_a.Value
        End Get
        Set(value As Object)
            m_a.Value = value
        End Set
    End Property

    ''' <summary>The attribute's own set when it was added as a set, else the set holding it.</summary>
    Public ReadOnly Property AttributeSet As IZAttributeSet Implements IZAttribute.AttributeSet
        Get
            If m_a.SubSet IsNot Nothing Then Return New HostAttributeSetApi(m_a.SubSet, m_set.Doc)
            Return m_set
        End Get
    End Property
End Class

''' <summary>The parameters of an element: GetParameter 0-based.</summary>
Public Class HostParameterMgr
    Implements IZParameterMgr

    Private ReadOnly m_s As HostShape

    Public Sub New(s As HostShape)
        m_s = s
    End Sub

    Public ReadOnly Property Count As Integer Implements IZParameterMgr.Count
        Get
            Return m_s.Params.Count
        End Get
    End Property

    Public Function CreateParameter(t As eZParamType, name As String, value As Double) As IZParameter Implements IZParameterMgr.CreateParameter
        Return m_s.AddParam(name, value, t)
    End Function

    Public Function GetParameter(i As Integer) As IZParameter Implements IZParameterMgr.GetParameter
        If i < 0 OrElse i >= m_s.Params.Count Then Return Nothing
        Return m_s.Params(i)
    End Function

    Public Function GetParameterByName(name As String) As IZParameter Implements IZParameterMgr.GetParameterByName
        Return m_s.Params.FirstOrDefault(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function
End Class

Partial Public Class HostParam
    Implements IZParameter

    Private ReadOnly Property ZName As String Implements IZParameter.Name
        Get
            Return Name
        End Get
    End Property

    Private ReadOnly Property ZType As eZParamType Implements IZParameter.Type
        Get
            Return CType(ParamType, eZParamType)
        End Get
    End Property

    Private Property ZValue As Double Implements IZParameter.Value
        Get
            Try
                Return Convert.ToDouble(Value, Globalization.CultureInfo.InvariantCulture)
            Catch
                Return 0
            End Try
        End Get
        Set(v As Double)
            Value = v
        End Set
    End Property

    Private Property ZExpression As String Implements IZParameter.Expression
        Get
            Return Expression
        End Get
        Set(v As String)
            Expression = If(v, "")
            Dim d As Double
            If Double.TryParse(Expression, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Value = d
            ReadExcel()
        End Set
    End Property

    ''' <summary>
    ''' An expression excel("file","sheet","cell") reads the cell (A1 or R1C1) of the workbook
    ''' through NPOI, times or divided by the factors that follow it (numbers, PI()); a workbook,
    ''' sheet or cell that cannot be read leaves the value.
    ''' </summary>
    Friend Sub ReadExcel()
        Dim m = Text.RegularExpressions.Regex.Match(Expression, "^\s*excel\(\s*""([^""]*)""\s*,\s*""([^""]*)""\s*,\s*""([^""]*)""\s*\)(.*)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
        If Not m.Success Then Return
        Dim d As Double
        Try
            Using fs As New IO.FileStream(m.Groups(1).Value, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Dim rc = Text.RegularExpressions.Regex.Match(m.Groups(3).Value, "^R(\d+)C(\d+)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim ref = If(rc.Success, New NPOI.SS.Util.CellReference(CInt(rc.Groups(1).Value) - 1, CInt(rc.Groups(2).Value) - 1), New NPOI.SS.Util.CellReference(m.Groups(3).Value))
                Dim c = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheet(m.Groups(2).Value).GetRow(ref.Row).GetCell(ref.Col)
                d = If(c.CellType = NPOI.SS.UserModel.CellType.String, Double.Parse(c.StringCellValue, Globalization.CultureInfo.InvariantCulture), c.NumericCellValue)
            End Using
        Catch
            Return
        End Try
        For Each f As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(m.Groups(4).Value, "([*/])\s*(PI\(\)|[0-9.]+(E[+-]?[0-9]+)?)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim x As Double = If(f.Groups(2).Value.ToUpper() = "PI()", Math.PI, Double.Parse(f.Groups(2).Value, Globalization.CultureInfo.InvariantCulture))
            d = If(f.Groups(1).Value = "*", d * x, d / x)
        Next
        Value = d
    End Sub
End Class

Partial Public Class HostFinish
    Implements ZSurfaceFinish

    Private Property ZColor As Integer Implements IZSurfaceFinish.Color
        Get
            Return SurfaceColor
        End Get
        Set(value As Integer)
            SurfaceColor = value
        End Set
    End Property

    Private Property ZTransparency As Double Implements IZSurfaceFinish.Transparency
        Get
            Return Transparency
        End Get
        Set(value As Double)
            Transparency = value
        End Set
    End Property

    Private Sub ZCreateTexture(file As String) Implements ZSurfaceFinish.CreateTexture
        CreateTexture(file)
    End Sub

    Private Sub ZRemoveTexture() Implements ZSurfaceFinish.RemoveTexture
        RemoveTexture()
    End Sub
End Class
