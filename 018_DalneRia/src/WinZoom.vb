Imports WW.Math

''' <summary>
''' The zoom window of SketcherCtrl: while active, a left press and drag draws a rectangle in
''' screen pixels (Corner1, Corner2); the release ends it and the control zooms to it.
''' </summary>
Public Class WinZoom
    Private m_cSketcher As SketcherCtrl
    Private m_bIsActive As Boolean
    Private m_bDragging As Boolean
    Private m_cCorner1 As Point2D
    Private m_cCorner2 As Point2D

    Public Sub New(ByVal cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
    End Sub

    Public Property IsActive() As Boolean
        Get
            Return m_bIsActive
        End Get
        Set(ByVal Value As Boolean)
            m_bIsActive = Value
            m_bDragging = False
        End Set
    End Property

    ''' <summary>The upper left corner of the window, in pixels.</summary>
    Public ReadOnly Property Corner1() As Point2D
        Get
            Return New Point2D(Math.Min(m_cCorner1.X, m_cCorner2.X), Math.Min(m_cCorner1.Y, m_cCorner2.Y))
        End Get
    End Property

    ''' <summary>The lower right corner of the window, in pixels.</summary>
    Public ReadOnly Property Corner2() As Point2D
        Get
            Return New Point2D(Math.Max(m_cCorner1.X, m_cCorner2.X), Math.Max(m_cCorner1.Y, m_cCorner2.Y))
        End Get
    End Property

    Public Sub ProcessMouseButtonDown(ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        m_cCorner1 = New Point2D(e.X, e.Y)
        m_cCorner2 = m_cCorner1
        m_bDragging = True
    End Sub

    Public Sub ProcessMouseMove(ByVal e As MouseEventArgs)
        If m_bDragging Then m_cCorner2 = New Point2D(e.X, e.Y)
    End Sub

    ''' <summary>Ends the window; True when a rectangle was drawn (the control then zooms to it).</summary>
    Public Function ProcessMouseButtonUp(ByVal e As MouseEventArgs) As Boolean
        If Not m_bDragging Then Return False
        m_cCorner2 = New Point2D(e.X, e.Y)
        m_bDragging = False
        m_bIsActive = False
        Return True
    End Function

    Public Sub ProcessOnPaint(ByVal g As Graphics)
        If Not m_bDragging Then Exit Sub
        Using cPen As New Pen(Color.Gray)
            cPen.DashStyle = Drawing2D.DashStyle.Dash
            g.DrawRectangle(cPen, CSng(Corner1.X), CSng(Corner1.Y), CSng(Corner2.X - Corner1.X), CSng(Corner2.Y - Corner1.Y))
        End Using
    End Sub
End Class
