' Builds a parametric splined shaft in an IronCAD scene and lets an existing one be reopened for
' editing. A drag-drop or a double-click first runs the licence check. It then records the
' insertion point and rotation (a drop) or reads the stored parameters back from the part (a
' double-click), and opens dlgSplinedShaft with this object as its model. Create adds a compound
' part at the stored placement and hands off to CreateInPart. CreateInPart deletes the previous
' profile shape, extrudes a new tooth profile, writes the parameters into a variable component,
' reattaches the double-click add-on and pushes part number, description, custom properties,
' material and density to the BOM. SetData and GetData share fixed variable slot indices, so they
' must change together.
Imports ICAOCommon
Imports interop
Imports System.Windows.Forms
Imports System.Collections.Generic

''' <summary>
''' The Guid here and CLASS_ID hold the same value. SetBehavior stores CLASS_ID in the shape's
''' add-on component, which ties a built shaft back to this COM class, so both must change together.
''' </summary>
<System.Runtime.InteropServices.Guid("9D45E91A-BF4A-4E7A-B5A1-777AC5EB39CC")> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<System.Runtime.InteropServices.ProgId("IPROSplinedShaft.IPROSplinedShaft")> _
Public Class IPROSplinedShaft
	' Identificativo Classe
	'
	Const CLASS_ID As String = "{9D45E91A-BF4A-4E7A-B5A1-777AC5EB39CC}"
	'
	' Application
	Private m_cIZBaseApp As ICApiIronCAD.IZBaseApp
	'
	Private m_objPage As Object
	''' <summary>
	''' Insertion point of the part in scene coordinates. It comes from the drop hit point or is
	''' read from an existing shape, and Create applies it.
	''' </summary>
	Private m_cVecPos As ICVector4d
	''' <summary>
	''' Rotation vector paired with m_dRotAngle. Both are zero for a new drop and read back from the
	''' shape on edit.
	''' </summary>
	Private m_cVecRot As ICVector4d
	Private m_dRotAngle As Double
	'
	Private m_dblDMax As Double
	''' <summary>
	''' Dimensions are kept in the unit held by m_iUnit and are converted only when the profile and
	''' extrusion are built. DMin is the root diameter (gap arcs) and DMax the tip diameter (tooth
	''' arcs).
	''' </summary>
	Private m_dblDMin As Double
	''' <summary>
	''' Tooth count. CreateProfile divides 360 degrees by it, so it must be above zero.
	''' </summary>
	Private m_iNumDenti As Double
	''' <summary>
	''' Tooth width, used as a chord of both diameters. It must not exceed DMin, or Math.Asin in
	''' CreateProfile returns NaN.
	''' </summary>
	Private m_dblLDente As Double
	''' <summary>
	''' Extrusion length. On edit it is not read from the parameter slots but from the profile
	''' shape's size box height.
	''' </summary>
	Private m_dblLength As Double
	''' <summary>
	''' When greater than zero, a concentric circle of this diameter is added to the profile and an
	''' extra custom property is written.
	''' </summary>
	Private m_dblDExt As Double
	'
	Private m_objShapePart As Object
	''' <summary>
	''' API view of m_objShapePart. It is set by Create and GetBOMInformation, or lazily inside
	''' setBOMInformations when still Nothing.
	''' </summary>
	Private m_cIZElement As ICApiIronCAD.IZElement
	'
	Private m_strXCode As String
	Private m_strCode As String
	Private m_strDescr As String
	Private m_strMaterial As String
	Private m_strDataFile As String
	Private m_strNorma As String
	Private m_strNormDescr As String
	Private m_bAddToBOM As Boolean
	Private m_bUsePNPrefix As Boolean
	Private m_strPNPrefix As String
	''' <summary>
	''' In setBOMInformations, 1 keeps part number and description as they are. 0 regenerates both
	''' from the schemas, 2 only the part number, and 3 only the description.
	''' </summary>
	Private m_iAutoPartNumber As Integer
	''' <summary>
	''' 1 names the part after the description, 2 leaves part and link names untouched, and any
	''' other value uses the unprefixed generated part number.
	''' </summary>
	Private m_iPartNameMode As Integer
	''' <summary>
	''' Slots 0 to 4, and slot 5 when DExt is positive, are overwritten with the standard properties
	''' by setBOMInformations. Later slots carry user properties.
	''' </summary>
	Private m_tDCustoms() As tCustomData
	''' <summary>
	''' Templates with &lt;Dmin&gt;, &lt;Dmax&gt;, &lt;M&gt;, &lt;N&gt;, &lt;L&gt; and &lt;X&gt;
	''' placeholders, expanded by evaluateSchemaExpression.
	''' </summary>
	Private m_strPNSchema As String
	Private m_strDescrSchema As String
	'
	Private m_dblDensity As Double
	''' <summary>
	''' Unit of the stored dimensions. It is saved in slot 50 and defaults to millimetres when a
	''' part stores 0.
	''' </summary>
	Private m_iUnit As UnitUtils.ICUnit
	''
	'' Struttura Dati Personalizzati
	''
	Public Structure tCustomData
		Dim strTitle As String
		Dim strValue As String
	End Structure
	''
	'' Struttura Dato Norma
	''
	Public Class NormativeData
		Private m_strName As String
		Private m_strFile As String
		Private m_strDescr As String
		Private m_strMatFile As String
		Private m_strCodeConf As String
		Private m_strDescrConf As String
		'
		Public Sub New(ByVal strName As String, ByVal strFile As String, ByVal strDescr As String, ByVal strCodeConf As String, ByVal strDescrConf As String, ByVal strMatfile As String)
			m_strName = strName.Trim
			m_strFile = strFile.Trim
			m_strDescr = strDescr.Trim
			m_strMatFile = strMatfile.Trim
			m_strCodeConf = strCodeConf.Trim
			m_strDescrConf = strDescrConf.Trim
		End Sub
		'
		Public Property Name() As String
			Get
				Name = m_strName
			End Get
			Set(ByVal Value As String)
				m_strName = Value
			End Set
		End Property
		'
		Public Property Description() As String
			Get
				Description = m_strDescr
			End Get
			Set(ByVal Value As String)
				m_strDescr = Value
			End Set
		End Property
		'
		Public Property FileDim() As String
			Get
				FileDim = m_strFile
			End Get
			Set(ByVal Value As String)
				m_strFile = Value
			End Set
		End Property
		'
		Public Property FileMat() As String
			Get
				FileMat = m_strMatFile
			End Get
			Set(ByVal Value As String)
				m_strMatFile = Value
			End Set
		End Property
		'
		Public Property CodeConf() As String
			Get
				CodeConf = m_strCodeConf
			End Get
			Set(ByVal Value As String)
				m_strCodeConf = Value
			End Set
		End Property
		'
		Public Property DescrConf() As String
			Get
				DescrConf = m_strDescrConf
			End Get
			Set(ByVal Value As String)
				m_strDescrConf = Value
			End Set
		End Property
		'
		Public Overrides Function ToString() As String
			ToString = m_strName
		End Function
	End Class
	''
	'' Struttura Dato Materiale
	''
	Public Class MaterialData
		Private m_strName As String
		Private m_dDensity As Double
		Private m_strTexture As String
		'
		Public Sub New(ByVal strName As String, ByVal dDensity As Double, ByVal strTexture As String)
			m_strName = strName.Trim
			m_dDensity = dDensity
			m_strTexture = strTexture.Trim
		End Sub
		'
		Public Property Name() As String
			Get
				Name = m_strName
			End Get
			Set(ByVal Value As String)
				m_strName = Value
			End Set
		End Property
		'
		Public Property Density() As Double
			Get
				Density = m_dDensity
			End Get
			Set(ByVal Value As Double)
				m_dDensity = Value
			End Set
		End Property
		'
		Public Property Texture() As String
			Get
				Texture = m_strTexture
			End Get
			Set(ByVal Value As String)
				m_strTexture = Value
			End Set
		End Property
		'
		Public Overrides Function ToString() As String
			ToString = m_strName
		End Function
	End Class
	''
	'' System Unit
	''
	Public Property SystemUnit() As UnitUtils.ICUnit
		Get
			SystemUnit = m_iUnit
		End Get
		Set(ByVal Value As UnitUtils.ICUnit)
			m_iUnit = Value
		End Set
	End Property
	''
	Public ReadOnly Property IZBaseApp() As Object
		Get
			IZBaseApp = m_cIZBaseApp
		End Get
	End Property
	''
	Public ReadOnly Property Precision() As Integer
		Get
			' Read late-bound from the page's application, so it needs m_objPage set by an event
			' handler first.
			Precision = m_objPage.application.dialogprecision
		End Get
	End Property
	''
	Public Property XCode() As String
		Get
			XCode = m_strXCode
		End Get
		Set(ByVal Value As String)
			m_strXCode = Value
		End Set
	End Property
	''
	Public ReadOnly Property Page() As Object
		Get
			Page = m_objPage
		End Get
	End Property
	''
	Public ReadOnly Property ShapePart() As Object
		Get
			ShapePart = m_objShapePart
		End Get
	End Property
	''
	Public Property PartNumber() As String
		Get
			PartNumber = m_strCode
		End Get
		Set(ByVal Value As String)
			m_strCode = Value
		End Set
	End Property
	''
	Public Property Description() As String
		Get
			Description = m_strDescr
		End Get
		Set(ByVal Value As String)
			m_strDescr = Value
		End Set
	End Property
	''
	Public Property Material() As String
		Get
			Material = m_strMaterial
		End Get
		Set(ByVal Value As String)
			m_strMaterial = Value
		End Set
	End Property
	''
	Public Property DiameterMax() As Double
		Get
			DiameterMax = m_dblDMax
		End Get
		Set(ByVal Value As Double)
			m_dblDMax = Value
		End Set
	End Property
	''
	Public Property DiameterMin() As Double
		Get
			DiameterMin = m_dblDMin
		End Get
		Set(ByVal Value As Double)
			m_dblDMin = Value
		End Set
	End Property
	''
	Public Property DiameterExt() As Double
		Get
			DiameterExt = m_dblDExt
		End Get
		Set(ByVal Value As Double)
			m_dblDExt = Value
		End Set
	End Property
	''
	Public Property LenTooth() As Double
		Get
			LenTooth = m_dblLDente
		End Get
		Set(ByVal Value As Double)
			m_dblLDente = Value
		End Set
	End Property
	''
	Public Property Lenght() As Double
		Get
			Lenght = m_dblLength
		End Get
		Set(ByVal Value As Double)
			m_dblLength = Value
		End Set
	End Property
	''
	Public Property NumDenti() As Integer
		Get
			NumDenti = m_iNumDenti
		End Get
		Set(ByVal Value As Integer)
			m_iNumDenti = Value
		End Set
	End Property
	''
	Public Property Density() As Double
		Get
			Density = m_dblDensity
		End Get
		Set(ByVal Value As Double)
			' Zero or negative values are ignored and the previous density is kept.
			If Value > 0 Then
				m_dblDensity = Value
			End If
		End Set
	End Property
	''
	Public Property PartNameMode() As Integer
		Get
			PartNameMode = m_iPartNameMode
		End Get
		Set(ByVal Value As Integer)
			m_iPartNameMode = Value
		End Set
	End Property
	''
	Public Property FileData() As String
		Get
			FileData = m_strDataFile
		End Get
		Set(ByVal Value As String)
			m_strDataFile = Value
		End Set
	End Property
	'
	Public Property CodeConf() As String
		Get
			CodeConf = m_strPNSchema
		End Get
		Set(ByVal Value As String)
			m_strPNSchema = Value
		End Set
	End Property
	'
	Public Property DescrConf() As String
		Get
			DescrConf = m_strDescrSchema
		End Get
		Set(ByVal Value As String)
			m_strDescrSchema = Value
		End Set
	End Property
	''
	Public Property AddToBOM() As Boolean
		Get
			AddToBOM = m_bAddToBOM
		End Get
		Set(ByVal Value As Boolean)
			m_bAddToBOM = Value
		End Set
	End Property
	''
	Public Property AddPrefixTOPartNumber() As Boolean
		Get
			AddPrefixTOPartNumber = m_bUsePNPrefix
		End Get
		Set(ByVal Value As Boolean)
			m_bUsePNPrefix = Value
		End Set
	End Property
	''
	Public Property PrefixPartNumber() As String
		Get
			PrefixPartNumber = m_strPNPrefix
		End Get
		Set(ByVal Value As String)
			m_strPNPrefix = Value
		End Set
	End Property
	''
	Public Property PartNumberAuto() As Integer
		Get
			PartNumberAuto = m_iAutoPartNumber
		End Get
		Set(ByVal Value As Integer)
			m_iAutoPartNumber = Value
		End Set
	End Property
	''
	Public Property CustomData() As tCustomData()
		Get
			CustomData = m_tDCustoms
		End Get
		Set(ByVal Value As tCustomData())
			m_tDCustoms = Value
		End Set
	End Property
	''
	Public Property Normative() As String
		Get
			Normative = m_strNorma
		End Get
		Set(ByVal Value As String)
			m_strNorma = Value
		End Set
	End Property
	''
	Public Property NormativeDescription() As String
		Get
			NormativeDescription = m_strNormDescr
		End Get
		Set(ByVal Value As String)
			m_strNormDescr = Value
		End Set
	End Property
	''
	'' Eventi
	''
	Public Sub OnDragDropCreateSplinedShaft(ByVal pDragDropHook As Object)
		' Drop handler: resolves the host application, refuses to start while other host dialogs
		' are open, checks the licence, and only then opens the dialog.
		Dim cIPROLic As IPROMain.IPROLic = New IPROMain.IPROLic
		Dim m_lngVerLic As Long = 0
		Dim m_lngLic As Long = 0
		Dim m_bLic As Boolean = False
		'
		''
		'' Licenza
		''
		Dim objApplication As Object
		objApplication = pDragDropHook.application
		' N.B. Il cast su IZBaseApp non funziona
		'
		m_objPage = pDragDropHook.page
		'
		Dim cGOIPROD As IPROGetICOpenDialogs.GetICOpenWindows
		Dim lProcID As Integer
		'
		m_cIZBaseApp = Nothing
		' ZIronCADApp is tried first and ZInovateApp is the fallback, with both failures
		' swallowed. If neither resolves, m_cIZBaseApp stays Nothing and GetProcessID below
		' throws.
		Try
			m_cIZBaseApp = objApplication.ZIronCADApp
		Catch ex As Exception
		End Try
		Try
			If m_cIZBaseApp Is Nothing Then
				m_cIZBaseApp = objApplication.ZInovateApp
			End If
		Catch ex As Exception
		End Try
		lProcID = m_cIZBaseApp.GetProcessID
		'
		cGOIPROD = New IPROGetICOpenDialogs.GetICOpenWindows
		' Exits silently while any dialog of the host process is still open.
		If cGOIPROD.AreAllDialogsClosed(lProcID) = False Then
			Exit Sub
		End If
		''
		If cIPROLic.IsIronCADAddinVersion = True Then
			'' IronCAD AddIn
			''
			cIPROLic.SilentMode = False
			''
			Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
				' Only the PROXT and PRODBX add-in licence types enable the command. Any other
				' result leaves m_bLic False.
				Case IPROMain.IPROLic.LicenseAddinType.PROXT, IPROMain.IPROLic.LicenseAddinType.PRODBX
					m_bLic = True
			End Select
		Else
			'' IronCAD old style
			''
			cIPROLic.SilentMode = True
			' verifyLicense returns a value and also writes m_lngVerLic by reference.
			m_lngLic = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", m_lngVerLic)
			' The check passes only when the returned value minus the value written back equals
			' the fixed constant. Any other result leaves the dialog unopened.
			If (m_lngLic - m_lngVerLic) <> 15061985 Then
				'N.B. TUTORIAL LICENCE
				m_bLic = False
			Else
				m_bLic = True
			End If
		End If
		''
		' Libera oggetti
		'
		cIPROLic = Nothing
		''
		'' Dialogo
		''
		If m_bLic = True Then ShowSplinedShaftDialog(pDragDropHook)
	End Sub

	''' <summary>The placement and the dialog that follow a passed licence check.</summary>
	Friend Sub ShowSplinedShaftDialog(ByVal pDragDropHook As Object)
			' Sets the placement for a new shaft and opens the dialog in create mode.
			Dim objApplication As Object
			Dim tempForm As dlgSplinedShaft
			Dim hwnd As Integer
			Dim wnd As Win32HWNDWrapper
			'
			m_cVecPos = New ICVector4d
			m_cVecRot = New ICVector4d
			'' Punto di inserimento
			''
			m_cVecPos.X = pDragDropHook.HitPointX(1)
			' Index 1 takes the first hit point of the drop.
			m_cVecPos.Y = pDragDropHook.HitPointY(1)
			m_cVecPos.Z = pDragDropHook.HitPointZ(1)
			''
			'' Orientamento di inserimento
			''
			m_cVecRot.SetPosition(0, 0, 0)
			m_dRotAngle = 0
			'
			objApplication = pDragDropHook.page
			'
			''
			'' Apre dialogo
			''
			objApplication = pDragDropHook.application
			' The host window handle is wrapped so the dialog is owned by the host window.
			hwnd = objApplication.hwnd
			wnd = New Win32HWNDWrapper(New IntPtr(hwnd))
			tempForm = New dlgSplinedShaft
			tempForm.OnEdit = False
			tempForm.SplinedShaft = Me
			' Show is modeless, so this returns at once and the dialog drives the building through
			' this object.
			tempForm.Show(wnd)
	End Sub
	''
	Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
		' Edit handler for an existing shaft. It runs the same licence check as the drop, but
		' without the open-dialog test.
		Dim cIPROLic As IPROMain.IPROLic = New IPROMain.IPROLic
		Dim m_lngVerLic As Long = 0
		Dim m_lngLic As Long = 0
		Dim m_bLic As Boolean = False
		'
		''
		'' Licenza
		''
		Dim objApplication As Object
		objApplication = objPart.application
		' N.B. Il cast su IZBaseApp non funziona
		'
		m_cIZBaseApp = Nothing
		Try
			m_cIZBaseApp = objApplication.ZIronCADApp
		Catch ex As Exception
		End Try
		Try
			If m_cIZBaseApp Is Nothing Then
				m_cIZBaseApp = objApplication.ZInovateApp
			End If
		Catch ex As Exception
		End Try
		''
		If cIPROLic.IsIronCADAddinVersion = True Then
			'' IronCAD AddIn
			''
			cIPROLic.SilentMode = False
			''
			Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
				Case IPROMain.IPROLic.LicenseAddinType.PROXT, IPROMain.IPROLic.LicenseAddinType.PRODBX
					m_bLic = True
			End Select
		Else
			'' IronCAD old style
			''
			cIPROLic.SilentMode = True
			m_lngLic = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", m_lngVerLic)
			If (m_lngLic - m_lngVerLic) <> 15061985 Then
				'N.B. TUTORIAL LICENCE
				m_bLic = False
			Else
				m_bLic = True
			End If
		End If
		''
		If m_bLic = False Then
			Exit Sub
		End If
		''
		m_objShapePart = objPart
		' The edited part becomes m_objShapePart, and its page replaces any earlier one.
		m_objPage = m_objShapePart.page
		'
		GetData(m_objShapePart)
		GetBOMInformation()
		'
		m_cVecPos = New ICVector4d
		m_cVecRot = New ICVector4d
		Dim dPosX As Double, dPosY As Double, dPosZ As Double
		Dim dRotX As Double, dRotY As Double, dRotZ As Double
		' The current placement is stored so the same position and rotation are available for a
		' rebuild.
		Call GetShapePosition(m_objShapePart, dPosX, dPosY, dPosZ)
		Call GetShapeRotation(m_objShapePart, dRotX, dRotY, dRotZ, m_dRotAngle)
		m_cVecPos.SetPosition(dPosX, dPosY, dPosZ)
		m_cVecRot.SetPosition(dRotX, dRotY, dRotZ)
		'
		Dim tempForm As dlgSplinedShaft
		Dim hwnd As Integer
		Dim wnd As Win32HWNDWrapper
		objApplication = m_objPage.application
		'
		hwnd = objApplication.hwnd
		wnd = New Win32HWNDWrapper(New IntPtr(hwnd))
		tempForm = New dlgSplinedShaft
		' OnEdit True tells the dialog an existing part is being changed.
		tempForm.OnEdit = True
		tempForm.SplinedShaft = Me
		tempForm.Show(wnd)
	End Sub

	''
	'' Metodi
	''
	Public Function Create() As Boolean
		' Adds a new compound part under the scene root's history, places it, and builds the shaft
		' inside it.
		Dim scenutils As SceneUtils = New SceneUtils
		Dim objHistory As Object
		Dim objTempShape As Object
		Dim bRet As Boolean
		'
		objTempShape = m_objPage.shape
		'
		' Get the history
		objHistory = scenutils.GetShapeHistory(objTempShape)
		'
		' Create the shape
		m_objShapePart = objHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.triCompoundShape).Add
		'
		' Modify shape position/orientation
		SetShapePosition(m_objShapePart, m_cVecPos.X, m_cVecPos.Y, m_cVecPos.Z)
		' Placement is applied to the outer part. CreateComponent then pins the profile shape at
		' the part's origin, so moving the part moves everything.
		SetShapeRotation(m_objShapePart, m_cVecRot.X, m_cVecRot.Y, m_cVecRot.Z, m_dRotAngle)
		'
		bRet = CreateInPart()
		scenutils = Nothing
		''
		m_cIZElement = XformShapeToIZElement(m_objShapePart)
		''
		Create = bRet
	End Function
	'
	Public Function CreateInPart() As Boolean
		' Rebuilds the contents of m_objShapePart. The UI behaviour and add-on are removed first,
		' the old profile shape is deleted, the new one is built, and behaviour and BOM data are
		' restored at the end. The return value is the validity of the new extrusion.
		ResetBehavior(m_objShapePart)
		Dim scenutils As SceneUtils = New SceneUtils
		' Without this deletion, every rebuild would add another profile shape next to the old
		' one.
		Dim obj As Object = GetIShapeShaft()
		If obj IsNot Nothing Then
			scenutils.DeleteShape(obj)
		End If
		scenutils = Nothing
		''
		Dim bRet As Boolean = CreateComponent()
		SetData(m_objShapePart)
		' The page is updated before the behaviour and BOM data are set.
		m_objShapePart.Page.Update()
		SetBehavior(m_objShapePart, CLASS_ID)
		''
		setBOMInformations()
		''
		CreateInPart = bRet
	End Function

	''' <summary>
	''' Creates the extruded profile shape inside the part's history and returns whether the extrude
	''' element is valid.
	''' </summary>
	Private Function CreateComponent() As Object
		''
		'' Creazione Componenti
		''
		Dim objHistory As Object
		'
		'Get the history
		objHistory = m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
		' Create the shape
		Dim objCompShape1 As Object
		' Crea controno
		objCompShape1 = objHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add
		' Nome
		objCompShape1.Name = My.Resources.SN_SPLINEDSHAFT
		' Altezza
		Dim objHeightShapeVar As Object
		objHeightShapeVar = objCompShape1.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Add
		' Slot 1 = "SplinedShaft" is the marker GetIShapeShaft searches for. Changing it leaves
		' old profiles undeleted on rebuild.
		objHeightShapeVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value = "SplinedShaft"
		''
		Call SetShapeAnchorPosition(objCompShape1, 0, 0, 0)
		Call SetShapePosition(objCompShape1, 0, 0, 0)
		Dim cIZExtrude As ICApiIronCAD.IZElement = XformShapeToIZElement(objCompShape1)
		' The element is cast to an extrude feature to reach the cross-section that CreateProfile
		' draws into.
		Dim extrude_feat As ICApiIronCAD.IZExtrudeFeature = cIZExtrude
		'
		Call SetShapePosition(objCompShape1, 0, 0, 0)
		CreateProfile(extrude_feat.CrossSection)
		' Sweep
		Dim objSweepComp As Object
		' The sweep component carries the extrusion distance. Its edit handles are switched off.
		objSweepComp = objCompShape1.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
		' Rimozione handle di edit
		objSweepComp.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
		' Distanza
		Dim dist1 As Double
		' The length is converted from m_iUnit to scene units before it becomes the extrude
		' distance.
		dist1 = ConvertToSceneUnit(m_objPage, m_dblLength, m_iUnit)
		objSweepComp.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triExtrudeDistUp).Value = dist1
		' Size Box
		Dim sizeboxcomp As Object
		sizeboxcomp = objCompShape1.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSizeBox).Item(1)
		sizeboxcomp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
		sizeboxcomp.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.triDisplayType).Value = IronCADCOMInterop.EyeSizeboxDisplayTypes.triHandles
		' Aggiorna Shape
		objCompShape1.Update()
		' Update and then ResetSizeBox, so the size box fits the new geometry. GetData later reads
		' the length from this size box height.
		objCompShape1.ResetSizeBox()
		'
		CreateComponent = cIZExtrude.GetStateStatus(ICApiIronCAD.eZElementState.Z_VALID)
	End Function
	'
	Public Function setBOMInformations() As Boolean
		' Writes part number, description, name, custom properties, material and density to the
		' part. It returns True even when the guarded blocks fail.
		Dim strPartName As String = ""
		''
		' Part Number
		''
		If m_iAutoPartNumber = 1 Then
			'
		Else
			' Example: schema "SS-<N>-<Dmax>" with 6 teeth and DMax 28 gives "SS-6-28". With
			' prefix "P" the part number becomes "PSS-6-28", while the part name keeps "SS-6-28".
			If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
				m_strCode = evaluateSchemaExpression(m_strPNSchema)
				strPartName = m_strCode
				If m_bUsePNPrefix Then
					m_strCode = m_strPNPrefix & m_strCode
				End If
			End If
			If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
				m_strDescr = evaluateSchemaExpression(m_strDescrSchema)
			End If
		End If
		''
		' PartName Mode
		''
		If m_iPartNameMode = 1 Then
			' With mode 1 and an empty description, the name is left unchanged because of the
			' empty-name test below.
			strPartName = m_strDescr
		End If
		''
		If strPartName <> "" Then
			' Mode 2 leaves names alone. Otherwise the part and each of its links, counted from 1,
			' get the same name.
			If m_iPartNameMode <> 2 Then
				m_objShapePart.name = strPartName
				' Links (ICAD 2012)
				Dim objLinks As Object
				objLinks = m_objShapePart.Links
				'
				If objLinks IsNot Nothing Then
					For il01 As Integer = 1 To objLinks.Count
						objLinks.Item(il01).Name = strPartName
					Next
				End If
			End If
		End If

		''
		'' BOM
		''
		If m_cIZElement Is Nothing Then
			' Wraps the part when Create has not yet set the element.
			m_cIZElement = XformShapeToIZElement(m_objShapePart)
		End If
		'
		Dim cIZPart As ICApiIronCAD.IZPart
		Dim cIZCustomPropMgr As ICApiIronCAD.IZCustomPropMgr
		'
		cIZPart = m_cIZElement
		'
		cIZPart.BOMDescription = m_strDescr
		cIZPart.BOMPartNumber = m_strCode
		cIZPart.IncludedInBOM = m_bAddToBOM
		''
		' Custom Data
		''
		If m_tDCustoms Is Nothing Then
			' A missing array gets 26 slots, so the fixed writes to slots 0 to 5 below stay in
			' range.
			ReDim m_tDCustoms(25)
		End If

		cIZCustomPropMgr = Nothing
		Try
			Dim cTotProp As Integer
			cIZCustomPropMgr = m_cIZElement.GetCustomPropMgr(True)
			' Cancella le custom properties
			cTotProp = cIZCustomPropMgr.Count
			For ilp01 As Integer = 1 To cTotProp
				cIZCustomPropMgr.RemoveAt(1)
			Next
			'
			' Inserisce le custom properties standard
			cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_DIAM_MAX, m_dblDMax, True)
			cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_DIAM_MIN, m_dblDMin, True)
			cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_TEETH_NUM, m_iNumDenti, True)
			cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_TOOTH_LENGTH, m_dblLDente, True)
			cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)
			If m_dblDExt > 0 Then
				cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_DIAM_EXT, m_dblDExt, True)
			End If
			'
			m_tDCustoms(0).strTitle = My.Resources.CUSTOM_DIAM_MAX
			' Slots 0 to 4 always mirror the standard properties, which keeps them out of the user
			' loop below.
			m_tDCustoms(0).strValue = m_dblDMax
			m_tDCustoms(1).strTitle = My.Resources.CUSTOM_DIAM_MIN
			m_tDCustoms(1).strValue = m_dblDMin
			m_tDCustoms(2).strTitle = My.Resources.CUSTOM_TEETH_NUM
			m_tDCustoms(2).strValue = m_iNumDenti
			m_tDCustoms(3).strTitle = My.Resources.CUSTOM_TOOTH_LENGTH
			m_tDCustoms(3).strValue = m_dblLDente
			m_tDCustoms(4).strTitle = My.Resources.CUSTOM_MATERIAL
			m_tDCustoms(4).strValue = m_strMaterial
			If m_dblDExt > 0 Then
				' If slot 5 holds a different user property, the array grows by one and that entry
				' moves to the end before slot 5 is overwritten. Example: 26 slots with "Finish"
				' in slot 5 become 27 slots, with "Finish" in slot 26.
				If m_tDCustoms(5).strTitle <> "" AndAlso m_tDCustoms(5).strTitle <> My.Resources.CUSTOM_DIAM_EXT Then
					ReDim Preserve m_tDCustoms(m_tDCustoms.Length)
					m_tDCustoms(m_tDCustoms.Length - 1) = m_tDCustoms(5)
				End If
				m_tDCustoms(5).strTitle = My.Resources.CUSTOM_DIAM_EXT
				m_tDCustoms(5).strValue = m_dblDExt
			End If
			' Inserisce le custom properties utente
			If m_tDCustoms IsNot Nothing Then
				If m_tDCustoms.Length > 0 Then
					For ila01 As Integer = 0 To m_tDCustoms.Length - 1
						' Standard titles, empty titles and empty values are skipped, so only user
						' entries are added.
						If Not (m_tDCustoms(ila01).strTitle = My.Resources.CUSTOM_DIAM_MAX _
							Or m_tDCustoms(ila01).strTitle = My.Resources.CUSTOM_DIAM_MIN _
							Or m_tDCustoms(ila01).strTitle = My.Resources.CUSTOM_TEETH_NUM _
							Or m_tDCustoms(ila01).strTitle = My.Resources.CUSTOM_TOOTH_LENGTH _
							Or m_tDCustoms(ila01).strTitle = My.Resources.CUSTOM_MATERIAL _
							Or m_tDCustoms(ila01).strTitle = My.Resources.CUSTOM_DIAM_EXT _
							) _
							AndAlso m_tDCustoms(ila01).strTitle <> "" AndAlso m_tDCustoms(ila01).strValue <> "" Then
							cIZCustomPropMgr.AddCustomProp(m_tDCustoms(ila01).strTitle, m_tDCustoms(ila01).strValue, True)
						End If
					Next
				End If
			End If
			' Parameters
			SetData(m_objShapePart)
		Catch ex As Exception

		End Try
		''
		Dim objIZPartProperty As ICApiIronCAD.IZPartProperty
		Try
			' The current density is read first so it can be written back when no density is set.
			objIZPartProperty = m_cIZElement
			Dim dDensCur As Double
			dDensCur = objIZPartProperty.MassDensity
			' Material
			Try
				' Val takes the leading number of the API version string. The material name is set
				' only from version 10 on, and failures are ignored.
				If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
					objIZPartProperty.SetMaterialName(m_strMaterial, False)
				End If
			Catch ex As Exception

			End Try
			' Density
			If m_dblDensity > 0 Then
				' Example: a density of 7.85 is written as 7850.
				objIZPartProperty.MassDensity = m_dblDensity * 1000
			Else
				objIZPartProperty.MassDensity = dDensCur
			End If
		Catch ex As Exception

		End Try
		''
		setBOMInformations = True
	End Function
	'
	Private Function GetBOMInformation() As Boolean
		' Loads BOM fields, custom properties and the material name from m_objShapePart into the
		' fields. It returns True only if the outer block completes.
		GetBOMInformation = False
		''
		Try
			Dim cIZElement As ICApiIronCAD.IZElement
			Dim cIZPart As ICApiIronCAD.IZPart
			Dim cIZPropMgr As ICApiIronCAD.IZCustomPropMgr
			'
			cIZElement = XformShapeToIZElement(m_objShapePart)
			cIZPart = cIZElement
			'
			m_cIZElement = cIZElement
			m_strDescr = cIZPart.BOMDescription					' Descrizione
			m_strCode = cIZPart.BOMPartNumber						' Part Number
			m_bAddToBOM = cIZPart.IncludedInBOM					' Esclusione dalla BOM
			''
			' Dati Personalizzati
			''
			Try
				cIZPropMgr = cIZElement.GetCustomPropMgr(True)
				ReDim m_tDCustoms(25)
				Dim ilp01 As Integer
				Dim propNameTemp As String
				Dim propValueTemp As Object
				' 26 slots are the default. More than 25 properties gives Count + 5 slots, for
				' example 30 properties give 36 slots.
				If cIZPropMgr.Count > 25 Then
					ReDim m_tDCustoms(cIZPropMgr.Count + 5)
				End If
				''
				For ilp01 = 0 To cIZPropMgr.Count - 1
					propNameTemp = ""
					propValueTemp = Nothing
					' GetAt is zero-based and fills name and value by reference. A Nothing value
					' throws at ToString, and the catch then keeps only the entries already
					' copied.
					cIZPropMgr.GetAt(ilp01, propNameTemp, propValueTemp)
					m_tDCustoms(ilp01).strTitle = propNameTemp
					m_tDCustoms(ilp01).strValue = propValueTemp.ToString
				Next
			Catch ex As Exception
			End Try
			''
			'' Material and Density
			''

			Dim cIZPartProperty As ICApiIronCAD.IZPartProperty
			'
			Try
				cIZPartProperty = m_cIZElement
				Dim bProperty As Boolean
				' The material is returned by reference and replaces the value GetData read from
				' slot 12.
				cIZPartProperty.GetMaterialName(m_strMaterial, bProperty)
			Catch ex As Exception

			End Try

			GetBOMInformation = True
		Catch ex As Exception

		End Try
	End Function
	''
	Private Function evaluateSchemaExpression(ByVal strExpr As String) As String
		' Replaces each placeholder with its field. Numbers use default string conversion, and
		' matching is case-sensitive. An empty schema yields an empty string.
		Dim strResult As String
		'
		strResult = strExpr
		If strResult <> "" Then
			strResult = strResult.Replace("<Dmin>", m_dblDMin)
			strResult = strResult.Replace("<Dmax>", m_dblDMax)
			strResult = strResult.Replace("<M>", m_strMaterial)
			strResult = strResult.Replace("<N>", m_iNumDenti)
			strResult = strResult.Replace("<L>", m_dblLength)
			strResult = strResult.Replace("<X>", m_strXCode)
		End If
		evaluateSchemaExpression = strResult
	End Function
	''' <summary>
	''' Writes the parameters into the shape's first variable component, adding one when there is
	''' none.
	''' </summary>
	Private Sub SetData(ByVal objShape As Object)
		Dim objParameters As Object
		'
		If objShape.[Components](IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count = 0 Then
			objParameters = objShape.[Components](IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Add
		Else
			objParameters = objShape.[Components](IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
		End If
		'
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value = "SplinedShaft"
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value = m_dblDMax
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 3).Value = m_dblDMin
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 4).Value = m_dblDExt
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 5).Value = m_dblLDente
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 6).Value = m_iNumDenti
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 10).Value = m_strNorma
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 11).Value = m_strDataFile
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 12).Value = m_strMaterial
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 13).Value = m_strNormDescr
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value = m_iAutoPartNumber
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value = m_iPartNameMode
		objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit
	End Sub
	''
	Private Sub GetData(ByVal objShape As Object)
		' Reads the slots written by SetData. A part without a variable component leaves every
		' field unchanged.
		Dim bFound As Boolean
		Dim objParameters As Object
		'
		bFound = objShape.[Components](IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count > 0
		If bFound Then
			objParameters = objShape.[Components](IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
			m_dblDMax = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value
			m_dblDMin = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 3).Value
			m_dblDExt = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 4).Value
			m_dblLDente = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 5).Value
			m_iNumDenti = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 6).Value
			m_strNorma = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 10).Value
			m_strDataFile = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 11).Value
			m_strMaterial = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 12).Value
			m_strNormDescr = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 13).Value
			m_iAutoPartNumber = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 20).Value
			m_iPartNameMode = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 21).Value
			m_iUnit = objParameters.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 50).Value
			'
			If m_iUnit = 0 Then
				' A stored unit of 0 is treated as millimetres.
				m_iUnit = UnitUtils.ICUnit.ICU_Millimeter
			End If
			' Lunghessa Shape
			Dim obj As Object
			obj = GetIShapeShaft()
			If obj IsNot Nothing Then
				'
				m_dblLength = obj.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSizeBox).Item(1).Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.triHeight).Value
				' The length is rounded to the host dialog precision.
				m_dblLength = Math.Round(m_dblLength, m_objPage.application.dialogprecision)
			End If
		End If
	End Sub
	''
	Private Function GetIShapeShaft() As Object
		' Walks the part's history from last to first and returns the most recently added shape
		' whose first variable component has "SplinedShaft" in name slot 1. It returns Nothing
		' when no shape matches.
		Dim objIshape As Object = Nothing
		'
		Dim scenutils As SceneUtils = New SceneUtils
		Dim objHistory As Object
		'
		' Gets the History
		objHistory = scenutils.GetShapeHistory(m_objShapePart)
		Dim shapes As Object = objHistory.Shapes
		Dim shapecount As Integer = shapes.Count
		For ilp As Integer = shapecount To 1 Step -1
			Dim shape_temp As Object
			shape_temp = shapes.Item(ilp)
			If shape_temp IsNot Nothing Then
				If shape_temp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).count > 0 Then
					If shape_temp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value = "SplinedShaft" Then
						objIshape = shape_temp
						Exit For
					End If
				End If
			End If
		Next
		'
		GetIShapeShaft = objIshape
	End Function
	''
	Private Sub CreateProfile(ByVal cIZProfile As ICApiIronCAD.IZProfile)
		' Center point 
		Dim dblCenPt(1) As Double
		Dim dblLin1(1) As Double
		Dim dblLin2(1) As Double
		' Calcola tutti i parametri
		Dim dRd As Double = ConvertToSceneUnit(m_objPage, m_dblDMin / 2, m_iUnit)
		Dim dRe As Double = ConvertToSceneUnit(m_objPage, m_dblDMax / 2, m_iUnit)
		' The converted radii are the values actually used for drawing: dApiDen for the root and
		' dApePof for the tip.
		Dim dApiDen As Double = ConvertToSystemUnits(m_objPage, dRd)
		Dim dApePof As Double = ConvertToSystemUnits(m_objPage, dRe)
		' dAg is the angle, in degrees, that the tooth width spans on the root circle,
		' 2·asin(width/DMin). dAe is the same on the tip circle. dBg is the root gap left per
		' tooth, and dADen is half the difference, the angular offset of each flank.
		Dim dAg As Double = Math.Asin(m_dblLDente / m_dblDMin) * 180 / Math.PI * 2
		Dim dBg As Double = (360 - dAg * m_iNumDenti) / m_iNumDenti
		Dim dAe As Double = Math.Asin(m_dblLDente / m_dblDMax) * 180 / Math.PI * 2
		Dim dBe As Double = (360 - dAg * m_iNumDenti) / m_iNumDenti
		' Example: DMin 23, DMax 26, width 6, 6 teeth give dAg about 30.25, dAe about 26.68, dBg
		' 29.75 and dADen about 1.78. One tooth step dADen+dAe+dADen+dBg sums to 60 degrees, which
		' is 360/N.
		Dim dADen As Double = (dAg - dAe) / 2
		Dim dX As Double
		Dim dY As Double
		' Starting at half a gap means the last root arc ends at dBg/2 + 360, closing the profile
		' on its first point.
		Dim dDeg As Double = dBg / 2
		' Each tooth is drawn as: flank line up, tip arc, flank line down, root arc, with dDeg
		' advancing after each piece.
		For ii As Integer = 0 To m_iNumDenti - 1
			'
			MovePointAtDistanceAndAngle(0, 0, dApiDen, dDeg, dX, dY)
			dblLin1(0) = dX
			dblLin1(1) = dY
			'
			dDeg += dADen
			'
			MovePointAtDistanceAndAngle(0, 0, dApePof, dDeg, dX, dY)
			dblLin2(0) = dX
			dblLin2(1) = dY
			' Linea Fianchetto Dente
			cIZProfile.CreateLine(dblLin1, dblLin2, 2)
			' The arcs take their angles in radians, hence the conversion from degrees.
			cIZProfile.CreateArc(dblCenPt, dApePof, dDeg * Math.PI / 180, (dDeg + dAe) * Math.PI / 180, 1)
			'
			dDeg += dAe
			'
			MovePointAtDistanceAndAngle(0, 0, dApePof, dDeg, dX, dY)
			dblLin1(0) = dX
			dblLin1(1) = dY
			'
			dDeg += dADen
			'
			MovePointAtDistanceAndAngle(0, 0, dApiDen, dDeg, dX, dY)
			dblLin2(0) = dX
			dblLin2(1) = dY
			' Linea Fianchetto Vano
			cIZProfile.CreateLine(dblLin1, dblLin2, 2)
			cIZProfile.CreateArc(dblCenPt, dApiDen, dDeg * Math.PI / 180, (dDeg + dBg) * Math.PI / 180, 1)
			'
			dDeg += dBg
		Next
		'
		If m_dblDExt > 0 Then
			' The optional outer circle is a separate closed loop, drawn after the teeth.
			Dim dRe1 As Double = ConvertToSceneUnit(m_objPage, m_dblDExt / 2, m_iUnit)
			Dim dApePof1 As Double = ConvertToSystemUnits(m_objPage, dRe1)
			cIZProfile.CreateCircle(dblCenPt, dApePof1, 3)
		End If
	End Sub
	''
	Private Sub SetBehavior(ByVal objShape As Object, ByVal strClassID As String)
		' Makes a double-click run the add-on and blocks moving the shape. Existing behaviour and
		' add-on components are reused, and the class id is stored so the host finds this class.
		Dim objBehavior As Object
		If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
			objBehavior = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).Add
		Else
			objBehavior = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).Item(1)
		End If
		objBehavior.Variable(IronCADCOMInterop.EyeBehaviorComponentVariables.triDoubleClickEvent).Value = IronCADCOMInterop.EyeEventActions.triExecuteAddOn
		objBehavior.Variable(IronCADCOMInterop.EyeBehaviorComponentVariables.triMoveControl).Value = IronCADCOMInterop.EyeMoveBehaviorTypes.triNoMove
		Dim objAddOn As Object
		If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triAddOn).Count = 0 Then
			objAddOn = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triAddOn).Add
		Else
			objAddOn = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triAddOn).Item(1)
		End If
		objAddOn.Variable(IronCADCOMInterop.EyeAddOnComponentVariables.triClassID).Value = strClassID
	End Sub
	''
	Private Sub ResetBehavior(ByVal objShape As Object)
		' Removes the first UI-behaviour and add-on component. CreateInPart calls this before a
		' rebuild and SetBehavior afterwards.
		Dim objBehavior As Object
		Dim objAddOn As Object
		If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).Count > 0 Then
			objBehavior = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).Item(1)
			objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).remove(objBehavior)
		End If
		If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.[triAddOn]).Count > 0 Then
			objAddOn = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.[triAddOn]).Item(1)
			objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.[triAddOn]).remove(objAddOn)
		End If
	End Sub
End Class
