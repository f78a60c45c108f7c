' Models one bevel gear for IronCAD and keeps its parameters in numbered slots on the first
' variable component of a part shape. The constructor that takes a shape calls GetData and then
' GetBOMInformation. GetData loads the gear values from the shape's double and string slots, and
' GetBOMInformation loads the BOM fields, custom properties and material from the part's
' IZElement. Create and CreateInPart delete the part's existing features and then call
' CreateComponent, which builds the toothed loft, the recess cut, the hub and the bore hole in
' that order. setBOMInformations then writes the name, BOM data, custom properties, slot data and
' density back to the part. Every builder reads m_objShapePart.page to convert stored dimensions
' from m_iUnit into scene units, so that field must be set first.
Option Strict Off
Option Explicit On
Imports interop.ICApiIronCAD
Imports ICAOCommon.UnitUtils

'-----------------------------------------------------------------------------------------------------------
'--- This class contains the information of a Bevel
'-----------------------------------------------------------------------------------------------------------
<System.Runtime.InteropServices.Guid("3A81FB63-9A2B-4C40-BBAF-C142D4EB9DFE")>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)>
<System.Runtime.InteropServices.ProgId("PROGear.Bevel")>
Public Class Bevel
    ''' <summary>
    ''' Most dimensional fields below are held in the unit named by m_iUnit and are converted to
    ''' scene units only while geometry is built. SetData and GetData map them one to one onto
    ''' double slots of the first variable component.
    ''' </summary>
    Private m_intZ As Integer '- Number of teeth
Private m_dblM As Double '- Spur modul
Private m_dblD As Double '- Primitive diameter
Private m_dblDa As Double '- Head diameter
Private m_dblAp As Double '- Angle pressure (Radiant)
Private m_dblI As Double '- Gear ratio
Private m_dblB As Double '- Teeth width
Private m_dblS As Double '- Recess Height
Private m_dblV As Double '- Intersection Height
    ''' <summary>
    ''' SetData does not persist this value and GetData does not load it. It enters only through
    ''' AltezzaIntersezioneAssoc. It is the negative x of the first point of the cone-angle
    ''' calculation in all three geometry builders.
    ''' </summary>
    Private m_dblV1 As Double '- Intersection Height of the assoc. Spur or Bevel
Private m_dblForo As Double '- Hole Diameter
Private m_dblAltTot As Double '- Total height
Private m_dblDMozzo As Double '- Hub Diameter
Private m_dblHMozzo As Double '- Hub Height
Private m_lIDRatio As Long '- Transmission Ratio ID
    ''' <summary>
    ''' Held as a Double even though the prefix suggests otherwise. GetData reads it from double
    ''' slot 20, and AssociatePartID converts it with CLng. SetData never writes slot 20; only
    ''' SetAssociateBevel changes the stored link.
    ''' </summary>
    Private m_lIDAssBevel As Double '- Associate Bevel gear 
    Private m_lIDRecord1 As Long '- Record 1 from dimensiontable
    Private m_lIDRecord2 As Long '- Record 2 from dimensiontable
    Private m_strTable As String '- Name of dimensiontable
    Private m_bIsCorona As Boolean '- Corona dentata ?
    ''' <summary>
    ''' Not kept in any slot. setBOMInformations multiplies it by 1000 when it is positive and
    ''' otherwise reassigns the part's current density.
    ''' </summary>
    Private m_dblDensity As Double '- Density

    '- Bevel Gear Properties
    Private m_iDINFormat As Integer  '- DIN format
''' <summary>
''' Written to and read from double slot 0, the same slot that GetIDType reads directly from a
''' shape.
''' </summary>
Private m_lIDType As Double '- Gear Type
Private m_lngCompID As Long '- Unique ID Component
Private m_strPartNumber As String '- BOM Info
Private m_strDescr As String '- BOM Info
Private m_strMaterial As String '- Material
Private m_strDesCode As String
Private m_strDataFile As String '- Store file for auto-length
Private m_bAddToBOM As Boolean '- Add Part To BOM
Private m_bUsePNPrefix As Boolean '- Use initials before Part Number 
Private m_strPNPrefix As String '- Prefix
Private m_iAutoPartNumber As Integer '- Flag Part. Number
''' <summary>
''' setBOMInformations tests only 1, which names the part from the description, and 2, which skips
''' renaming. Any other value names the part from the part number.
''' </summary>
Private m_iPartNameMode As Integer '- 0=PartNumber,1=Description,2=None
''' <summary>
''' Entries with a null or empty title are skipped when properties are written back. When the array
''' has never been filled, it is created with 26 empty entries.
''' </summary>
Private m_tDCustoms() As tCustomData '- Array Custom Data

    Private m_bFastMode As Boolean '- Fast mode activated if True
    ''' <summary>
    ''' Copied from the shape by GetData. It is written back to the shape at the end of both
    ''' CreateComponent and setBOMInformations.
    ''' </summary>
    Private m_bAuthoredState As Boolean ' Flag for V17
Private m_objShapePart As Object '- Ishape of Part
    ''' <summary>
    ''' Nothing until setBOMInformations or GetBOMInformation converts the shape through
    ''' Utils.XformShapeToIZElement. IZElementPart returns this field as it stands.
    ''' </summary>
    Private m_cIZElement As IZElement = Nothing
    ''' <summary>
    ''' Stored in double slot 50. GetData replaces a stored 0 with millimetres, so a shape that
    ''' lacks this slot value loads as millimetres.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit
'- Unique class id
Private Const CLASS_ID As String = "{3A81FB63-9A2B-4C40-BBAF-C142D4EB9DFE}"

''' <summary>
''' Leaves every field at its default, including m_iUnit and m_objShapePart. The caller must fill
''' the properties before Create or CreateInPart builds geometry from them.
''' </summary>
Public Sub New()
MyBase.New()
End Sub

