Imports interop.ICApiIronCAD

''' <summary>
''' Unit conversion (ICAOCommon.UnitUtils) for an element of IronCAD's API: the page units are the
''' length unit of the element's document.
''' </summary>
Public Class IPROUnits
    Inherits ICAOCommon.UnitUtils

    Private m_objElement As Object

    Public Sub New()
    End Sub

    ''' <summary>objElement: an IZElement whose document gives the page units.</summary>
    Public Sub New(ByVal objElement As Object)
        m_objElement = objElement
    End Sub

    ''' <summary>The length unit of the page, or, without a page, of the element's document.</summary>
    Public Overrides Function GetPageLengthUnits(ByVal objPage As Object) As ICUnit
        If objPage Is Nothing AndAlso Page Is Nothing AndAlso m_objElement IsNot Nothing Then
            Dim cElement As IZElement = TryCast(m_objElement, IZElement)
            If cElement IsNot Nothing Then Return UnitOfDocument(cElement.OwningDoc)
        End If
        Return MyBase.GetPageLengthUnits(objPage)
    End Function

End Class
