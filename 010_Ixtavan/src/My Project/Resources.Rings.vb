Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The rings' texts (shaft and hole tabs, groove modes, material), also linked by 026; the rest is 017's, linked.</summary>
    Partial Friend Module Resources

        ''' <summary>
        ''' GetString picks the text for the thread's current UI culture, falling back to the
        ''' neutral resources when no translation exists.
        ''' </summary>
        Friend ReadOnly Property CUSTOM_MATERIAL() As String
            Get
                Return ResourceManager.GetString("CUSTOM_MATERIAL")
            End Get
        End Property

        Friend ReadOnly Property HOLLOW_MODE_NONE() As String
            Get
                Return ResourceManager.GetString("HOLLOW_MODE_NONE")
            End Get
        End Property

        Friend ReadOnly Property HOLLOW_MODE_ACTIVE() As String
            Get
                Return ResourceManager.GetString("HOLLOW_MODE_ACTIVE")
            End Get
        End Property

        ''' <summary>
        ''' The key string must match the resource entry letter for letter as written, so a rename
        ''' of the property must leave the string unchanged.
        ''' </summary>
        Friend ReadOnly Property HOLLOW_MODE_ONLYHOOLOW() As String
            Get
                Return ResourceManager.GetString("HOLLOW_MODE_ONLYHOOLOW")
            End Get
        End Property

        Friend ReadOnly Property SN_HOLE() As String
            Get
                Return ResourceManager.GetString("SN_HOLE")
            End Get
        End Property

        Friend ReadOnly Property SN_SHAFT() As String
            Get
                ' Returns Nothing if no entry with this name exists in any culture.
                Return ResourceManager.GetString("SN_SHAFT")
            End Get
        End Property

    End Module

End Namespace