''' <summary>
''' Order matters here. GetBOMInformation converts m_objShapePart to an IZElement, so the field must
''' be assigned first. GetData runs before it so that the geometry fields are loaded even if the BOM
''' read later fails silently.
''' </summary>
Public Sub New(ByVal objShapePart)
MyBase.New()
m_objShapePart = objShapePart
GetData(m_objShapePart)
        GetBOMInformation()
End Sub
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set
    End Property
    Public Property IsCorona() As Boolean
        Get
            Return m_bIsCorona
        End Get
        Set(ByVal Value As Boolean)
            m_bIsCorona = Value
        End Set
    End Property
    Public ReadOnly Property AssociatePartID() As Long
        Get
            ' CLng rounds the stored Double to the nearest whole number, so a fractional ID stored
            ' in slot 20 is rounded rather than truncated.
            Return CLng(m_lIDAssBevel)
        End Get
    End Property
    Public Property LarghezzaDentatura() As Double
        Get
            Return m_dblB
        End Get
        Set(ByVal Value As Double)
            m_dblB = Value
        End Set
    End Property
    Public Property AltezzaScavo() As Double
        Get
            Return m_dblS
        End Get
        Set(ByVal Value As Double)
            m_dblS = Value
        End Set
    End Property
    Public Property AltezzaIntersezione() As Double
        Get
            Return m_dblV
        End Get
        Set(ByVal Value As Double)
            m_dblV = Value
        End Set
    End Property
    Public Property AltezzaIntersezioneAssoc() As Double
        Get
            Return m_dblV1
        End Get
        Set(ByVal Value As Double)
            m_dblV1 = Value
        End Set
    End Property
Public Property NumeroDenti() As Integer
Get
NumeroDenti = m_intZ
End Get
Set(ByVal Value As Integer)
' A zero or negative value is ignored and the previous count is kept. GetData writes the field
' directly and so bypasses this check.
If Value > 0 Then m_intZ = Value
End Set
End Property
Public Property RapportoTrasmissione() As Double
Get
' The geometry builders compare this ratio with 1. Above 1 they shorten the minimum profile length
' by one module. Below 1 they shorten the maximum length by a quarter module, and CreateRecesses
' shortens its x span by half a module.
RapportoTrasmissione = m_dblI
End Get
Set(ByVal Value As Double)
' As with the tooth count, a value of zero or less leaves the previous ratio in place.
If Value > 0 Then m_dblI = Value
End Set
End Property

Public Property Modulo() As Double
Get
Modulo = m_dblM
End Get
Set(ByVal Value As Double)
m_dblM = Value
End Set
End Property
Public Property DiamPrimitivo() As Double
Get
DiamPrimitivo = m_dblD
End Get
Set(ByVal Value As Double)
m_dblD = Value
End Set
End Property
Public Property DiamTesta() As Double
Get
DiamTesta = m_dblDa
End Get
Set(ByVal Value As Double)
m_dblDa = Value
End Set
End Property

Public Property AngPressione() As Double
Get
AngPressione = m_dblAp
End Get
Set(ByVal Value As Double)
' Only positive angles are accepted. GetData stores slot 3 into the field without this check.
If Value > 0 Then m_dblAp = Value
End Set
End Property
Public Property DiamForo() As Double
Get
DiamForo = m_dblForo
End Get
Set(ByVal Value As Double)
m_dblForo = Value
End Set
End Property
Public Property AltezzaTotale() As Double
Get
AltezzaTotale = m_dblAltTot
End Get
Set(ByVal Value As Double)
m_dblAltTot = Value
End Set
End Property

Public Property DiametroMozzo() As Double
Get
DiametroMozzo = m_dblDMozzo
End Get
Set(ByVal Value As Double)
m_dblDMozzo = Value
End Set
End Property
Public Property AltezzaMozzo() As Double
Get
AltezzaMozzo = m_dblHMozzo
End Get
Set(ByVal Value As Double)
m_dblHMozzo = Value
End Set
End Property
Public Property RatioID() As Long
Get
RatioID = m_lIDRatio
End Get
Set(ByVal Value As Long)
m_lIDRatio = Value
End Set
End Property
    ''' <summary>
    ''' Not persisted in any slot. A value of 2 makes CreateBevelIShape tilt the small ring and the
    ''' inserted middle section, in a direction chosen by IsCorona.
    ''' </summary>
    Public Property DINFormat() As Integer
        Get
            DINFormat = m_iDINFormat
        End Get
        Set(ByVal Value As Integer)
            m_iDINFormat = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed to GearUtils.CreateSpurProfile for every ring section. When True, CreateComponent
    ''' also applies Utils.SetSurfaceFinishTeeth to the tooth shape. It is stored in double slot 30.
    ''' </summary>
    Public Property FastMode() As Boolean
Get
FastMode = m_bFastMode
End Get
Set(ByVal Value As Boolean)
m_bFastMode = Value
End Set
End Property
Public Property AuthoredState() As Boolean
Get
AuthoredState = m_bAuthoredState
End Get
Set(ByVal Value As Boolean)
m_bAuthoredState = Value
End Set
End Property

Public Property Density() As Double
Get
Density = m_dblDensity
End Get
Set(ByVal Value As Double)
' Nonpositive densities are rejected, which keeps the field at 0 when it was never set.
' setBOMInformations then keeps the part's own density.
If Value > 0 Then m_dblDensity = Value
End Set
End Property


''' <summary>
''' Stored in double slot 35 and consulted only by setBOMInformations when it names the shape and
''' its links.
''' </summary>
Public Property PartNameMode() As Integer
Get
PartNameMode = m_iPartNameMode
End Get
Set(ByVal Value As Integer)
m_iPartNameMode = Value
End Set
End Property

'- Get Shape Part
Public ReadOnly Property ShapePart() As Object
Get
Return m_objShapePart
End Get
End Property
    '- Get Component Part
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    '- Get/Set Unique ID Component
    Public Property CompUniqueID() As Long
Get
Return m_lngCompID
End Get
Set(ByVal Value As Long)
m_lngCompID = Value
End Set
End Property

'- Get/Set Component type
Public Property IDTypeComponent() As Double
Get
IDTypeComponent = m_lIDType
End Get
Set(ByVal Value As Double)
m_lIDType = Value
End Set
End Property
'- Get/Set Data-File
Public Property FileData() As String
Get
Return m_strDataFile
End Get
Set(ByVal Value As String)
m_strDataFile = Value
End Set
End Property

'- Get/Set Material
Public Property Material() As String
Get
Return m_strMaterial
End Get
Set(ByVal Value As String)
m_strMaterial = Value
End Set
End Property
'- Get/Set Desription code
Public Property CodeConf() As String
Get
Return m_strDesCode
End Get
Set(ByVal Value As String)
m_strDesCode = Value
End Set
End Property

'- Get/Set Part Number 
Public Property PartNumber() As String
Get
Return m_strPartNumber
End Get
Set(ByVal Value As String)
m_strPartNumber = Value
End Set
End Property
'- Get/Set Description 
Public Property Description() As String
Get
Return m_strDescr
End Get
Set(ByVal Value As String)
m_strDescr = Value
End Set
End Property
'---
'- Get/Set flag for adding part To BOM
'---
Public Property AddToBOM() As Boolean
Get
Return m_bAddToBOM
End Get
Set(ByVal Value As Boolean)
m_bAddToBOM = Value
End Set
End Property
Public Property AddPrefixTOPartNumber() As Boolean
Get
Return m_bUsePNPrefix
End Get
Set(ByVal Value As Boolean)
m_bUsePNPrefix = Value
End Set
End Property
Public Property PrefixPartNumber() As String
Get
Return m_strPNPrefix
End Get
Set(ByVal Value As String)
m_strPNPrefix = Value
End Set
End Property
Public Property PartNumberAuto() As Integer
Get
Return m_iAutoPartNumber
End Get
Set(ByVal Value As Integer)
m_iAutoPartNumber = Value
End Set
End Property
'---
'- Get/Set CustomData
'---
Public Property CustomData() As tCustomData()
Get
Return m_tDCustoms
End Get
Set(ByVal Value As tCustomData())
m_tDCustoms = Value
End Set
End Property
    ''' <summary>
    ''' Identifies a bevel part by the marker that SetData writes into string slot 1. Without a
    ''' variable component, or with another marker, the result stays at its default of False.
    ''' </summary>
    Public Function IsBevelShape(ByVal objShape) As Boolean
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 1).Value = "PROGears.Bevel" Then IsBevelShape = True
        End If
    End Function
    ''' <summary>
    ''' This and the other Get helpers below read straight from a shape's first variable component
    ''' and do not touch the fields. Each returns 0 or False when the shape has no variable
    ''' component.
    ''' </summary>
    Public Function GetTeethNumbers(ByVal objShape) As Integer

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            ' Double slot 1 holds the tooth count. With Option Strict Off, the Double is converted
            ' implicitly to the Integer result.
            GetTeethNumbers = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 1).Value
        End If

    End Function
    ''' <summary>
    ''' Double slot 10 holds the primitive diameter in the unit stored in slot 50, not in scene
    ''' units.
    ''' </summary>
    Public Function GetPrimitiveDiameter(ByVal objShape) As Double
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            GetPrimitiveDiameter = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 10).Value

        End If

    End Function
    ''' <summary>
    ''' Double slot 2 holds the module, again in the stored unit.
    ''' </summary>
    Public Function GetModule(ByVal objShape) As Double
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            GetModule = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 2).Value

        End If

    End Function
    ''' <summary>
    ''' Double slot 0 holds the component type ID, narrowed to Long on return.
    ''' </summary>
    Public Function GetIDType(ByVal objShape) As Long
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            GetIDType = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 0).Value

        End If

    End Function
    ''' <summary>
    ''' SetData stores CInt(m_bFastMode) here, which is -1 for True. Any nonzero value converts back
    ''' to True.
    ''' </summary>
    Public Function GetFastMode(ByVal objShape) As Boolean
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            GetFastMode = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 30).Value

        End If

    End Function
    ''' <summary>
    ''' Reads the link stored by SetAssociateBevel in double slot 20 and narrows it to Long.
    ''' </summary>
    Public Function GetAssociateBevelID(ByVal objShape) As Long
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            GetAssociateBevelID = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 20).Value

        End If

    End Function
    ''' <summary>
    ''' Resolves the slot 20 ID to an element of the active scene document, then maps that element
    ''' onto objShape's page and returns its instance shape. If there is no variable component, no
    ''' application is found, no element matches, or any step throws, nothing is assigned and the
    ''' result is Nothing.
    ''' </summary>
    Public Function GetAssociateBevelShape(ByVal objShape) As Object
        Dim objZIronCADApp As Object = Nothing
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            Dim idPart As Long = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 20).Value
            '- Get IronCAD application object (MCAD)
            Try
                ' The ZIronCADApp property is tried first. If accessing it throws, the code falls
                ' back to ZInovateApp inside the Catch block.
                objZIronCADApp = objShape.application.ZIronCADApp
            Catch ex As Exception
                If objZIronCADApp Is Nothing Then objZIronCADApp = objShape.application.ZInovateApp
            End Try
            If Not objZIronCADApp Is Nothing Then
                Try
                    Dim objIronCADApp As IZBaseApp
                    Dim objSceneDoc As IZSceneDoc
                    Dim objSceneDocUtils As IZSceneDocUtility
                    Dim objPartFasce As IZElement
                    objIronCADApp = objZIronCADApp
                    objSceneDoc = objIronCADApp.ActiveDoc
                    objSceneDocUtils = objSceneDoc
                    ' The stored Double ID is narrowed with CInt before GetElementById is called.
                    objPartFasce = objSceneDocUtils.GetElementById(CInt(idPart))
                    If Not objPartFasce Is Nothing Then
                        Dim objCurrentPartFasce As Object
                        ' Utils.XformIZElementToTShape maps the found element onto objShape's
                        ' page. Its instanceshape is what the caller receives.
                        objCurrentPartFasce = Utils.XformIZElementToTShape(objShape.page, objPartFasce)
                        GetAssociateBevelShape = objCurrentPartFasce.instanceshape
                        Exit Function
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the link into double slot 20 only when a variable component already exists. The
    ''' m_lIDAssBevel field is not updated, so AssociatePartID reflects the new value only after
    ''' another GetData.
    ''' </summary>
    Public Sub SetAssociateBevel(ByVal objShape As Object, ByVal lID As Double)
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
            objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 20).Value = lID
        End If
    End Sub
