' Stands in for Infragistics.Win and Infragistics.Shared (Infragistics WinForms): the shared
' enums, Appearance, ValueListItem, UIElement and SubObjectBase the dialogs use.

Namespace Infragistics.Shared

    ''' <summary>Base of the grid's rows and cells: holds the Tag.</summary>
    Public Class SubObjectBase
        Public Overridable Property Tag As Object
    End Class

End Namespace

Namespace Infragistics.Win

    Public Enum Alpha
        [Default] = 0
        Opaque
        Transparent
        UseAlphaLevel
    End Enum

    Public Enum DefaultableBoolean
        [Default] = 0
        [True]
        [False]
    End Enum

    Public Enum DropDownResizeHandleStyle
        [Default] = 0
        None
        DiagonalResize
        AllEdgesAndCorners
    End Enum

    Public Enum DropDownStyle
        [Default] = 0
        DropDown
        DropDownList
    End Enum

    Public Enum EditCheckStyle
        [Default] = 0
        Check
        Button
        Toggle
    End Enum

    Public Enum HAlign
        [Default] = 0
        Left
        Center
        Right
    End Enum

    Public Enum VAlign
        [Default] = 0
        Top
        Middle
        Bottom
    End Enum

    Public Enum HeaderStyle
        [Default] = 0
        Standard
        WindowsXPCommand
        WindowsVista
    End Enum

    Public Enum ImageBackgroundStyle
        [Default] = 0
        Centered
        Stretched
        Tiled
    End Enum

    Public Enum TextRenderingMode
        [Default] = 0
        GDI
        GDIPlus
    End Enum

    Public Enum ToolTipImage
        [Default] = 0
        None
        Info
        [Error]
        Warning
        Custom
    End Enum

    Public Enum UIElementBorderStyle
        [Default] = 0
        None
        Solid
        Inset
        ThemedForm
    End Enum

    Public Enum UIElementButtonStyle
        [Default] = 0
        Borderless
        Button
        Button3D
        Office2007Button
        Office2007RibbonButton
        Office2010Button
        Office2010ToolbarButton
        OfficeXPToolbarButton
        WindowsVistaButton
    End Enum

    ''' <summary>Font flags of an Appearance, as strings ("True"/"False"/"Default").</summary>
    Public Class FontData
        Public Property BoldAsString As String = "Default"
        Public Property ItalicAsString As String = "Default"
        Public Property StrikeoutAsString As String = "Default"
        Public Property UnderlineAsString As String = "Default"

        ''' <summary>The style these flags give to a base font.</summary>
        Friend Function Apply(ByVal f As Font) As Font
            If f Is Nothing Then Return Nothing
            Dim st As FontStyle = f.Style
            st = Flag(st, FontStyle.Bold, BoldAsString)
            st = Flag(st, FontStyle.Italic, ItalicAsString)
            st = Flag(st, FontStyle.Strikeout, StrikeoutAsString)
            st = Flag(st, FontStyle.Underline, UnderlineAsString)
            If st = f.Style Then Return f
            Return New Font(f, st)
        End Function

        Private Shared Function Flag(ByVal st As FontStyle, ByVal bit As FontStyle, ByVal s As String) As FontStyle
            If String.Equals(s, "True", StringComparison.OrdinalIgnoreCase) Then Return st Or bit
            If String.Equals(s, "False", StringComparison.OrdinalIgnoreCase) Then Return st And Not bit
            Return st
        End Function
    End Class

    ''' <summary>Colours, image and alignment of a control or item; the owner applies it when it changes.</summary>
    Public Class Appearance
        Private m_image As Object
        Private m_backColor As Color = Color.Empty
        Private m_foreColor As Color = Color.Empty

        Friend Event Changed As EventHandler

        Public Sub New()
        End Sub

        Public Property BackColor As Color
            Get
                Return m_backColor
            End Get
            Set(ByVal value As Color)
                m_backColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return m_foreColor
            End Get
            Set(ByVal value As Color)
                m_foreColor = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>An Image, or the index of an image in the owner's ImageList.</summary>
        Public Property Image As Object
            Get
                Return m_image
            End Get
            Set(ByVal value As Object)
                m_image = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BackColor2 As Color = Color.Empty
        Public Property BackColorAlpha As Alpha
        Public Property ForegroundAlpha As Alpha
        Public Property ThemedElementAlpha As Alpha
        Public Property ImageBackground As Image
        Public Property ImageBackgroundStyle As ImageBackgroundStyle
        Public Property ImageHAlign As HAlign
        Public Property ImageVAlign As VAlign
        Public Property TextHAlign As HAlign
        Public ReadOnly Property FontData As New FontData

        ''' <summary>The image itself: an Image, or the entry of the list at the index.</summary>
        Friend Function GetImage(ByVal list As ImageList) As Image
            If TypeOf m_image Is Image Then Return DirectCast(m_image, Image)
            ' An Image, or a number or numeric string used as an index into the list, gives an
            ' image here. Any other value, such as an image key, gives Nothing in this stub,
            ' unlike Infragistics, which can also look up an Appearance image by its key in the
            ' ImageList.
            If m_image IsNot Nothing AndAlso list IsNot Nothing AndAlso IsNumeric(m_image) Then
                Dim i As Integer = CInt(m_image)
                If i >= 0 AndAlso i < list.Images.Count Then Return list.Images(i)
            End If
            Return Nothing
        End Function

        ''' <summary>Sets the colours of a control that are given here.</summary>
        Friend Sub ApplyTo(ByVal c As Control)
            If c Is Nothing Then Return
            If Not m_backColor.IsEmpty AndAlso BackColorAlpha <> Alpha.Transparent Then c.BackColor = m_backColor
            If Not m_foreColor.IsEmpty Then c.ForeColor = m_foreColor
        End Sub
    End Class

    ''' <summary>An entry of a combo editor's list: the value and the text shown.</summary>
    Public Class ValueListItem
        Public Sub New()
        End Sub

        Public Sub New(ByVal dataValue As Object)
            Me.DataValue = dataValue
        End Sub

        Public Sub New(ByVal dataValue As Object, ByVal displayText As String)
            Me.DataValue = dataValue
            Me.DisplayText = displayText
        End Sub

        Public Property DataValue As Object
        Public Property DisplayText As String
        Public Property Tag As Object

        Public Overrides Function ToString() As String
            If Not String.IsNullOrEmpty(DisplayText) Then Return DisplayText
            If DataValue Is Nothing Then Return ""
            Return DataValue.ToString()
        End Function
    End Class

    ''' <summary>A part of a control's surface at a point, with the objects it shows.</summary>
    Public Class UIElement
        Private ReadOnly m_contexts As New List(Of Object)

        Friend Sub New(ByVal ParamArray contexts() As Object)
            For Each o As Object In contexts
                If o IsNot Nothing Then m_contexts.Add(o)
            Next
        End Sub

        ''' <summary>The object of the given type this element shows, or Nothing.</summary>
        Public Function GetContext(ByVal type As Type) As Object
            For Each o As Object In m_contexts
                If type.IsInstanceOfType(o) Then Return o
            Next
            Return Nothing
        End Function
    End Class

End Namespace

Namespace Infragistics.Win.Layout

    Public Enum GridBagLayoutAllowMoving
        [Default] = 0
        None
        AllowAll
    End Enum

End Namespace

Namespace Infragistics.Win.UltraWinTabs

    Public Enum TabOrientation
        [Default] = 0
        TopLeft
        TopRight
        BottomLeft
        BottomRight
        LeftTop
        LeftBottom
        RightTop
        RightBottom
    End Enum

End Namespace
