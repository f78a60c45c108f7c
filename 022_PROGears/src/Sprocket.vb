''' <summary>
''' Models a roller-chain sprocket as a parametric solid in the CAD scene. Its dimension fields are
''' filled in one of two ways: by the edit dialog through the properties, or, in the shape
''' constructor, by GetData and GetBOMInformation reading a shape's variable component and part
''' properties. Create or CreateInPart clears the shape, and CreateComponent rebuilds crowns, hub,
''' bore, keyway, recess and screw hole as tagged sub-shapes. setBOMInformations then writes the
''' name, BOM fields, custom properties, material and density, and calls SetData to persist every
''' dimension in numbered variable slots. SetData, GetData and the Get* readers must agree on those
''' slot numbers.
''' </summary>
<Runtime.InteropServices.Guid("8B6EA7D1-7529-4176-B07C-1A974FC44F45"), Runtime.InteropServices.ProgId("PROGear.Sprocket"), Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> Public Class Sprocket

    '********************************************************
    '*  Variables area
    '********************************************************
    Private m_intZ As Integer 'Numero dei denti
    ''' <summary>
    ''' Sets the size box of each crown profile and, in full mode, the radius of the tooth tips
    ''' drawn in CreateSprocketIShape; persisted in numeric slot 11.
    ''' </summary>
    Private m_dblDe As Double 'Diametro esterno
    ''' <summary>
    ''' Radius of the circle on which roller seats are centred, radius of the fast-mode recess and
    ''' base of the hub-crown disc; persisted in numeric slot 10, which GetPrimitiveDiameter also
    ''' reads.
    ''' </summary>
    Private m_dblDp As Double 'Diametro primitivo
    ''' <summary>
    ''' Drives the side-hub disc diameter and, in CreateForoVite, both the radial position and the
    ''' depth of the screw hole; persisted in numeric slot 3.
    ''' </summary>
    Private m_dblDm As Double 'Diametro mozzo
    ''' <summary>
    ''' A value above zero makes CreateComponent build the bore; zero deletes it. Also places the
    ''' inner edge of the keyway and enters the screw hole depth; persisted in numeric slot 2.
    ''' </summary>
    Private m_dblD1 As Double 'Diametro foro
    ''' <summary>
    ''' Above zero it creates the side hub; zero deletes it. It is also the first choice for the
    ''' bore extrusion width and sets the second crown offset when the total crown width is zero;
    ''' persisted in numeric slot 4.
    ''' </summary>
    Private m_dblA As Double 'Larghezza totale del pignone
    ''' <summary>
    ''' Thickness given to each crown profile and to the recess; subtracted from crown offsets so a
    ''' crown ends flush with the width it is stacked against; persisted in numeric slot 5.
    ''' </summary>
    Private m_dblB1 As Double 'Larghezza del dente
    ''' <summary>
    ''' When above zero, crown offsets for two or three crowns are derived from it and the hub-crown
    ''' disc is extruded to it; persisted in numeric slot 6.
    ''' </summary>
    Private m_dblBt As Double 'Larghezza totale della corona
    ''' <summary>
    ''' CreateComponent adds a second crown for 2 and second and third crowns for 3; persisted in
    ''' numeric slot 7.
    ''' </summary>
    Private m_iNumCor As Integer 'Numero corona
    ''' <summary>
    ''' Persisted in numeric slot 15 and published as a custom property; GetPassoCatena reads the
    ''' same slot.
    ''' </summary>
    Private m_dblPasso As Double 'Passo della catena
    ''' <summary>
    ''' Persisted in numeric slot 16 and published as a custom property; GetLargCatena reads the
    ''' same slot.
    ''' </summary>
    Private m_dblLarg As Double 'Larghezza della catena
    ''' <summary>
    ''' Radius of each roller seat arc in full mode and the amount taken off the pitch radius for
    ''' the hub-crown disc; persisted in numeric slot 17.
    ''' </summary>
    Private m_dblDRullo As Double 'Diametro del rullo di catena
    ''' <summary>
    ''' Held and round-tripped through numeric slot 8; no geometry reads it.
    ''' </summary>
    Private m_iType As Integer 'Tipo di pignone
    ''' <summary>
    ''' Above zero it makes CreateComponent cut the keyway and sets its span along the sketch Y
    ''' axis; persisted in numeric slot 18.
    ''' </summary>
    Private m_dblLCava As Double 'Larghezza della cava
    ''' <summary>
    ''' Radial depth of the keyway beyond the bore edge, also subtracted from the screw hole depth;
    ''' persisted in numeric slot 19.
    ''' </summary>
    Private m_dblPCava As Double 'Profondita' della cava
    ''' <summary>
    ''' Above zero it creates a threaded screw hole in the hub; it is passed to the hole builder
    ''' without conversion to scene units; persisted in numeric slot 20.
    ''' </summary>
    Private m_dForoVite As Double 'Diametro del foro vite
    ''' <summary>
    ''' Only the Density setter writes it, and only with a positive value; zero means
    ''' setBOMInformations keeps the part's current mass density.
    ''' </summary>
    Private m_dblDensity As Double 'Densita'
    ''' <summary>
    ''' Written to numeric slot 0 by SetData and read back by GetData; GetIDType reads the same slot
    ''' as a Long.
    ''' </summary>
    Private m_lIDType As Double 'ID
    Private m_lngCompID As Long 'ID dell'elemento Sprocket
    Private m_strPartNumber As String 'Part Number
    Private m_strDescr As String 'Descrizione
    Private m_strMaterial As String 'Materiale
    Private m_strDesCode As String 'Codice del progetto
    Private m_strDataFile As String
    ''' <summary>
    ''' Copied to the part's IncludedInBOM flag by setBOMInformations and read back from it in
    ''' GetBOMInformation.
    ''' </summary>
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' Round-tripped through numeric slot 34; this class stores the code but does not act on it.
    ''' </summary>
    Private m_iAutoPartNumber As Integer 'cod.1=part number manuale; cod.2 = descrizione +#;3=codice progetto+#;4=codice_albero+#
    ''' <summary>
    ''' Selects the shape name in setBOMInformations: 1 uses the description, 2 leaves the name as
    ''' it is, and any other value uses the part number. Persisted in numeric slot 35.
    ''' </summary>
    Private m_iPartNameMode As Integer
    ''' <summary>
    ''' Title/value pairs for custom properties, sized 26 or more by GetBOMInformation; the first
    ''' six entries are overwritten with the sprocket's standard properties on every
    ''' setBOMInformations.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' True draws a plain disc instead of teeth and adds the recess sketch; persisted in numeric
    ''' slot 30 as the integer form of the Boolean.
    ''' </summary>
    Private m_bFastMode As Boolean
    ''' <summary>
    ''' Read from the shape by GetData and written back to it after CreateComponent and
    ''' setBOMInformations, so a rebuild keeps the shape's authored state.
    ''' </summary>
    Private m_bAuthoredState As Boolean
    '********************************************************
    Private m_objShapePart As Object
    ''' <summary>
    ''' Element view of the part, obtained from the shape by XformShapeToIZElement; remains Nothing
    ''' until setBOMInformations or GetBOMInformation has run.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Unit in which all dimension fields are held; each builder converts through it into scene
    ''' units. Persisted in numeric slot 50, and an unknown value read back becomes millimetres.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit
    '********************************************************
    Const CLASS_ID = "{8B6EA7D1-7529-4176-B07C-1A974FC44F45}"
    '********************************************************

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loading an existing shape: GetData fills the dimensions from its variable component first,
    ''' then GetBOMInformation reads name-independent BOM fields, custom properties and material
    ''' from the part.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        GetData(m_objShapePart)
        GetBOMInformation()
    End Sub

    '********************************************************
    '*  Property area
    '********************************************************
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            ' Must be set before CreateComponent runs, since every ConvertToSceneUnit call in the
            ' builders uses it as the source unit.
            Return m_iUnit
        End Get
        Set(ByVal iUnit As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = iUnit
        End Set
    End Property
    Public Property Type() As Integer
        Get
            Return m_iType
        End Get
        Set(ByVal iType As Integer)
            m_iType = iType
        End Set
    End Property
    Public Property NumeroDenti() As Integer
        Get
            Return m_intZ
        End Get
        Set(ByVal iNumZ As Integer)
            m_intZ = iNumZ
        End Set
    End Property
    Public Property DiamPrimitivo() As Double
        Get
            Return m_dblDp
        End Get
        Set(ByVal dblDp As Double)
            m_dblDp = dblDp
        End Set
    End Property
    Public Property DiamEsterno() As Double
        Get
            Return m_dblDe
        End Get
        Set(ByVal dblDe As Double)
            m_dblDe = dblDe
        End Set
    End Property
    Public Property DiametroMozzo() As Double
        Get
            Return m_dblDm
        End Get
        Set(ByVal dblDm As Double)
            m_dblDm = dblDm
        End Set
    End Property
    Public Property DiametroForo() As Double
        Get
            Return m_dblD1
        End Get
        Set(ByVal dblD1 As Double)
            m_dblD1 = dblD1
        End Set
    End Property
    Public Property LarghezzaTotale() As Double
        Get
            Return m_dblA
        End Get
        Set(ByVal dblA As Double)
            m_dblA = dblA
        End Set
    End Property
    Public Property LarghezzaDenteB1() As Double
        Get
            Return m_dblB1
        End Get
        Set(ByVal dblB1 As Double)
            m_dblB1 = dblB1
        End Set
    End Property
    Public Property LarghezzaDentiTotale() As Double
        Get
            Return m_dblBt
        End Get
        Set(ByVal dblBt As Double)
            m_dblBt = dblBt
        End Set
    End Property
    Public Property NumeroCorone() As Integer
        Get
            Return m_iNumCor
        End Get
        Set(ByVal iNumCor As Integer)
            m_iNumCor = iNumCor
        End Set
    End Property
    Public Property PassoCatena() As Double
        Get
            Return m_dblPasso
        End Get
        Set(ByVal dblPasso As Double)
            m_dblPasso = dblPasso
        End Set
    End Property
    Public Property DiametroRulloCatena() As Double
        Get
            Return m_dblDRullo
        End Get
        Set(ByVal dblDRullo As Double)
            m_dblDRullo = dblDRullo
        End Set
    End Property
    Public Property LarghezzaCatena() As Double
        Get
            Return m_dblLarg
        End Get
        Set(ByVal dblLarg As Double)
            m_dblLarg = dblLarg
        End Set
    End Property
    Public Property LarghezzaCava() As Double
        Get
            Return m_dblLCava
        End Get
        Set(ByVal dblLCava As Double)
            m_dblLCava = dblLCava
        End Set
    End Property
    Public Property ProfonditaCava() As Double
        Get
            Return m_dblPCava
        End Get
        Set(ByVal dblPCava As Double)
            m_dblPCava = dblPCava
        End Set
    End Property
    Public Property ForoVite() As Double
        Get
            Return m_dForoVite
        End Get
        Set(ByVal dForoVite As Double)
            m_dForoVite = dForoVite
        End Set
    End Property
    Public Property FastMode() As Boolean
        Get
            Return m_bFastMode
        End Get
        Set(ByVal g_bFastMode As Boolean)
            m_bFastMode = g_bFastMode
        End Set
    End Property

    ''' <summary>
    '''   Get/set the authored state for the shape that 
    '''   this class represents
    ''' </summary>
    Public Property AuthoredState() As Boolean
        Get
            Return m_bAuthoredState
        End Get
        Set(ByVal newState As Boolean)
            m_bAuthoredState = newState
        End Set
    End Property
    Public Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(ByVal dblDensity As Double)
            ' Zero and negative values are ignored, so the field keeps its previous value; e.g.
            ' setting -1 after 7.85 leaves 7.85.
            If dblDensity > 0 Then m_dblDensity = dblDensity
        End Set
    End Property
    Public Property PartNameMode() As Integer
        Get
            Return m_iPartNameMode
        End Get
        Set(ByVal i_iPartNameMode As Integer)
            m_iPartNameMode = i_iPartNameMode
        End Set
    End Property
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property
    Public ReadOnly Property IZElementPart() As Object
        Get
            ' Returns Nothing until one of the BOM methods has converted the shape.
            Return m_cIZElement
        End Get
    End Property
    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal i_lngCompID As Long)
            m_lngCompID = i_lngCompID
        End Set
    End Property
    Public Property IDTypeComponent() As Double
        Get
            Return m_lIDType
        End Get
        Set(ByVal i_lIDType As Double)
            m_lIDType = i_lIDType
        End Set
    End Property
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal i_strDataFile As String)
            m_strDataFile = i_strDataFile
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_strMaterial
        End Get
        Set(ByVal i_strMaterial As String)
            m_strMaterial = i_strMaterial
        End Set
    End Property
    Public Property CodeConf() As String
        Get
            Return m_strDesCode
        End Get
        Set(ByVal i_strDesCode As String)
            m_strDesCode = i_strDesCode
        End Set
    End Property
    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal i_strPartNumber As String)
            m_strPartNumber = i_strPartNumber
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal i_strDescr As String)
            m_strDescr = i_strDescr
        End Set
    End Property
    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal i_bAddToBOM As Boolean)
            m_bAddToBOM = i_bAddToBOM
        End Set
    End Property
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal i_bUsePNPrefix As Boolean)
            m_bUsePNPrefix = i_bUsePNPrefix
        End Set
    End Property
    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal i_strPNPrefix As String)
            m_strPNPrefix = i_strPNPrefix
        End Set
    End Property
    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal i_iAutoPartNumber As Integer)
            m_iAutoPartNumber = i_iAutoPartNumber
        End Set
    End Property
    Public Property CustomData() As tCustomData()
        Get
            ' Arrays are reference types, so the caller receives the same array that
            ' setBOMInformations later writes into, not a copy.
            Return m_tDCustoms
        End Get
        Set(ByVal p_tDCustomItems() As tCustomData)
            ' The array passed in is kept by reference; setBOMInformations writes its entries 0 to
            ' 5, so it must hold at least six elements when not Nothing.
            m_tDCustoms = p_tDCustomItems
        End Set
    End Property
    '********************************************************
    '*  [Method]    :  IsSprocketShape()
    '*  [PURPOSE]   :  Verifica se la shape contiene la supergeometria
    '*                 Sprocket (catene pignoni)
    '*  [ARGUMENTS] :  objShape = la shape della "supergeometria" Sproket
    '*  [RETURNS]   :  true se la shape e' un Sprocket
    '*  [NOTE]      :
    '********************************************************
    Public Function IsSprocketShape(ByVal objShape As Object) As Boolean
        ' Checks the first variable component's string slot 1, where SetData writes the sprocket
        ' tag; with no variable component, or a different tag, the function returns its default
        ' False.
        Dim objSCompVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            objSCompVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            If objSCompVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 1).Value = "PROGears.Sprocket" Then
                IsSprocketShape = True
            End If
        End If
    End Function
    '********************************************************
    '*  [Method]    :  GetTeethNumbers()
    '*  [PURPOSE]   :  Legge il numero denti dalla shape data in input
    '*  [ARGUMENTS] :  objShape = la shape della "supergeometria" Sproket
    '*  [RETURNS]   :  (Integer) Numero denti
    '*  [NOTE]      :
    '********************************************************
    Public Function GetTeethNumbers(ByVal objShape As Object) As Integer
        Dim objSCompVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            objSCompVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            ' Numeric slot 1 is where SetData stores the tooth count; with no variable component
            ' the result is 0.
            GetTeethNumbers = objSCompVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 1).Value
        End If
    End Function
    '********************************************************
    '*  [Method]    :  GetPrimitiveDiameter()
    '*  [PURPOSE]   :  Legge il diametro primitivo della corona dalla shape
    '*                   data in input
    '*  [ARGUMENTS] :  objShape = la shape della "supergeometria" Sproket
    '*  [RETURNS]   :  Double
    '*  [NOTE]      :
    '********************************************************
    Public Function GetPrimitiveDiameter(ByVal objShape As Object) As Double
        Dim objSCompVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            objSCompVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            ' Numeric slot 10 matches SetData's slot for the pitch diameter; 0 when the shape has
            ' no variable component.
            GetPrimitiveDiameter = objSCompVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 10).Value
        End If
    End Function
    '********************************************************
    '*  [Method]    :  GetPassoCatena()
    '*  [PURPOSE]   :  Legge il passo della catena dalla shape
    '*                 data in input
    '*  [ARGUMENTS] :  objShape = la shape della "supergeometria" Sproket
    '*  [RETURNS]   :  Double
    '*  [NOTE]      :
    '********************************************************
    Public Function GetPassoCatena(ByVal objShape As Object) As Double
        Dim objSCompVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            objSCompVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            ' Numeric slot 15 matches SetData's slot for the chain pitch; 0 when there is no
            ' variable component.
            GetPassoCatena = objSCompVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 15).Value
        End If
    End Function
    '********************************************************
    '*  [Method]    :  GetLargCatena()
    '*  [PURPOSE]   :  Legge la larghezza della catena dalla shape
    '*                 data in input
    '*  [ARGUMENTS] :  objShape = la shape della "supergeometria" Sproket
    '*  [RETURNS]   :  Double
    '*  [NOTE]      :
    '********************************************************
    Public Function GetLargCatena(ByVal objShape As Object) As Double
        Dim objSCompVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            objSCompVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            ' Numeric slot 16 matches SetData's slot for the chain width; 0 when there is no
            ' variable component.
            GetLargCatena = objSCompVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 16).Value
        End If
    End Function
    ''' <summary>
    ''' CLng rounds the stored Double to the nearest whole number, with halves going to the even
    ''' neighbour, e.g. 2.5 gives 2 and 3.5 gives 4; 0 when there is no variable component.
    ''' </summary>
    Public Function GetIDType(ByVal objShape As Object) As Long
        Dim objSCompVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            objSCompVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            GetIDType = CLng(objSCompVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 0).Value)
        End If
    End Function
    Public Function GetFastMode(ByVal objShape As Object) As Boolean
        Dim objSCompVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            objSCompVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            ' SetData stores fast mode as the integer form of the Boolean (-1 for True, 0 for
            ' False); any nonzero value read here converts to True.
            GetFastMode = objSCompVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 30).Value
        End If
    End Function

    ''' <summary>
    ''' Handles a double-click on the part. It resolves the application API, stops if any dialog of
    ''' the process is open, then runs one of two licence checks. EditSprocket is reached only when
    ''' the chosen check sets bVerify.
    ''' </summary>
    Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim objIPROLic As New IPROMain.IPROLic
        Dim lCodeAPP As Long
        Dim lCodeCOMP As Long
        Dim bVerify As Boolean = False
        Dim objApp As Object
        Dim apiApplication As interop.ICApiIronCAD.IZBaseApp
        '********************************************************
        objApp = objPart.application
        Try

            ' Each property lookup sits in its own Try, so an application object lacking it leaves
            ' apiApplication Nothing instead of raising, and the next lookup is tried.
            apiApplication = CType(objApp.ZIronCADApp, interop.ICApiIronCAD.IZBaseApp)

        Catch expInt As Exception
        End Try
        Try

            ' Second lookup runs only when the first produced nothing.
            If apiApplication Is Nothing Then apiApplication = CType(objApp.ZInovateApp, interop.ICApiIronCAD.IZBaseApp)

        Catch expInt As Exception
        End Try

        Dim lProcessID As Integer
        ' The process ID lets the dialog helper look for open windows belonging to this
        ' application only.
        lProcessID = apiApplication.GetProcessID
        Dim clsOpen As New IPROGetICOpenDialogs.GetICOpenWindows
        ' Leaves without editing while any dialog of this process is still open.
        If Not clsOpen.AreAllDialogsClosed(lProcessID) Then Exit Sub
        '********************************************************

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Verifico il tipo di Licenza di IronCAD attiva e verifico la validità dell'ADDIN
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ''IMPOSTO LA CLASSE IPRO PER LE LICENZE e verifico la licenza
        If objIPROLic.IsIronCADAddinVersion = True Then
            ' Add-in path: messages are allowed, and only the licensed and trial results set
            ' bVerify; every other result leaves it False.
            objIPROLic.SilentMode = False
            Select Case CType(objIPROLic.VerifyIronCADAddInLicense(apiApplication), IPROMain.IPROLic.LicenseAddinType)
                Case IPROMain.IPROLic.LicenseAddinType.IronPRO_Licensed
                    bVerify = True
                Case IPROMain.IPROLic.LicenseAddinType.IronPRO_Trial
                    bVerify = True
            End Select
        Else
            ' File-based path: runs silently against the licence file in the application folder
            ' and receives two codes back.
            objIPROLic.SilentMode = True
            lCodeAPP = objIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lCodeCOMP)
            ' Editing continues only when the application code minus the component code equals
            ' this fixed constant; any other difference stops it.
            If lCodeAPP - lCodeCOMP = 15061985 Then
                bVerify = True
            Else
                bVerify = False
            End If
        End If
        '=================================================
        If bVerify = False Then Exit Sub
        EditSprocket(objPart)
    End Sub

    ''' <summary>The double-click after its licence check: dlgGears edits the sprocket.</summary>
    Friend Sub EditSprocket(ByVal objPart As Object)
        Dim objApp As Object
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        m_objShapePart = objPart
        'Apro il dialogo di modifica
        Dim dlgGear As New dlgGears
        Dim hwnd As Integer
        Dim myWindow As Win32HWNDWrapper
        objApp = objPart.application
        ' The application's window handle is wrapped so the edit dialog can be shown with the main
        ' window as its owner.
        hwnd = objApp.hwnd
        myWindow = New Win32HWNDWrapper(hwnd)
        ' Edit mode and the part to edit are set before Show so the dialog opens on this existing
        ' sprocket.
        dlgGear.OnEdit = True
        dlgGear.PartToEdit = objPart
        dlgGear.Show(myWindow)
        '*****************************************************************************
    End Sub

    ''' <summary>
    ''' Adds a new solid shape under the parent's shape history and builds the sprocket into it;
    ''' returns that shape, which also becomes m_objShapePart.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        Dim clsUtils As New ICAOCommon.SceneUtils
        Dim objCurrentShape As Object
        '=================================================
        objCurrentShape = clsUtils.GetShapeHistory(objParent)
        m_objShapePart = objCurrentShape.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeSolidShape).Add()
        CreateInPart(m_objShapePart)
        clsUtils = Nothing
        Return m_objShapePart
    End Function
    '********************************************************
    '*  [Method]    :  CreateInPart()
    '*  [PURPOSE]   :  Create the sprocket simulation
    '*                 inside IronCAD
    '*  [ARGUMENTS] :  objShape (Object) Shape "Sprocket" della
    '*                         IPRO part IronCAD inizialmente vuota.
    '*  [RETURNS]   :  Boolean
    '*  [NOTE]      :
    '********************************************************
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim objTMP As Object, objTMPIShape As Object
        Dim objShapes As Object, iCount As Integer
        Dim aParams() As String = Nothing
        '*********************************************************
        ResetShapeBehavior(objShape)
        ' Later steps (CreateComponent, Page.Update, SetGearBehavior) all work on this field
        ' rather than on the parameter.
        m_objShapePart = objShape
        Dim clsUtils As Object = New ICAOCommon.SceneUtils
        '... Rimuove tutte le componenti presenti nella shape (nei disegni 2D)
        objTMP = clsUtils.GetShapeHistory(objShape)
        ' Every child shape of the history is deleted before the rebuild, walking from the last
        ' index to the first so each deletion does not shift the items still to be visited.
        objShapes = objTMP.Shapes
        iCount = objShapes.Count
        For i As Integer = iCount To 1 Step -1
            objTMPIShape = objShapes.Item(i)
            If Not objTMPIShape Is Nothing Then clsUtils.DeleteShape(objTMPIShape)
        Next
        clsUtils = Nothing
        '==============================================================================
        CreateComponent()
        '==============================================================================
        m_objShapePart.Page.Update()
        ' CLASS_ID is the same GUID as the class's COM Guid attribute.
        SetGearBehavior(m_objShapePart, CLASS_ID)
        '==============================================================================
        Return setBOMInformations(m_objShapePart)
    End Function
    '********************************************************
    '*  [Method]    :  setBOMInformations()
    '*  [PURPOSE]   :  Prepara tutti i dati per il PartNumber/Descrizioni ecc da inserire nella BOM del documento
    '*  [ARGUMENTS] :  objShape (Object) Shape "Sprocket" della
    '*                         IPRO part IronCAD inizialmente vuota.
    '*  [RETURNS]   :  Boolean
    '*  [NOTE]      :
    '********************************************************
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        ' Names the shape and its links, fills BOM fields and custom properties on the part
        ' element, persists all dimensions through SetData, then applies material and density.
        ' Returns True once it reaches the end; errors outside the inner Try blocks propagate to
        ' the caller.
        Dim strParam As String = ""
        Dim strValue As String = ""
        Dim objPart As interop.ICApiIronCAD.IZPart, objPartProperty As interop.ICApiIronCAD.IZPartProperty
        Dim objCustomProperties As interop.ICApiIronCAD.IZCustomPropMgr
        Dim objLinks As Object, i As Integer
        m_objShapePart = objShape
        Dim strPNAUTO As String = m_strPartNumber
        ' Mode 1 names the shape after the description; all other modes start from the part
        ' number, e.g. mode 0 with part number "SP-20" gives "SP-20".
        If m_iPartNameMode = 1 Then strPNAUTO = m_strDescr
        If strPNAUTO <> "" Then
            ' An empty chosen name, or mode 2, leaves the shape and link names unchanged.
            If m_iPartNameMode <> 2 Then
                m_objShapePart.name = strPNAUTO
                objLinks = m_objShapePart.Links
                If Not objLinks Is Nothing Then
                    ' Links of the shape get the same name so they stay consistent with it.
                    For i = 1 To objLinks.Count
                        objLinks.Item(i).Name = strPNAUTO
                    Next
                End If
            End If
        End If
        m_cIZElement = XformShapeToIZElement(m_objShapePart)
        objPart = CType(m_cIZElement, interop.ICApiIronCAD.IZPart)
        'BOM Descrption
        objPart.BOMDescription = m_strDescr
        objPart.BOMPartNumber = m_strPartNumber
        objPart.IncludedInBOM = m_bAddToBOM
        'CustomPproperties
        If m_tDCustoms Is Nothing Then ReDim m_tDCustoms(25)
        objCustomProperties = m_cIZElement.CustomProperties(True)
        ' Count is evaluated once when the loop starts, and removing index 1 each time clears the
        ' whole list, e.g. 4 properties give 4 removals.
        For i = 1 To objCustomProperties.Count
            objCustomProperties.RemoveAt(1)
        Next
        ' The six standard properties are always added first, in this order, so GetBOMInformation
        ' reads them back into entries 0 to 5.
        objCustomProperties.AddCustomProp(My.Resources.CUSTOM_TEETH, m_intZ, True)
        objCustomProperties.AddCustomProp(My.Resources.CUSTOM_PDIAM, m_dblDp, True)
        objCustomProperties.AddCustomProp(My.Resources.CUSTOM_ODIAM, m_dblDe, True)
        objCustomProperties.AddCustomProp(My.Resources.CUSTOM_PCHAIN, m_dblPasso, True)
        objCustomProperties.AddCustomProp(My.Resources.CUSTOM_LCHAIN, m_dblLarg, True)
        objCustomProperties.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)
        ' Entries 0 to 5 of the array mirror the standard properties, so the array always matches
        ' what was just written to the part.
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_TEETH : m_tDCustoms(0).strValue = m_intZ
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_PDIAM : m_tDCustoms(1).strValue = m_dblDp
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_ODIAM : m_tDCustoms(2).strValue = m_dblDe
        m_tDCustoms(3).strTitle = My.Resources.CUSTOM_PCHAIN : m_tDCustoms(3).strValue = m_dblPasso
        m_tDCustoms(4).strTitle = My.Resources.CUSTOM_LCHAIN : m_tDCustoms(4).strValue = m_dblLarg
        m_tDCustoms(5).strTitle = My.Resources.CUSTOM_MATERIAL : m_tDCustoms(5).strValue = m_strMaterial
        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For i = 0 To m_tDCustoms.Length - 1
                    ' Skips any entry whose title is one of the six standard titles, so those are
                    ' not added twice.
                    If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_TEETH And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_PDIAM And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_ODIAM And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_PCHAIN And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LCHAIN And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL Then
                        ' Entries with an empty title or an empty value are not written, so unused
                        ' array slots add nothing.
                        If Not m_tDCustoms(i).strTitle = "" And Not m_tDCustoms(i).strValue = "" Then
                            objCustomProperties.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                        End If
                    End If
                Next
            End If
        End If
        '*********************************************************
        SetData(m_objShapePart)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim dblSaveDensity As Double
        'Set material name and density
        Try
            ' Material and density are set in a Try, so a part element without these properties
            ' leaves the rest of the method in effect.
            objPartProperty = CType(m_cIZElement, interop.ICApiIronCAD.IZPartProperty)
            ' Density is saved before the material name is set so it can be written back when this
            ' object holds no positive density.
            dblSaveDensity = objPartProperty.MassDensity
            Try
                ' The material name is only set when the application API version parsed by Val is
                ' 10 or higher; any failure there is swallowed.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then objPartProperty.SetMaterialName(m_strMaterial, False)
            Catch expInt As Exception
            End Try
            If m_dblDensity > 0 Then
                ' Held density is multiplied by 1000 before being stored, e.g. 7.85 becomes 7850.
                objPartProperty.MassDensity = m_dblDensity * 1000
            Else
                objPartProperty.MassDensity = dblSaveDensity
            End If
        Catch expInt As Exception
        End Try
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        m_objShapePart.AuthoredState = m_bAuthoredState
        ' Reached only when no uncaught exception occurred above.
        Return True
    End Function
    ''' <summary>
    ''' Reads the BOM description, part number and inclusion flag, the custom properties and the
    ''' material name from the part element. Returns True when the outer block completes, and the
    ''' default False if it fails.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Dim objPart As interop.ICApiIronCAD.IZPart, objPartProperty As interop.ICApiIronCAD.IZPartProperty
        Dim objCustomProperties As interop.ICApiIronCAD.IZCustomPropMgr
        Try
            m_cIZElement = XformShapeToIZElement(m_objShapePart)
            objPart = CType(m_cIZElement, interop.ICApiIronCAD.IZPart)
            m_strDescr = objPart.BOMDescription
            m_strPartNumber = objPart.BOMPartNumber
            m_bAddToBOM = objPart.IncludedInBOM
            'Custom Properties
            Try
                objCustomProperties = m_cIZElement.CustomProperties(True)
                ' 26 slots by default; with more than 25 properties the array is sized with spare
                ' room, e.g. 30 properties give indexes 0 to 35.
                ReDim m_tDCustoms(25)
                If objCustomProperties.Count > 25 Then ReDim m_tDCustoms(objCustomProperties.Count + 5)
                For i As Integer = 0 To objCustomProperties.Count - 1
                    Dim strName As String = "", vObj As Object = Nothing
                    ' Indexes are zero-based here, with name and value returned through the ByRef
                    ' arguments.
                    objCustomProperties.GetAt(i, strName, vObj)
                    m_tDCustoms(i).strTitle = strName
                    ' A Nothing value is stored as an empty string so setBOMInformations'
                    ' empty-value test skips it.
                    m_tDCustoms(i).strValue = If(vObj Is Nothing, "", vObj.ToString)
                Next
            Catch
            End Try
            'Material
            Try
                objPartProperty = CType(m_cIZElement, interop.ICApiIronCAD.IZPartProperty)
                Dim bis As Boolean
                ' The Boolean output is required by the call but is not kept.
                objPartProperty.GetMaterialName(m_strMaterial, bis)
            Catch expInt As Exception
            End Try
            ' Set only after the BOM fields have been read; failures in the custom property and
            ' material blocks do not prevent it.
            GetBOMInformation = True
        Catch

        End Try
    End Function
    ''' <summary>
    ''' Builds or updates each sub-shape in turn, converting dimensions to scene units. A feature
    ''' whose size is zero has its tagged shape deleted so a rebuild does not leave a stale one.
    ''' Finally the authored state is restored and the shape updated.
    ''' </summary>
    Private Sub CreateComponent()
        Dim objBrid As Object
        Dim objSCompo As Object = Nothing
        Dim clsUtils As New ICAOCommon.SceneUtils
        Dim dblT As Double, dblT1 As Double, dblT2 As Double
        '==============================================================================
        'In mm
        dblT = ConvertToSceneUnit(m_objShapePart.page, m_dblBt, m_iUnit)
        ' The three widths are converted once here and used for crown offsets below.
        dblT1 = ConvertToSceneUnit(m_objShapePart.page, m_dblB1, m_iUnit)
        dblT2 = ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        '==============================================================================
        '...creo il primo componente
        objBrid = CreateSprocketIShape(m_objShapePart, 0, 1)
        '... creo il secondo/terzo componente (se necessario)
        If m_dblBt > 0 Then
            ' With a total crown width, crown 2 sits so its top is flush with that width. E.g. Bt
            ' 30, B1 10 puts crown 2 at 20.
            If m_iNumCor = 2 Then
                '... delete shape if there are more then 2 corone
                objSCompo = GetIShapeByVarName(m_objShapePart, "Sprocket" & 3)
                ' Going from three crowns to two, the tagged third crown is deleted.
                If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
                objBrid = CreateSprocketIShape(m_objShapePart, dblT - dblT1, 2)
            ElseIf m_iNumCor = 3 Then
                objBrid = CreateSprocketIShape(m_objShapePart, dblT - dblT1, 2)
                ' Crown 3 is centred within the total width. E.g. Bt 30, B1 10 puts it at 15 - 5 =
                ' 10, spanning 10 to 20 between crowns 1 and 2.
                objBrid = CreateSprocketIShape(m_objShapePart, (dblT / 2) - (dblT1 / 2), 3)
            End If
        Else
            '... delete shape if there are more then 2 corone
            objSCompo = GetIShapeByVarName(m_objShapePart, "Sprocket" & 3)
            ' Without a total width there is never a third crown, so any existing one is removed.
            If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
            If m_iNumCor = 2 Then
                ' Crown 2 is placed flush with the top of the hub width. E.g. A 40, B1 10 puts it
                ' at 30.
                objBrid = CreateSprocketIShape(m_objShapePart, dblT2 - dblT1, 2)
            Else
                '... delete shape if there is only one corona
                objSCompo = GetIShapeByVarName(m_objShapePart, "Sprocket" & 2)
                ' A single crown removes a leftover crown 2.
                If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
            End If
        End If
        '... creo la cava
        If m_bFastMode Then
            ' Fast mode deletes any existing recess and draws a fresh one, so its size follows the
            ' current pitch diameter and tooth width.
            objSCompo = GetIShapeByVarName(m_objShapePart, "SprocketRecess")
            If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
            CreateBitmapRecess(m_objShapePart)
        Else
            objSCompo = GetIShapeByVarName(m_objShapePart, "SprocketRecess")
            ' Outside fast mode, only the deletion happens, leaving no recess.
            If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
        End If
        '... creo la corona del mozzo
        If m_iNumCor > 1 And m_dblBt > 0 Then CreateMozzoCoroneIShape(m_objShapePart)
        '... se presente creo il mozzo
        If m_dblA > 0 Then
            ' Hub disc is built only when the hub width is positive; otherwise the tagged hub is
            ' deleted.
            CreateMozzoIShape(m_objShapePart)
        Else
            objSCompo = GetIShapeByVarName(m_objShapePart, "Sprocket Side Hub")
            If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
        End If
        '... se presente creo il foro
        If m_dblD1 > 0 Then
            ' Bore exists only for a positive bore diameter.
            CreateHoleIShape(m_objShapePart)
        Else
            objSCompo = GetIShapeByVarName(m_objShapePart, "Sprocket Hole")
            If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
        End If
        If m_dblLCava > 0 Then
            ' Keyway exists only for a positive keyway width.
            CreateCavaIShape(m_objShapePart)
        Else
            objSCompo = GetIShapeByVarName(m_objShapePart, "Sprocket Slot Hole")
            If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
        End If
        '... se presente creo il foro vite
        objSCompo = GetIShapeByVarName(m_objShapePart, "Sprocket Screw Hole")
        ' Screw hole is always deleted and rebuilt, since it is made by a separate hole builder
        ' rather than updated in place.
        If Not objSCompo Is Nothing Then clsUtils.DeleteShape(objSCompo)
        Dim objSH As Object = Nothing
        If m_dForoVite > 0 Then objSH = CreateForoVite(m_objShapePart)
        '==============================================================================
        m_objShapePart.AuthoredState = m_bAuthoredState
        ' Updating the shape after all sub-shapes regenerates the solid; the screw hole and its
        ' page are then updated once more.
        m_objShapePart.Update()
        If m_dForoVite > 0 Then
            If Not objSH Is Nothing Then objSH.Update() : objSH.Page.Update()
        End If
    End Sub

    ''' <summary>
    ''' Builds or reuses the crown profile tagged "Sprocket" plus iID. It sizes the profile to the
    ''' outer diameter and tooth width and lifts it by dH. The old outline is cleared and redrawn,
    ''' as teeth in full mode or as a circle in fast mode. Returns the profile.
    ''' </summary>
    Private Function CreateSprocketIShape(ByVal objParent As Object, ByVal dH As Double, ByVal iID As Integer) As Object
        Dim objBridge As Object, objCounterbore As Object, objSketchDisk As Object, objProfile As Object, objBaseSketch As Object
        Dim dblDia As Double, dblCircleDia As Double, dblDW As Double, dblBoreDia As Double, dblAngle As Double, dblWidth As Double
        Dim bAlreadyExist As Boolean, lInd As Integer, dblAssemblyOffset As Double
        '==============================================================================
        'Converto le misure in mm
        dblDia = ConvertToSceneUnit(m_objShapePart.page, DiamEsterno, m_iUnit)
        ' All four sizes are read through the public properties and converted from m_iUnit into
        ' scene units.
        dblCircleDia = ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit)
        dblBoreDia = ConvertToSceneUnit(m_objShapePart.page, DiametroRulloCatena, m_iUnit)
        dblDW = ConvertToSceneUnit(m_objShapePart.page, LarghezzaDenteB1, m_iUnit)
        '==============================================================================
        objProfile = GetIShapeByVarName(objParent, "Sprocket" & iID)
        ' New profiles are created in the part's first sketch component and tagged in string slot
        ' 100, which is the name later lookups use.
        If objProfile Is Nothing Then
            objBaseSketch = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSketchComponent).Item(1)
            objProfile = objBaseSketch.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeProfileShape).Add()
            objProfile.Name = "Sprocket"
            objCounterbore = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add()
            objCounterbore.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 100).Value = "Sprocket" & iID
            Call SetShapeAnchorPosition(objProfile, 0, 0, 0)
            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If
        ' Size box is width and depth equal to the outer diameter and height equal to one tooth
        ' width.
        Call InitializeSizebox(objProfile, dblDia, dblDia, dblDW)
        ' Offset dH is the height at which this crown sits, e.g. 20 for crown 2 with Bt 30 and B1
        ' 10.
        Call SetShapePosition(objProfile, 0, 0, dH)
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCircleComponent).Item(1)
        objBridge = objSketchDisk.Profile
        ' Existing segments are removed from last to first so indexes stay valid, letting an
        ' existing profile be redrawn from scratch.
        For lInd = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Count To 1 Step -1
            objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Remove(lInd)
        Next lInd
        ' Only a newly created outline is reset to the origin.
        If Not bAlreadyExist Then SetShapePosition(objBridge, 0, 0, 0)
        objBridge = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Add()
        If Not m_bFastMode Then
            Dim StartX As Double, StartY As Double, CenterX As Double, CenterY As Double, EndX As Double, EndY As Double
            Dim dblInc As Double
            Dim X2 As Double, Y2 As Double, dblD As Double, dblOR As Double
            '==============================================================================
            '... draw the sprocket
            '... initialize startpoint for two arcs to single point
            StartX = dblDia / 2 : StartY = 0
            ' Drawing starts on the outer circle at angle 0, which is also where the last tooth
            ' ends.
            objBridge.SetStartPoint(StartX, StartY)
            '... draw the arcs
            dblAngle = (360 / m_intZ) * (Math.PI / 180)
            For lInd = 0 To NumeroDenti - 1
                dblInc = dblAngle * lInd
                ' Roller seat centre lies on the pitch circle halfway across this tooth's angular
                ' span.
                CenterX = dblCircleDia / 2 * Math.Cos(dblInc + (dblAngle / 2))
                CenterY = dblCircleDia / 2 * Math.Sin(dblInc + (dblAngle / 2))
                ' First seat end lies one roller radius from the centre, turned 120 degrees back
                ' from the radial direction; the second end uses +120 degrees.
                EndX = CenterX + (dblBoreDia / 2) * Math.Cos(dblInc + (dblAngle / 2) - (120 * (Math.PI / 180)))
                EndY = CenterY + (dblBoreDia / 2) * Math.Sin(dblInc + (dblAngle / 2) - (120 * (Math.PI / 180)))
                objBridge.AddArcTo(EndX, EndY, -0.05)
                X2 = EndX : Y2 = EndY
                EndX = CenterX + (dblBoreDia / 2) * Math.Cos(dblInc + (dblAngle / 2) + (120 * (Math.PI / 180)))
                EndY = CenterY + (dblBoreDia / 2) * Math.Sin(dblInc + (dblAngle / 2) + (120 * (Math.PI / 180)))
                dblD = GetPointDistance(X2, Y2, EndX, EndY)
                ' Sagitta of the seat arc: for chord d in a circle of radius r it is r - sqrt(r^2
                ' - (d/2)^2). At ±120 degrees d = r*sqrt(3), so the sagitta is r/2; e.g. roller
                ' diameter 10 gives d 8.66 and sagitta 2.5.
                dblOR = ((dblBoreDia / 2) - Math.Sqrt(((dblBoreDia / 2) * (dblBoreDia / 2)) - (dblD / 2 * dblD / 2)))
                ' Seat arc is passed the sagitta-to-chord ratio, about 0.289 for any roller size
                ' given the fixed ±120 degree ends.
                objBridge.AddArcTo(EndX, EndY, dblOR / dblD)
                ' Each tooth ends on the outer circle at the next tooth boundary; after the last
                ' tooth this is angle 360 degrees, the start point.
                EndX = dblDia / 2 * Math.Cos(dblInc + dblAngle)
                EndY = dblDia / 2 * Math.Sin(dblInc + dblAngle)
                objBridge.AddArcTo(EndX, EndY, -0.05)
            Next lInd
            objBridge.AddArcTo(StartX, StartY, -0.05)
            '==============================================================================
        Else
            '... build a circle
            objBridge.SetStartPoint(0, 0)
            ' Fast mode replaces all teeth with one circle of the outer radius, giving a plain
            ' disc.
            objBridge.AddEllipse(0, 0, (dblDia / 2))
        End If
        '... extrude a cut or fuse profile
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeFeatureComponent).Item(1)
        ' Edit handles are switched off on the feature.
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandleNone
        objProfile.Update()
        ' Size box is reset to fit the new outline.
        objProfile.ResetSizeBox()
        '==============================================================================
        Return objProfile
    End Function

    '********************************************************
    '*  [Method]    :  CreateBitmapRecess()
    '*  [PURPOSE]   :  Create the counterdrill
    '*  [ARGUMENTS] :  objParent (Object) the shape were develop the counterdrill
    '*  [RETURNS]   :  (Object) the shape created
    '*  [NOTE]      :
    '********************************************************
    Private Function CreateBitmapRecess(ByVal objParent As Object) As Object
        ' Builds or reuses the recess sketch tagged "SprocketRecess" for fast mode. Its outline is
        ' two thin rectangles, one at each face of the tooth width, reaching from the axis to the
        ' pitch radius. The feature is set to cut.
        Dim objBridge As Object, objCounterbore As Object, objSketchDisk As Object, objProfile As Object, objBaseSketch As Object
        Dim dblDia As Double, dblDW As Double, dblBoreDia As Double, bAlreadyExist As Boolean, lInd As Integer
        '==============================================================================
        objProfile = GetIShapeByVarName(objParent, "SprocketRecess")
        If objProfile Is Nothing Then
            objBaseSketch = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSketchComponent).Item(1)
            ' A sketch shape rather than a profile shape is created here, unlike the other
            ' builders.
            objProfile = objBaseSketch.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeSketchShape).Add()
            objProfile.Name = "SprocketRecess"
            objCounterbore = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add()
            objCounterbore.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 100).Value = "SprocketRecess"
            Call SetShapeAnchorPosition(objProfile, 0, 0, 0)
            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If
        'Converto le misure in mm
        dblBoreDia = ConvertToSceneUnit(m_objShapePart.page, m_dblDp, m_iUnit)
        ' Pitch diameter and tooth width are converted to scene units; the pitch radius bounds the
        ' rectangles.
        dblDW = ConvertToSceneUnit(m_objShapePart.page, m_dblB1, m_iUnit)
        '==============================================================================
        Call InitializeSizebox(objProfile, dblBoreDia, dblBoreDia, dblDW)
        Call SetShapePosition(objProfile, 0, 0, 0)
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCircleComponent).Item(1)
        objBridge = objSketchDisk.Profile
        For lInd = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Count To 1 Step -1
            objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Remove(lInd)
        Next lInd
        If Not bAlreadyExist Then SetShapePosition(objBridge, 0, 0, 0)
        objSketchDisk = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Add()
        With objSketchDisk
            .SetStartPoint(0, 0)
            .AddLineTo(dblBoreDia / 2, 0)
            ' Each rectangle is 0.01 mm high, converted from millimetres, so the cut only marks
            ' the faces.
            .AddLineTo(dblBoreDia / 2, ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.icUnitMillimeter))
            .AddLineTo(0, ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.icUnitMillimeter))
            .AddLineTo(0, 0)
        End With
        objSketchDisk = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Add()
        ' Second rectangle runs down 0.01 mm from the top face, at the tooth width.
        objSketchDisk.SetStartPoint(0, dblDW)
        objSketchDisk.AddLineTo(dblBoreDia / 2, dblDW)
        objSketchDisk.AddLineTo(dblBoreDia / 2, dblDW - ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.icUnitMillimeter))
        objSketchDisk.AddLineTo(0, dblDW - ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.icUnitMillimeter))
        objSketchDisk.AddLineTo(0, dblDW)

        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeFeatureComponent).Item(1)
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandleNone
        ' Operation is set to cut so the rectangles remove material.
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableOperation) = IronCADCOMInterop.EyeShapeOperationTypes.eyeShapeOpCut
        objProfile.Update()
        objProfile.ResetSizeBox()

        Return objProfile
    End Function

    ''' <summary>
    ''' Builds or reuses the disc tagged "Sprocket Side HubC" that fills the space between multiple
    ''' crowns. Its radius is the pitch radius minus the roller diameter, scaled by the cosine of
    ''' half the tooth angle. It is extruded through the total crown width.
    ''' </summary>
    Private Function CreateMozzoCoroneIShape(ByVal objParent As Object) As Object
        Dim objBridge As Object, objCounterbore As Object, objSketchDisk As Object, objProfile As Object, objBaseSketch As Object
        Dim dblDia As Double, dblAngle As Double, bAlreadyExist As Boolean, dblBoreDia As Double, dblWidth As Double, lInd As Integer, dblL As Double
        '==============================================================================
        objProfile = GetIShapeByVarName(objParent, "Sprocket Side HubC")
        If objProfile Is Nothing Then
            objBaseSketch = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSketchComponent).Item(1)
            objProfile = objBaseSketch.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeProfileShape).Add()
            ' Display name differs from the tag; lookups go by the tag in string slot 100.
            objProfile.Name = "Side Hub"
            objCounterbore = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add()
            objCounterbore.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 100).Value = "Sprocket Side HubC"
            Call SetShapeAnchorPosition(objProfile, 0, 0, 0)
            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If
        'Converto le misure in mm
        dblDia = ConvertToSceneUnit(m_objShapePart.page, m_dblDp, m_iUnit)
        dblBoreDia = ConvertToSceneUnit(m_objShapePart.page, m_dblDRullo, m_iUnit)
        dblWidth = ConvertToSceneUnit(m_objShapePart.page, m_dblBt, m_iUnit)
        '==============================================================================
        dblAngle = (360 / m_intZ) * (Math.PI / 180)
        ' E.g. pitch diameter 100, roller 10, 20 teeth: (50 - 10) * cos(9 degrees) = 40 * 0.988 ≈
        ' 39.5, so the disc radius is 39.5 and the size box 79 across.
        dblL = ((dblDia / 2) - dblBoreDia) * Math.Cos(dblAngle / 2)
        Call InitializeSizebox(objProfile, dblL * 2, dblL * 2, dblWidth)
        Call SetShapePosition(objProfile, 0, 0, 0)
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCircleComponent).Item(1)
        objBridge = objSketchDisk.Profile
        For lInd = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Count To 1 Step -1
            objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Remove(lInd)
        Next lInd
        objBridge = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Add()
        objBridge.SetStartPoint(0, 0)
        ' Circle of radius dblL centred on the axis forms the whole outline.
        objBridge.AddEllipse(0, 0, dblL)
        'Extrude a cut sketch
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeFeatureComponent).Item(1)
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandleNone
        '==============================================================================
        objProfile.Update()
        objProfile.ResetSizeBox()
        Return objProfile
    End Function

    ''' <summary>
    ''' Builds or reuses the side hub disc tagged "Sprocket Side Hub", with the hub diameter and
    ''' extruded through the hub width from the base. No operation is assigned, unlike the bore and
    ''' keyway.
    ''' </summary>
    Private Function CreateMozzoIShape(ByVal objParent As Object) As Object
        Dim objBridge As Object, objCounterbore As Object, objSketchDisk As Object, objProfile As Object, objBaseSketch As Object
        Dim dblDia As Double, dblDW As Double, dblBoreDia As Double, dblWidth2 As Double, bAlreadyExist As Boolean, lInd As Integer
        Dim aParams() As String = Nothing
        '==============================================================================
        objProfile = GetIShapeByVarName(objParent, "Sprocket Side Hub")
        If objProfile Is Nothing Then
            objBaseSketch = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSketchComponent).Item(1)
            objProfile = objBaseSketch.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeProfileShape).Add()
            objProfile.Name = "Side Hub"
            objCounterbore = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add()
            objCounterbore.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 100).Value = "Sprocket Side Hub"
            Call SetShapeAnchorPosition(objProfile, 0, 0, 0)
            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If
        'Converto le misure in mm
        dblBoreDia = ConvertToSceneUnit(m_objShapePart.page, m_dblDm, m_iUnit)
        dblWidth2 = ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        '==============================================================================
        Call InitializeSizebox(objProfile, dblBoreDia, dblBoreDia, dblWidth2)
        Call SetShapePosition(objProfile, 0, 0, 0)
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCircleComponent).Item(1)
        objBridge = objSketchDisk.Profile
        For lInd = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Count To 1 Step -1
            objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Remove(lInd)
        Next lInd
        objBridge = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Add()
        objBridge.SetStartPoint(0, 0)
        ' Radius is half the hub diameter, e.g. 50 gives 25.
        objBridge.AddEllipse(0, 0, (dblBoreDia / 2))
        'Extrude a cut sketch
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeFeatureComponent).Item(1)
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandleNone
        '==============================================================================
        objProfile.Update()
        objProfile.ResetSizeBox()
        Return objProfile
    End Function

    ''' <summary>
    ''' Builds or reuses the bore tagged "Sprocket Hole" as a cut circle of the bore diameter. It is
    ''' extruded through whichever width the part actually has.
    ''' </summary>
    Private Function CreateHoleIShape(ByVal objParent As Object) As Object
        Dim objBridge As Object, objCounterbore As Object, objSketchDisk As Object, objProfile As Object, objBaseSketch As Object
        Dim dblDia As Double, dblDW As Double, dblDia1 As Double, dblDW2 As Double, bAlreadyExist As Boolean, lInd As Integer, dblFH As Double
        Dim aParams() As String = Nothing
        Dim dblCurrentWidth As Double
        Dim dblFHDia As Double
        '==============================================================================
        objProfile = GetIShapeByVarName(objParent, "Sprocket Hole")
        If objProfile Is Nothing Then
            objBaseSketch = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSketchComponent).Item(1)
            objProfile = objBaseSketch.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeProfileShape).Add()
            objProfile.Name = "Hole"
            objCounterbore = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add()
            objCounterbore.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 100).Value = "Sprocket Hole"
            Call SetShapeAnchorPosition(objProfile, 0, 0, 0)
            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If
        'Converto le misure in mm
        dblFH = ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        dblDia1 = ConvertToSceneUnit(m_objShapePart.page, m_dblBt, m_iUnit)
        dblDW2 = ConvertToSceneUnit(m_objShapePart.page, m_dblB1, m_iUnit)
        dblDia = ConvertToSceneUnit(m_objShapePart.page, m_dblD1, m_iUnit)
        '==============================================================================
        If dblFH > 0 Then
            ' Width choice: the hub width when positive, otherwise the total crown width for more
            ' than one crown, otherwise one tooth width. E.g. A 0, two crowns, Bt 30 gives 30.
            dblCurrentWidth = dblFH
        Else
            If m_iNumCor > 1 Then
                dblCurrentWidth = dblDia1
            Else
                dblCurrentWidth = dblDW2
            End If
        End If
        Call InitializeSizebox(objProfile, dblDia, dblDia, dblCurrentWidth)
        Call SetShapePosition(objProfile, 0, 0, 0)
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCircleComponent).Item(1)
        objBridge = objSketchDisk.Profile
        For lInd = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Count To 1 Step -1
            objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Remove(lInd)
        Next lInd
        objBridge = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Add()
        objBridge.SetStartPoint(0, 0)
        objBridge.AddEllipse(0, 0, (dblDia / 2))
        'Extrude a cut sketch
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeFeatureComponent).Item(1)
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandleNone
        ' Cut operation turns the circle into a hole through the chosen width.
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableOperation) = IronCADCOMInterop.EyeShapeOperationTypes.eyeShapeOpCut
        '==============================================================================
        objProfile.Update()
        objProfile.ResetSizeBox()
        Return objProfile
    End Function

    ''' <summary>
    ''' Builds or reuses the keyway tagged "Sprocket Slot Hole" as a cut rectangle on the bore's
    ''' edge, extruded through the hub width.
    ''' </summary>
    Private Function CreateCavaIShape(ByVal objParent As Object) As Object
        Dim objBridge As Object, objCounterbore As Object, objSketchDisk As Object, objProfile As Object, objBaseSketch As Object
        Dim dblDia As Double, dblDW As Double, bAlreadyExist As Boolean, lInd As Integer, dblL As Double, dblNW As Double
        '==============================================================================
        objProfile = GetIShapeByVarName(objParent, "Sprocket Slot Hole")
        If objProfile Is Nothing Then
            objBaseSketch = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSketchComponent).Item(1)
            objProfile = objBaseSketch.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeProfileShape).Add()
            objProfile.Name = "Hole"
            objCounterbore = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add()
            objCounterbore.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 100).Value = "Sprocket Slot Hole"
            Call SetShapeAnchorPosition(objProfile, 0, 0, 0)
            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If
        'Converto le misure in mm
        dblL = ConvertToSceneUnit(m_objShapePart.page, m_dblLCava, m_iUnit)
        dblDW = ConvertToSceneUnit(m_objShapePart.page, m_dblPCava, m_iUnit)
        dblNW = ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        dblDia = ConvertToSceneUnit(m_objShapePart.page, m_dblD1, m_iUnit)
        '==============================================================================
        Call InitializeSizebox(objProfile, dblL, dblDW, dblNW)
        Call SetShapePosition(objProfile, 0, 0, 0)
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCircleComponent).Item(1)
        objBridge = objSketchDisk.Profile
        For lInd = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Count To 1 Step -1
            objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Remove(lInd)
        Next lInd
        objBridge = objBridge.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeLineSegmentComponent).Add()

        With objBridge
            ' Rectangle spans X from 2 mm inside the bore edge to the keyway depth beyond it, and
            ' Y over ±half the keyway width. E.g. bore 20, depth 3, width 6 in millimetres gives X
            ' from 8 to 13 and Y from -3 to 3.
            Call .SetStartPoint(dblDia / 2 + dblDW, 0)
            Call .AddLineTo(dblDia / 2 + dblDW, dblL / 2)
            ' The 2 mm overlap, converted from millimetres, makes the cut start inside the bore so
            ' no thin wall is left at the edge.
            Call .AddLineTo(dblDia / 2 - ConvertToSceneUnit(m_objShapePart.page, 2, ICAOCommon.UnitUtils.ICUnit.icUnitMillimeter), dblL / 2)
            Call .AddLineTo(dblDia / 2 - ConvertToSceneUnit(m_objShapePart.page, 2, ICAOCommon.UnitUtils.ICUnit.icUnitMillimeter), -dblL / 2)
            Call .AddLineTo(dblDia / 2 + dblDW, -dblL / 2)
            Call .AddLineTo(dblDia / 2 + dblDW, 0)
        End With
        'Extrude a cut sketch
        objSketchDisk = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeFeatureComponent).Item(1)
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandleNone
        objSketchDisk.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeVariableOperation) = IronCADCOMInterop.EyeShapeOperationTypes.eyeShapeOpCut
        '==============================================================================
        objProfile.Update()
        objProfile.ResetSizeBox()
        Return objProfile
    End Function
    ''' <summary>
    ''' Adds a blind threaded hole through the hole builder. It is tagged "Sprocket Screw Hole",
    ''' then moved to the hub rim and rotated; returns the new shape.
    ''' </summary>
    Private Function CreateForoVite(ByVal objParent As Object) As Object
        Dim objI As New Holes.HoleSimple
        Dim dblDW As Double, objF As Object, dblDia As Double, dblD As Double, dblDSS As Double, dblDPPGB As Double, dblDPPG As Double
        '*************************************************************************
        dblD = ConvertToSceneUnit(m_objShapePart.page, m_dblDm, m_iUnit) 'Diametro del mozzo
        ' HoleSimple takes its sizes in millimetres (inches when imperial): the table's values.
        dblDSS = m_dblD1 'Diametro foro
        dblDW = m_dblPCava 'Profondita' cava
        dblDia = m_dForoVite
        dblDPPG = ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        dblDPPGB = ConvertToSceneUnit(m_objShapePart.page, m_dblB1, m_iUnit)
        objI.isThrough = False
        objI.isThread = True
        objI.Diameter = dblDia
        ' Depth runs from the hub surface to the keyway floor: hub radius minus bore radius minus
        ' keyway depth. E.g. 50, 20 and 3 give 25 - 10 - 3 = 12.
        objI.Depth = (m_dblDm / 2) - (dblDSS / 2) - dblDW
        objI.ThreadDepth = objI.Depth
        ' Thread runs the full hole depth with a fixed pitch of 0.5.
        objI.ThreadPitch = 0.5
        objF = objI.CreateInPart(objParent)
        ' Tag in string slot 100 lets CreateComponent find and delete this hole on the next
        ' rebuild.
        objF.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 100).Value = "Sprocket Screw Hole"
        'Place 
        SetShapePosition(objF, (dblD / 2), 0, (dblDPPG + dblDPPGB) / 2)
        SetShapeRotation(objF, 0.577, 0.577, 0.577, 120)
        ' Part and page are updated so the new hole shows in the solid.
        objParent.Update()
        objParent.Page.Update()
        Return objF
    End Function

    '********************************************************
    '*  [Method]    :  SetData()
    '*  [PURPOSE]   :  Salva tutti i dati per la futura modifica
    '*  [ARGUMENTS] :  objShape (Object) Shape "Sprocket" della
    '*                         IPRO part IronCAD inizialmente vuota.
    '*  [RETURNS]   :  Nothing
    '*  [NOTE]      :
    '********************************************************
    Private Sub SetData(ByVal objShape As Object)
        ' Writes every dimension to fixed slots of the shape's first variable component, creating
        ' it when absent. GetData, IsSprocketShape and the Get* readers use the same slot numbers,
        ' so a slot change must be made in all of them.
        Dim objVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count = 0 Then
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Add()
        Else
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
        End If
        ' String slots 0 and 1 mark the shape; slot 1 is what IsSprocketShape tests.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 0).Value = "IronPRO"
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 1).Value = "PROGears.Sprocket"
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 2).Value = m_strDesCode
        ' Numeric slots 0 to 8 hold the ID, teeth, bore, hub diameter, hub width, tooth width,
        ' total crown width, crown count and type, in that order.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 0).Value = m_lIDType
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 1).Value = NumeroDenti
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 2).Value = DiametroForo
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 3).Value = DiametroMozzo
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 4).Value = LarghezzaTotale
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 5).Value = LarghezzaDenteB1
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 6).Value = LarghezzaDentiTotale
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 7).Value = NumeroCorone

        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 8).Value = m_iType
        ' Slots 10, 11 and 15 to 20 hold pitch and outer diameters, chain pitch and width, roller
        ' diameter, keyway width and depth, and screw hole diameter.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 10).Value = DiamPrimitivo
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 11).Value = DiamEsterno
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 15).Value = PassoCatena
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 16).Value = LarghezzaCatena
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 17).Value = DiametroRulloCatena
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 18).Value = LarghezzaCava
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 19).Value = ProfonditaCava
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 20).Value = ForoVite
        ' CInt of a Boolean gives -1 for True and 0 for False; GetData's CBool turns any nonzero
        ' value back into True.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 30).Value = CInt(m_bFastMode)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 34).Value = m_iAutoPartNumber : objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 35).Value = m_iPartNameMode
        ' Unit is stored so reloaded values are read in the unit they were saved in.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 50).Value = m_iUnit
    End Sub
    ''' <summary>
    ''' Reads the dimensions back from the same slots SetData writes. With no variable component,
    ''' every field keeps its current value, including the authored state.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)
        Dim objVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeVariableComponent).Item(1)
            m_strDesCode = CStr(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompStringVariable, 2).Value)
            m_lIDType = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 0).Value)
            m_intZ = CInt(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 1).Value)
            m_dblD1 = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 2).Value)
            m_dblDm = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 3).Value)
            m_dblA = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 4).Value)
            m_dblB1 = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 5).Value)
            m_dblBt = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 6).Value)
            m_iNumCor = CInt(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 7).Value)
            m_iType = CInt(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 8).Value)
            m_dblDp = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 10).Value)
            m_dblDe = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 11).Value)
            m_dblPasso = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 15).Value)
            m_dblLarg = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 16).Value)
            m_dblDRullo = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 17).Value)
            m_dblLCava = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 18).Value)
            m_dblPCava = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 19).Value)
            m_dForoVite = CDbl(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 20).Value)
            ' Fast mode is read back from the -1/0 integer written by SetData.
            m_bFastMode = CBool(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 30).Value)
            m_iAutoPartNumber = CInt(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 34).Value)
            m_iPartNameMode = CInt(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 35).Value)
            m_iUnit = CType(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eyeVariableCompVariable, 50).Value, ICAOCommon.UnitUtils.ICUnit)
            ' An unknown stored unit is treated as millimetres so later conversions have a defined
            ' source unit.
            If m_iUnit = ICAOCommon.UnitUtils.ICUnit.icUnitUnknown Then m_iUnit = ICAOCommon.UnitUtils.ICUnit.icUnitMillimeter
            ' Authored state comes from the shape itself, not from a slot.
            m_bAuthoredState = objShape.AuthoredState
        End If
    End Sub

End Class