''' <summary>
''' Entry point for a double-click on the part. It returns silently when another dialog of the
''' application process is open or the licence check fails. EditBevel runs only after both checks
''' pass.
''' </summary>
Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim objProLic As IPROMain.IPROLic = New IPROMain.IPROLic
Dim lKey As Long
Dim lYear As Long
        Dim bLic As Boolean = False

        ' objPart.application is the wrapper object. The API application object is taken from one
        ' of its two properties below.
        Dim objZIronCADApp = objPart.application

        Dim objIronCADApp As IZBaseApp = Nothing
        ' Each lookup swallows its own exception. If neither ZIronCADApp nor ZInovateApp yields an
        ' object, objIronCADApp stays Nothing when it reaches GetProcessID.
        Try
            objIronCADApp = objZIronCADApp.ZIronCADApp
        Catch ex As Exception

        End Try

        Try
            If objIronCADApp Is Nothing Then objIronCADApp = objZIronCADApp.ZInovateApp
        Catch ex As Exception

        End Try

        ' The process ID scopes the dialog check below to windows of this application instance.
        Dim iProcessID As Integer = objIronCADApp.GetProcessID()
        Dim objGetICOpenDlgs As IPROGetICOpenDialogs.GetICOpenWindows
        objGetICOpenDlgs = New IPROGetICOpenDialogs.GetICOpenWindows()

        ' Opening the gear editor is refused while any dialog of the process is still open.
        Dim allClosed As Boolean = objGetICOpenDlgs.AreAllDialogsClosed(iProcessID)
        If allClosed = False Then
            Exit Sub
        End If

        'CONTROLLO ESITO LICENZA
        If objProLic.IsIronCADAddinVersion Then
            ' Add-in path: the check runs with SilentMode off against the running application.
            ' Only result codes 1 and 4 grant access; any other code leaves bLic False.
            objProLic.SilentMode = False
            Select Case objProLic.VerifyIronCADAddInLicense(objIronCADApp)
                Case 1
                    bLic = True
                Case 4
                    bLic = True
            End Select
        Else
            ' Stand-alone path: the licence file in the application folder is verified silently.
            ' verifyLicense fills lYear by reference, and access is granted only when the returned
            ' key minus that year equals the fixed constant below.
            objProLic.SilentMode = True
            lKey = objProLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lYear)
            If (lKey - lYear) = 15061985 Then
                bLic = True
            Else
                bLic = False
            End If
        End If
        ' A failed check simply returns. Nothing in this method reports the failure.
        If bLic = False Then Exit Sub
        EditBevel(objPart)
    End Sub

    ''' <summary>The double-click after its licence check: dlgGears edits the bevel gear.</summary>
    Friend Sub EditBevel(ByVal objPart As Object)
        Dim objZIronCADApp As Object
