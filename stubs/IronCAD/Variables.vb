' Part of the IronCAD stand-in (see Program.vb): a variable of a shape component (the old automation
' API's Variable(id){Value, Expression, Lock}).
Public Class HostVariable
    Private m_value As Object
    Private m_expression As String = ""

    Public Property Id As Integer
    Public Property Index As Integer
    Public Property Lock As Boolean
    ''' <summary>
    ''' For a length the host interprets (position, anchor, sizebox): the shape on whose page it is
    ''' given. Nothing for the others, which are kept as the add-ins set them.
    ''' </summary>
    Public Property LengthOf As HostShape

    ''' <summary>The value as the add-ins see it: a length in page units (the model keeps metres).</summary>
    Public Property Value As Object
        Get
            If Not IsLength(m_value) Then Return m_value
            Return LengthOf.Doc.ToPage(CDbl(m_value))
        End Get
        Set(v As Object)
            m_value = If(IsLength(v), LengthOf.Doc.ToMetres(CDbl(v)), v)
        End Set
    End Property

    ''' <summary>The value as the model keeps it (a length in metres).</summary>
    Public Property ModelValue As Object
        Get
            Return m_value
        End Get
        Set(v As Object)
            m_value = v
        End Set
    End Property

    Private Function IsLength(v As Object) As Boolean
        Return LengthOf IsNot Nothing AndAlso v IsNot Nothing AndAlso Not TypeOf v Is Boolean AndAlso IsNumeric(v)
    End Function

    ''' <summary>An expression that reads as a number sets the value too.</summary>
    Public Property Expression As String
        Get
            Return m_expression
        End Get
        Set(v As String)
            m_expression = If(v, "")
            Dim d As Double
            If Double.TryParse(m_expression, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Value = d
        End Set
    End Property

    Public ReadOnly Property AsDouble As Double
        Get
            If m_value Is Nothing Then Return 0
            Try
                Return Convert.ToDouble(m_value, Globalization.CultureInfo.InvariantCulture)
            Catch
                Return 0
            End Try
        End Get
    End Property
End Class
