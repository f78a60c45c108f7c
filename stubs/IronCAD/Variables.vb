' Part of the IronCAD stand-in (see Program.vb): a variable of a shape component (the old automation
' API's Variable(id){Value, Expression, Lock}).
Public Class HostVariable
    Private m_value As Object
    Private m_expression As String = ""

    Public Property Id As Integer
    Public Property Index As Integer
    Public Property Lock As Boolean

    Public Property Value As Object
        Get
            Return m_value
        End Get
        Set(v As Object)
            m_value = v
        End Set
    End Property

    ''' <summary>An expression that reads as a number sets the value too.</summary>
    Public Property Expression As String
        Get
            Return m_expression
        End Get
        Set(v As String)
            m_expression = If(v, "")
            Dim d As Double
            If Double.TryParse(m_expression, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then m_value = d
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