' The clicked part replaces whatever shape this instance held before, so later BOM or geometry
' calls act on it.
m_objShapePart = objPart
        Dim objGDlg As dlgGears
        objGDlg = New dlgGears()
        objZIronCADApp = objPart.application
        Dim hWnd As Integer
        hWnd = objZIronCADApp.hwnd
        ' The application's window handle is wrapped so that it can serve as the owner window
        ' passed to Show.
        Dim wrapper As New Win32HWNDWrapper(CType(hWnd, IntPtr))
        ' OnEdit and PartToEdit are set before Show, so the dialog opens in edit mode for this
        ' part.
        objGDlg.OnEdit = True
        objGDlg.PartToEdit = objPart
        objGDlg.Show(wrapper)

End Sub

''' <summary>
''' Adds a new eVIShape to the parent's shape history, builds the whole gear inside it through
''' CreateInPart, and returns that new shape. CreateInPart's Boolean result is discarded.
''' </summary>
Public Function Create(ByVal objParent) As Object
        '- Delete/Reset Shape Features
        Dim objSceneUtils As ICAOCommon.SceneUtils
        objSceneUtils = New ICAOCommon.SceneUtils()
        Dim objShapeHistory As Object
        objShapeHistory = objSceneUtils.GetShapeHistory(objParent)
        ' The new shape becomes m_objShapePart before CreateInPart runs, because the geometry
        ' builders convert units through its page.
        m_objShapePart = objShapeHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eVIShape).Add
CreateInPart(m_objShapePart)
        objSceneUtils = Nothing
Create = m_objShapePart
End Function

    ''' <summary>
    ''' Rebuild order: reset the shape behaviour, delete every existing sub-shape, build the
    ''' components, update the page, tag the part with CLASS_ID, then write the BOM and slot data.
    ''' The result is setBOMInformations' return value. objShape is passed ByRef but is never
    ''' reassigned.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        '- Delete/Reset Shape Features
        Utils.ResetShapeBehavior(objShape)
        '- Save ShapePart
        m_objShapePart = objShape
        '- Delete Old Features
        Dim objSceneUtils As Object = New ICAOCommon.SceneUtils
        ' The sub-shapes are taken from the shape history that ICAOCommon.SceneUtils returns for
        ' this part.
        Dim objShapeHistory As Object = objSceneUtils.GetShapeHistory(objShape)
        Dim objZIShapes As Object = objShapeHistory.Shapes
        Dim lCount As Integer = objZIShapes.Count
        Dim i As Integer
        ' Deletion runs from the last index down, so removing item i never shifts the items that
        ' are still to be visited.
        For i = lCount To 1 Step -1
            Dim objFeature As Object = objZIShapes.Item(i)
            If Not objFeature Is Nothing Then
                objSceneUtils.DeleteShape(objFeature)
            End If
        Next
        objSceneUtils = Nothing

        '- Create Component
        Me.CreateComponent()
        '- Update Shape
        m_objShapePart.Page.Update()
        ' The gear behaviour is attached only after the page update, once the new components
        ' exist.
        Utils.SetGearBehavior(m_objShapePart, CLASS_ID)

        '- Set BOM Information
        CreateInPart = setBOMInformations(m_objShapePart)
    End Function

    '------------------------------------------------------------------
    '-- This function sets the part name, the BOM information,
    '-- the gear parameters and the material of the part
'------------------------------------------------------------------
Public Function setBOMInformations(ByVal objShape) As Boolean
Dim objPart As Object

Dim strPartNumber As String = ""

'- Save Shape
m_objShapePart = objShape

'- Get Partnumber
strPartNumber = m_strPartNumber

' Chooses the name source. Mode 1 uses the description and any other mode uses the part number.
' For example, mode 1 with an empty description leaves the shape name unchanged even when a part
' number is set.
If m_iPartNameMode = 1 Then strPartNumber = m_strDescr
'- Set Part Name
If Not strPartNumber = "" Then
' Mode 2 keeps the current shape name. The BOM fields below are written in every mode.
If Not (m_iPartNameMode = 2) Then '2=None Set Name of Shape
	m_objShapePart.name = strPartNumber
	Dim objLinks As Object
	objLinks = m_objShapePart.Links
	If Not objLinks Is Nothing Then
                    Dim lCounts As Integer = objLinks.Count
                    ' Every link of the shape receives the same name as the shape, so all
                    ' instances show it.
                    For iLink As Integer = 1 To lCounts
		Dim objLink As Object
		objLink = objLinks.Item(iLink)
		objLink.Name = strPartNumber
		Next iLink
	End If
End If
End If

        '- Set BOM Information
        m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        objPart = m_cIZElement
        Dim objZPart As IZPart = objPart
        ' The BOM description, number and inclusion flag always come from the fields, whatever the
        ' naming mode chose above.
        objZPart.BOMDescription = m_strDescr
        objZPart.BOMPartNumber = m_strPartNumber
        objZPart.IncludedInBOM = m_bAddToBOM

'- Set Custom Properties
        If m_tDCustoms Is Nothing Then
            ' Without custom data the array gets 26 empty entries, so the loop below adds nothing
            ' but the old properties are still removed.
            ReDim m_tDCustoms(25)
        End If
        Dim objZCustomPropMgr As IZCustomPropMgr
objZCustomPropMgr = m_cIZElement.CustomProperties(True)
Dim i As Integer
' The bound is evaluated once at the start. Removing index 1 that many times empties the manager
' even though Count shrinks on each pass.
For i = 1 To objZCustomPropMgr.Count
objZCustomPropMgr.RemoveAt(1)
Next i
For i = 0 To UBound(m_tDCustoms)
' Only entries with a non-empty title are added. Gaps in the array are skipped.
If Not String.IsNullOrEmpty(m_tDCustoms(i).strTitle) Then
objZCustomPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
End If
Next i

' Writes every gear parameter into the variable slots, creating the variable component if the
' shape has none. It runs after the BOM step and before the density step.
SetData(m_objShapePart)

'- Set Other Information
'- Density
Try
            Dim vPartPropDens As IZPartProperty = m_cIZElement
            Dim dDens As Double = vPartPropDens.MassDensity
            Try
                ' The material name is set only when the API version string parses to 10 or more.
                ' Val returns 0 for text that is not numeric, which skips the call. Any failure
                ' here is ignored.
                If Val(m_cIZElement.Application.APIVersion) >= 10.0 Then vPartPropDens.SetMaterialName(m_strMaterial, False)
            Catch ex As Exception

            End Try
            ' A positive density is multiplied by 1000; for example, 7.85 becomes 7850. Otherwise
            ' the density read just above is written back unchanged. Any exception in this block
            ' is swallowed.
            If (m_dblDensity > 0) Then
                vPartPropDens.MassDensity = m_dblDensity * 1000
            Else
                vPartPropDens.MassDensity = dDens
            End If
        Catch ex As Exception

        End Try
        ' The authored-state flag is applied last, after all data has been written.
        m_objShapePart.AuthoredState = m_bAuthoredState
        Return True
    End Function

''' <summary>
''' Mirror of setBOMInformations. It loads the BOM fields, custom properties and material from the
''' part. It returns True only when the outer block completes; failures in the inner blocks are
''' swallowed, so True can come with partial custom data or an unchanged material.
''' </summary>
Private Function GetBOMInformation() As Boolean
Dim objPart As Object

