Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	<ComImportAttribute(), _
	GuidAttribute("A22D1C80-96B5-45FD-9748-11B9DF96206D"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZBody

		''' <summary>
		''' Ids come back in a VARIANT that has to be unpacked before use. GetEdgeIds does the same.
		''' </summary>
		<DispId(2)> _
		Function GetFaceIds() As <MarshalAsAttribute(UnmanagedType.Struct)> Object

		<DispId(3)> _
		Function GetEdgeIds() As <MarshalAsAttribute(UnmanagedType.Struct)> Object

	End Interface

End Namespace
