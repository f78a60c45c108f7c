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
		Sub Add(ByVal bstrName As String, <MarshalAsAttribute(UnmanagedType.Struct)> ByVal varValue As Object, ByVal vbIsSet As Boolean)

		''' <summary>
		''' Default property, so set("name") reads an attribute by name, the lookup the remark above
		''' discourages.
		''' </summary>
		<DispId(5)> _
		Default ReadOnly Property ByName(ByVal bstrName As String) As <MarshalAsAttribute(UnmanagedType.Interface)> ZAttribute

	End Interface

End Namespace