GetBOMInformation = False
'- SAVE BASE GEAR DATA
Try
   '- Save BOM Information
            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
            objPart = m_cIZElement
            Dim objZPart As IZPart = objPart
            m_strDescr = objZPart.BOMDescription
            m_strPartNumber = objZPart.BOMPartNumber
            m_bAddToBOM = objZPart.IncludedInBOM

   '- Get Custom Properties
            Try
                Dim objZCustomPropMgr As IZCustomPropMgr = m_cIZElement.CustomProperties(True)
                ' The array is always recreated, which discards entries from earlier reads. More
                ' than 25 properties enlarge it to Count plus 6 slots; for example, 30 properties
                ' give ReDim(35), which is 36 entries.
                ReDim m_tDCustoms(25)
                If objZCustomPropMgr.Count > 25 Then
                    ReDim m_tDCustoms((objZCustomPropMgr.Count + 5))
                End If

                For i As Integer = 0 To objZCustomPropMgr.Count - 1
                    Dim m_strTitle As String = ""
                    Dim m_varValue As Object = Nothing
                    ' GetAt fills the title and value by reference. A Nothing value is stored as
                    ' an empty string, so every entry that was read has a string value.
                    objZCustomPropMgr.GetAt(i, m_strTitle, m_varValue)
                    m_tDCustoms(i).strTitle = m_strTitle
                    m_tDCustoms(i).strValue = If(m_varValue Is Nothing, "", m_varValue.ToString)
                Next i
            Catch ex As Exception
            End Try

   '-----------------------------------------------------------
   '- Other Info try
   '-----------------------------------------------------------
   '- Material
            Try
                Dim objCPropPartProp As IZPartProperty
                objCPropPartProp = m_cIZElement
                Dim ms As Boolean
       ' GetMaterialName writes straight into m_strMaterial. The second output is not used.
       objCPropPartProp.GetMaterialName(m_strMaterial, ms)
            Catch ex As Exception
            End Try

   GetBOMInformation = True
        Catch ex As Exception
        End Try
