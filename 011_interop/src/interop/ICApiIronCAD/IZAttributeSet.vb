Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	''' <remarks>
	''' The by-name methods are fast, however their use is discouraged.  
	''' Hard coded names can conflict with strings that are unknown and can be translated.
	''' </remarks>
	<ComImportAttribute(), _
	GuidAttribute("200F17E5-1000-4A4E-8A9C-C089DA371A92"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZAttributeSet

		''' <summary>
		''' The value is marshaled as a VARIANT and sent together with vbIsSet.
		''' </summary>
		<DispId(1)> _
		Sub Add(ByVal bstrName As String, <MarshalAsAttribute(UnmanagedType.Struct)> ByVal varValue As Object, Optional ByVal vbIsSet As Boolean = False)

		''' <summary>
		''' Default property, so set("name") reads an attribute by name, the lookup the remark above
		''' discourages.
		''' </summary>
		<DispId(5)> _
		Default ReadOnly Property ByName(ByVal bstrName As String) As <MarshalAsAttribute(UnmanagedType.Interface)> ZAttribute

		ReadOnly Property Count() As Integer

		''' <summary>Indexes run from 1 to Count.</summary>
		Function ByIndex(ByVal lIndex As Integer) As IZAttribute

		Function get_ByIndex(ByVal lIndex As Integer) As IZAttribute

		''' <summary>By index (1 to Count) or by name.</summary>
		Function Item(ByVal varIndex As Object) As IZAttribute

		Sub Delete(ByVal bstrName As String)

	End Interface

End Namespace
