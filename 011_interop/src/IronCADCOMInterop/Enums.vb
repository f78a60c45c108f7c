Namespace IronCADCOMInterop
	''' <summary>
	''' The enumerations of the automation objects. Each holds every spelling the add-ins use; the
	''' spellings of one thing share one value, and where the code passes a number for a constant that
	''' number is its value: component types 2 (the shapes of an assembly), 3 (path segments),
	''' 4 (position), 5 (anchor), 14 (solid), 15 (profile), 23 (history of a part), 25 (behavior),
	''' 34 (variables: Variable(1, i) a number, Variable(2, i) a text), 43 (variable set); position
	''' variables 1 to 3 (X, Y, Z), 4 to 6 (rotation axis), 7 (angle), 9 (mirror); shape types
	''' 1 (assembly), 3 (part), 4 (extrude), 6 (turn); solid variable 1 (operation), 1 a cut.
	''' </summary>
	Public Enum EyeActivatedEditHandles As Integer
		''' <summary>
		''' Ten names share 0. Comparing any two with = gives True, and Enum.ToString or
		''' Enum.GetName on a value with several names returns one of them with no promise which.
		''' Code should therefore compare values and never branch on the text of a name.
		''' </summary>
		eCurvesCloudHandlesNone = 0
		eEditHandleNone = 0
		eyeEditHandle_0 = 0
		eyeEditHandleNone = 0
		eyeEditHandlesOff = 0
		eyeNoHandle = 0
		eyeNone = 0
		eyeSolidActivateHandleNoDirection = 0
		SC_EDIT_NA = 0
		triNoEditHandles = 0
		eAeeBottomFront = 1
		EyeAutoEditHandle = 2
		EyeEditHandleNegativeZ = 3
		eyeEditHandlesUnknown = 4
		eyeHandleDragOnCursor = 5
		SolidStartHandle = 6
	End Enum

	''' <summary>
	''' All four names are 0, so this enumeration has a single value. Whichever name a caller
	''' writes, the automation call receives the same argument.
	''' </summary>
	Public Enum EyeAddOnComponentVariables As Integer
		eClassID = 0
		eyeAddOnClass = 0
		eyeAddOnComponentClassID = 0
		triClassID = 0
	End Enum

	Public Enum EyeBehaviorComponentVariables As Integer
		''' <summary>
		''' The first six names are one value, 1. This enumeration stops at 13; EyeConstants adds 14
		''' and 15 through CType, since no member here holds them.
		''' </summary>
		eBehaviorVariableBehavior = 1
		eOnMoveBehavior = 1
		eyeBehaviorComponentType = 1
		eyeBehaviorConVar = 1
		EyeMoveBehaviorMode = 1
		triMoveControl = 1
		triDoubleClickEvent = 2
		eOnRemoveBehavior = 3
		eOnUndeletionBehavior = 4
		eyeBehaviorComponentOnBecomingPartOfAssembly = 5
		eyeBehaviorComponentOnGraphicUpdate = 6
		eyeBehaviorComponentOnParentPageBeginDrag = 7
		eyeBehaviorComponentOnParentPageEndDrag = 8
		eyeBehaviorVariableIsMoveToFloor = 9
		eyePostUpdateAction = 10
		eyeResultB = 11
		eyeResultH = 12
		eyeResultL = 13
	End Enum

	''' <summary>
	''' Two names each for 0 and 1. EyeConstants.eyeActions_doNotCompleteAction is 4, which no
	''' member here names, so Enum.IsDefined on it returns False.
	''' </summary>
	Public Enum EyeEventActions As Integer
		eDoNothing = 0
		eyeEventActionDoNothing = 0
		eyeEventActionDoAction = 1
		triExecuteAddOn = 1
		eyeDestroy = 2
		eyeUseDelegate = 3
	End Enum

	Public Enum EyeGeometryTypes As Integer
		''' <summary>
		''' Values run 1, 2, 4, 5 with no 3. iEyeTypeCircle is 2 here but 3 in
		''' EyeShapeComponentTypes, so that name gives a different number depending on which
		''' enumeration qualifies it.
		''' </summary>
		triCurveLine = 1
		eCircularEdge = 2
		EyeGT_Circle = 2
		iEyeTypeCircle = 2
		triCurveCircle = 2
		triSurfaceCylinder = 4
		triSurfaceCone = 5
	End Enum

	Public Enum EyeMoveBehaviorTypes As Integer
		''' <summary>
		''' Like most enumerations here, this one has no member at 0. A variable of this type left
		''' at its default therefore holds 0, which matches none of these names.
		''' </summary>
		triNoMove = 1
		eyeBehaviorOnUpdate = 3
		eMaintainPosition = 4
		eyeMBTMoveWithParent = 4
		EyeMoveUser = 5
	End Enum

	Public Enum EyeParameterTypes As Integer
		''' <summary>
		''' One name for 0, six for 1, one for 2. Since the six length names are equal, a Select
		''' Case with two of them as separate Case labels would only ever reach the first.
		''' </summary>
		eyeNoUnits = 0
		eParameterTypeDist = 1
		eyeLengthUnits = 1
		eyeLinearParameter = 1
		eyeParameterTypeLength = 1
		eyeParamLength = 1
		eyePrmTypeDistance = 1
		eyeAngularUnits = 2
	End Enum

	Public Enum EyePositionAndAnchorComponentVariables As Integer
		''' <summary>
		''' eXTranslation is 1 here but 0 in EyeTriBallComponentVariables, and eYTranslation and
		''' eZTranslation shift the same way. Always write the enumeration name in front of these
		''' members to get the intended number.
		''' </summary>
		ePositionAndAnchorComponentXPosition = 1
		eXTranslation = 1
		eyeAnchorPosX = 1
		eyePositionAndAnchorVariablePosX = 1
		eyePositionComponentPositionX = 1
		eyeShapePosX = 1
		PositionX = 1
		triX = 1
		ePositionAndAnchorComponentYPosition = 2
		eyeAnchorPosY = 2
		eyePositionAndAnchorVariablePosY = 2
		eyePositionComponentPositionY = 2
		eyeShapePosY = 2
		eYTranslation = 2
		PositionY = 2
		triY = 2
		ePositionAndAnchorComponentZPosition = 3
		eyeAnchorPosZ = 3
		eyePositionAndAnchorVariablePosZ = 3
		eyePositionComponentPositionZ = 3
		eyeShapePosZ = 3
		eZTranslation = 3
		PositionZ = 3
		triZ = 3
		eAngleAxisRotationX = 4
		ePosComVariable_RX = 4
		ePositionAndAnchorComponentXRotAxisNormal = 4
		ePRxRotation = 4
		eyeAnchorRotX = 4
		eyePositionAndAnchorVariableRotX = 4
		eyePositionComponentRotationX = 4
		eyeShapeRotX = 4
		RotationX = 4
		eAngleAxisRotationY = 5
		ePosComVariable_RY = 5
		ePositionAndAnchorComponentYRotAxisNormal = 5
		eyeAnchorRotY = 5
		eyeAngleY = 5
		eyePositionAndAnchorVariableRotY = 5
		eyePositionComponentRotationY = 5
		eyeRotation_Y = 5
		eyeShapeRotY = 5
		RotationY = 5
		eAngleAxisRotationZ = 6
		ePosComVariable_RZ = 6
		ePositionAndAnchorComponentZRotAxisNormal = 6
		ePRzRotation = 6
		eyeAnchorRotZ = 6
		eyeAngleZ = 6
		eyePositionAndAnchorVariableRotZ = 6
		eyePositionComponentRotationZ = 6
		eyeShapeRotZ = 6
		RotationZ = 6
		eAngleAxisRotationAngle = 7
		ePosComVariable_A = 7
		ePositionAndAnchorComponentRotationAngle = 7
		eyeAnchorRotA = 7
		eyePositionAndAnchorVariableRotAngle = 7
		eyePositionComponentRotationAngle = 7
		eyeShapeRotA = 7
		RotationAngle = 7
		''' <summary>
		''' No member is 8; the mirror group follows the angle group at 7 directly with 9.
		''' </summary>
		EPOSANCHVAR_MIRROR = 9
		ePositionAndAnchorComponentMirroredAboutPlane = 9
		eyePositionAndAnchorVariableMirror = 9
		triMirror = 9
		' 022's meshing spur turns about its Z axis with it, as Placement's meshing passes 3 to Rotate
		eyeAndAnchor = 3
	End Enum

	''' <summary>
	''' Values 0 to 14 with exactly one name each, so Enum.GetName on any of them returns a single,
	''' stable name.
	''' </summary>
	Public Enum EyeScalarBTypes As Integer
		eyedScalarBDefaultLabel = 0
		eyedScalarBLabel = 1
		eyedScalarBNote = 2
		eyeScalarBoth = 3
		eyeScalarEnd = 4
		eyeScalarStart = 5
		eZCenterline = 6
		eZCenterlineNormalP = 7
		eZSketchPlane = 8
		icScalarBTypeOffset = 9
		icScalarBTypeOn = 10
		icScalarBTypeOnAbsolute = 11
		SC_AUTO_CREATED_SKETCH = 12
		SC_AUTO_EXISTING_SKETCH = 13
		SC_TRUE = 14
	End Enum

	Public Enum EyeSelectActionType As Integer
		''' <summary>
		''' Three names each for 0 and 1, two for 2 and one for 3. Every member carries an explicit
		''' value; a new member written without one would take the previous line's value plus one.
		''' </summary>
		eReplaceList = 0
		eSelect = 0
		triSelectOnly = 0
		eAddToSelection = 1
		eyeSelectAdd = 1
		triSelectAdd = 1
		eyeSelectActionReset = 2
		eyeSelectClear = 2
		eyeSelectFromPath = 3
	End Enum

	Public Enum EyeShapeComponentTypes As Integer
		''' <summary>
		''' Members are written in groups of equal value. Declaration order does not affect any
		''' value, so adding a name to a group only needs the group's number.
		''' </summary>
		eShapeComponentType_AssyShape = 2
		eShapeComponentType_Book = 2
		eShapeComponentType_IDoc = 2
		eShapeComponentType_Shape = 2
		eyeChildren = 2
		eyeComponentShape = 2
		eyeDisplayComponent = 2
		eyeGroupComponent = 2
		eyeSCCompositeType = 2
		eyeShapeGroupComponent = 2
		eyeShapeSet = 2
		eyeTreeShapeSet = 2
		SHCT_ShapeCollection = 2
		Curves = 3
		eAcePolyline = 3
		eAcespines = 3
		eComponentTypeCurveSegment = 3
		ePath3D = 3
		eSCTLine = 3
		eSCTSketchItem = 3
		eSection = 3
		eSyPointComponent = 3
		eyeCircleComponent = 3
		eyeComponent = 3
		eyeCOMPONENT_PROFILELINE = 3
		EyeComponentCurve = 3
		eyeCurve2dComponent = 3
		eyeLineSegmentComponent = 3
		EyeProfileLineShape = 3
		eyeSegmentComponent = 3
		eyeShapeComponentBlock = 3
		eyeShapeComponentLine = 3
		eyeShapeComponentTypeLine = 3
		eyeShapeComponentTypeSegment = 3
		SHCT_BaseSketch3D = 3
		eyeShapeLineString = 3
		eyeShapeType = 3
		icShapeComponentTypeLineComponent = 3
		''' <summary>
		''' Same name as EyeGeometryTypes.iEyeTypeCircle, but here it is 3, the path-segment group.
		''' </summary>
		iEyeTypeCircle = 3
		triPath = 3
		ePosition = 4
		ePositionAndAnchorComponent = 4
		eShapeComponentType_TrfShape = 4
		eyePositionAndAnchorComponent = 4
		eyePositionComponent = 4
		eyeShapeComponentTypePositionAndAnchor = 4
		eyeShapePositionComponent = 4
		ITYPE_TRANSFORM = 4
		triPosition = 4
		eAnchorPosition = 5
		eyeAnchorComponent = 5
		eyePositionAnchorComponent = 5
		triAnchor = 5
		eComponentTypeSizeBox = 6
		eShapeComponentSizeBox = 6
		eShpCompSizebox = 6
		eSizeboxComponent = 6
		eyeShapeComponentTypeSizebox = 6
		eyeSizebox = 6
		eyeSizeboxComponent = 6
		triSizeBox = 6
		eAddOn = 8
		EyeAddOn = 8
		eyeAddOnComponent = 8
		eyeAddOnComponents = 8
		eyeShapeComponentTypeAddon = 8
		triAddOn = 8
		eShpCompTextures = 9
		eyeLookComponent = 9
		eyeSurfaceFinishComponent = 9
		''' <summary>
		''' eTriBall stands alone at 10. Between the groups some numbers, such as 7, 11 to 13 and
		''' 16, have no name at all.
		''' </summary>
		eTriBall = 10
		eComponentTypeExtrude = 14
		eComponentTypeShape = 14
		eComponentTypeSolid = 14
		elogicalComponent = 14
		eLogicalCrvsCloud = 14
		eLogicalRings = 14
		eLogicalSolid = 14
		eSCTSolid = 14
		eSurfaces = 14
		eSyBooleanComponent = 14
		eSyProfileSolidComponent = 14
		EyeComponentPrimary = 14
		eyeFeatureComponent = 14
		eyeHoleProfiles = 14
		eyeOperation = 14
		eyePrimitiveComponent = 14
		eyeSCDBMemberType = 14
		eyeSCPartType = 14
		eyeSCProfile3DType = 14
		eyeShapeComponentExtrudeFeatures = 14
		eyeShapeComponentFeature = 14
		eyeShapeComponentSolid = 14
		eyeShapeComponentTypeFromSketchFeature = 14
		eyeProfileComponent = 14
		' 024's NPT hole reaches its profile through this name (its data lies in the custom component)
		icShapeComponentTypeVariableComponent = 14
		eyeShapeComponentTypesBody = 14
		eyeShapeComponentTypesExtrude = 14
		eyeShapeComponentTypeSolid = 14
		eyeShapeOperation = 14
		eyeShapeSolid = 14
		eyeShapeComponentTypesRevolute = 14
		eyeShapeComponentTypesSolid = 14
		eyeShapeSolidComponent = 14
		eyeSolidComponent = 14
		eyeSolidType = 14
		eyeSpinComponent = 14
		EyeVariable = 14
		icShapeComponentTypeSolidComponent = 14
		SC_COMP_SHAPE_FORM = 14
		SC_COMP_SHAPE_MODEL = 14
		SHCT_Solid = 14
		SHCT_SolidFeature = 14
		SolidFaces = 14
		Solids = 14
		triPathSweep = 14
		triSweep = 14
		''' <summary>
		''' Ten names for 15, declared right after the 14 group, which carries the most aliases of
		''' any value in the file.
		''' </summary>
		eSCTProfile = 15
		eSyProfileComponent = 15
		eyeBoundaryType = 15
		eyeIProfileSet = 15
		EyeOutlineShapeComponent = 15
		eyeProfile = 15
		EyeProfileEditComponent = 15
		eyeSketchComponent = 15
		SC_COMP_SHAPE_PROFILE = 15
		triProfile = 15
		''' <summary>
		''' Nine names for 17 and two for 18. Each group maps to its single number when passed to
		''' the automation calls.
		''' </summary>
		eShapeComponentType_ParamSolid = 17
		eyeIntlShapeSet = 17
		eyeParameterComponent = 17
		eyeSGDSet = 17
		eyeShapeComponentTypeParameter = 17
		Parameters = 17
		SHCT_Parameters = 17
		eyeScalarComponent = 17
		triParameters = 17
		eyeShapeComponentPlates = 18
		eyeShapeComponentTypeCADClip = 18
		eComponentType_PartFile = 23
		eyeComponentPart = 23
		EyeExplicitShapeComponents = 23
		EyeFeatureShapeComponents = 23
		eyeInstance = 23
		eyeInstanceAxis = 23
		eyeLevelOneComponent = 23
		EyeListChildren = 23
		eyePartComponent = 23
		''' <summary>
		''' eyeShapeComponentSizebox is 23, so it selects the same component as the other names in
		''' this group, not the value-6 group above.
		''' </summary>
		eyeShapeComponentSizebox = 23
		eyeShapeComponentTypePart = 23
		eyeShapeComponentTypesFrame = 23
		Features = 23
		' the component of a part 010's groove is added under (Item(1).Shapes(8).Add, as its ring bodies under Components(23))
		eProfileComponent = 23
		icShapeComponentTypePartComponent = 23
		triHistory = 23
		''' <summary>
		''' Nine names for 25, then two for 30.
		''' </summary>
		eBehavior = 25
		eBehaviorComponent = 25
		EyeBehavior = 25
		eyeBehaviorComponent = 25
		eyeCodeGenBehaviorComponent = 25
		eyeSCMoveBehaviorType = 25
		eyeShapeComponentTypeBehavior = 25
		eyeShapeComponentTypesBehavior = 25
		triUIBehavior = 25
		eLogicalLoft = 30
		eyeSCLoftType = 30
		''' <summary>
		''' The 34 group is second only to 14 in size. All its names index the same component, so
		''' code written with different names here still reads one component.
		''' </summary>
		eComponentType_VariableComponent = 34
		eComponentTypeVariable = 34
		eEquationComponent = 34
		eExternalVariables = 34
		eShapeComponentVariable = 34
		eShpCompVariables = 34
		eUDC = 34
		eUserDefinedComponent = 34
		eVariable = 34
		Eye_Component_Variables = 34
		eyeCommentComponent = 34
		eyeComponentVariable = 34
		EyeConstraintComponent = 34
		eyeData = 34
		eyeShapeComponentProperty = 34
		eyeShapeComponentTypeVariable = 34
		eyeShapeComponentVariables = 34
		eyeVariableComponent = 34
		eyeVariableComponents = 34
		icShapeComponentTypeCustomComponent = 34
		SEYE_SHAPE_USER_COMPONENT_TABLE = 34
		SEYE_SHAPE_USER_VARIABLE_TABLE = 34
		SHCT_Generic = 34
		triVariable = 34
		Variables = 34
		''' <summary>
		''' 43, 100 and 101 close the enumeration; 100 and 101 have one name each.
		''' </summary>
		icShapeComponentVariableSet = 43
		ITYPE_VARIABLESET = 43
		EyeShapeComponent = 100
		eyeShapeLinearComponent = 101
	End Enum

	Public Enum EyeShapeOperationTypes As Integer
		''' <summary>
		''' Five names for 0, ten for 1, one for 2. A solid's operation value compared with any name
		''' of the 1 group gives the same result.
		''' </summary>
		AddMaterial = 0
		EyeAddOperation = 0
		eyeOperationUnion = 0
		eyeShapeOperationTypeAdd = 0
		icOperationTypeAdd = 0
		eSolidOpernCut = 1
		eyedShapeOperationDifference = 1
		eyeOperationSubtract = 1
		eyeOpSubtract = 1
		EyeOperationTypeCut = 1
		eyeShapeOpCut = 1
		eyeSubtract = 1
		eyeSubtraction = 1
		SHP_OP_Cut = 1
		triSubtract = 1
		eyeShapeOperExtrude = 2
	End Enum

	Public Enum EyeShapeTypes As Integer
		''' <summary>
		''' eyeShapeTypeUnknown, at 0, is the only member below the assembly group, so a
		''' default-initialized EyeShapeTypes variable reads as this name.
		''' </summary>
		eyeShapeTypeUnknown = 0
		eAssembly = 1
		eAssemblyShape = 1
		eShapeType_Assembly = 1
		eShapeTypeAssembly = 1
		' the containers 024's search for a part by id descends into
		eShapeTypeInstance = 1
		eyeAssembly = 1
		' 003 walks into a chain as 018 walks into a group (the same tree search)
		eyeChain = 1
		EyeAssemblyShape = 1
		eyeShapeAssembly = 1
		eyeShapeTypeAssembly = 1
		eyeShapeTypesAssembly = 1
		triGroupShape = 1
		''' <summary>
		''' Five names for 2, between the assembly group at 1 and the part group at 3.
		''' </summary>
		eSolidSketcher = 2
		eyeProfile = 2
		eyeProfileShape = 2
		eyeShapeTypeSketch = 2
		eyeSketchShape = 2
		ePart = 3
		ePartShape = 3
		' a regular CAD part, whose children 010's groove search walks
		Eye_1StChild = 3
		eShapeType_Part = 3
		eShapeTypePart = 3
		eyePart = 3
		eyeShapePart = 3
		eyeShapeTypePart = 3
		eyeSPart = 3
		triCompoundShape = 3
		eExtrudeIShape = 4
		eyeS3DProfileExtrusionShape = 4
		eyeShapeTypeExtrusion = 4
		eyeShapeTypesExtrude = 4
		triExtrudeShape = 4
		eyeS3DProfileSweepShape = 5
		triGeneralSweepShape = 5
		eSpin = 6
		eyeS3DProfileRevolutionShape = 6
		eyeShapeTypesRevolute = 6
		triTurnShape = 6
		eyeSLoft = 7
		''' <summary>
		''' Seven names for 8, then four for 9. eyeShapeComponent here is 9, while EyeShapeComponent
		''' in EyeShapeComponentTypes is 100; Visual Basic ignores case, so only the enumeration
		''' tells the two apart.
		''' </summary>
		eShapeTypeSolid = 8
		eSolid2 = 8
		eyeBody = 8
		eyeSOLIDS = 8
		eyeSolidShape = 8
		EyeSolidShapeType = 8
		Solid = 8
		eShape = 9
		eyeShape = 9
		' an IntelliShape, whose sizebox 003's steel snap reads
		eyeShapeSizebox = 9
		eyeShapeComponent = 9
		''' <summary>
		''' From 10 on, most values have one name each, and some numbers are skipped. eyeTemp,
		''' declared after 34, still holds 3 and so equals every name of the part group.
		''' </summary>
		eyeHoleShape = 10
		eyeShapeTypeRawHole = 10
		SHT_Hole = 10
		eImprintShape = 11
		elogicalShape = 12
		eRingsStruct = 13
		eShapeTypeVolume = 15
		eSyShapeUser = 16
		eVIShape = 17
		eVoidIShape = 18
		Eye_Reference = 20
		eyeCOMPONENTS = 22
		EyeCylinderShape = 23
		EyeHollowsShape = 24
		eyePlaneShape = 25
		eyeProxyShape = 26
		eyeSDBMemberShape = 27
		eyeShapeBowl = 28
		eyeShapeComponentHollow = 29
		eyeShapeCopy = 30
		eyeShapeWert = 32
		eyeSHELL = 33
		eyeSurfaceShape = 34
		' An empty part that the steel profiles (003) add and then fill with the library features.
		eyeTemp = 3
		''' <summary>
		''' 36 to 40 follow eyeTemp in declaration order. Declaration order is irrelevant to
		''' comparisons, which use only these numbers.
		''' </summary>
		icShapeInstance = 36
		icShapeTypeVariableParameters = 37
		icShapeVariable = 38
		SC_SHAPE_TREE_CATAGORY_PRIMITIVE = 39
		EyeConeShape = 40
	End Enum

	Public Enum EyeSizeboxComponentVariables As Integer
		''' <summary>
		''' Seven names for 1, nine for 2 and ten for 3. eyeSizeboxComponentHeight sits in the 2
		''' group, so passing it reads the same variable as the 2 names, not the 3 group.
		''' </summary>
		eBoxLength = 1
		eSboxCompVarLength = 1
		eSizeboxComponentLength = 1
		eyeSizeboxComponentLength = 1
		eyeSizeboxLength = 1
		eyeSizeboxLengthVariable = 1
		eyeSizeboxSizeX = 1
		eBoxWidth = 2
		eSboxCompVarWidth = 2
		eSizeboxComponentWidth = 2
		eyeSizeboxComponentHeight = 2
		eyeSizeboxComponentVariableWidth = 2
		eyeSizeboxSizeY = 2
		eyeSizeboxWidth = 2
		eyeSizeboxWidthVariable = 2
		triWidth = 2
		eBoxHeight = 3
		eSboxCompVarHeight = 3
		eSizeBoxComponent_Height = 3
		eSizeboxComponentHeight = 3
		EyeSizeboxComponentDepth = 3
		eyeSizeboxComponentVariableDepth = 3
		eyeSizeboxHeight = 3
		eyeSizeboxHeightVariable = 3
		eyeSizeboxSizeZ = 3
		triHeight = 3
		''' <summary>
		''' From 4 up, each value through 31 has one name, except the alias groups at 4 and 5.
		''' </summary>
		eDimensionDisplay = 4
		eSizeboxComponentDisplayType = 4
		eSizeboxDisplayType = 4
		eyeSizeboxDisplay = 4
		triDisplayType = 4
		eAnchorLinkHandle = 5
		eyeSizeboxLink = 5
		eyeSizeboxLinkHandles = 5
		triLinkHandles = 5
		triHideLengthHandles = 6
		triHideWidthHandles = 7
		triHideHeightHandles = 8
		triLengthFixedPt = 9
		triWidthFixedPt = 10
		triHeightFixedPt = 11
		eyeSizeboxComponentScaleX = 12
		eyeSizeboxComponentScaleY = 13
		eyeSizeboxComponentScaleZ = 14
		eyeSizeboxExtendMaxX = 15
		eyeSizeboxExtendMaxY = 16
		eyeSizeboxExtendMaxZ = 17
		eColorCode = 18
		eHackExtentAxes = 19
		eHandlesVisible = 20
		eSceneState = 21
		eSizeBoxComponent_Center = 22
		eSizeBoxComponent_DimpleLocation = 23
		eSizeboxComponentLockVisibility = 24
		eSizeboxComponentXFacing = 25
		eSizeboxComponentYFacing = 26
		eSizeboxComponentZFacing = 27
		eSizeboxDisplayPrecision = 28
		eState = 29
		eyeVariableSideAngle = 30
		eyeVariableSideMode = 31
	End Enum

	Public Enum EyeSizeboxDisplayTypes As Integer
		''' <summary>
		''' Values start at 3, so 0 to 2 have no name in this enumeration.
		''' </summary>
		triBoxAndHandles = 3
		eDisplayName = 4
		eSizeboxDisplaySelection = 5
		eSizeboxHandleAndEchoVisible = 6
		eyeSizeboxDisplayWireframe = 7
		eyeSizeboxSideModeResizedSide = 8
		triHandles = 9
	End Enum

	Public Enum EyeSizeboxFixedPoints As Integer
		triFixAnchorPoint = 0
		triFixOppositeHandle = 1
	End Enum

	Public Enum EyeSizeboxLinkHandles As Integer
		''' <summary>
		''' Two names for 1. eXMin_YMin_ZMin is the only member at 2.
		''' </summary>
		triNoLink = 0
		eAllHandlesLinked = 1
		eyeSizeboxLinksAll = 1
		eXMin_YMin_ZMin = 2
	End Enum

	Public Enum EyeSketchComponentTypes As Integer
		SC_SKETCH_COMP_TYPE_SKETCHED_PRIMITIVES = 0
	End Enum

	Public Enum EyeSolidComponentVariables As Integer
		''' <summary>
		''' eyeShapeType is 4 here but 3 in EyeShapeComponentTypes; the qualifying enumeration
		''' decides which number is sent.
		''' </summary>
		eSolidOperationType = 1
		eyeSolidComponentOperationType = 1
		eyeSolidCompOperation = 1
		EyeSolidVarPSOpType = 1
		eyesolOperationType = 1
		eyeVariableOperation = 1
		eyeOpOperation = 1
		eySolidOperationType = 1
		icSolidComponentOperationType = 1
		SCV_Operation = 1
		triOperationType = 1
		''' <summary>
		''' Six names for 2 and two for 3. From 4 to 30 there are single names, apart from the two
		''' pairs at 4 and 5.
		''' </summary>
		eSolidActivatedEditHandles = 2
		eyeActivatedEditHandles = 2
		eyeSolidComponentActivatedEditHandles = 2
		EyeSolidVarOpEditHandle = 2
		eyeVariableActivatedEditHandles = 2
		triActivatedEditHandles = 2
		eSySCV_Thickness = 3
		eyeSolidComponentVariableThickness = 3
		eyeShapeType = 4
		EyeSolidComponentSolidType = 4
		eyeSolidComponentVariables_SolidType = 4
		eyeVariableTaperAngle1 = 5
		SC_SOLID_VAR_ANGLE1 = 5
		eCustomDefinition = 6
		eSolidComponentReference = 7
		EyeSolidComponentAddCutFeature = 8
		eyeSolidComponentVariableDependent = 9
		eyeSolidConVar = 10
		EyeSolidEditDirection = 11
		eyeSolidPitchAngleAxis = 12
		eyeSolidPitchDirectionAxis = 13
		eyeSolidRotationAngleAxis = 14
		eyeSolidRotationDirectionAxis = 15
		eyeSolidVariableState = 16
		eyesolOperationOffset = 17
		eyeVariableComponentPlaceFeatureOnThread = 18
		eyeVariableRadiusTaper = 19
		eyeVariableRadiusTaper1 = 20
		eyeVariableRadiusTaper2 = 21
		eyeVariableTaperAngle2 = 22
		eyeVariableThreadTurns = 23
		eyeVariableUnion = 24
		SC_SOLID_VAR_CORNER_TYPE = 25
		triDraftPlaneSide = 26
		triExtrudeDistDown = 27
		triExtrudeDistUp = 28
		Variable = 29
		eyeOpEndType = 30
	End Enum

	Public Enum EyeTextureProjectionTypes As Integer
		''' <summary>
		''' 0 to 3 with one name each.
		''' </summary>
		eTexProjTypePlanar = 0
		eyeTextureProjectionPlanarX = 1
		eyeTextureProjectionPlanarZ = 2
		eyeTextureProjectionSpherical = 3
	End Enum

	Public Enum EyeTriBallComponentVariables As Integer
		''' <summary>
		''' Zero-based: X, Y and Z are 0, 1 and 2. The position enumeration numbers the same
		''' translations 1, 2 and 3.
		''' </summary>
		eXTranslation = 0
		eYTranslation = 1
		eZTranslation = 2
	End Enum

	Public Enum EyeVariableComponentVariables As Integer
		''' <summary>
		''' Every name in the first group is 1 and every name in the second is 2. A variable read
		''' with eVariableDouble or Value reads the same slot as one read with triNumber.
		''' </summary>
		eComponentPropertyVariable = 1
		eCustomVariableNumber = 1
		eNumericVariable = 1
		eVariableComponent_InnerDiameter = 1
		eVariableDouble = 1
		eVariableName = 1
		EVARVAR_VALUE = 1
		eyeDoubleVariable = 1
		EyeSolidComponentDataReal64Six = 1
		eyeVarComUser = 1
		eyeVariableCompInt = 1
		eyeVariableComponentVariableDouble = 1
		eyeVariableCompVariable = 1
		eyeVariableDoubleVariable = 1
		eyeVariableLongValue = 1
		eyeVariableNumber = 1
		icVariableComponentValue = 1
		icVariableComponentVariableComponentVariableA = 1
		SEYE_VARIABLE_COMPONENT_VALUE = 1
		triNumber = 1
		Value = 1
		VARC_Value = 1
		eCustomStringVariable = 2
		eCustomVariableText = 2
		eScriptedVariable = 2
		eTextVariable = 2
		eVarCompVarName = 2
		eVariableComponent_OuterDiameter = 2
		eVariableString = 2
		eVariableValue = 2
		EVARVAR_LABEL = 2
		Eye_vComponent_VariableType_Heading = 2
		EyeSolidComponentDataString = 2
		eyeStringVariable = 2
		eyeVarComCat = 2
		eyeVariableComponentIdentifier = 2
		eyeVariableComponentName = 2
		EyeVariableComponentvalue = 2
		eyeVariableComponentVariableDefinition = 2
		eyeVariableCompString = 2
		eyeVariableCompStringVariable = 2
		eyeVariableString = 2
		eyeVariableStringName = 2
		eyeVariableStringVariable = 2
		icVariableComponentName = 2
		icVariableComponentStringVariableBase = 2
		Row = 2
		SEYE_VARIABLE_COMPONENT_STRING_VALUE = 2
		triName = 2
		VARC_Text = 2
	End Enum

	''' <summary>
	''' Constants the code names without their enumeration (010, 015), each the value of the
	''' member of the enumeration it belongs to.
	''' </summary>
	Public Module EyeConstants
		''' <summary>
		''' A Const is fixed at compile time and copied into each caller. Rebuilding this module
		''' alone does not change callers already built against it. Double, Long and Callout all
		''' resolve to triNumber, so each reads slot 1.
		''' </summary>
		Public Const eyeDataVariable_Double As EyeVariableComponentVariables = EyeVariableComponentVariables.triNumber
		Public Const eyeDataVariable_Long As EyeVariableComponentVariables = EyeVariableComponentVariables.triNumber
		Public Const eyeDataVariable_Callout As EyeVariableComponentVariables = EyeVariableComponentVariables.triNumber
		''' <summary>
		''' Both resolve to triName, so a text read with either reads slot 2, the same as
		''' EyeVariableComponentVariables.eVariableString.
		''' </summary>
		Public Const eyeDataVariable_String As EyeVariableComponentVariables = EyeVariableComponentVariables.triName
		Public Const eyeDataVariable_Application As EyeVariableComponentVariables = EyeVariableComponentVariables.triName
		''' <summary>
		''' CType allows a number no member names. The enumeration's members stop at 3, so this 4
		''' exists only as this constant.
		''' </summary>
		Public Const eyeActions_doNotCompleteAction As EyeEventActions = CType(4, EyeEventActions)
		Public Const eyeBehaviorComponentVariables_Type As EyeBehaviorComponentVariables = EyeBehaviorComponentVariables.triMoveControl
		''' <summary>
		''' 14 and 15 lie above eyeResultL, which is 13, the highest member of
		''' EyeBehaviorComponentVariables.
		''' </summary>
		Public Const eyeBehaviorComponentVariables_Asked As EyeBehaviorComponentVariables = CType(14, EyeBehaviorComponentVariables)
		Public Const eyeBehaviorComponentVariables_Resolve As EyeBehaviorComponentVariables = CType(15, EyeBehaviorComponentVariables)
		Public Const eyeAddOn_guid As EyeAddOnComponentVariables = EyeAddOnComponentVariables.triClassID
		Public Const eyeHitElementTypes_Face As EyeHitElementTypes = EyeHitElementTypes.eyeHitFace
		Public Const eyeHitElementTypes_Edge As EyeHitElementTypes = EyeHitElementTypes.eyeHitEdge
		''' <summary>
		''' 6 is not a member of EyeGeometryTypes, whose members are 1, 2, 4 and 5. The two lines
		''' below both resolve to 2 through triCurveCircle.
		''' </summary>
		Public Const eyeGeometryTypes_Arc As EyeGeometryTypes = CType(6, EyeGeometryTypes)
		Public Const eyeGeometryTypes_Circle As EyeGeometryTypes = EyeGeometryTypes.triCurveCircle
		Public Const eyeGeometryTypes_CircularEdge As EyeGeometryTypes = EyeGeometryTypes.triCurveCircle
		Public Const eyeSelectedItemsTypes_Shapes As EyeSelectedItemsTypes = EyeSelectedItemsTypes.triShape
		''' <summary>
		''' Resolves to eyeShape, so it is 9, equal to every name in that group.
		''' </summary>
		Public Const eyeShapeTypes_Shape As EyeShapeTypes = EyeShapeTypes.eyeShape
		''' <summary>
		''' A plain Integer rather than an enumeration value, so it converts to any Integer
		''' parameter without CType.
		''' </summary>
		Public Const eyeOpEndFull As Integer = 1
	End Module

	Public Enum EyeCameraProjectionTypes As Integer
		''' <summary>
		''' The only member is 1. A variable of this type left at its default holds 0, which names
		''' nothing here.
		''' </summary>
		triPerspective = 1
	End Enum

	''' <summary>The modelling kernel of a shape: 1 ACIS, 2 Parasolid.</summary>
	Public Enum EyeShapeKernelTypes As Integer
		''' <summary>
		''' No member at 0, so a default-initialized variable of this type names neither kernel.
		''' </summary>
		eyeKernelACIS = 1
		eyeKernelParasolid = 2
	End Enum

End Namespace