End Function

    ''' <summary>
    ''' Builds the four sub-shapes in a fixed order: the toothed loft, the recess cut, the hub and
    ''' the bore hole. Only the loft is kept for the fast-mode finish. The head diameter in scene
    ''' units is passed to Utils.SetSurfaceFinishTeeth as its height argument.
    ''' </summary>
    Private Sub CreateComponent()
Dim objBevelShape As Object
Dim dblMinSpurHeight As Double

dblMinSpurHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDa, m_iUnit)

        objBevelShape = CreateBevelIShape(m_objShapePart)

CreateRecesses(m_objShapePart)

CreateMozzoIShape(m_objShapePart)

CreateHoleIShape(m_objShapePart)

'- Fast Mode
If m_bFastMode = True Then
Utils.SetSurfaceFinishTeeth(objBevelShape, 0.1, 0.1, 0, dblMinSpurHeight, 5)
End If

        '- Set AuthoredState to true to speed up regeneration
        m_objShapePart.AuthoredState = m_bAuthoredState
        '- Update Part
        m_objShapePart.Update()
End Sub

    '- This function builds or edits the Bevel shape "Bevel Gear" in the doc.
    Private Function CreateBevelIShape(ByVal objParent) As Object
        Dim objParentShapes, objSolid, objRings, objRingsProfile, objSProfile As Object
        Dim objSect, objIShape, objSpurShape, objSpurShapeLine As Object
        Dim dblMaxLength, dblMinLength, dblDeltaL, dblMidLength, dblMaxHeight, dblDeltaH As Double
        Dim dblMinHeight, lMaxDiameter, dlMinDiameter, lTemp, lLineLength, lTransverseModule, dblAngle As Double
        Dim intLoop As Integer
        Dim bInstanceMode As Boolean

        ' All inputs are converted to scene units first. Despite their names, lMaxDiameter holds
        ' the hub height and sets the z of the main ring, lTransverseModule holds the primitive
        ' diameter, and dlMinDiameter holds the head diameter used for the size box.
        lTemp = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezioneAssoc, m_iUnit)
        lLineLength = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezione, m_iUnit)
        lTransverseModule = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit)
        lMaxDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblHMozzo, m_iUnit)
        dblMaxHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblAltTot, m_iUnit)
        dlMinDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamTesta, m_iUnit)

        ' An existing "Bevel Gear" shape, found by the tag in string slot 100, is reused in
        ' instance mode. Otherwise a new logical shape is created and tagged, so later rebuilds
        ' find it again.
        objSpurShape = Utils.GetIShapeByVarName(objParent, "Bevel Gear")
        If objSpurShape Is Nothing Then
            objIShape = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.elogicalComponent).Item(1)
            objSpurShape = objIShape.Shapes(IronCADCOMInterop.EyeShapeTypes.elogicalShape).Add
            objSpurShape.Name = "Bevel Gear"

            '- Set "Variable-Name" To "Bevel Gear" the variable component of the Shape Bevel Gear
            Dim varName As Object
            varName = objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Add
            varName.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 100).Value = "Bevel Gear"
            bInstanceMode = False
        Else
            bInstanceMode = True
        End If

        ' The size box is head diameter by head diameter across and total height tall, with the
        ' shape and its anchor at the origin.
        Utils.InitializeSizebox(objSpurShape, dlMinDiameter, dlMinDiameter, dblMaxHeight)
        Utils.SetShapePosition(objSpurShape, 0, 0, 0)
        Utils.SetShapeAnchorPosition(objSpurShape, 0, 0, 0)

        objParentShapes = objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalRings).Item(1)

        ' Every existing ring is removed first, so each call rebuilds the rings from scratch.
        For intLoop = objParentShapes.Shapes(IronCADCOMInterop.EyeShapeTypes.eRingsStruct).Count To 1 Step -1
            objParentShapes.Shapes(IronCADCOMInterop.EyeShapeTypes.eRingsStruct).Remove(intLoop)
        Next intLoop

        '- RINGS MAIN
        objRings = objParentShapes.Shapes(IronCADCOMInterop.EyeShapeTypes.eRingsStruct).Add
        objRingsProfile = objRings.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePath3D).Add

        ' The cone angle is measured from (-lTemp, 0) to (0, lLineLength). Multiplying by PI/180
        ' below shows that the helper returns degrees.
        dblAngle = Utils.GetAngleBetweenTwoPoints(-lTemp, 0, 0, lLineLength)
        ' Half the primitive diameter times the tangent of the cone angle, plus 3 mm converted to
        ' scene units. Taking scene units as millimetres, D = 40 at 45 degrees gives 20 * 1 + 3 =
        ' 23.
        dblMinHeight = lTransverseModule / 2 * Math.Tan(dblAngle * (Math.PI / 180))
        dblMinHeight = dblMinHeight + Utils.ConvertToSceneUnit(m_objShapePart.page, 3, m_iUnit)

        ' The main-ring length is twice the run at the complementary angle. Continuing the
        ' example, 23 * tan(45) * 2 = 46. With module 2 the maximum is 50 and the minimum 42, and
        ' a ratio above 1 lowers the minimum to 40.
        dblDeltaH = dblMinHeight * Math.Tan((90 - dblAngle) * (Math.PI / 180)) * 2
        dblMaxLength = dblDeltaH + Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2, m_iUnit)
        dblMinLength = dblDeltaH - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2, m_iUnit)
        If RapportoTrasmissione > 1 Then
            dblMinLength = dblMinLength - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo, m_iUnit)
        ElseIf RapportoTrasmissione < 1 Then
            dblMaxLength = dblMaxLength - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo / 4, m_iUnit)
        End If

        ' The main ring sits at z equal to the hub height.
        Utils.SetShapePosition(objRings, 0, 0, lMaxDiameter)

        objSpurShapeLine = objRings.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Add
        ' GearUtils.CreateSpurProfile builds the section from the tooth count and the minimum and
        ' maximum lengths just computed.
        GearUtils.CreateSpurProfile(objSpurShapeLine, Me.FastMode, NumeroDenti, dblMinLength, dblMaxLength)

        '- RINGS SMALL
        objRings = objParentShapes.Shapes(IronCADCOMInterop.EyeShapeTypes.eRingsStruct).Add
        objRingsProfile = objRings.Components(IronCADCOMInterop.EyeShapeComponentTypes.ePath3D).Add

        ' The small ring uses the same formula with the intersection height in place of
        ' dblMinHeight, and the same ratio adjustments.
        dblDeltaL = lLineLength * Math.Tan((90 - dblAngle) * (Math.PI / 180)) * 2
        dblMaxLength = dblDeltaL + Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2, m_iUnit)
        dblMinLength = dblDeltaL - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2, m_iUnit)
        If RapportoTrasmissione > 1 Then
            dblMinLength = dblMinLength - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo, m_iUnit)
        ElseIf RapportoTrasmissione < 1 Then
            dblMaxLength = dblMaxLength - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo / 4, m_iUnit)
        End If

        ' The small ring sits at z equal to the total height, so the loft runs from the hub top to
        ' the gear top.
        Utils.SetShapePosition(objRings, 0, 0, dblMaxHeight)

        ' Only DIN format 2 rotates the small ring, calling SetShapeRotation with 0, 0, 1 and an
        ' angle of 10 when IsCorona is set or -10 otherwise.
        If m_iDINFormat = 2 Then
            If m_bIsCorona = True Then
                Utils.SetShapeRotation(objRings, 0, 0, 1, 10)
            Else
                Utils.SetShapeRotation(objRings, 0, 0, 1, -10)
            End If
        End If

        objSpurShapeLine = objRings.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Add
        GearUtils.CreateSpurProfile(objSpurShapeLine, Me.FastMode, NumeroDenti, dblMinLength, dblMaxLength)

        '- FLANGE
        objSolid = objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalLoft).Item(1)
        ' A third section is inserted at index 2 of the loft, between the two rings. Its lengths
        ' come from the mean of the two ring spans.
        objSProfile = objSolid.InsertSection(2)
        dblMidLength = (dblDeltaH + dblDeltaL) / 2
        dblMinHeight = dblMidLength / 2 * Math.Tan(dblAngle * (Math.PI / 180))
        dblMaxLength = dblMidLength + Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2, m_iUnit)
        dblMinLength = dblMidLength - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2, m_iUnit)
        If RapportoTrasmissione > 1 Then
            dblMinLength = dblMinLength - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo, m_iUnit)
        ElseIf RapportoTrasmissione < 1 Then
            dblMaxLength = dblMaxLength - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo / 4, m_iUnit)
        End If
        ' This section sits halfway between the hub height and the total height; for example, hub
        ' 10 and total 30 put it at 20.
        Utils.SetShapePosition(objSProfile, 0, 0, lMaxDiameter + ((dblMaxHeight - lMaxDiameter) / 2))
        ' Under DIN format 2 it is rotated by half the ring's angle, 5 or -5, so the tilt grows
        ' from the main ring to the small ring.
        If m_iDINFormat = 2 Then
            If m_bIsCorona = True Then
                Utils.SetShapeRotation(objSProfile, 0, 0, 1, 5)
            Else
                Utils.SetShapeRotation(objSProfile, 0, 0, 1, -5)
            End If
        End If

        objSpurShapeLine = objSProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Add
        GearUtils.CreateSpurProfile(objSpurShapeLine, Me.FastMode, NumeroDenti, dblMinLength, dblMaxLength)
        ' Only a newly created shape gets match points on its two ring sections and the solid
        ' profile line. In instance mode these are assumed to exist already.
        If bInstanceMode = False Then
            For intLoop = 1 To 2
                objRings = objParentShapes.Shapes.Item(intLoop)
                objSpurShapeLine = objRings.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Item(1)
                objSpurShapeLine.SetMatchPoint(1, 1)
                objSpurShapeLine = objRings.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Item(2)
                objSpurShapeLine.SetMatchPoint(2, 1)
            Next intLoop

            If objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalSolid).Count > 0 Then
                objIShape = objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalSolid).Item(1)
            Else
                objIShape = objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalSolid).Add
            End If

            objSProfile = objIShape.Profile
            Utils.SetShapePosition(objSProfile, 0, 0, lMaxDiameter)
            objSect = objSProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Add
            objSect.SetStartPoint(0, 0)
            ' The profile line starts at the hub height and runs up the axis for total height
            ' minus hub height, spanning the same z range as the rings.
            objSect.AddLineTo(0, dblMaxHeight - lMaxDiameter)
        End If

        ' The shape is updated before ResetSizeBox, so the box fits the rebuilt geometry.
        objSpurShape.Update()
        objSpurShape.ResetSizeBox()

        Return objSpurShape
    End Function

    ''' <summary>
    ''' Builds the void shape that cuts material away behind the teeth. dblMaxDiameter actually
    ''' holds the tooth width, dblMinDiameter the head diameter, dbFinishLength the hub diameter and
    ''' lCrownHeight the recess height.
    ''' </summary>
    Private Function CreateRecesses(ByVal objParent) As Object
        Dim objParentShapes, objIShape, objSProfile, objSpurShape, objSpurShapeLine As Object
        Dim xO, dblMaxDiameter, dblMinDiameter, lMaxHeight, lMinHeight, dblX, dblY, dblDistance As Double
        Dim dblAngle, lTemp, lTransverseModule, lLineLength, lCrownHeight As Double
        Dim dblStartX, dblStartY, dblEndX, dblOffset As Double
        Dim intLoop As Integer
        Dim bInstanceMode As Boolean
        Dim dbFinishLength As Double

        lTemp = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezioneAssoc, m_iUnit)
        lLineLength = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezione, m_iUnit)
        lTransverseModule = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit)
        lMinHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblHMozzo, m_iUnit)
        lMaxHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblAltTot, m_iUnit)
        dblMaxDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, LarghezzaDentatura, m_iUnit)
        dblMinDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDa, m_iUnit)
        dbFinishLength = Utils.ConvertToSceneUnit(m_objShapePart.page, DiametroMozzo, m_iUnit)
        lCrownHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaScavo, m_iUnit)
        dblAngle = Utils.GetAngleBetweenTwoPoints(-lTemp, 0, 0, lLineLength)

        ' dblY is the same doubled span as the small ring of the loft. dblX adds 8 modules to it
        ' and loses half a module when the ratio is below 1.
        dblY = lLineLength * Math.Tan((90 - dblAngle) * (Math.PI / 180)) * 2
        dblX = dblY + Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 8, m_iUnit)
        ' The tooth width is projected with the cone angle. dblDistance is its cosine part and xO
        ' its sine part; both set the slanted back face of the cut.
        dblDistance = dblMaxDiameter * Math.Cos(dblAngle * (Math.PI / 180))
        xO = dblMaxDiameter * Math.Sin(dblAngle * (Math.PI / 180))
        If RapportoTrasmissione < 1 Then
            dblX = dblX - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo / 2, m_iUnit)
        End If

        ' The lookup uses the tag "Bevel GearRecess" in string slot 100. The visible name set
        ' below is different, so renaming the shape does not break reuse.
        objSpurShape = Utils.GetIShapeByVarName(objParent, "Bevel GearRecess")
        If objSpurShape Is Nothing Then
            objIShape = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.elogicalComponent).Item(1)
            objSpurShape = objIShape.Shapes(IronCADCOMInterop.EyeShapeTypes.eVoidIShape).Add
            objSpurShape.Name = "GearRecess"

            '- Set "Variable-Name" To "Bevel GearRecess" the variable component of the Shape Bevel GearRecess
            Dim varName As Object
            varName = objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Add
            varName.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 100).Value = "Bevel GearRecess"
            Utils.SetShapeAnchorPosition(objSpurShape, 0, 0, 0)
            bInstanceMode = False
        Else
            bInstanceMode = True
        End If

        ' The size box height is total height minus hub height, which is the span the cut profile
        ' covers.
        Utils.InitializeSizebox(objSpurShape, dblMinDiameter, dblMinDiameter, lMaxHeight - lMinHeight)

        Utils.SetShapePosition(objSpurShape, 0, 0, 0)

        objParentShapes = objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalSolid).Item(1)
        objSProfile = objParentShapes.Profile
        ' The profile position is set only on creation. A reused shape keeps its existing
        ' position.
        If bInstanceMode = False Then
            Utils.SetShapePosition(objSProfile, 0, 0, 0)
        End If
        ' The closed profile runs from the slanted start point down to the hub height, out by
        ' dblDistance, up to the top, back to dblX/1.5 and then to the start. For example, dblX =
        ' 60, dblDistance = 5 and xO = 5 give a start x of 45 and an end x of 40.
        dblStartX = dblX / 1.5 + dblDistance
        dblStartY = lMaxHeight - xO
        ' The lower inner point is clamped to at least the hub radius. With a hub diameter of 100,
        ' the 40 from the example becomes 50.
        If dblStartX - xO < dbFinishLength / 2 Then
            dblEndX = dbFinishLength / 2
        Else
            dblEndX = dblStartX - xO
        End If
        dblOffset = dblDistance * 1
        ' Old sections are removed from the end backwards, so each rebuild starts with an empty
        ' profile.
        For intLoop = objSProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Count To 1 Step -1
            objSProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Remove(intLoop)
        Next
        objSpurShapeLine = objSProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Add
        objSpurShapeLine.SetStartPoint(dblStartX, dblStartY)
        objSpurShapeLine.AddLineTo(dblEndX, lMinHeight)
        objSpurShapeLine.AddLineTo(dblStartX + dblOffset, lMinHeight)
        objSpurShapeLine.AddLineTo(dblStartX + dblOffset, lMaxHeight)
        objSpurShapeLine.AddLineTo(dblX / 1.5, lMaxHeight)
        objSpurShapeLine.AddLineTo(dblStartX, dblStartY)
        ' A positive recess height adds a second closed section at the top. It runs from the axis
        ' out to dblX/2 minus 0.1 mm, slopes inward and down by the recess height, and returns to
        ' the axis.
        If AltezzaScavo > 0 Then
            objSpurShapeLine = objSProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Add
            objSpurShapeLine.SetStartPoint(0, lMaxHeight)
            ' The 0.1 offset is converted from millimetres whatever the value of m_iUnit.
            objSpurShapeLine.AddLineTo(dblX / 2 - Utils.ConvertToSceneUnit(m_objShapePart.page, 0.1, ICUnit.IC_MILLIMETER), lMaxHeight)
            objSpurShapeLine.AddLineTo(dblX / 2 - lCrownHeight, lMaxHeight - lCrownHeight)
            objSpurShapeLine.AddLineTo(0, lMaxHeight - lCrownHeight)
            objSpurShapeLine.AddLineTo(0, lMaxHeight)

        End If
        objIShape = objSpurShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalCrvsCloud).Item(1)
        ' The edit handles are hidden, and the operation type is set to cut, so this shape removes
        ' material from the gear.
        objIShape.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eSolidActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eCurvesCloudHandlesNone
        objIShape.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eSolidOperationType) = IronCADCOMInterop.EyeShapeOperationTypes.eSolidOpernCut


        objSpurShape.Update()
        objSpurShape.ResetSizeBox()

        Return objSpurShape
    End Function

    '- This function builds or edits the hub shape "Bevel Side Hub" in the doc.
    '  The profile is a single ellipse sized with the hub diameter.
    Private Function CreateMozzoIShape(ByVal objParent) As Object
        Dim objParentShapes, objMozzo, objMozzoProfile, objSection, objIShape As Object
        Dim bInstanceMode As Boolean
        Dim intLoop As Integer
        Dim xO, dblTemp, dblValue, lTemp, lTransverseModule, lLineLength As Double
        Dim dblHubHeight, dblTotHeight, dblDiameter As Double

        lTemp = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezioneAssoc, m_iUnit)
        lLineLength = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezione, m_iUnit)
        lTransverseModule = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit)
        dblHubHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblHMozzo, m_iUnit)
        dblTotHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblAltTot, m_iUnit)
        dblDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, DiametroMozzo, m_iUnit)
        xO = Utils.GetAngleBetweenTwoPoints(-lTemp, 0, 0, lLineLength)

        dblTemp = lTransverseModule / 2 * Math.Tan(xO * (Math.PI / 180))
        dblTemp = dblTemp + 3
        dblValue = dblTotHeight + lLineLength - dblTemp

        ' The extrude height is the hub height plus one percent; for example, 10 becomes 10.1. The
        ' size box below uses it.
        dblValue = dblHubHeight + dblHubHeight * 0.01
        objMozzo = Utils.GetIShapeByVarName(objParent, "Bevel Side Hub")
        If objMozzo Is Nothing Then
            objIShape = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.elogicalComponent).Item(1)
            objMozzo = objIShape.Shapes(IronCADCOMInterop.EyeShapeTypes.eExtrudeIShape).Add
            objMozzo.Name = "Side Hub"

            '- Set "Variable-Name" To "Bevel Side Hub" the variable component of the Shape Side Hub
            Dim varName As Object
            varName = objMozzo.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Add
            varName.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 100).Value = "Bevel Side Hub"
            Utils.SetShapeAnchorPosition(objMozzo, 0, 0, 0)
            bInstanceMode = False
        Else
            bInstanceMode = True
        End If

        Utils.InitializeSizebox(objMozzo, dblDiameter, dblDiameter, dblValue)

        Utils.SetShapePosition(objMozzo, 0, 0, 0)

        objParentShapes = objMozzo.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalSolid).Item(1)
        objMozzoProfile = objParentShapes.Profile

        ' Existing sections are removed from the end, so a reused hub gets exactly one fresh
        ' circle.
        For intLoop = objMozzoProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Count To 1 Step -1
            objMozzoProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Remove(intLoop)
        Next intLoop

        objSection = objMozzoProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Add
        objSection.SetStartPoint(0, 0)
        ' AddEllipse is given a single radius of half the hub diameter, which draws a circle
        ' centred on the axis.
        objSection.AddEllipse(0, 0, dblDiameter / 2)

        ' Only the edit handles are hidden here. No cut operation is set, unlike the recess and
        ' the hole.
        objIShape = objMozzo.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalCrvsCloud).Item(1)
        objIShape.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eSolidActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eCurvesCloudHandlesNone

        objMozzo.Update()
        objMozzo.ResetSizeBox()

        Return objMozzo

    End Function

    '- This function builds or edits the Hole shape "Bevel Hole" in the doc.
    '- The profile is a single ellipse sized with the hole diameter.
    Private Function CreateHoleIShape(ByVal objParent) As Object
        Dim objParentShapes, objHole, objHoleProfile, objSection, objIShape As Object
        Dim bInstanceMode As Boolean
        Dim intLoop As Integer

        Dim lMaxHeight As Double
        Dim dblHoleDiameter As Double

        ' The hole extrudes through the full total height, with the hole diameter from m_dblForo.
        lMaxHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblAltTot, m_iUnit)
        dblHoleDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblForo, m_iUnit)

        objHole = Utils.GetIShapeByVarName(objParent, "Bevel Hole")
        If objHole Is Nothing Then
            objIShape = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.elogicalComponent).Item(1)
            objHole = objIShape.Shapes(IronCADCOMInterop.EyeShapeTypes.eExtrudeIShape).Add
            objHole.Name = "Hole"
            '- Set "Variable-Name" To "Bevel Hole" the variable component of the Shape Hole
            Dim varName As Object
            varName = objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Add
            varName.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 100).Value = "Bevel Hole"
            Utils.SetShapeAnchorPosition(objHole, 0, 0, 0)
            bInstanceMode = False
        Else
            bInstanceMode = True
        End If

        Utils.InitializeSizebox(objHole, dblHoleDiameter, dblHoleDiameter, lMaxHeight)

        Utils.SetShapePosition(objHole, 0, 0, 0)

        objParentShapes = objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalSolid).Item(1)
        objHoleProfile = objParentShapes.Profile

        ' Old sections are cleared from the end, so repeated rebuilds never stack circles.
        For intLoop = objHoleProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Count To 1 Step -1
            objHoleProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Remove(intLoop)
        Next intLoop

        objSection = objHoleProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eSection).Add
        objSection.SetStartPoint(0, 0)
        objSection.AddEllipse(0, 0, dblHoleDiameter / 2)

        objIShape = objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.eLogicalCrvsCloud).Item(1)
        objIShape.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eSolidActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eCurvesCloudHandlesNone
        ' The cut operation makes this circle subtract a bore from the gear body.
        objIShape.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eSolidOperationType) = IronCADCOMInterop.EyeShapeOperationTypes.eSolidOpernCut

        objHole.Update()
        objHole.ResetSizeBox()

        Return objHole

    End Function

    '------------------------------------------------------------------
    '- This function sets Bevel Parameters in the variable component of shape
    '-   - Name of gear
    '-   - Bevel Gear Parameters
    '------------------------------------------------------------------
    Private Sub SetData(ByVal objShape)
        ' Fixed slot layout shared with GetData and the Get helpers. String slot 1 is the marker
        ' that IsBevelShape checks. Double slots 0 to 14 hold the gear geometry, 25 and 30 hold
        ' the flags, 34 and 35 hold the naming options and 50 holds the unit. A missing variable
        ' component is created.
        Dim objScript As Object
        '- Get ScriptObject
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count = 0 Then
            objScript = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Add()
        Else
            objScript = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1)
        End If

        '- Set PROGears and Bevel Data and Params
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 0).Value = "IronPRO"
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 1).Value = "PROGears.Bevel"
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 2).Value = m_strDesCode
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 0).Value = m_lIDType
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 1).Value = m_intZ
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 2).Value = m_dblM
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 3).Value = m_dblAp
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 4).Value = m_dblHMozzo
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 5).Value = m_dblDMozzo
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 6).Value = m_dblForo
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 7).Value = m_dblAltTot
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 8).Value = m_lIDRatio
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 9).Value = m_dblI
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 10).Value = m_dblD
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 11).Value = m_dblDa
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 12).Value = m_dblV
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 13).Value = m_dblS
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 14).Value = m_dblB

        ' CInt of True is -1 in Visual Basic, so the flags are stored as -1 or 0. GetData and
        ' GetFastMode treat any nonzero value as True.
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 25).Value = CInt(m_bIsCorona)
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 30).Value = CInt(m_bFastMode)
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 34).Value = m_iAutoPartNumber
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 35).Value = m_iPartNameMode
        ' The unit enum is stored as a number. GetData converts it back with CInt.
        objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 50).Value = m_iUnit
    End Sub



