Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	''' ----------------------------------------------------------------------------
	''' <remarks>
	''' Note: Array access is used to get at the object stored in the collection. When using
	''' Add() you should pass in an object that is of the element type of the collection.
	''' Hence minimum of late binding needs to be done.
	''' </remarks>
	<ComImportAttribute(), _
	GuidAttribute("D8C933FD-220C-41F5-8A93-F15EC3FF0508"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZArray

		''' <summary>
		''' Count comes back through the out parameter rather than as a return value.
		''' </summary>
		<DispId(1)> _
		Sub Count(<OutAttribute()> ByRef plCount As Integer)

		''' <summary>
		''' Each element comes back as IUnknown in ppiNext. Cast it to the collection's element
		''' type, per the remark above.
		''' </summary>
		<DispId(3)> _
	   Sub [Get](ByVal lIndex As Integer, <OutAttribute(), MarshalAsAttribute(UnmanagedType.IUnknown)> ByRef ppiNext As Object)

	End Interface

End Namespace
