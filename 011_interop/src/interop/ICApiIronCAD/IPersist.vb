' Declares the standard COM persistence interfaces IPersist and IPersistStream under their
' well-known interface ids, so managed code can call them on host objects.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	''' ----------------------------------------------------------------------------
	''' <summary>
	''' Micros2soft IDL generated Interface Header File
	''' IPersist class interfaces 
	''' </summary>

	<ComImportAttribute(), _
	GuidAttribute("0000010C-0000-0000-C000-000000000046"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
	Public Interface IPersist

		Sub GetClassID(<OutAttribute()> ByRef pClassID As Guid)

	End Interface

	<ComImportAttribute(), _
	GuidAttribute("00000109-0000-0000-C000-000000000046"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
	Public Interface IPersistStream
		Inherits interop.ICApiIronCAD.IPersist

		''' <summary>
		''' Redeclared with Shadows because a COM-imported interface must list every inherited
		''' method again in vtable order; without it, all later slots would be shifted by one.
		''' </summary>
		Shadows Sub GetClassID(<OutAttribute()> ByRef pClassID As Guid)

		Sub IsDirty()

		Sub Load(<InAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByVal pstm As IStream)

		Sub Save(<InAttribute(), MarshalAsAttribute(UnmanagedType.Interface)> ByVal pstm As IStream, _
		<InAttribute()> ByVal fClearDirty As Integer)

		Sub GetSizeMax(<OutAttribute()> ByRef pcbSize As _ULARGE_INTEGER)

	End Interface

End Namespace