''' <summary>
''' Loads the fields from the same slots that SetData writes, plus the association link from slot 20
''' and the shape's authored state. A shape without a variable component leaves every field
''' unchanged. The property setters are bypassed, so zero or negative values load as stored.
''' </summary>
Public Sub GetData(ByVal objShape)
Dim objScript As Object

If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Count > 0 Then
objScript = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eVariable).Item(1)
m_strDesCode = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableString, 2).Value
m_lIDType = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 0).Value
m_intZ = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 1).Value
m_dblM = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 2).Value
m_dblAp = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 3).Value
m_dblHMozzo = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 4).Value
m_dblDMozzo = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 5).Value
m_dblForo = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 6).Value
m_dblAltTot = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 7).Value
m_lIDRatio = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 8).Value
m_dblI = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 9).Value
m_dblD = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 10).Value
m_dblDa = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 11).Value
m_dblV = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 12).Value
m_dblS = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 13).Value
m_dblB = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 14).Value

m_bFastMode = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 30).Value
            m_lIDAssBevel = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 20).Value
            m_bIsCorona = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 25).Value
m_iAutoPartNumber = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 34).Value
m_iPartNameMode = objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 35).Value
            m_iUnit = CInt(objScript.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eVariableDouble, 50).Value)
            ' A 0 in slot 50, as on a shape saved before the unit was stored, is read as
            ' millimetres.
            If m_iUnit = 0 Then
                m_iUnit = ICUnit.IC_MILLIMETER
            End If

            ' The authored state is read only when variable data exists, together with the slot
            ' values.
            m_bAuthoredState = objShape.AuthoredState
        End If
End Sub

End Class
