Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	''' ----------------------------------------------------------------------------
	''' <summary>
	''' *** Please check "Remarks" before use ***
	''' Assemblies can have some or all of their children shared as a library.
	''' In addition to having children, assemblies also support properties that manage
	''' how shared assemblies are added to the model.
	''' </summary>
	''' <remarks>
	''' Moving an existing element into child assembly: Caller is responsible for 
	''' calling UnLink on the element (if needed) and make sure that its
	''' transformation matrix is properly set if it is not already a child element before calling AddChild()
	''' </remarks>
	<ComImportAttribute(), _
	GuidAttribute("FF7C2F47-F21F-4225-9027-58E66CC01860"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZAssembly

		''' Manage Shared Assemblies
		<DispId(2)> _
		Sub AddChild(<MarshalAsAttribute(UnmanagedType.Interface)> ByVal piChild As IZElement)

		Function AddChildFromExternalFile(ByVal bstrFileName As String, ByVal vbLinked As Boolean) As IZElement

		Property BOMDescription() As String

		Property BOMPartNumber() As String

		Property IncludedInBOM() As Boolean

		Property IsHidden() As Boolean

		Sub GetExpansionStateInBOM(ByRef pvbExpanded As Boolean)

		Sub SetExpansionStateInBOM(ByVal vbExpanded As Boolean, ByVal vbFlag As Boolean)

		''' <summary>The linked file's name, "" when the assembly is not linked.</summary>
		Function GetExternallyLinkedInfo(ByRef pvbLinked As Boolean) As String

		Sub Export(ByVal bstrFileName As String, ByVal eModelType As eZModelType)

		''' <summary>Moves the children up to the parent and removes the assembly.</summary>
		Sub Disassemble()

		Sub RegenerateParts(ByVal vbFlag As Boolean)

		Sub Update()

	End Interface

End Namespace
