Namespace interop.ICApiIronCAD
	''' <summary>
	''' The application object answers this too. The Create methods take arrays of doubles: 16
	''' for a matrix (row by row, translation in 12 to 14), 3 for a point or vector.
	''' </summary>
	Public Interface IZMathUtility
		''' <summary>
		''' For a pure move by (5, 0, 0), elements 12, 13 and 14 of the 16 doubles hold 5, 0 and 0.
		''' </summary>
		Function CreateMathMatrix(ByVal varData As Object) As ZMathMatrix
		Function CreateMathPoint(ByVal varData As Object) As ZMathPoint
		Function CreateMathVector(ByVal varData As Object) As ZMathVector
		''' <summary>
		''' The vector comes from CreateMathVector with three doubles, for example New Double() {5,
		''' 0, 0}.
		''' </summary>
		Function CreateTranslationMathMatrix(ByVal piVector As IZMathVector) As ZMathMatrix
		''' <summary>The transform that takes piFromPoint to piToPoint and turns piFromVector onto piToVector.</summary>
		Function CreateMathMatrixTransformPointVectorTo(ByVal piFromPoint As IZMathPoint, ByVal piFromVector As IZMathVector, ByVal piToPoint As IZMathPoint, ByVal piToVector As IZMathVector) As ZMathMatrix
	End Interface

	''' <summary>The application's export settings; the application object answers this.</summary>
	Public Interface IZBaseAppSetups
		Property SilentMode() As Boolean
		''' <summary>
		''' These five setup properties are read-only, so settings change through the properties of
		''' the returned objects and the objects themselves are never replaced.
		''' </summary>
		ReadOnly Property IgesExportSetup() As IZIgesExportSetup
		ReadOnly Property StepExportSetup() As IZStepExportSetup
		ReadOnly Property StlExportSetup() As IZStlExportSetup
		ReadOnly Property WrlExportSetup() As IZWrlExportSetup
		ReadOnly Property ObjExportSetup() As IZObjExportSetup
	End Interface

	Public Interface IZIgesExportSetup
		Property AllSurfaceAsNurbs() As Boolean
		Property CustomizationFavor() As eZIgesCustomizationFavor
		Property OutputFormat() As eZIgesOutputFormat
	End Interface

	Public Interface IZStepExportSetup
		Property ExportUnit() As eZSTEPExportUnit
	End Interface

	Public Interface IZStlExportSetup
		Property Binary() As Boolean
		''' <summary>
		''' This takes one of Z_PC = 0, Z_UNIX = 1 or Z_MAC = 2.
		''' </summary>
		Property EndOfLine() As eZEndOfLineType
	End Interface

	Public Interface IZWrlExportSetup
		Property VRML20() As Boolean
		Property EndOfLine() As eZEndOfLineType
		Property ExportGZIP() As Boolean
		Property GroupObjectsByMaterial() As Boolean
		Property ConvertedImageType() As eZVRMImageExportType
		''' <summary>
		''' This is a plain Integer, not eZTDExportJPGQuality, which names only 100.
		''' </summary>
		Property JpegQuality() As Integer
		Property MakeAllPolygonsVertex() As Boolean
		Property ResizeImage() As Boolean
		''' <summary>
		''' The name contains "ResizeImage", matching the Boolean above, but the code does not show
		''' any link between the two.
		''' </summary>
		Property MaxPixelNumForResizeImage() As Integer
		Property MinimizeFileSize() As Boolean
		Property OutputBackground() As Boolean
		Property OutputCamera() As Boolean
		Property OutputLights() As Boolean
		Property OutputTextureData() As Boolean
		Property OutputTextureImage() As Boolean
		Property OutputTextureManifest() As Boolean
		Property TextureConvertType() As eZTextureConvertType
	End Interface

	Public Interface IZObjExportSetup
		Property EndOfLine() As eZEndOfLineType
		Property GroupObjectsByMaterial() As Boolean
		Property OutputMaterialFile() As Boolean
		Property OutputTextureCoordinate() As Boolean
		Property OutputTextureManifest() As Boolean
		Property Tessellate() As Boolean
		Property MaxVertexNumForTessellate() As Integer
	End Interface

	Public Interface IZGeneralOptions
		''' <summary>
		''' This can be read but never set through this interface.
		''' </summary>
		ReadOnly Property DialogPrecision() As Integer
	End Interface

	Public Interface ZGeneralOptions
		Inherits IZGeneralOptions
	End Interface

	Public Interface IZDirectoriesOptions
		ReadOnly Property Working() As String
	End Interface

	''' <summary>The main window of the application.</summary>
	Public Interface ZFrame
		ReadOnly Property HWND() As Integer
		Property Visible() As Boolean
		''' <summary>
		''' All four window edges come back through ByRef Integers.
		''' </summary>
		Sub GetWindowRect(ByRef plLeft As Integer, ByRef plTop As Integer, ByRef plRight As Integer, ByRef plBottom As Integer)
	End Interface

	Public Interface IZEnvironmentMgr
		ReadOnly Property ActiveEnvironment() As IZEnvironment
	End Interface

	Public Interface IZEnvironment
		''' <summary>
		''' Compare this with Z_ENV_SCENE = 0 or Z_ENV_DRAWING = 1 to tell which environment is
		''' active.
		''' </summary>
		ReadOnly Property EnvType() As eZEnvType
	End Interface

	Public Interface IZCatalogMgr
		ReadOnly Property ActiveCatalog() As IZCatalog
	End Interface

	Public Interface IZCatalog
		''' <summary>
		''' The item is untyped. The returned entry's Name can then be set.
		''' </summary>
		Function AddEntry(ByVal varItem As Object) As IZCatalogEntry
	End Interface

	Public Interface IZCatalogEntry
		Property Name() As String
	End Interface

End Namespace
