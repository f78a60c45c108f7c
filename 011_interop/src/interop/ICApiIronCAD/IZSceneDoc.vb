Namespace interop.ICApiIronCAD
	''' <summary>
	''' A scene document. The same object answers IZDoc, IZSceneDocUtility and
	''' IZSceneDocProperty.
	''' </summary>
	Public Interface IZSceneDoc
		Inherits IZDoc
		ReadOnly Property AttributeMgr() As ZAttributeMgr
		ReadOnly Property CameraMgr() As IZCameraMgr
		ReadOnly Property ConfigurationMgr() As IZConfigurationMgr
		ReadOnly Property WindowMgr() As IZWindowMgr
		''' <summary>
		''' Unlike the other managers this one is a method, while IZTDSheet exposes its own
		''' SelectionMgr as a read-only property; Visual Basic lets both be called without
		''' parentheses.
		''' </summary>
		Function SelectionMgr() As IZSelectionMgr
		Function GetTopElement() As IZElement
		''' <summary>A cursor over the top-level elements: GetFirstChild, then GetNextChild until Nothing.</summary>
		Function GetFirstChild() As IZElement
		''' <summary>
		''' The cursor position lives in the document, so each walk has to restart with
		''' GetFirstChild, and two walks over the same document cannot be interleaved.
		''' </summary>
		Function GetNextChild() As IZElement
		Function GetChildrenElementsCount() As Integer
		Function CreateAssembly() As IZAssembly
		Function ImportModel(ByVal bstrFileName As String, ByVal vbLinked As Boolean) As IZElement
		''' <summary>
		''' Returned as Object and so bound late; callers need Option Strict Off or an explicit cast
		''' to use what it holds.
		''' </summary>
		Function GetDirectLinksInfo() As Object
		''' <summary>varIdsToHide: element ids left out of the image.</summary>
		Sub ExportImage2(ByVal bstrFileName As String, ByVal eFormat As eZImageFormat, ByVal lWidth As Integer, ByVal lHeight As Integer, ByVal vbFlag As Boolean, Optional ByVal varIdsToHide As Object = Nothing)
		Sub Redraw()
		Sub Update()
	End Interface

	Public Interface IZSceneDocUtility
		''' <summary>
		''' IZSceneDoc does not inherit this interface, so callers cast the document to it, as
		''' XFormTShapeToIZElement does with a shape's tsid.
		''' </summary>
		Function GetElementById(ByVal lId As Integer) As IZElement
		''' <summary>The hits as an IZArray of IZRayTestResult.</summary>
		Function RayTest(ByVal piContext As ZRayTestContext) As IZArray
		Sub HideSelected()
		Sub HideUnSelected()
		Sub ShowSelected()
		Sub UpdateExcel()
	End Interface

	Public Interface IZSceneDocProperty
		''' <summary>
		''' This property sits on a separate interface, so the document is cast to
		''' IZSceneDocProperty to read or write the unit.
		''' </summary>
		Property LengthUnit() As eZLengthUnit
	End Interface

	Public Interface IZSelectionMgr
		''' <summary>
		''' Lets a caller test for a selection before fetching the array below.
		''' </summary>
		Function SelectionsAvailable() As Boolean
		''' <summary>The selected elements as an array of IZElement.</summary>
		Function GetSelectedElements() As Object
		''' <summary>
		''' The selection again, as an IZArray instead of a late-bound Object array.
		''' </summary>
		Function GetSelectedElementsZArray() As IZArray
		Sub AddElementToSelection(ByVal piElement As IZElement, ByVal vbAppend As Boolean)
		Sub RemoveElementFromSelection(ByVal piElement As IZElement)
		Sub RemoveAllFromSelection()
		Sub SelectAllTopLevelElements()
		Sub HideSelectedElements()
		Sub UnhideAllElements()
		''' <summary>
		''' The interactor returned here is driven by the Start and Stop pair of IZInteractor.
		''' </summary>
		Function CreateInteractor() As IZInteractor
	End Interface

	Public Interface IZInteractor
		Sub Start()
		''' <summary>
		''' Stop is a Visual Basic keyword, so the name is bracketed to be usable as an identifier.
		''' </summary>
		Sub [Stop]()
	End Interface

	Public Interface IZCameraMgr
		ReadOnly Property ActiveCamera() As IZCamera
	End Interface

	''' <summary>Points and directions are arrays of three doubles.</summary>
	Public Interface IZCamera
		''' <summary>
		''' Typed Object because the value is an array of three doubles; cast it to Double() to read
		''' the coordinates.
		''' </summary>
		Property Position() As Object
		Property Direction() As Object
		Property Up() As Object
		Property CenterOfInterest() As Object
		Property FieldOfView() As Double
		Property Scale() As Double
		Property Near() As Double
		Property Far() As Double
		Property Perspective() As Boolean
		Property PanoramicMode() As Integer
	End Interface

	Public Interface IZWindowMgr
		ReadOnly Property ActivePane() As IZPane
		ReadOnly Property ActiveWindow() As IZWindow
	End Interface

	''' <summary>
	''' Declares no members, so it only types the value ActiveWindow returns; anything further must
	''' come from another interface or from late binding.
	''' </summary>
	Public Interface IZWindow
	End Interface

	Public Interface IZPane
		ReadOnly Property Render() As IZRender
		Sub FitGeometry()
		''' <summary>
		''' The four edges come back through ByRef arguments, so the caller declares the variables
		''' first and reads them after the call.
		''' </summary>
		Sub GetWindowRect(ByRef plLeft As Integer, ByRef plTop As Integer, ByRef plRight As Integer, ByRef plBottom As Integer)
		Sub ExportImage(ByVal bstrFileName As String, ByVal eFormat As eZImageFormat, ByVal lWidth As Integer, ByVal lHeight As Integer)
	End Interface

	Public Interface IZRender
		Sub GetViewExtents(ByRef pdWidth As Double, ByRef pdHeight As Double)
		''' <summary>
		''' Takes a point in view coordinates (dX, dY) and returns a model point through the three
		''' ByRef arguments.
		''' </summary>
		Sub XformViewToModel(ByVal dX As Double, ByVal dY As Double, ByRef pdX As Double, ByRef pdY As Double, ByRef pdZ As Double)
	End Interface

	Public Interface IZConfigurationMgr
		ReadOnly Property ActiveConfiguration() As IZConfiguration
		ReadOnly Property DefaultConfiguration() As IZConfiguration
		Function GetConfigurationByName(ByVal bstrName As String) As IZConfiguration
		''' <summary>
		''' When vbFlag3 is omitted, True is passed.
		''' </summary>
		Function CreateConfiguration(ByVal bstrName As String, ByVal vbFlag1 As Boolean, ByVal vbFlag2 As Boolean, Optional ByVal vbFlag3 As Boolean = True) As IZConfiguration
		''' <summary>
		''' Takes the number from IZConfiguration.Id, not the name that GetConfigurationByName looks
		''' up.
		''' </summary>
		Sub Remove(ByVal lConfigurationId As Integer)
	End Interface

	Public Interface IZConfiguration
		ReadOnly Property Id() As Integer
		ReadOnly Property IsDefault() As Boolean
		Sub Activate(ByVal vbFlag As Boolean)
	End Interface

	Public Interface IZPrintControl
		Property Printer() As Integer
		Property Copies() As Integer
		Property PrintMethod() As Integer
		Property PrintQuality() As Integer
		Property PrintRangeType() As eZPrintRange
		Property PrintRangeString() As String
		Property ScaleToFitPage() As Boolean
		Property UseZeroWidthLines() As Boolean
		''' <summary>The printers as an array of IZPrinter.</summary>
		Function GetAvailablePrinters() As Object
		Sub PrintDocument()
	End Interface

	Public Interface IZPrinter
		ReadOnly Property Name() As String
	End Interface

	''' <summary>A drawing document; the same object answers IZDoc.</summary>
	Public Interface IZDrawingDoc
		Inherits IZDoc
		ReadOnly Property ActiveSheet() As IZTDSheet
		''' <summary>
		''' The drawing has its own export control and so does each IZTDSheet; ExportSheet takes the
		''' sheet as an argument either way.
		''' </summary>
		ReadOnly Property TDExportControl() As IZTDExportControl
		''' <summary>The sheets as an array of IZTDSheet.</summary>
		Function GetTDSheets() As Object
		Function GetTDSheetsCount() As Integer
		''' <summary>
		''' The sheets again, as an IZArray, next to a count that can size a list before reading
		''' them.
		''' </summary>
		Function GetTDSheetsZArray() As IZArray
		''' <summary>The scenes the views show, as an array of IZTDLinkedScene.</summary>
		Function GetLinkedScenes() As Object
		Function GetLinkedScenesCount() As Integer
		Sub UpdateAll()
	End Interface

	Public Interface IZTDSheet
		ReadOnly Property Label() As String
		Property ZeroWidthLines() As Boolean
		ReadOnly Property DefaultCurveType() As eZTDExportCurveRepresentation
		ReadOnly Property SelectionMgr() As IZSelectionMgr
		ReadOnly Property TDExportControl() As IZTDExportControl
		''' <summary>The views as an array of IZTDView.</summary>
		Function GetTDViews() As Object
	End Interface

	Public Interface IZTDView
		ReadOnly Property Label() As String
		ReadOnly Property Scale() As Double
		Sub Update(ByVal vbFlag As Boolean)
	End Interface

	Public Interface IZTDLinkedScene
		ReadOnly Property FullPathName() As String
		''' <summary>
		''' Takes the new file name; FullPathName above reads the current one.
		''' </summary>
		Sub ChangeSource(ByVal bstrFileName As String, ByVal vbFlag As Boolean)
	End Interface

	Public Interface IZTDExportControl
		Property DPI() As Integer
		Property Width() As Integer
		Property Height() As Integer
		Property ColorDepth() As eZTDExportColorDepth
		Property JPGQuality() As eZTDExportJPGQuality
		Property CurveRepresentation() As eZTDExportCurveRepresentation
		Property ExportColors() As Boolean
		Property Transparency() As Boolean
		Property ICPrefix() As Boolean
		Property IgnoreViewScale() As Boolean
		Sub SetDwgDxfBasedOnViewScale(ByVal vbFlag As Boolean, ByVal dScale As Double)
		Sub ExportSheet(ByVal piSheet As IZTDSheet, ByVal bstrFileName As String, ByVal eType As eZExportDrawingType)
	End Interface

End Namespace
