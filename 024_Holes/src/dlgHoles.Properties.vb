' Supplies the dialog's constructor and the properties through which a caller hands it objects and
' flags; each setter only stores its value in a private field, and only OnEdit and ShapeHole can
' be read back.
Option Strict Off
Option Explicit On

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

#Region " Private members "
#End Region

    Sub New()
        ' Runs before InitializeComponent, so whatever it sets is already in place when the
        ' designer code builds the controls.
        Utils.setActiveLanguage()
        'LIC-1
        InitializeComponent()
    End Sub

#Region "Public properties"

    ''' <summary>
    ''' Write-only, like ParentMatrix and LicenseExpired: callers can assign the value but cannot
    ''' read it back through the property.
    ''' </summary>
    WriteOnly Property IZBaseApp() As Object
        Set(value As Object)
            m_cIZBaseApp = value
        End Set
    End Property

    WriteOnly Property ParentMatrix() As Object
        Set(value As Object)
            m_cICParentMatrix = value
        End Set
    End Property

    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    WriteOnly Property LicenseExpired() As Boolean
        Set(value As Boolean)
            m_bLicenseExpired = value
        End Set
    End Property

    Public Property ShapeHole() As Object
        Get
            Return m_objShapeHole
        End Get
        Set(value As Object)
            m_objShapeHole = value
        End Set
    End Property
#End Region

End Class
