Namespace interop.ICApiIronCAD
	''' <summary>
	''' An element of the scene tree (assembly, part, feature, ...). The same object answers the
	''' other element interfaces (IZPart, IZSceneElement, IZAssembly, IZPartProperty, ...) that the
	''' add-ins cast it to.
	''' </summary>
	Public Interface IZElement
		''' <summary>
		''' Every member of this interface reads or changes one element. The other interfaces in
		''' this file are reached by casting the same object.
		''' </summary>
		ReadOnly Property Application() As IZBaseApp
		ReadOnly Property OwningDoc() As IZSceneDoc
		ReadOnly Property Id() As Integer
		Property Name() As String
		ReadOnly Property Type() As eZElementType
		''' <summary>
		''' ZAttributeMgr inherits IZAttributeMgr and adds nothing, so CreateAttributeSet,
		''' GetAttributeSet and RemoveAttributeSet are called directly on this value.
		''' </summary>
		ReadOnly Property AttributeMgr() As ZAttributeMgr

		''' <summary>
		''' The custom properties of the element, under every name the add-ins use; vbCreate makes
		''' the set when the element has none.
		''' </summary>
		Default ReadOnly Property Item(ByVal vbCreate As Boolean) As Global.interop.ICApiIronCAD.IZCustomPropMgr
		''' <summary>
		''' Each of these names declares vbCreate as Optional with a default of True, so calling one
		''' with no argument passes True. Item has no default, and because it is the Default
		''' property, elem(False) is elem.Item(False).
		''' </summary>
		ReadOnly Property CustomPropMgr(Optional ByVal vbCreate As Boolean = True) As Global.interop.ICApiIronCAD.IZCustomPropMgr
		ReadOnly Property CustomProps(Optional ByVal vbCreate As Boolean = True) As Global.interop.ICApiIronCAD.IZCustomPropMgr
		ReadOnly Property CustomProp(Optional ByVal vbCreate As Boolean = True) As Global.interop.ICApiIronCAD.IZCustomPropMgr
		ReadOnly Property Custom(Optional ByVal vbCreate As Boolean = True) As Global.interop.ICApiIronCAD.IZCustomPropMgr
		ReadOnly Property CustomProperties(Optional ByVal vbCreate As Boolean = True) As Global.interop.ICApiIronCAD.IZCustomPropMgr
		ReadOnly Property IZCustomPropMgr(Optional ByVal vbCreate As Boolean = True) As Global.interop.ICApiIronCAD.IZCustomPropMgr
		Function GetCustomProperties(Optional ByVal vbCreate As Boolean = True) As Global.interop.ICApiIronCAD.IZCustomPropMgr
		Function GetCustomPropMgr(Optional ByVal vbCreate As Boolean = True) As Global.interop.ICApiIronCAD.IZCustomPropMgr

		Function GetParent() As IZElement
		''' <summary>
		''' This returns IZElement, so the result must be cast before any IZPart member can be used
		''' on it.
		''' </summary>
		Function GetOwnerPart() As IZElement
		''' <summary>The children as an array of IZElement.</summary>
		Function GetChildren() As Object
		Function GetChildrenCount() As Integer
		''' <summary>A cursor over the children: GetFirstChild, then GetNextChild until Nothing.</summary>
		Function GetFirstChild() As IZElement
		''' <summary>
		''' Neither method takes a cursor argument, so the walk position belongs to the element
		''' object itself. A second walk starts over only by calling GetFirstChild again.
		''' </summary>
		Function GetNextChild() As IZElement
		''' <summary>
		''' Pass one eZElementState per call. The Boolean answers for that state alone.
		''' </summary>
		Function GetStateStatus(ByVal eState As eZElementState) As Boolean
		Sub SetSuppressState(ByVal vbSuppress As Boolean)
		Sub SetDirtyFlag(ByVal eFlag As eZDirtyFlag)
		Sub Remove()
		Sub RemoveEx(ByVal vbFlag As Boolean)
	End Interface

	Public Interface IZPart
		Property BOMDescription() As String
		Property BOMPartNumber() As String
		Property IncludedInBOM() As Boolean
		Property IsHidden() As Boolean
		Property FacetSurfaceSmoothness() As Integer
		ReadOnly Property SurfaceFinish() As ZSurfaceFinish
		''' <summary>
		''' vbCreate must always be given here, unlike the optional flag on the custom property
		''' getters.
		''' </summary>
		Function GetBody(ByVal vbCreate As Boolean) As IZBody
		''' <summary>The linked file's name, "" when the part is not linked.</summary>
		Function GetExternallyLinkedInfo(ByRef pvbLinked As Boolean) As String
		''' <summary>
		''' Both results come back through ByRef: a Boolean for whether the parts interfere, and an
		''' untyped Object for the detail.
		''' </summary>
		Sub CheckInterference(ByVal piElement As IZElement, ByRef pvbInterference As Boolean, ByRef pvarInfo As Object)
		''' <summary>
		''' eModelType takes one of the 40 consecutive eZModelType values, from 0 to 39.
		''' </summary>
		Sub Export(ByVal bstrFileName As String, ByVal eModelType As eZModelType)
		Sub Regenerate()
		Sub Update()
	End Interface

	''' <summary>
	''' The Get methods return ZMathMatrix, while the Set methods take IZMathMatrix.
	''' </summary>
	Public Interface IZSceneElement
		ReadOnly Property ParameterMgr() As IZParameterMgr
		Function GetTransformToGlobal() As ZMathMatrix
		Function GetTransformToParent() As ZMathMatrix
		Sub SetTransformToParent(ByVal piMatrix As IZMathMatrix)
		Function GetPositionTransform() As ZMathMatrix
		Sub SetPositionTransform(ByVal piMatrix As IZMathMatrix)
		''' <summary>
		''' The anchor transform can only be read; no setter for it is declared.
		''' </summary>
		Function GetAnchorTransform() As ZMathMatrix
		''' <summary>Copies or links at the transform; the new elements come back as an array.</summary>
		Function CreateCopies(ByVal lCount As Integer, ByVal piMatrix As IZMathMatrix) As Object
		''' <summary>
		''' This has the same shape as CreateCopies: a count and one transform in, an untyped array
		''' of the new elements out.
		''' </summary>
		Function CreateLinks(ByVal lCount As Integer, ByVal piMatrix As IZMathMatrix) As Object
		''' <summary>The elements linked to this one, as an array of IZElement.</summary>
		Function GetInternallyLinkedElements() As Object
		''' <summary>
		''' Pair this with GetInternallyLinkedElements to size or check the returned array.
		''' </summary>
		Function GetInternallyLinkedElementsCount() As Integer
		Sub Unlink()
	End Interface

	Public Interface IZPartProperty
		Property MassDensity() As Double
		''' <summary>
		''' Both outputs are ByRef: the material name, and whether that material is the default.
		''' </summary>
		Sub GetMaterialName(ByRef pbstrName As String, ByRef pvbDefault As Boolean)
		''' <summary>
		''' If vbFlag is left out, False is passed.
		''' </summary>
		Sub SetMaterialName(ByVal bstrName As String, Optional ByVal vbFlag As Boolean = False)
		''' <summary>
		''' The density goes in. Mass comes back as a Double, and the centre of mass, inertia and
		''' products come back as untyped Objects through ByRef.
		''' </summary>
		Sub GetMassProperties(ByVal dDensity As Double, ByVal vbFlag As Boolean, ByVal dAccuracy As Double, ByRef pdMass As Double, ByRef pvarCenterOfMass As Object, ByRef pvarInertia As Object, ByRef pvarProducts As Object)
	End Interface

	''' <summary>
	''' SetConnectorTransform takes an Id, while the other members take an index.
	''' GetConnectorIdByIndex turns the second into the first.
	''' </summary>
	Public Interface IZConnectorMgr
		Function GetConnectorsCount() As Integer
		Sub CreateConnector(ByVal eType As eZConnectorType, ByVal bstrName As String, ByVal piMatrix As IZMathMatrix)
		Function GetConnectorIdByIndex(ByVal lIndex As Integer) As Integer
		Function GetConnectorNameByIndex(ByVal lIndex As Integer) As String
		Function GetConnectorTransformByIndex(ByVal lIndex As Integer) As ZMathMatrix
		Sub SetConnectorTransform(ByVal lId As Integer, ByVal piMatrix As IZMathMatrix)
		Sub SetConnectorTransformByIndex(ByVal lIndex As Integer, ByVal piMatrix As IZMathMatrix)
		Sub RemoveConnectorByIndex(ByVal lIndex As Integer)
	End Interface

	''' <summary>Extension data objects attached to an element by ProgId.</summary>
	Public Interface IZExtensibility
		''' <summary>
		''' All three members name the extension object by a ProgId string and a Boolean flag.
		''' </summary>
		Sub AddExtensionObject(ByVal bstrProgId As String, ByVal vbFlag As Boolean)
		Function GetExtensionObject(ByVal bstrProgId As String, ByVal vbFlag As Boolean) As Object
		Sub RemoveExtensionObject(ByVal bstrProgId As String, ByVal vbFlag As Boolean)
	End Interface

	Public Interface IZSheetMetalPart
		ReadOnly Property IsFolded() As Boolean
		ReadOnly Property Thickness() As Double
	End Interface

	Public Interface IZWire
		Function GetBody(ByVal vbCreate As Boolean) As IZBody
		''' <summary>
		''' The length comes back through ByRef. IZEdgeCurve.GetLength, by contrast, takes a
		''' parameter range.
		''' </summary>
		Sub GetLength(ByRef pdLength As Double)
	End Interface

	Public Interface IZExtrudeFeature
		''' <summary>
		''' Because Extent is the Default property, feat(Z_EXTRUDE_DIRECTION_BACKWARD) reads the
		''' extent in that direction.
		''' </summary>
		ReadOnly Property CrossSection() As IZProfile
		''' <summary>The extrusion's extent in one direction.</summary>
		Default ReadOnly Property Extent(ByVal eDirection As eZExtrudeDirectionType) As Double
	End Interface

	Public Interface IZFacetPart
		ReadOnly Property SurfaceFinish() As ZSurfaceFinish
	End Interface

	Public Interface IZPartFeatureMgr
		Function GetFeaturesCount() As Integer
		''' <summary>
		''' Loop over GetFeaturesCount and fetch each feature with GetFeatureAt.
		''' </summary>
		Function GetFeatureAt(ByVal lIndex As Integer) As IZElement
	End Interface

	Public Interface IZFeature
		Sub CopyFeatureTo(ByVal piTarget As IZElement)
	End Interface

	Public Interface IZPattern
		ReadOnly Property MasterShapesZArray() As IZArray
		''' <summary>
		''' This is called once for each master taken from MasterShapesZArray.
		''' </summary>
		Function GetSlavesForGivenMasterZArray(ByVal piMaster As IZElement) As IZArray
	End Interface

	Public Interface IZSizeBox
		ReadOnly Property Length() As Double
		ReadOnly Property Width() As Double
		Sub Reset(ByVal lMode As Integer)
	End Interface

	''' <summary>
	''' A cross section; points are arrays of two doubles, angles in radians, and the last,
	''' optional argument is a flag for the curve.
	''' </summary>
	Public Interface IZProfile
		''' <summary>
		''' For example, CreateLine(New Double() {0, 0}, New Double() {10, 0}) draws a line of
		''' length 10 along the first axis.
		''' </summary>
		Sub CreateLine(ByVal varStart As Object, ByVal varEnd As Object, Optional ByVal lFlag As Integer = 0)
		''' <summary>
		''' For example, a start angle of 0 and an end angle of Math.PI / 2 give a quarter arc.
		''' </summary>
		Sub CreateArc(ByVal varCenter As Object, ByVal dRadius As Double, ByVal dStartAngle As Double, ByVal dEndAngle As Double, Optional ByVal lFlag As Integer = 0)
		Sub CreateCircle(ByVal varCenter As Object, ByVal dRadius As Double, Optional ByVal lFlag As Integer = 0)
	End Interface

	Public Interface IZCustomPropMgr
		ReadOnly Property Count() As Integer
		''' <summary>
		''' If vbOverwrite is left out, True is passed.
		''' </summary>
		Sub AddCustomProp(ByVal bstrName As String, ByVal varValue As Object, Optional ByVal vbOverwrite As Boolean = True)
		''' <summary>
		''' Name and value come back through ByRef, and the value is an untyped Object.
		''' </summary>
		Sub GetAt(ByVal lIndex As Integer, ByRef pbstrName As String, ByRef pvarValue As Object)
		Function GetValueByName(ByVal bstrName As String) As Object
		Sub RemoveAt(ByVal lIndex As Integer)
	End Interface

	Public Interface IZParameterMgr
		ReadOnly Property Count() As Integer
		Function CreateParameter(ByVal eType As eZParamType, ByVal bstrName As String, ByVal dValue As Double) As IZParameter
		Function GetParameter(ByVal lIndex As Integer) As IZParameter
		Function GetParameterByName(ByVal bstrName As String) As IZParameter
	End Interface

	Public Interface IZParameter
		ReadOnly Property Name() As String
		ReadOnly Property Type() As eZParamType
		''' <summary>
		''' Value holds a Double, and Expression holds the same parameter as a String.
		''' </summary>
		Property Value() As Double
		Property Expression() As String
	End Interface

	Public Interface IZAttribute
		ReadOnly Property AttributeName() As String
		Property AttributeValue() As Object
		''' <summary>
		''' This leads from an attribute back to the set that holds it.
		''' </summary>
		ReadOnly Property AttributeSet() As IZAttributeSet
	End Interface

	''' <summary>
	''' This inherits IZAttribute and adds no members. ZAttributeMgr below follows the same pattern.
	''' </summary>
	Public Interface ZAttribute
		Inherits IZAttribute
	End Interface

	Public Interface IZAttributeMgr
		Function CreateAttributeSet(ByVal bstrName As String) As IZAttributeSet
		''' <summary>Nothing when the element has no set of that name.</summary>
		Function GetAttributeSet(ByVal bstrName As String) As IZAttributeSet
		Sub RemoveAttributeSet(ByVal bstrName As String)
	End Interface

	Public Interface ZAttributeMgr
		Inherits IZAttributeMgr
	End Interface

	Public Interface IZSurfaceFinish
		Property Color() As Integer
		Property Transparency() As Double
	End Interface

	''' <summary>
	''' Unlike the plain interface, this adds texture calls. It is the type returned by
	''' IZPart.SurfaceFinish and IZFacetPart.SurfaceFinish.
	''' </summary>
	Public Interface ZSurfaceFinish
		Inherits IZSurfaceFinish
		Sub CreateTexture(ByVal bstrFileName As String)
		Sub RemoveTexture()
	End Interface

End Namespace
