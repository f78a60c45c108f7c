Namespace interop.ICApiIronCAD
	''' <summary>
	''' The enumerations of the smart API that the add-ins use, with the constants they name. Where
	''' a caller passes a number for a constant (RayTestRequestTypes = 22) that number holds the
	''' constants it stands for.
	''' </summary>
	Public Enum eZAppType As Integer
		''' <summary>
		''' The only application type named here is 0, and the constant's name is kept exactly as it
		''' stands.
		''' </summary>
		Z_IRONCAD = 0
	End Enum

	Public Enum eZProductType As Integer
		Z_PT_IRONCAD = 0
		Z_PT_INOVATE = 1
	End Enum

	Public Enum eZDocType As Integer
		Z_SCENE = 0
		Z_DRAWING = 1
	End Enum

	Public Enum eZEnvType As Integer
		Z_ENV_SCENE = 0
		Z_ENV_DRAWING = 1
	End Enum

	''' <summary>
	''' IZElement.Type returns this. Callers compare it against these values before they cast an
	''' element to IZPart, IZSheetMetalPart, IZWire or IZPattern.
	''' </summary>
	Public Enum eZElementType As Integer
		Z_ELEMENT_UNKNOWN = 0
		Z_ELEMENT_ASSEMBLY = 1
		Z_ELEMENT_PART = 2
		Z_ELEMENT_SHEETMETAL_PART = 3
		Z_ELEMENT_FACET_PART = 4
		Z_ELEMENT_PROFILE_PART = 5
		Z_ELEMENT_WIRE = 6
		Z_ELEMENT_PATTERN = 7
		Z_ELEMENT_FEATURE_COMPOUND = 8
		Z_ELEMENT_TECHDWG_TEXT = 9
	End Enum

	''' <summary>
	''' GetStateStatus asks for one state at a time.
	''' </summary>
	Public Enum eZElementState As Integer
		''' <summary>
		''' The values run 0 to 3 in sequence and are not bits. ORing two of them gives another
		''' member: Z_SUPPRESSED Or Z_HIDDEN is 1 Or 2, which is 3, the same as Z_NOFACE.
		''' </summary>
		Z_VALID = 0
		Z_SUPPRESSED = 1
		Z_HIDDEN = 2
		Z_NOFACE = 3
	End Enum

	''' <summary>
	''' These two values sit on separate bits. Their OR, 1 Or 2 = 3, is not a named member, so
	''' IZElement.SetDirtyFlag receives it only through an explicit cast.
	''' </summary>
	Public Enum eZDirtyFlag As Integer
		Z_DIRTY_GEOMETRY = 1
		Z_DIRTY_GRAPHICS = 2
	End Enum

	Public Enum eZCurve3DType As Integer
		Z_CURVE3D_UNKNOWN = 0
		Z_CURVE3D_LINE = 1
		Z_CURVE3D_CIRCLE = 2
	End Enum

	Public Enum eZSurfaceType As Integer
		Z_SURFACE_UNKNOWN = 0
		Z_SURFACE_PLANE = 1
		Z_SURFACE_CYLINDER = 2
		Z_SURFACE_SPHERE = 3
	End Enum

	''' <summary>
	''' This enum starts at 1, so a field of this type left at its default value 0 names no entity.
	''' IZRayTestResult.Type returns this type.
	''' </summary>
	Public Enum eZEntityType As Integer
		Z_ENTITY_VERTEX = 1
		Z_ENTITY_EDGE = 2
		Z_ENTITY_FACE = 3
	End Enum

	Public Enum eZSubSelectionType As Integer
		Z_SELECT_SHAPE = 0
		Z_SELECT_CHILD_ATTACHMENTPT = 1
	End Enum

	''' <summary>
	''' This is the type of entry that ZMenu.InsertMenuItem adds; only a string entry is named here.
	''' </summary>
	Public Enum eZMenuEntryType As Integer
		Z_ENTRY_STRING = 0
	End Enum

	Public Enum eZConnectorType As Integer
		Z_CONNECTOR_AXES = 0
	End Enum

	Public Enum eZExtrudeDirectionType As Integer
		Z_EXTRUDE_DIRECTION_FORWARD = 0
		Z_EXTRUDE_DIRECTION_BACKWARD = 1
	End Enum

	''' <summary>
	''' IZParameterMgr.CreateParameter takes this, and IZParameter.Type reports it back.
	''' </summary>
	Public Enum eZParamType As Integer
		Z_PARAMETER_TYPE_SCALAR = 0
		Z_PARAMETER_TYPE_LENGTH = 1
		Z_PARAMETER_TYPE_ANGLE = 2
	End Enum

	Public Enum eZLengthUnit As Integer
		Z_MILLERMETER = 0
		Z_CENTIMETER = 1
		Z_METER = 2
		Z_INCH = 3
		Z_FOOT = 4
		Z_YARD = 5
	End Enum

	''' <summary>
	''' This is a separate type from eZLengthUnit, and its only member is 0. A value of one enum
	''' type is not a value of the other.
	''' </summary>
	Public Enum enuZLengthUnits As Integer
		zMilliMetre = 0
	End Enum

	''' <summary>
	''' Bits of ZRayTestContext.RayTestRequestTypes; the callers that pass 22 ask for both.
	''' </summary>
	Public Enum eyeRayTestReqType As Integer
		eyeRayTestRequestHitPointDataBool = 2
		eyeRayTestRequestHitNormalDataBool = 4
	End Enum

	Public Enum eZImageFormat As Integer
		Z_IMAGE_JPG = 1
	End Enum

	''' <summary>
	''' The 2D export dialog passes numbers for the other formats: DWG 5 (R13), 7 (R14), 17 (R2000),
	''' DXF 6, 8, 18, PDF 19.
	''' </summary>
	Public Enum eZExportDrawingType As Integer
		''' <summary>
		''' Only JPG has a name. The numbers the dialog passes for other formats are plain Integers
		''' typed as this enum.
		''' </summary>
		Z_TD_EXPORT_JPG = 20
	End Enum

	Public Enum eZTDExportColorDepth As Integer
		Z_COLOR_DEPTH_24BIT = 24
	End Enum

	''' <summary>
	''' The print manager and the batch add-in pass 1 for true curves.
	''' </summary>
	Public Enum eZTDExportCurveRepresentation As Integer
		Z_EXPORTCURVEREPRESENTATION_DEFAULT = 0
		Z_EXPORT_TRUE_CURVES = 1
		Z_EXPORTCURVEREPRESENTATION_NURBS = 2
	End Enum

	Public Enum eZTDExportJPGQuality As Integer
		Z_JPG_QUALITY_HIGHEST = 100
	End Enum

	Public Enum eZPrintRange As Integer
		Z_PRINT_RANGE_ALL = 0
	End Enum

	''' <summary>
	''' EndOfLine on the STL, VRML and OBJ export setups all use this one type.
	''' </summary>
	Public Enum eZEndOfLineType As Integer
		Z_PC = 0
		Z_UNIX = 1
		Z_MAC = 2
	End Enum

	''' <summary>
	''' This is the type of IZIgesExportSetup.CustomizationFavor, and IZIgesExportSetup.OutputFormat
	''' takes the next enum.
	''' </summary>
	Public Enum eZIgesCustomizationFavor As Integer
		Z_IGES_STANDARD = 0
		Z_IGES_ANSYS = 1
		Z_IGES_AUTOCAD = 2
		Z_IGES_COSMOS = 3
		Z_IGES_ESPRIT = 4
		Z_IGES_JAMA_IS = 5
		Z_IGES_MASTERCAM = 6
		Z_IGES_MSC_NASTRAN = 7
		Z_IGES_PROCAM = 8
		Z_IGES_PROE = 9
		Z_IGES_SDRC = 10
		Z_IGES_SMARTCAM = 11
		Z_IGES_SURFCAM = 12
		Z_IGES_WORKING_MODEL = 13
	End Enum

	Public Enum eZIgesOutputFormat As Integer
		Z_IGES_SOLID = 0
		Z_IGES_TRIMMED_SURFACE = 1
		Z_IGES_CURVE = 2
	End Enum

	''' <summary>
	''' Values 0 to 4 follow the same order as the first five members of eZLengthUnit, but this is
	''' its own type and has no yard.
	''' </summary>
	Public Enum eZSTEPExportUnit As Integer
		Z_STEPUnitLngMillimeter = 0
		Z_STEPUnitLngCentimeter = 1
		Z_STEPUnitLngMeter = 2
		Z_STEPUnitLngInch = 3
		Z_STEPUnitLngFoot = 4
	End Enum

	''' <summary>
	''' IZWrlExportSetup uses this for TextureConvertType and the next enum for ConvertedImageType.
	''' </summary>
	Public Enum eZTextureConvertType As Integer
		Z_CONVERT_ALL = 0
		Z_CONVERT_UNSUPPORTED = 1
	End Enum

	Public Enum eZVRMImageExportType As Integer
		Z_VRM_TO_JPEG = 0
		Z_VRM_TO_GIF = 1
		Z_VRM_TO_PNG = 2
	End Enum

	''' <summary>
	''' The model formats IZPart.Export and IZAssembly.Export write.
	''' </summary>
	Public Enum eZModelType As Integer
		''' <summary>
		''' The values run from 0 to 39 with no gaps, so each value picks exactly one format and the
		''' values cannot be combined as flags.
		''' </summary>
		Z_MODEL_SAT_20 = 0
		Z_MODEL_SAT_21 = 1
		Z_MODEL_SAT_30 = 2
		Z_MODEL_SAT_40 = 3
		Z_MODEL_SAT_50 = 4
		Z_MODEL_SAT_60 = 5
		Z_MODEL_SAT_70 = 6
		Z_MODEL_SAT_R12 = 7
		Z_MODEL_SAT_R14 = 8
		Z_MODEL_SAT_R16 = 9
		Z_MODEL_SAT_R17 = 10
		Z_MODEL_SAT_R18 = 11
		Z_MODEL_SAT_R19 = 12
		Z_MODEL_SAT_R21 = 13
		Z_MODEL_SAT_R23 = 14
		Z_MODEL_SAT_R24 = 15
		Z_MODEL_X_T_80 = 16
		Z_MODEL_X_T_90 = 17
		Z_MODEL_X_T_100 = 18
		Z_MODEL_X_T_110 = 19
		Z_MODEL_X_T_120 = 20
		Z_MODEL_X_T_132 = 21
		Z_MODEL_X_T_151 = 22
		Z_MODEL_X_T_160 = 23
		Z_MODEL_X_T_171 = 24
		Z_MODEL_X_T_190 = 25
		Z_MODEL_X_T_191 = 26
		Z_MODEL_X_T_210 = 27
		Z_MODEL_X_T_221 = 28
		Z_MODEL_X_T_240 = 29
		Z_MODEL_X_T_251 = 30
		Z_MODEL_X_T_261 = 31
		Z_MODEL_IGES = 32
		Z_MODEL_STEP = 33
		Z_MODEL_STEP214 = 34
		Z_MODEL_STEREOLITHOGRAPHY = 35
		Z_MODEL_VRML = 36
		Z_MODEL_WAVEFRONG_OBJ = 37
		Z_MODEL_CATPRODUCT = 38
		Z_MODEL_3DPDF = 39
	End Enum

End Namespace
