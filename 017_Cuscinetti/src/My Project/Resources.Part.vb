Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The bearings' own texts and images (technical data, units, the catalogue icons).</summary>
    Partial Friend Module Resources

        ''' <summary>
        ''' Each text property calls ResourceManager.GetString without a culture, so the text comes
        ''' from the current UI culture's resources, falling back to the neutral ones.
        ''' </summary>
        Friend ReadOnly Property SN_TECH1() As String
            Get
                Return ResourceManager.GetString("SN_TECH1")
            End Get
        End Property

        Friend ReadOnly Property SN_TECH2() As String
            Get
                Return ResourceManager.GetString("SN_TECH2")
            End Get
        End Property

        Friend ReadOnly Property SN_TECH3() As String
            Get
                Return ResourceManager.GetString("SN_TECH3")
            End Get
        End Property

        Friend ReadOnly Property SN_TECH4() As String
            Get
                Return ResourceManager.GetString("SN_TECH4")
            End Get
        End Property

        ''' <summary>
        ''' The two unit-of-measure texts sit alongside the ICUnit values that DataUtils reads from
        ''' a table's unit line.
        ''' </summary>
        Friend ReadOnly Property SN_UOM_INCH() As String
            Get
                Return ResourceManager.GetString("SN_UOM_INCH")
            End Get
        End Property

        Friend ReadOnly Property SN_UOM_MM() As String
            Get
                Return ResourceManager.GetString("SN_UOM_MM")
            End Get
        End Property

        Friend ReadOnly Property NoBalls() As System.Drawing.Bitmap
            Get
                ' CType returns Nothing when the resource lookup gives Nothing, and throws
                ' InvalidCastException if the stored object is not a Bitmap.
                Return CType(ResourceManager.GetObject("NoBalls"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconacatalogo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconacatalogo"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
