' Declares the host application's options interface, which gives access to the general options and
' the directory options.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	<ComImportAttribute(), _
	GuidAttribute("635694A5-0A8D-4711-9D89-3D944122DD54"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZBaseAppOptions

		<DispId(2)> _
		ReadOnly Property General() As <MarshalAsAttribute(UnmanagedType.Interface)> ZGeneralOptions
		ReadOnly Property Directories() As IZDirectoriesOptions

	End Interface

End Namespace
