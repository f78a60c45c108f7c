Namespace IronCADCOMInterop
	''' <summary>
	''' The enumerations of the automation objects. Each holds every spelling the add-ins use; the
	''' spellings of one thing share one value, and where the code passes a number for a constant
	''' (Components(34) for the variable component, Variable(1, i) for a number, Variable(2, i)
	''' for a text, Components(2) for the shapes of an assembly) that number is its value.
	''' </summary>
	Public Enum EyeActivatedEditHandles As Integer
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

	Public Enum EyeAddOnComponentVariables As Integer
		eClassID = 0
		eyeAddOnClass = 0
		eyeAddOnComponentClassID = 0
		triClassID = 0
	End Enum

	Public Enum EyeBehaviorComponentVariables As Integer
		eBehaviorVariableBehavior = 0
		eOnMoveBehavior = 0
		eyeBehaviorComponentType = 0
		eyeBehaviorConVar = 0
		EyeMoveBehaviorMode = 0
		triMoveControl = 0
		triDoubleClickEvent = 1
		eOnRemoveBehavior = 2
		eOnUndeletionBehavior = 3
		eyeBehaviorComponentOnBecomingPartOfAssembly = 4
		eyeBehaviorComponentOnGraphicUpdate = 5
		eyeBehaviorComponentOnParentPageBeginDrag = 6
		eyeBehaviorComponentOnParentPageEndDrag = 7
		eyeBehaviorVariableIsMoveToFloor = 8
		eyePostUpdateAction = 9
		eyeResultB = 10
		eyeResultH = 11
		eyeResultL = 12
	End Enum

	Public Enum EyeEventActions As Integer
		eDoNothing = 0
		eyeEventActionDoNothing = 0
		eyeEventActionDoAction = 1
		triExecuteAddOn = 1
		eyeDestroy = 2
		eyeUseDelegate = 3
	End Enum

	Public Enum EyeGeometryTypes As Integer
		triCurveLine = 1
		eCircularEdge = 2
		EyeGT_Circle = 2
		iEyeTypeCircle = 2
		triCurveCircle = 2
		triSurfaceCylinder = 4
		triSurfaceCone = 5
	End Enum

	Public Enum EyeMoveBehaviorTypes As Integer
		triNoMove = 0
		eyeBehaviorOnUpdate = 1
		eMaintainPosition = 4
		eyeMBTMoveWithParent = 4
		EyeMoveUser = 5
	End Enum

	Public Enum EyeParameterTypes As Integer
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
		ePositionAndAnchorComponentXPosition = 0
		eXTranslation = 0
		eyeAnchorPosX = 0
		eyePositionAndAnchorVariablePosX = 0
		eyePositionComponentPositionX = 0
		eyeShapePosX = 0
		PositionX = 0
		triX = 0
		ePositionAndAnchorComponentYPosition = 1
		eyeAnchorPosY = 1
		eyePositionAndAnchorVariablePosY = 1
		eyePositionComponentPositionY = 1
		eyeShapePosY = 1
		eYTranslation = 1
		PositionY = 1
		triY = 1
		ePositionAndAnchorComponentZPosition = 2
		eyeAnchorPosZ = 2
		eyePositionAndAnchorVariablePosZ = 2
		eyePositionComponentPositionZ = 2
		eyeShapePosZ = 2
		eZTranslation = 2
		PositionZ = 2
		triZ = 2
		eAngleAxisRotationX = 3
		ePosComVariable_RX = 3
		ePositionAndAnchorComponentXRotAxisNormal = 3
		ePRxRotation = 3
		eyeAnchorRotX = 3
		eyePositionAndAnchorVariableRotX = 3
		eyePositionComponentRotationX = 3
		eyeShapeRotX = 3
		RotationX = 3
		eAngleAxisRotationY = 4
		ePosComVariable_RY = 4
		ePositionAndAnchorComponentYRotAxisNormal = 4
		eyeAnchorRotY = 4
		eyeAngleY = 4
		eyePositionAndAnchorVariableRotY = 4
		eyePositionComponentRotationY = 4
		eyeRotation_Y = 4
		eyeShapeRotY = 4
		RotationY = 4
		eAngleAxisRotationZ = 5
		ePosComVariable_RZ = 5
		ePositionAndAnchorComponentZRotAxisNormal = 5
		ePRzRotation = 5
		eyeAnchorRotZ = 5
		eyeAngleZ = 5
		eyePositionAndAnchorVariableRotZ = 5
		eyePositionComponentRotationZ = 5
		eyeShapeRotZ = 5
		RotationZ = 5
		eAngleAxisRotationAngle = 6
		ePosComVariable_A = 6
		ePositionAndAnchorComponentRotationAngle = 6
		eyeAnchorRotA = 6
		eyePositionAndAnchorVariableRotAngle = 6
		eyePositionComponentRotationAngle = 6
		eyeShapeRotA = 6
		RotationAngle = 6
		EPOSANCHVAR_MIRROR = 7
		ePositionAndAnchorComponentMirroredAboutPlane = 7
		eyePositionAndAnchorVariableMirror = 7
		triMirror = 7
		eyeAndAnchor = 8
	End Enum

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
		ePosition = 1
		ePositionAndAnchorComponent = 1
		eShapeComponentType_TrfShape = 1
		eyePositionAndAnchorComponent = 1
		eyePositionComponent = 1
		eyeShapeComponentTypePositionAndAnchor = 1
		eyeShapePositionComponent = 1
		ITYPE_TRANSFORM = 1
		triPosition = 1
		eShapeComponentType_AssyShape = 2
		eShapeComponentType_Shape = 2
		eyeChildren = 2
		eyeComponentShape = 2
		eyeDisplayComponent = 2
		EyeExplicitShapeComponents = 2
		EyeFeatureShapeComponents = 2
		eyeGroupComponent = 2
		eyeInstance = 2
		eyeInstanceAxis = 2
		eyeLevelOneComponent = 2
		EyeListChildren = 2
		eyeSCCompositeType = 2
		eyeShapeComponentSizebox = 2
		eyeShapeComponentTypesFrame = 2
		eyeShapeGroupComponent = 2
		eyeShapeSet = 2
		eyeTreeShapeSet = 2
		Features = 2
		SHCT_ShapeCollection = 2
		triHistory = 2
		eComponentTypeSizeBox = 3
		eShapeComponentSizeBox = 3
		eShpCompSizebox = 3
		eSizeboxComponent = 3
		eyeShapeComponentTypeSizebox = 3
		eyeSizebox = 3
		eyeSizeboxComponent = 3
		triSizeBox = 3
		eComponentTypeExtrude = 4
		eComponentTypeShape = 4
		eComponentTypeSolid = 4
		elogicalComponent = 4
		eLogicalCrvsCloud = 4
		eLogicalLoft = 4
		eLogicalRings = 4
		eLogicalSolid = 4
		eSCTSolid = 4
		eSurfaces = 4
		eSyBooleanComponent = 4
		eSyProfileSolidComponent = 4
		EyeComponentPrimary = 4
		eyeFeatureComponent = 4
		eyeHoleProfiles = 4
		eyeOperation = 4
		eyePrimitiveComponent = 4
		eyeSCDBMemberType = 4
		eyeSCLoftType = 4
		eyeSCPartType = 4
		eyeSCProfile3DType = 4
		eyeShapeComponentExtrudeFeatures = 4
		eyeShapeComponentFeature = 4
		eyeShapeComponentSolid = 4
		eyeShapeComponentTypeFromSketchFeature = 4
		eyeShapeComponentTypesBody = 4
		eyeShapeComponentTypesExtrude = 4
		eyeShapeComponentTypeSolid = 4
		eyeShapeComponentTypesRevolute = 4
		eyeShapeComponentTypesSolid = 4
		eyeShapeSolidComponent = 4
		eyeSolidComponent = 4
		eyeSolidType = 4
		eyeSpinComponent = 4
		EyeVariable = 4
		icShapeComponentTypeSolidComponent = 4
		SC_COMP_SHAPE_FORM = 4
		SC_COMP_SHAPE_MODEL = 4
		SHCT_Solid = 4
		SHCT_SolidFeature = 4
		SolidFaces = 4
		Solids = 4
		triPathSweep = 4
		triSweep = 4
		eProfileComponent = 5
		eSCTProfile = 5
		eSyProfileComponent = 5
		eyeBoundaryType = 5
		eyeIProfileSet = 5
		EyeOutlineShapeComponent = 5
		eyeProfile = 5
		eyeProfileComponent = 5
		EyeProfileEditComponent = 5
		eyeSketchComponent = 5
		SC_COMP_SHAPE_PROFILE = 5
		SHCT_BaseSketch3D = 5
		triProfile = 5
		Curves = 6
		eAcePolyline = 6
		eAcespines = 6
		eComponentTypeCurveSegment = 6
		ePath3D = 6
		eSCTLine = 6
		eSCTSketchItem = 6
		eSection = 6
		eSyPointComponent = 6
		eyeCircleComponent = 6
		eyeComponent = 6
		eyeCOMPONENT_PROFILELINE = 6
		EyeComponentCurve = 6
		eyeCurve2dComponent = 6
		eyeLineSegmentComponent = 6
		EyeProfileLineShape = 6
		eyeSegmentComponent = 6
		eyeShapeComponentBlock = 6
		eyeShapeComponentLine = 6
		eyeShapeComponentTypeLine = 6
		eyeShapeComponentTypeSegment = 6
		eyeShapeLineString = 6
		eyeShapeType = 6
		icShapeComponentTypeLineComponent = 6
		iEyeTypeCircle = 6
		triPath = 6
		eBehavior = 7
		eBehaviorComponent = 7
		EyeBehavior = 7
		eyeBehaviorComponent = 7
		eyeCodeGenBehaviorComponent = 7
		eyeSCMoveBehaviorType = 7
		eyeShapeComponentTypeBehavior = 7
		eyeShapeComponentTypesBehavior = 7
		triUIBehavior = 7
		eAddOn = 8
		EyeAddOn = 8
		eyeAddOnComponent = 8
		eyeAddOnComponents = 8
		eyeShapeComponentTypeAddon = 8
		triAddOn = 8
		eShpCompTextures = 9
		eyeLookComponent = 9
		eyeSurfaceFinishComponent = 9
		eTriBall = 10
		eComponentType_PartFile = 11
		eShapeComponentType_Book = 11
		eShapeComponentType_IDoc = 11
		eyeComponentPart = 11
		eyePartComponent = 11
		eyeShapeComponentTypePart = 11
		icShapeComponentTypePartComponent = 11
		eShapeComponentType_ParamSolid = 12
		eyeIntlShapeSet = 12
		eyeParameterComponent = 12
		eyeSGDSet = 12
		eyeShapeComponentTypeParameter = 12
		Parameters = 12
		SHCT_Parameters = 12
		triParameters = 12
		eyeScalarComponent = 13
		eyeShapeComponentPlates = 14
		eyeShapeComponentTypeCADClip = 14
		eAnchorPosition = 15
		eyeAnchorComponent = 15
		eyePositionAnchorComponent = 15
		triAnchor = 15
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
		icShapeComponentTypeVariableComponent = 34
		icShapeComponentVariableSet = 34
		ITYPE_VARIABLESET = 34
		SEYE_SHAPE_USER_COMPONENT_TABLE = 34
		SEYE_SHAPE_USER_VARIABLE_TABLE = 34
		SHCT_Generic = 34
		triVariable = 34
		Variables = 34
		EyeShapeComponent = 100
		eyeShapeLinearComponent = 101
	End Enum

	Public Enum EyeShapeOperationTypes As Integer
		AddMaterial = 0
		EyeAddOperation = 0
		eyeOperationUnion = 0
		eyeShapeOperationTypeAdd = 0
		icOperationTypeAdd = 0
		eSolidOpernCut = 1
		eyedShapeOperationDifference = 1
		eyeOperationSubtract = 1
		EyeOperationTypeCut = 1
		eyeShapeOpCut = 1
		eyeSubtract = 1
		eyeSubtraction = 1
		SHP_OP_Cut = 1
		triSubtract = 1
		eyeShapeOperExtrude = 2
	End Enum

	Public Enum EyeShapeTypes As Integer
		eyeShapeTypeUnknown = 0
		eAssembly = 1
		eAssemblyShape = 1
		eShapeType_Assembly = 1
		eShapeTypeAssembly = 1
		eyeAssembly = 1
		EyeAssemblyShape = 1
		eyeShapeAssembly = 1
		eyeShapeTypeAssembly = 1
		eyeShapeTypesAssembly = 1
		triGroupShape = 1
		ePart = 2
		ePartShape = 2
		eShapeType_Part = 2
		eShapeTypePart = 2
		eyePart = 2
		eyeShapePart = 2
		eyeShapeTypePart = 2
		eyeSPart = 2
		triCompoundShape = 2
		eShape = 3
		eyeShape = 3
		eExtrudeIShape = 4
		eyeS3DProfileExtrusionShape = 4
		eyeShapeTypeExtrusion = 4
		eyeShapeTypesExtrude = 4
		triExtrudeShape = 4
		eSpin = 5
		eyeS3DProfileRevolutionShape = 5
		eyeShapeTypesRevolute = 5
		triTurnShape = 5
		eyeS3DProfileSweepShape = 6
		triGeneralSweepShape = 6
		eyeSLoft = 7
		eyeHoleShape = 8
		eyeShapeTypeRawHole = 8
		SHT_Hole = 8
		eSolidSketcher = 9
		eyeProfile = 9
		eyeProfileShape = 9
		eyeShapeTypeSketch = 9
		eyeSketchShape = 9
		eShapeTypeSolid = 10
		eSolid2 = 10
		eyeBody = 10
		eyeSOLIDS = 10
		eyeSolidShape = 10
		EyeSolidShapeType = 10
		Solid = 10
		eImprintShape = 11
		elogicalShape = 12
		eRingsStruct = 13
		eShapeTypeInstance = 14
		eShapeTypeVolume = 15
		eSyShapeUser = 16
		eVIShape = 17
		eVoidIShape = 18
		Eye_1StChild = 19
		Eye_Reference = 20
		eyeChain = 21
		eyeCOMPONENTS = 22
		EyeCylinderShape = 23
		EyeHollowsShape = 24
		eyePlaneShape = 25
		eyeProxyShape = 26
		eyeSDBMemberShape = 27
		eyeShapeBowl = 28
		eyeShapeComponent = 29
		eyeShapeComponentHollow = 30
		eyeShapeCopy = 31
		eyeShapeSizebox = 32
		eyeShapeWert = 33
		eyeSHELL = 34
		eyeSurfaceShape = 35
		eyeTemp = 36
		icShapeInstance = 37
		icShapeTypeVariableParameters = 38
		icShapeVariable = 39
		SC_SHAPE_TREE_CATAGORY_PRIMITIVE = 40
		EyeConeShape = 41
	End Enum

	Public Enum EyeSizeboxComponentVariables As Integer
		eBoxLength = 0
		eSboxCompVarLength = 0
		eSizeboxComponentLength = 0
		eyeSizeboxComponentLength = 0
		eyeSizeboxLength = 0
		eyeSizeboxLengthVariable = 0
		eyeSizeboxSizeX = 0
		eBoxWidth = 1
		eSboxCompVarWidth = 1
		eSizeboxComponentWidth = 1
		eyeSizeboxComponentVariableWidth = 1
		eyeSizeboxSizeY = 1
		eyeSizeboxWidth = 1
		eyeSizeboxWidthVariable = 1
		triWidth = 1
		eBoxHeight = 2
		eSboxCompVarHeight = 2
		eSizeBoxComponent_Height = 2
		eSizeboxComponentHeight = 2
		EyeSizeboxComponentDepth = 2
		eyeSizeboxComponentHeight = 2
		eyeSizeboxComponentVariableDepth = 2
		eyeSizeboxHeight = 2
		eyeSizeboxHeightVariable = 2
		eyeSizeboxSizeZ = 2
		triHeight = 2
		eDimensionDisplay = 3
		eSizeboxComponentDisplayType = 3
		eSizeboxDisplayType = 3
		eyeSizeboxDisplay = 3
		triDisplayType = 3
		eAnchorLinkHandle = 4
		eyeSizeboxLink = 4
		eyeSizeboxLinkHandles = 4
		triLinkHandles = 4
		triHideLengthHandles = 5
		triHideWidthHandles = 6
		triHideHeightHandles = 7
		triLengthFixedPt = 8
		triWidthFixedPt = 9
		triHeightFixedPt = 10
		eyeSizeboxComponentScaleX = 11
		eyeSizeboxComponentScaleY = 12
		eyeSizeboxComponentScaleZ = 13
		eyeSizeboxExtendMaxX = 14
		eyeSizeboxExtendMaxY = 15
		eyeSizeboxExtendMaxZ = 16
		eColorCode = 17
		eHackExtentAxes = 18
		eHandlesVisible = 19
		eSceneState = 20
		eSizeBoxComponent_Center = 21
		eSizeBoxComponent_DimpleLocation = 22
		eSizeboxComponentLockVisibility = 23
		eSizeboxComponentXFacing = 24
		eSizeboxComponentYFacing = 25
		eSizeboxComponentZFacing = 26
		eSizeboxDisplayPrecision = 27
		eState = 28
		eyeVariableSideAngle = 29
		eyeVariableSideMode = 30
	End Enum

	Public Enum EyeSizeboxDisplayTypes As Integer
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
		triNoLink = 0
		eAllHandlesLinked = 1
		eyeSizeboxLinksAll = 1
		eXMin_YMin_ZMin = 2
	End Enum

	Public Enum EyeSketchComponentTypes As Integer
		SC_SKETCH_COMP_TYPE_SKETCHED_PRIMITIVES = 0
	End Enum

	Public Enum EyeSolidComponentVariables As Integer
		eSolidOperationType = 0
		eyeSolidComponentOperationType = 0
		eyeSolidCompOperation = 0
		EyeSolidVarPSOpType = 0
		eyesolOperationType = 0
		eyeVariableOperation = 0
		eySolidOperationType = 0
		icSolidComponentOperationType = 0
		SCV_Operation = 0
		triOperationType = 0
		eSolidActivatedEditHandles = 1
		eyeActivatedEditHandles = 1
		eyeSolidComponentActivatedEditHandles = 1
		EyeSolidVarOpEditHandle = 1
		eyeVariableActivatedEditHandles = 1
		triActivatedEditHandles = 1
		eSySCV_Thickness = 2
		eyeSolidComponentVariableThickness = 2
		eyeShapeType = 3
		EyeSolidComponentSolidType = 3
		eyeSolidComponentVariables_SolidType = 3
		eyeVariableTaperAngle1 = 4
		SC_SOLID_VAR_ANGLE1 = 4
		eCustomDefinition = 5
		eSolidComponentReference = 6
		EyeSolidComponentAddCutFeature = 7
		eyeSolidComponentVariableDependent = 8
		eyeSolidConVar = 9
		EyeSolidEditDirection = 10
		eyeSolidPitchAngleAxis = 11
		eyeSolidPitchDirectionAxis = 12
		eyeSolidRotationAngleAxis = 13
		eyeSolidRotationDirectionAxis = 14
		eyeSolidVariableState = 15
		eyesolOperationOffset = 16
		eyeVariableComponentPlaceFeatureOnThread = 17
		eyeVariableRadiusTaper = 18
		eyeVariableRadiusTaper1 = 19
		eyeVariableRadiusTaper2 = 20
		eyeVariableTaperAngle2 = 21
		eyeVariableThreadTurns = 22
		eyeVariableUnion = 23
		SC_SOLID_VAR_CORNER_TYPE = 24
		triDraftPlaneSide = 25
		triExtrudeDistDown = 26
		triExtrudeDistUp = 27
		Variable = 28
	End Enum

	Public Enum EyeTextureProjectionTypes As Integer
		eTexProjTypePlanar = 0
		eyeTextureProjectionPlanarX = 1
		eyeTextureProjectionPlanarZ = 2
		eyeTextureProjectionSpherical = 3
	End Enum

	Public Enum EyeTriBallComponentVariables As Integer
		eXTranslation = 0
		eYTranslation = 1
		eZTranslation = 2
	End Enum

	Public Enum EyeVariableComponentVariables As Integer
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
		Public Const eyeDataVariable_Double As EyeVariableComponentVariables = EyeVariableComponentVariables.triNumber
		Public Const eyeDataVariable_Long As EyeVariableComponentVariables = EyeVariableComponentVariables.triNumber
		Public Const eyeDataVariable_Callout As EyeVariableComponentVariables = EyeVariableComponentVariables.triNumber
		Public Const eyeDataVariable_String As EyeVariableComponentVariables = EyeVariableComponentVariables.triName
		Public Const eyeDataVariable_Application As EyeVariableComponentVariables = EyeVariableComponentVariables.triName
		Public Const eyeActions_doNotCompleteAction As EyeEventActions = CType(4, EyeEventActions)
		Public Const eyeBehaviorComponentVariables_Type As EyeBehaviorComponentVariables = EyeBehaviorComponentVariables.triMoveControl
		Public Const eyeBehaviorComponentVariables_Asked As EyeBehaviorComponentVariables = CType(13, EyeBehaviorComponentVariables)
		Public Const eyeBehaviorComponentVariables_Resolve As EyeBehaviorComponentVariables = CType(14, EyeBehaviorComponentVariables)
		Public Const eyeAddOn_guid As EyeAddOnComponentVariables = EyeAddOnComponentVariables.triClassID
		Public Const eyeHitElementTypes_Face As EyeHitElementTypes = EyeHitElementTypes.eyeHitFace
		Public Const eyeHitElementTypes_Edge As EyeHitElementTypes = EyeHitElementTypes.eyeHitEdge
		Public Const eyeGeometryTypes_Arc As EyeGeometryTypes = CType(6, EyeGeometryTypes)
		Public Const eyeGeometryTypes_Circle As EyeGeometryTypes = EyeGeometryTypes.triCurveCircle
		Public Const eyeGeometryTypes_CircularEdge As EyeGeometryTypes = EyeGeometryTypes.triCurveCircle
		Public Const eyeSelectedItemsTypes_Shapes As EyeSelectedItemsTypes = EyeSelectedItemsTypes.triShape
		Public Const eyeShapeTypes_Shape As EyeShapeTypes = EyeShapeTypes.eyeShape
	End Module

	Public Enum EyeCameraProjectionTypes As Integer
		triParallel = 0
		triPerspective = 1
	End Enum

	''' <summary>The modelling kernel of a shape: 1 ACIS, 2 Parasolid.</summary>
	Public Enum EyeShapeKernelTypes As Integer
		eyeKernelACIS = 1
		eyeKernelParasolid = 2
	End Enum

End Namespace
