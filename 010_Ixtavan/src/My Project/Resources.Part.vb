Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The retaining rings' own images (the dialog's ring types).</summary>
    Partial Friend Module Resources

        ''' <summary>
        ''' Looks up the resource by this exact name and casts it to Bitmap. A missing name gives
        ''' Nothing, and a resource of another type makes the cast throw.
        ''' </summary>
        Friend ReadOnly Property seeger01() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("seeger01"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property seeger02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("seeger02"), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>
        ''' The resource name string must match the resource file entry, independently of the
        ''' property name.
        ''' </summary>
        Friend ReadOnly Property seeger03() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("seeger03"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property seeger04() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("seeger04"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property seeger05() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("seeger05"), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>
        ''' Each call returns the bitmap the ResourceManager hands back, so a caller that changes it
        ''' should work on its own copy.
        ''' </summary>
        Friend ReadOnly Property seeger06() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("seeger06"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
