Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD
	''' ----------------------------------------------------------------------------
	''' <summary>
	''' Smart interface definitions
	''' </summary>
	''' <remarks>
	''' Instances of smart interfaces cannot be created explicitly like COM coclasses.
	''' Instead they are accessed through other interfaces.
	''' </remarks>

	<ComImportAttribute(), _
	GuidAttribute("A5B9AF7D-228B-4ED1-BA42-D51318F7EA20"), _
	InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)> _
	Public Interface IZBaseApp

		''' ----------------------------------------------------------------------------
		''' <summary>
		''' Application object Interface
		''' </summary>

		<DispId(5)> _
		Property ActiveDoc() As <MarshalAsAttribute(UnmanagedType.Interface)> IZDoc

		''' ----------------------------------------------------------------------------
		''' <summary>
		''' Frame object
		''' </summary>

		<DispId(9)> _
		ReadOnly Property Frame() As <MarshalAsAttribute(UnmanagedType.Interface)> ZFrame

		''' ----------------------------------------------------------------------------
		''' <summary>
		''' Loads the speified doc in an idle time way. 
		''' PSEUDO CODE:
		''' fAlreadyOpen = IsFileOpen(bstrFileName)
		''' pbAlreadyOpen = fAlreadyOpen
		''' if (fAlreadyOpen) Then
		'''   return Documents.GetDocByName(bstrFileName);
		''' else
		'''   if (InGUITrans())
		'''       OpenFileOnIdle(bstrFileName, bAsReadOnly, bVisible)
		'''   else
		'''       OpenFile(bstrFileName, bAsReadOnly, bVisible)
		'''end if
		''' If the document has been requested to open then this method
		''' call will allow the docuemnt to open in the most appropaite manner. This means
		''' if a GUI transaction is in flight and a document needs to be opened then
		''' the method will cause the document to be open in an idle time manner by posting a
		''' window message. If no GUI transaction is in flight then the method will open the
		''' file directly.
		''' Opening a file directly at certain type will allow more time to be spend opening
		''' the files that can cause the application to be modal.
		''' </summary>
		''' <remarks>
		''' Use this for the most part to open files. Does a const check if file is already open
		''' in session 
		''' </remarks>

		<DispId(23)> _
		Function OpenFile2(ByVal bstrFileName As String, ByVal vbAsReadOnly As Boolean, ByVal vbVisible As Boolean, <OutAttribute()> ByRef pbAlreadyOpen As Boolean) As <MarshalAsAttribute(UnmanagedType.Interface)> IZDoc

		''' <summary>
		''' For an InterfaceIsDual ComImport interface, early-bound calls use vtable slots taken
		''' from the declaration order, and late-bound calls use the DispId. Both have to match the
		''' IronCAD type library, so members here must not be reordered, renumbered or inserted
		''' between others. ProductType is read-only and reports the edition of the running host.
		''' </summary>
		<DispId(43)> _
		ReadOnly Property ProductType() As eZProductType

		''' <summary>
		''' The members below follow the type library's members above, in no order of its own.
		''' </summary>
		ReadOnly Property Type() As eZAppType

		ReadOnly Property ApiVersion() As String

		ReadOnly Property AttributeMgr() As ZAttributeMgr

		ReadOnly Property CatalogMgr() As IZCatalogMgr

		ReadOnly Property EnvironmentMgr() As IZEnvironmentMgr

		Function GetProcessID() As Integer

		Function OpenFile(ByVal bstrFileName As String, ByVal vbAsReadOnly As Boolean) As IZDoc

		Function OpenNewDoc(ByVal eType As eZDocType, ByVal vbAsReadOnly As Boolean, ByVal vbVisible As Boolean, ByVal bstrTemplate As String) As IZSceneDoc

		''' <summary>Default property, so app(fileName) gives the preview picture of a scene file.</summary>
		Default ReadOnly Property FilePreview(ByVal bstrFileName As String) As Object

		''' <summary>Closes the application.</summary>
		Sub [Exit]()

	End Interface

End Namespace
