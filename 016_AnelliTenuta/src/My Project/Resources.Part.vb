Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The holder rings' own images (the dialog's ring types).</summary>
    Partial Friend Module Resources

        ''' <summary>
        ''' Each getter finds its bitmap by a literal key, so the key, not the property name, must
        ''' match the resource entry.
        ''' </summary>
        Friend ReadOnly Property anello01() As Global.System.Drawing.Bitmap
            Get
                ' If the entry is missing, GetObject returns Nothing and CType passes it through,
                ' so callers get Nothing, not an exception.
                Return CType(ResourceManager.GetObject("anello01"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property anello02() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("anello02"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property anello03() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("anello03"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
