Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	''' ----------------------------------------------------------------------------
	''' <summary>
	''' Document level API support
	''' </summary>

	<ComImportAttribute(), _
	GuidAttribute("408F2326-F171-443B-A9EF-4AB250A2B1A8"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZDoc

		''' ----------------------------------------------------------------------------
		''' <summary>
		''' Provides extended function to close and immediate close call does not
		''' check for dirty state of the document
		''' </summary>

		<DispId(17)> _
		Sub Close2(ByVal vbCloseImmediately As Boolean)

		ReadOnly Property Type() As eZDocType

		ReadOnly Property Name() As String

		ReadOnly Property PrintControl() As IZPrintControl

		Sub Save()

		Sub Close()

		Sub SaveAs(ByVal bstrFileName As String)

		Sub SetModifiedFlag(ByVal vbModified As Boolean)

	End Interface

End Namespace
