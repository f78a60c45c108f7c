' Builds and edits a parametric spur gear as a part in an IronCAD scene, and stores the gear's
' parameters inside that part. Sizes live in private fields. Several getters recompute derived
' values from module, tooth count and pitch diameter and write them back into the fields, so code
' that later reads the fields directly depends on those getters having run first. Create or
' CreateInPart empties the part's history, then CreateComponent builds the toothed body and, as
' the fields decide, a hub, lightening recesses, a bore and thin pitch-circle recesses; each child
' is tagged by name so a rebuild finds and reshapes it. setBOMInformations names the part,
' rewrites its BOM and custom properties, calls SetData to store every parameter in numbered slots
' of the part's first constraint component, then sets material and density; the constructor taking
' a part reads those slots back through GetData, and DblClick reopens the editing dialog after a
' licence check.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports interop.ICApiIronCAD

''' <summary>
''' Registers the class for COM under this GUID and ProgId; ClassInterfaceType.None stops .NET from
''' generating a class interface for it. CLASS_ID below repeats the same GUID, and it is handed to
''' Utils.SetGearBehavior when a part is built.
''' </summary>
<Guid("A523A705-DB4E-4500-BAA0-944E51191B20"), ClassInterface(ClassInterfaceType.None), ProgId("PROGear.Spur")> _
Public Class Spur

#Region "Costanti"
    'stringa chiave univoca della classe
    Const CLASS_ID As String = "{A523A705-DB4E-4500-BAA0-944E51191B20}"
#End Region

#Region "Variabili"
    ''' <summary>
    ''' Tooth count. It is rewritten as pitch diameter divided by module, rounded, every time the
    ''' NumeroDenti getter runs, so it need not keep the value last assigned to it.
    ''' </summary>
    Private m_intZ As Integer                    ' numero di denti
    Private m_dblM As Double                     ' modulo
    ''' <summary>
    ''' Pitch diameter, the base of the tip, root and base diameters. The NumeroDenti and Modulo
    ''' setters keep it equal to module times teeth; GetData loads it as stored, and that stored
    ''' value is what the diameter getters start from.
    ''' </summary>
    Private m_dblD As Double                     ' diametro primitivo 
    Private m_dblP As Double                     ' passo
    ''' <summary>
    ''' The tip diameter field is a cache. DiamTesta refreshes it (and GetData loads it), and the
    ''' fast-mode finishes and CreateHollows read it directly instead of calling the getter.
    ''' </summary>
    Private m_dblDa As Double                    ' diametro della testa del dente
    ''' <summary>
    ''' The root diameter field is likewise a cache. DiamPiede and GetData fill it, and
    ''' CreateHollows reads it directly.
    ''' </summary>
    Private m_dblDf As Double                    ' diametro del piede del dente
    ''' <summary>
    ''' Pressure angle in degrees; only DiamBase converts it to radians.
    ''' </summary>
    Private m_dblAp As Double                    ' angolo di pressione
    Private m_dblDb As Double                    ' diametro base
    Private m_dblHa As Double                    ' addendum
    Private m_dblHf As Double                    ' dedendum
    Private m_dblH As Double                     ' altezza del dente
    ''' <summary>
    ''' Holds the ratio set through RapportoTrasmissione or the two CalcRapportoTrasmissione
    ''' methods; CalcDentiRuotaCondotta multiplies by it.
    ''' </summary>
    Private m_dblI As Double
    ''' <summary>
    ''' Holds the last result of CalcInterasse; no other member of this class reads it.
    ''' </summary>
    Private m_dblA As Double
    ''' <summary>
    ''' Face width of the toothed body. It is the extrusion depth of the teeth, hollows and pitch
    ''' recesses, and the height at which the hub starts.
    ''' </summary>
    Private m_dblLen As Double                   ' lunghezza dentatura
    ''' <summary>
    ''' Read only by CalcInterasse, where it changes the sign of the tooth difference; the geometry
    ''' built here does not look at it.
    ''' </summary>
    Private m_bInternal As Boolean               ' dentatura interna
    ''' <summary>
    ''' Switches the addendum from one module to 0.8 modules, which also moves the dedendum, tip and
    ''' root diameters.
    ''' </summary>
    Private m_bRibassato As Boolean              ' dentatura ribassata
    ''' <summary>
    ''' Bore diameter; any value not above zero makes CreateComponent delete the hole child.
    ''' </summary>
    Private m_dblForo As Double                  ' foro interno
    ''' <summary>
    ''' Total height. Above zero it adds a hub from the face width up to this height; otherwise the
    ''' hub child is deleted and hollows may be cut instead.
    ''' </summary>
    Private m_dblAltTot As Double                ' altezza totale
    ''' <summary>
    ''' Hub diameter. It sizes the hub when there is one; without a hub it is the inner edge of the
    ''' hollows, and zero then removes the hollows too.
    ''' </summary>
    Private m_dblDMozzo As Double                ' diametro del mozzo
    ''' <summary>
    ''' Stored in real slot 0 of the constraint component and read back there by GetData and
    ''' GetIDType.
    ''' </summary>
    Private m_lIDType As Double
    ''' <summary>
    ''' Applied to the part only when above zero, and then scaled by 1000.
    ''' </summary>
    Private m_dblDensity As Double

    'variabili relative ai componenti BOM
    Private m_lngCompID As Long
    ''' <summary>
    ''' BOM fields: GetBOMInformation loads them from the part and setBOMInformations writes them
    ''' back.
    ''' </summary>
    Private m_strPartNumber As String
    Private m_strDescr As String
    Private m_strMaterial As String
    Private m_strDesCode As String
    Private m_strDataFile As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    ''' <summary>
    ''' 1 names the part after the description, 2 leaves the name untouched, any other value uses
    ''' the part number.
    ''' </summary>
    Private m_iPartNameMode As Integer
    ''' <summary>
    ''' Custom property rows. setBOMInformations forces slots 0 to 5 to the six gear properties and
    ''' re-adds the other non-empty rows to the part.
    ''' </summary>
    Private m_tDCustoms() As tCustomData

    'variabili private relative allo shape
    Private m_bFastMode As Boolean
    ''' <summary>
    ''' Copied from the part by GetData and pushed back onto it at the end of CreateComponent and of
    ''' setBOMInformations.
    ''' </summary>
    Private m_bAuthoredState As Boolean

    ''' <summary>
    ''' The part every builder and the BOM code work on; DblClick through EditGear, Create,
    ''' CreateInPart and setBOMInformations each replace it.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' API element for the part, filled by GetBOMInformation or, when still Nothing, by
    ''' setBOMInformations.
    ''' </summary>
    Private m_cIZElement As IZElement

    'unita' di misurazione
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit

#End Region
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Costruttori
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Parameters are read before BOM data, and GetBOMInformation relies on m_objShapePart already
    ''' being set here. The parameterless constructor leaves every field at zero, so values must be
    ''' assigned before Create.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        '
        'Inizializza il modulo secondo i dati dell'oggetto passato come parametro
        '
        m_objShapePart = objShapePart
        'recupera i  dati riguardanti lo shape
        GetData(m_objShapePart)
        'recupera le informazioni dei componenti BOM
        GetBOMInformation()
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Dichiarazione delle proprietà e dei metodi della classe Spur
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            UnitOfMeasure = m_iUnit
        End Get

        Set(ByVal value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = value
        End Set
    End Property
    '
    'Lunghezza del dente
    '
    Public Property Lunghezza() As Double
        Get
            Lunghezza = m_dblLen
        End Get
        Set(ByVal Value As Double)
            ' Non-positive lengths are ignored without error, so the old width stays.
            If Value > 0 Then
                m_dblLen = Value
            End If
        End Set
    End Property
    '
    'Proprietà per: numero di denti
    '
    Public Property NumeroDenti() As Integer
        Get
            ' Integer conversion rounds half to even: d = 41, m = 2 gives 20.5 and so 20, while d
            ' = 43 gives 21.5 and so 22. A zero module makes the quotient infinite or NaN, and the
            ' conversion then throws OverflowException.
            m_intZ = m_dblD / m_dblM
            NumeroDenti = m_intZ
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                m_intZ = Value
                ' Uses the module already stored: with m = 2, Z = 20 sets d = 40, so set the
                ' module before the tooth count.
                m_dblD = m_dblM * m_intZ
            End If
        End Set
    End Property

    Public Property RapportoTrasmissione() As Double
        Get
            RapportoTrasmissione = m_dblI
        End Get
        Set(ByVal Value As Double)
            ' Non-positive ratios are ignored.
            If Value > 0 Then
                m_dblI = Value
            End If
        End Set
    End Property
    '
    'Proprietà per: modulo
    '
    Public Property Modulo() As Double
        Get
            ' A plain double division with no rounding: d = 41, Z = 20 gives 2.05. With Z = 0 the
            ' result is infinity or NaN rather than an exception.
            m_dblM = m_dblD / m_intZ
            Modulo = m_dblM
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                m_dblM = Value
                ' Rescales the pitch diameter with the stored tooth count: Z = 20, m = 2.5 gives d
                ' = 50.
                m_dblD = m_dblM * m_intZ
            End If
        End Set
    End Property
    '
    'Metodo per: diametro primitivo
    '
    Public ReadOnly Property DiamPrimitivo() As Double
        Get
            ' Rewrites the pitch diameter from module and teeth. SetData calls NumeroDenti, then
            ' Modulo, then this getter, so the three stored values agree: d = 41, m = 2 becomes Z
            ' = 20, m = 2.05, d = 41.
            m_dblD = m_dblM * m_intZ
            DiamPrimitivo = m_dblD
        End Get
    End Property
    '
    'Metodo per: passo
    '
    Public ReadOnly Property Passo() As Double
        Get
            ' Circular pitch: m = 2 gives about 6.283.
            m_dblP = Math.PI * m_dblM
            Passo = m_dblP
        End Get
    End Property
    '
    'Metodo per: diametro di testa
    '
    Public ReadOnly Property DiamTesta() As Double
        Get
            ' Uses the stored pitch diameter as it is, without recomputing it: d=40, m=2 gives 44,
            ' or 43.2 for stub teeth (Ribassato). This getter also refreshes m_dblDa, which the
            ' hollows and fast-mode code read directly.
            m_dblDa = m_dblD + (Addendum * 2)
            DiamTesta = m_dblDa
        End Get
    End Property
    '
    'Metodo per: diametro di piede
    '
    Public ReadOnly Property DiamPiede() As Double
        Get
            ' Uses the stored pitch diameter: d = 40, m = 2 gives 40 - 2 × 2.5 = 35, or 40 - 2 ×
            ' 2.1 = 35.8 for stub teeth.
            m_dblDf = m_dblD - (Dedendum * 2)
            DiamPiede = m_dblDf
        End Get
    End Property
    '
    'Metodo per: diametro base
    '
    Public ReadOnly Property DiamBase() As Double
        Get
            ' d = 40 with a 20° pressure angle gives 40 × 0.9397, about 37.59.
            m_dblDb = m_dblD * Math.Cos(m_dblAp * (Math.PI / 180))
            DiamBase = m_dblDb
        End Get
    End Property
    '
    'Proprietà per: angolo di pressione
    '
    Public Property AngPressione() As Double
        Get
            AngPressione = m_dblAp
        End Get
        Set(ByVal Value As Double)
            ' Non-positive angles are ignored.
            If Value > 0 Then
                m_dblAp = Value
            End If
        End Set
    End Property
    '
    'Metodo per: addendum
    '
    Public ReadOnly Property Addendum() As Double
        Get
            ' m = 2 gives an addendum of 2, or 1.6 for stub teeth.
            If m_bRibassato = True Then
                m_dblHa = 0.8 * m_dblM
            Else
                m_dblHa = m_dblM
            End If
            Addendum = m_dblHa
        End Get
    End Property
    '
    'Metodo per: dedendum
    '
    Public ReadOnly Property Dedendum() As Double
        Get
            ' A clearance of a quarter module is added to the addendum: m = 2 gives 2.5, or 2.1
            ' for stub teeth.
            m_dblHf = Addendum + (m_dblM / 4)
            Dedendum = m_dblHf
        End Get
    End Property
    '
    'Metodo per: altezza dente
    '
    Public ReadOnly Property AltDente() As Double
        Get
            ' Addendum plus dedendum: m = 2 gives 4.5, or 3.7 for stub teeth.
            m_dblH = Addendum + Dedendum
            AltDente = m_dblH
        End Get
    End Property
    '
    'Proprietà per: dentatura interna
    '
    Public Property Interno() As Boolean
        Get
            Interno = m_bInternal
        End Get
        Set(ByVal Value As Boolean)
            m_bInternal = Value
        End Set
    End Property
    '
    'Proprietà per: dentatura ribassata
    '
    Public Property Ribassato() As Boolean
        Get
            Ribassato = m_bRibassato
        End Get
        Set(ByVal Value As Boolean)
            m_bRibassato = Value
        End Set
    End Property
    '
    'Proprietà per:diametro del foro
    '
    Public Property DiamForo() As Double
        Get
            DiamForo = m_dblForo
        End Get
        Set(ByVal Value As Double)
            m_dblForo = Value
        End Set
    End Property
    '
    'Proprietà per: altezza totale
    '
    Public Property AltezzaTotale() As Double
        Get
            AltezzaTotale = m_dblAltTot
        End Get
        Set(ByVal Value As Double)
            m_dblAltTot = Value
        End Set
    End Property
    '
    'Proprietà per: diametro del mozzo
    '
    Public Property DiametroMozzo() As Double
        Get
            DiametroMozzo = m_dblDMozzo
        End Get
        Set(ByVal Value As Double)
            m_dblDMozzo = Value
        End Set
    End Property

    ''' <summary>
    ''' In fast mode the body is a plain tip-diameter cylinder with thin pitch-circle recesses and
    ''' surface finishes instead of a tooth profile.
    ''' </summary>
    Public Property FastMode() As Boolean
        Get
            FastMode = m_bFastMode
        End Get
        Set(ByVal Value As Boolean)
            m_bFastMode = Value
        End Set
    End Property
    '
    'Proprietà per: valore in authored state
    '
    Public Property AuthoredState() As Boolean
        Get
            AuthoredState = m_bAuthoredState
        End Get
        Set(ByVal Value As Boolean)
            m_bAuthoredState = Value
        End Set
    End Property
    '
    'Proprietà per: material density
    '
    Public Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(ByVal Value As Double)
            ' Non-positive densities are ignored, which leaves setBOMInformations to keep the
            ' part's existing density.
            If Value > 0 Then
                m_dblDensity = Value
            End If
        End Set
    End Property
    '
    'Proprietà per: modo di scelta del nome dello shape
    '
    Public Property PartNameMode() As Integer
        Get
            PartNameMode = m_iPartNameMode
        End Get
        Set(ByVal Value As Integer)
            m_iPartNameMode = Value
        End Set
    End Property
    '
    'Proprietà per: shape corrente della part
    '
    Public ReadOnly Property ShapePart() As Object
        Get
            ShapePart = m_objShapePart
        End Get
    End Property
    '
    'Proprietà per: componente corrente della part
    '
    Public ReadOnly Property IZElementPart() As Object
        Get
            ' Nothing until GetBOMInformation or setBOMInformations has filled the element.
            IZElementPart = m_cIZElement
        End Get
    End Property
    '
    'Proprietà per: identificativo unico dell'elemento relativo ai componenti BOM
    '
    Public Property CompUniqueID() As Long
        Get
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property
    '
    'Proprietà per: type id componente
    '
    Public Property IDTypeComponent() As Double
        Get
            IDTypeComponent = m_lIDType
        End Get
        Set(ByVal Value As Double)
            m_lIDType = Value
        End Set
    End Property
    '
    'Proprietà per: localita del file dati XML dei componenti
    '
    Public Property FileData() As String
        Get
            FileData = m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property
    '
    'Proprietà per: denominazione del materiale
    '
    Public Property Material() As String
        Get
            Material = m_strMaterial
        End Get
        Set(ByVal Value As String)
            m_strMaterial = Value
        End Set
    End Property
    '
    'Proprietà per: Codice identificativo della rivoluzione
    '
    Public Property CodeConf() As String
        Get
            CodeConf = m_strDesCode
        End Get
        Set(ByVal Value As String)
            m_strDesCode = Value
        End Set
    End Property
    '
    'Proprietà per: part number
    '
    Public Property PartNumber() As String
        Get
            PartNumber = m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property
    '
    'Proprietà per: descrizione del componente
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
    'Proprietà per: add BOM component
    '
    Public Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property
    '
    'Proprietà per: uso del prefisso nel part number
    '
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            AddPrefixTOPartNumber = m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property
    '
    'Proprietà per: prefisso del part number
    '
    Public Property PrefixPartNumber() As String
        Get
            PrefixPartNumber = m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property
    '
    'Proprietà per: Part number automatico
    '
    Public Property PartNumberAuto() As Integer
        Get
            PartNumberAuto = m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    Public Property CustomData() As tCustomData()
        Get
            CustomData = m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

    Public Function CalcRapportoTrasmissioneUsingDiam(ByVal dblDiamRuotaCondotta As Double) As Double
        If dblDiamRuotaCondotta > 0 Then
            ' The ratio is this gear's pitch diameter over the driven one: 40 / 80 gives 0.5. For
            ' a non-positive argument the function returns 0 and leaves the stored ratio as it
            ' was.
            m_dblI = m_dblD / dblDiamRuotaCondotta
            CalcRapportoTrasmissioneUsingDiam = m_dblI
        End If
    End Function

    Public Function CalcRapportoTrasmissioneUsingDenti(ByVal iNumDentiRuotaCondotta As Integer) As Double
        If iNumDentiRuotaCondotta > 0 Then
            ' Uses the stored tooth count as it stands, not the value NumeroDenti would recompute:
            ' 20 / 40 gives 0.5. A non-positive count returns 0.
            m_dblI = CDbl(m_intZ) / CDbl(iNumDentiRuotaCondotta)
            CalcRapportoTrasmissioneUsingDenti = m_dblI
        End If
    End Function

    Public Function CalcDentiRuotaCondotta(ByVal iDentiRuotaCondotta As Integer) As Integer
        If m_dblI > 0 And iDentiRuotaCondotta > 0 Then
            ' The product is rounded half to even into an Integer: 0.5 × 41 = 20.5 gives 20. It
            ' returns 0 unless both the stored ratio and the argument are positive.
            CalcDentiRuotaCondotta = m_dblI * iDentiRuotaCondotta
        End If
    End Function

    Public Function CalcInterasse(ByVal iNumDentiRuotaCondotta As Integer) As Double
        If iNumDentiRuotaCondotta > 0 Then
            ' Centre distance is m(z1 − z2)/2 when the flag is set and m(z1 + z2)/2 otherwise: m =
            ' 2, z1 = 20, z2 = 40 gives 60 outside but −20 inside, so the sign depends on which
            ' count is larger.
            If m_bInternal Then
                m_dblA = m_dblM * (m_intZ - iNumDentiRuotaCondotta) / 2
            Else
                m_dblA = m_dblM * (m_intZ + iNumDentiRuotaCondotta) / 2
            End If
            CalcInterasse = m_dblA
        End If
    End Function

#Region "funzioni di supporto per l'identificazione dei componenti"
    ''' <summary>
    ''' True only when the part's first constraint component carries, in string slot 1, the tag
    ''' SetData writes there; a part without that component, or with another tag, gives False.
    ''' </summary>
    Public Function IsSpurShape(ByVal objShape As Object) As Boolean
        '
        'Funzione che identifica se l'oggetto passato come parametro e' dello stesso tipo dell'elemento attivato
        '
        Dim iEle As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Count > 0 Then
            iEle = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Item(1)
            If iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 1).Value = "PROGears.Spur" Then
                IsSpurShape = True
            End If

        End If
    End Function
    ''' <summary>
    ''' The Get helpers read the same slots as GetData without touching any field, and return 0 or
    ''' False when the part has no constraint component. The tooth count is rounded to an Integer.
    ''' </summary>
    Public Function GetTeethNumbers(ByVal objShape As Object) As Integer
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Count > 0 Then
            Dim iEle As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Item(1)
            GetTeethNumbers = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 1).Value
        End If
    End Function
    Public Function GetPrimitiveDiameter(ByVal objShape As Object) As Double
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Count > 0 Then
            Dim iEle As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Item(1)
            GetPrimitiveDiameter = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 10).Value
        End If
    End Function
    Public Function GetModule(ByVal objShape As Object) As Double
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Count > 0 Then
            Dim iEle As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Item(1)
            GetModule = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 2).Value
        End If
    End Function
    Public Function GetIDType(ByVal objShape As Object) As Long
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Count > 0 Then
            Dim iEle As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Item(1)
            GetIDType = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 0).Value
        End If
    End Function
    ''' <summary>
    ''' SetData stores fast mode as CInt(True), which is −1, so any non-zero slot value reads back
    ''' as True.
    ''' </summary>
    Public Function GetFastMode(ByVal objShape As Object) As Boolean
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Count > 0 Then
            Dim iEle As Object = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Item(1)
            GetFastMode = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 30).Value
        End If
    End Function
#End Region

#Region "gestione eventi della classe"
    ''' <summary>
    ''' Handles the host's double-click: find the application object, stop if any dialog of this
    ''' process is open, verify the licence, then hand the part to EditGear.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        '
        'Questo metodo viene usato per gestire l'evento del doppio click del mouse durante l'editing
        '
        Dim ires As Long, irPrev As Long
        Dim RetVal As Boolean
        Dim LicAddin As New IPROMain.IPROLic
        Dim bIsValidLic As Boolean = False

        Dim ipApp As IZBaseApp
        Dim ipTestApp As Object
        Dim iProcessId As Integer
        Dim dialogWindows As New IPROGetICOpenDialogs.GetICOpenWindows

        ires = 0 : irPrev = 0 : RetVal = False
        ipTestApp = objPart.application
        ipApp = Nothing
        Try
            ' The two cast attempts swallow their exceptions, so a host without the first property
            ' reaches the second, and ipApp stays Nothing when neither works.
            ipApp = CType(ipTestApp.ZIronCADApp, IZBaseApp)
        Catch exCast As Exception
        End Try
        Try
            If ipApp Is Nothing Then
                ipApp = CType(ipTestApp.ZInovateApp, IZBaseApp)
            End If
        Catch exCast As Exception
        End Try
        '
        'Acquisisce l'id del processo
        '
        iProcessId = ipApp.GetProcessID()
        '
        'Controlla se esistono dialogs IPRO| aperti, nel caso ritorna 
        '
        If dialogWindows.AreAllDialogsClosed(iProcessId) = False Then
            ' A second editing dialog is never opened while one belonging to this process is still
            ' open.
            Exit Sub
        End If

        ' The add-in build checks the licence through the host with messages shown; the other
        ' build checks a licence file next to the application without messages.
        If LicAddin.IsIronCADAddinVersion Then
            'Verify IPRO| licenses
            LicAddin.SilentMode = False
            ' Only results 1 and 4 count as a valid licence; every other result leaves bIsValidLic
            ' False.
            Select Case LicAddin.VerifyIronCADAddInLicense(ipApp)
                Case 1
                    bIsValidLic = True
                Case 4
                    bIsValidLic = True
            End Select
        Else
            LicAddin.SilentMode = True
            ires = LicAddin.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", irPrev)
            ' The file check passes only when the returned value minus irPrev equals this fixed
            ' constant.
            If (ires - irPrev) <> 15061985 Then
                bIsValidLic = False
            Else
                bIsValidLic = True
            End If
        End If


        If bIsValidLic = False Then
            Exit Sub
        End If
        ' Reached only with a valid licence and with no open dialog.
        EditGear(objPart)
    End Sub

    ''' <summary>The double-click after its licence check: dlgGears edits the part.</summary>
    Friend Sub EditGear(ByVal objPart As Object)
        Dim ipTestApp As Object
        'recupera lo shape parte contenente il pignone
        m_objShapePart = objPart
        Dim dlgEdit As New PROGears.dlgGears
        Dim iHwd As Integer

        ipTestApp = objPart.application
        iHwd = ipTestApp.hwnd
        ' The host window handle, read from the application's hwnd property, is wrapped so it can
        ' be passed as the owner of the dialog.
        Dim WindowW As New Win32HWNDWrapper(New IntPtr(iHwd))
        ' The dialog is put into edit mode and given the existing part, so it modifies that part
        ' instead of creating a new one.
        dlgEdit.OnEdit = True
        dlgEdit.PartToEdit = objPart

        dlgEdit.Show(WindowW)
    End Sub
    Public Function Create(ByVal objParent As Object) As Object
        '
        'Questo metodo viene usato per gestire l'evento "create" durante la creazione dell'elemento
        '
        Dim objSceneUtils As New ICAOCommon.SceneUtils
        ' A new assembly shape is added to the parent's shape history and built as a whole gear by
        ' CreateInPart; the new shape is what Create returns.
        Dim objHistory As Object = objSceneUtils.GetShapeHistory(objParent)

        'recupera lo shape parte dall'oggetto passato come parametro
        m_objShapePart = objHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.EyeAssemblyShape).Add

        'chiama il metodo CreateInPart passando come parametro lo shape parte
        CreateInPart(m_objShapePart)

        'resetta lo scene utils
        objSceneUtils = Nothing

        'ritorna lo shape parte
        Create = m_objShapePart
    End Function
    ''' <summary>
    ''' Rebuilds the given part from the current fields. It resets the behaviour, empties the
    ''' history, builds children, re-applies gear behaviour and then writes BOM data and parameters.
    ''' It returns True, or throws on the first failure outside the guarded blocks of
    ''' setBOMInformations.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        '
        'Questo metodo viene usato per gestire l'evento "createinpart" durante la creazione dell'elemento
        '
        Dim objFeatureNames() As String = Nothing
        Dim objHistory As Object
        Dim objShapes As Object
        Dim iShapeCount As Integer

        'resetta il behavior
        Utils.ResetShapeBehavior(objShape)

        'setta lo shape parte
        m_objShapePart = objShape

        Dim objSceneUtils As Object = New ICAOCommon.SceneUtils
        '
        'Rimuove gli shape degenati presenti all' interno
        'Degli shape history
        '
        objHistory = objSceneUtils.GetShapeHistory(objShape)
        objShapes = objHistory.Shapes
        iShapeCount = objShapes.Count
        ' Deleting from the last index down keeps the indices still to be visited valid while
        ' items disappear.
        For iLdx As Integer = iShapeCount To 1 Step -1
            Dim objSelShape As Object = objShapes.Item(iLdx)
            If objSelShape IsNot Nothing Then
                objSceneUtils.DeleteShape(objSelShape)
            End If
        Next
        objSceneUtils = Nothing

        'crea la componente corrente per lo shape (i figli)
        CreateComponent()

        'aggiorna la pagina
        m_objShapePart.Page.Update()

        'setta il comportamento specifico dell'elemento
        Utils.SetGearBehavior(m_objShapePart, CLASS_ID)

        ' setBOMInformations also stores every parameter through SetData, so a part built here can
        ' be read back by GetData.
        Return setBOMInformations(m_objShapePart)
    End Function
    Private Sub CreateComponent()
        '
        'Questo sub viene usato per creare la componente dell'elemento
        '
        Dim objComp As Object
        Dim objResultShape As Object
        Dim objSceneUtils As New ICAOCommon.SceneUtils
        Dim objSpur As Object

        ' The body is built first because CreateSpurIShape calls DiamTesta and DiamPiede,
        ' refreshing the cached tip and root fields that the fast-mode finishes below and
        ' CreateHollows read directly.
        objSpur = CreateSpurIShape(m_objShapePart)

        If m_bFastMode Then
            'fast mode
            '
            'recupera o crea lo shape figlio relativo all'estrusione del foro
            '
            CreateBitmapRecess(m_objShapePart)
            '
            'crea le texture
            '
            Dim dblDint As Double = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD, m_iUnit)
            Dim dblDext As Double = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDa, m_iUnit)
            Dim dblTmozzo As Double = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)
            'finishing caratteristico
            Dim dblStartX As Double
            Dim dblStartY As Double
            Dim dblStopZ As Double
            ' cos 0 = 1 and sin 0 = 0, so the first finish starts on the x axis at the tip radius,
            ' for example (22, 0) for a 44 tip diameter, and runs to half the face width.
            dblStartX = Utils.PageUnitsToCent(objSpur.Page, ((dblDext / 2) * System.Math.Cos(0)))
            dblStartY = Utils.PageUnitsToCent(objSpur.Page, ((dblDext / 2) * System.Math.Sin(0)))
            dblStopZ = Utils.PageUnitsToCent(objSpur.Page, (dblTmozzo / 2))
            Utils.SetSurfaceFinishTeeth(objSpur, dblStartX, dblStartY, dblStopZ, dblDext, 1)
            '
            dblStartX = Utils.PageUnitsToCent(objSpur.Page, ((dblDext / 2) - 1))
            dblStartY = Utils.PageUnitsToCent(objSpur.Page, ((dblDext / 2) - 1))
            dblStopZ = 0
            Utils.SetSurfaceFinishTeeth(objSpur, dblStartX, dblStartY, dblStopZ, dblDint, 2)
            '
            dblStartX = Utils.PageUnitsToCent(objSpur.Page, (dblDext / 2))
            dblStartY = Utils.PageUnitsToCent(objSpur.Page, (dblDext / 2))
            dblStopZ = Utils.PageUnitsToCent(objSpur.Page, dblTmozzo)
            Utils.SetSurfaceFinishTeeth(objSpur, dblStartX, dblStartY, dblStopZ, dblDint, 2)
        Else
            'non fast mode

            'rimuove lo shape delle texture
            objResultShape = Utils.GetIShapeByVarName(m_objShapePart, "Spur GearRecess")
            ' Leaving fast mode deletes the recess child that an earlier fast build left behind.
            If objResultShape IsNot Nothing Then objSceneUtils.DeleteShape(objResultShape)

        End If

        'crea lo shape mozzo
        If m_dblAltTot > 0 Then
            ' Hub and hollows exclude each other: a hub is built when a total height is set, and
            ' the hub child is deleted otherwise.
            CreateMozzoIShape(m_objShapePart)
        Else
            objResultShape = Utils.GetIShapeByVarName(m_objShapePart, "Spur Side Hub")
            If objResultShape IsNot Nothing Then objSceneUtils.DeleteShape(objResultShape)
            If m_dblDMozzo > 0 Then
                ' Hollows are cut only without a hub and with a non-zero hub diameter, which then
                ' marks their inner edge.
                CreateHollows(m_objShapePart)
            Else
                objResultShape = Utils.GetIShapeByVarName(m_objShapePart, "Spur Hollows")
                If objResultShape IsNot Nothing Then objSceneUtils.DeleteShape(objResultShape)
            End If
        End If

        'crea lo shape foro
        If m_dblForo > 0 Then
            ' A zero or negative bore deletes any hole child built earlier.
            CreateHoleIShape(m_objShapePart)
        Else
            objResultShape = Utils.GetIShapeByVarName(m_objShapePart, "Spur Hole")
            If objResultShape IsNot Nothing Then objSceneUtils.DeleteShape(objResultShape)
        End If

        ' Authored state is restored before the final update so rebuilding does not change it.
        m_objShapePart.AuthoredState = m_bAuthoredState

        'aggiorna la parte
        m_objShapePart.Update()
    End Sub
    Private Function CreateSpurIShape(ByVal objParent As Object) As Object
        '
        'crea lo shape figlio relativo al "Pignone"
        '
        Dim objComp As Object
        Dim objCShape As Object
        Dim objPrCircle As Object
        Dim objProfile As Object
        Dim objFeature As Object
        Dim objVar As Object
        Dim dblDint As Double
        Dim dblDext As Double
        Dim dblTmozzo As Double
        Dim bExistShape As Boolean
        Dim dblStartX As Double
        Dim dblStartY As Double
        Dim dblStopZ As Double
        Dim dblAngStep As Double
        Dim dblAngStep0 As Double

        '
        'Questo sub viene usato per creare la componente dell'elemento
        '
        dblDext = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamTesta, m_iUnit)
        ' Every size is converted from m_iUnit to scene units before use; taking the tip and root
        ' diameters through their getters also refreshes the cached fields.
        dblTmozzo = Utils.ConvertToSceneUnit(m_objShapePart.page, Lunghezza, m_iUnit)
        dblDint = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPiede, m_iUnit)

        'recupera o crea lo shape figlio relativo al solido
        objCShape = Utils.GetIShapeByVarName(objParent, "Spur Gear")
        'setta il valore delle dimensioni
        If objCShape Is Nothing Then
            ' A new body goes into the part's first shape component and is tagged in string slot
            ' 100 with the same text later passed to Utils.GetIShapeByVarName, so the next rebuild
            ' reshapes it instead of adding another.
            objComp = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeShapeComponent).Item(1)
            objCShape = objComp.Shapes(IronCADCOMInterop.EyeShapeTypes.EyeSolidShape).Add
            objCShape.Name = "Spur Gear"
            objVar = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Add
            objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 100).Value = "Spur Gear"
            '
            Utils.SetShapeAnchorPosition(objCShape, 0, 0, 0)
            '
            bExistShape = False
            '
        Else
            bExistShape = True
        End If

        ' The size box spans the tip diameter in x and y and the face width in z.
        Utils.InitializeSizebox(objCShape, dblDext, dblDext, dblTmozzo)
        Utils.SetShapePosition(objCShape, 0, 0, 0)
        '
        'LE DIMENSIONI DEVONO ESSERE TERMINATE PRIMA DI SETTARE IL PROFILO E L'ASSE
        'riferimento il centro della sizebox e non della parte
        '
        'Recupera il riferimento al profilo
        '
        objPrCircle = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSketchComponent).Item(1)
        objProfile = objPrCircle.Profile
        ' Segments are removed from last to first so the profile is empty before it is drawn
        ' again.
        For iLdx As Integer = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Count To 1 Step -1
            'rimuove i segmenti precedentemente creati
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Remove(iLdx)
        Next
        '
        If Not bExistShape Then
            ' Only a newly created profile is moved to the origin; an existing one keeps its
            ' position.
            Utils.SetShapePosition(objProfile, 0, 0, 0)
        End If
        '
        'crea il profilo
        '
        objFeature = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Add

        If Not m_bFastMode Then

            'crea il profilo
            Dim dblX As Double
            Dim dblY As Double


            dblStartX = dblDint / 2
            dblStartY = 0
            objFeature.SetStartPoint(dblStartX, dblStartY)
            ' Angular pitch in radians, 2π / Z: 20 teeth give 18°.
            dblAngStep = ((360 / m_intZ) * (Math.PI / 180))
            ' Each tooth is traced as an arc from root to tip at 0.28 of the pitch, a tip land of
            ' pitch/6.5, an arc back to the root ending at 0.56 of the pitch plus pitch/6.5, then
            ' root land to the next pitch. With 20 teeth that is 5.04°, 7.81°, 12.85° and 18°. The
            ' count comes from NumeroDenti, which recomputes the tooth count from diameter and
            ' module.
            For i As Integer = 0 To NumeroDenti - 1
                '
                dblAngStep0 = dblAngStep * i
                '
                dblX = (dblDext / 2) * System.Math.Cos(dblAngStep0 + dblAngStep * 0.28)
                dblY = (dblDext / 2) * System.Math.Sin(dblAngStep0 + dblAngStep * 0.28)
                objFeature.AddArcTo(dblX, dblY, -0.035)

                dblX = (dblDext / 2) * System.Math.Cos(dblAngStep0 + dblAngStep * 0.28 + (dblAngStep / 6.5))
                dblY = (dblDext / 2) * System.Math.Sin(dblAngStep0 + dblAngStep * 0.28 + (dblAngStep / 6.5))
                objFeature.AddLineTo(dblX, dblY)

                dblX = (dblDint / 2) * System.Math.Cos(dblAngStep0 + dblAngStep * 0.56 + (dblAngStep / 6.5))
                dblY = (dblDint / 2) * System.Math.Sin(dblAngStep0 + dblAngStep * 0.56 + (dblAngStep / 6.5))
                objFeature.AddArcTo(dblX, dblY, -0.035)

                dblX = (dblDint / 2) * System.Math.Cos(dblAngStep0 + dblAngStep)
                dblY = (dblDint / 2) * System.Math.Sin(dblAngStep0 + dblAngStep)
                objFeature.AddLineTo(dblX, dblY)
            Next
            ' Closes the outline back at the starting root point.
            objFeature.AddLineTo(dblStartX, dblStartY)
        Else
            objFeature.SetStartPoint(0, 0)
            ' Fast mode replaces the teeth with one tip-diameter circle.
            objFeature.AddEllipse(0, 0, dblDext / 2)
        End If

        'estrude il profilo
        objFeature = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSolidComponent).Item(1)
        ' The profile is extruded through the solid component's add/cut feature set to the
        ' negative-Z edit handle, the same setting every child here uses.
        objFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.EyeSolidComponentAddCutFeature).Value = IronCADCOMInterop.EyeActivatedEditHandles.EyeEditHandleNegativeZ
        '
        objCShape.Update()
        ' The size box is reset after the update so it fits the regenerated solid.
        objCShape.ResetSizeBox()
        CreateSpurIShape = objCShape
    End Function
    Private Function CreateMozzoIShape(ByVal objParent As Object) As Object
        '
        'crea lo shape figlio relativo al "Mozzo" 
        '
        Dim objComp As Object
        Dim objCShape As Object
        Dim objPrCircle As Object
        Dim objProfile As Object
        Dim objFeature As Object
        Dim objVar As Object
        Dim dblDext As Double
        Dim dblTmozzo As Double
        Dim dblHmozzo As Double
        Dim bExistShape As Boolean

        ' Hub diameter and total height are converted, together with the face width where the hub
        ' starts.
        dblDext = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDMozzo, m_iUnit)
        dblTmozzo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)
        dblHmozzo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblAltTot, m_iUnit)

        'recupera o crea lo shape figlio relativo all'estrusione
        objCShape = Utils.GetIShapeByVarName(objParent, "Spur Side Hub")
        'setta il valore delle dimensioni
        If objCShape Is Nothing Then
            objComp = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeShapeComponent).Item(1)
            objCShape = objComp.Shapes(IronCADCOMInterop.EyeShapeTypes.EyeSolidShape).Add
            objCShape.Name = "Side Hub"
            objVar = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Add
            objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 100).Value = "Spur Side Hub"

            '
            Utils.SetShapeAnchorPosition(objCShape, 0, 0, 0)
            '
            bExistShape = False
            '
        Else
            bExistShape = True
        End If

        ' The hub starts on top of the toothed body and ends at the total height: face width 20
        ' and total height 35 give a hub 15 high from z = 20.
        Utils.InitializeSizebox(objCShape, dblDext, dblDext, dblHmozzo - dblTmozzo)
        Utils.SetShapePosition(objCShape, 0, 0, dblTmozzo)
        'LE DIMENSIONI DEVONO ESSERE TERMINATE PRIMA DI SETTARE IL PROFILO E L'ASSE
        'riferimento il centro della sizebox e non della parte
        'Recupera il riferimento al profilo
        objPrCircle = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSketchComponent).Item(1)
        objProfile = objPrCircle.Profile
        For iLdx As Integer = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Count To 1 Step -1
            'rimuove i segmenti precedentemente creati
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Remove(iLdx)
        Next

        objFeature = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Add
        'aggiunge le linee del profilo
        objFeature.SetStartPoint(0, 0)
        ' The hub profile is a single circle of the hub diameter.
        objFeature.AddEllipse(0, 0, dblDext / 2)

        'estrude il profilo
        objFeature = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSolidComponent).Item(1)
        objFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.EyeSolidComponentAddCutFeature).Value = IronCADCOMInterop.EyeActivatedEditHandles.EyeEditHandleNegativeZ
        '
        objCShape.Update()
        objCShape.ResetSizeBox()
        CreateMozzoIShape = objCShape
    End Function
    Private Function CreateHollows(ByVal objParent As Object) As Object
        '
        'crea lo shape figlio relativo agli alleggerimenti
        '
        Dim objComp As Object
        Dim objCShape As Object
        Dim objPrCircle As Object
        Dim objProfile As Object
        Dim objFeature As Object
        Dim objVar As Object
        Dim dblDext As Double
        Dim dblDHollows As Double
        Dim dblHdential As Double
        Dim dblTraccia As Double
        Dim dblHmozzo As Double
        Dim bExistShape As Boolean
        '
        dblDext = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDa, m_iUnit)
        ' Uses the cached tip and root fields, which CreateSpurIShape refreshed earlier in the
        ' same CreateComponent run; dblHmozzo holds the hub diameter here.
        dblHmozzo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDMozzo, m_iUnit)
        dblHdential = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)
        '
        'recupera o crea lo shape figlio relativo al solido
        objCShape = Utils.GetIShapeByVarName(objParent, "Spur Hollows")
        'setta il valore delle dimensioni
        If objCShape Is Nothing Then
            objComp = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeShapeComponent).Item(1)
            objCShape = objComp.Shapes(IronCADCOMInterop.EyeShapeTypes.EyeHollowsShape).Add
            objCShape.Name = "Hollows"
            objVar = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Add
            objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 100).Value = "Spur Hollows"
            '
            Utils.SetShapeAnchorPosition(objCShape, 0, 0, 0)
            '
            bExistShape = False
            '
        Else
            bExistShape = True
        End If

        ' The size box width is tip diameter minus hub diameter, over the face width.
        Utils.InitializeSizebox(objCShape, dblDext - dblHmozzo, dblDext - dblHmozzo, dblHdential)
        Utils.SetShapePosition(objCShape, 0, 0, 0)
        '
        'LE DIMENSIONI DEVONO ESSERE TERMINATE PRIMA DI SETTARE IL PROFILO E L'ASSE
        'riferimento il centro della sizebox e non della parte
        'Recupera il riferimento al profilo
        objPrCircle = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSketchComponent).Item(1)
        objProfile = objPrCircle.Profile
        For iLdx As Integer = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Count To 1 Step -1
            'rimuove i segmenti precedentemente creati
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Remove(iLdx)
        Next
        '
        If Not bExistShape Then
            Utils.SetShapePosition(objProfile, 0, 0, 0)
        End If
        '
        'crea il profilo
        '
        dblTraccia = (Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDf, m_iUnit) / 2 - dblHmozzo / 2) / 2
        'crea le linee del profilo della rotazione
        objFeature = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Add
        ' Internamente settiamo l'origine locale
        objFeature.SetStartPoint(dblHmozzo / 2, 0)
        ' The groove spans half the radial band between hub and root: root 35 and hub 15 give
        ' (17.5 − 7.5) / 2 = 5, starting at radius 7.5.
        objFeature.AddLineTo((dblHmozzo / 2) + dblTraccia, 0)
        ' Arcs step inward 1.5 mm from each side and reach a third of the face width, so with a
        ' face width of 18 the lower groove runs from 0 to 6.
        objFeature.AddArcTo((dblHmozzo / 2) + dblTraccia - Utils.ConvertToSceneUnit(m_objShapePart.page, 1.5, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters), dblHdential / 3, -0.025)
        objFeature.AddArcTo((dblHmozzo / 2) + Utils.ConvertToSceneUnit(m_objShapePart.page, 1.5, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters), dblHdential / 3, -0.025)
        objFeature.AddArcTo((dblHmozzo / 2), 0, -0.025)

        'crea le linee del profilo della rotazione
        objFeature = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Add

        ' The second outline mirrors the first from the top face down to two thirds of the face
        ' width, 12 to 18 in the same example.
        objFeature.SetStartPoint((dblHmozzo / 2), dblHdential)
        objFeature.AddLineTo(((dblHmozzo / 2) + dblTraccia), dblHdential)
        objFeature.AddArcTo((dblHmozzo / 2) + dblTraccia - Utils.ConvertToSceneUnit(m_objShapePart.page, 1.5, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters), (dblHdential / 3) * 2, 0.025)
        objFeature.AddArcTo((dblHmozzo / 2) + Utils.ConvertToSceneUnit(m_objShapePart.page, 1.5, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters), (dblHdential / 3) * 2, 0.025)
        objFeature.AddArcTo((dblHmozzo / 2), dblHdential, 0.025)
        'recupera l'interno dello shape
        objFeature = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSolidComponent).Item(1)
        objFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.EyeSolidComponentAddCutFeature).Value = IronCADCOMInterop.EyeActivatedEditHandles.EyeEditHandleNegativeZ
        ' Marks the hollows as a cut, so they remove material from the body.
        objFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.EyeSolidComponentSolidType) = IronCADCOMInterop.EyeShapeOperationTypes.EyeOperationTypeCut
        '
        objCShape.Update()
        objCShape.ResetSizeBox()
        CreateHollows = objCShape
    End Function
    Private Function CreateHoleIShape(ByVal objParent As Object) As Object
        '
        'crea lo shape figlio relativo al "Foro" 
        '
        Dim objComp As Object
        Dim objCShape As Object
        Dim objPrCircle As Object
        Dim objProfile As Object
        Dim objFeature As Object
        Dim objVar As Object
        Dim dblDext As Double
        Dim dblDint As Double
        Dim dblTmozzo As Double
        Dim dblHmozzo As Double
        Dim bExistShape As Boolean
        '
        dblDint = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblForo, m_iUnit)
        dblDext = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)
        dblHmozzo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblAltTot, m_iUnit)
        'recupera o crea lo shape figlio relativo all'estrusione
        objCShape = Utils.GetIShapeByVarName(objParent, "Spur Hole")
        'setta il valore delle dimensioni
        If objCShape Is Nothing Then
            objComp = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeShapeComponent).Item(1)
            objCShape = objComp.Shapes(IronCADCOMInterop.EyeShapeTypes.EyeSolidShape).Add
            objCShape.Name = "Hole"
            objVar = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Add
            objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 100).Value = "Spur Hole"
            '
            Utils.SetShapeAnchorPosition(objCShape, 0, 0, 0)
            '
            bExistShape = False
            '
        Else
            bExistShape = True
        End If

        ' The bore runs through the total height when a hub exists, otherwise through the face
        ' width held in dblDext.
        If dblHmozzo = 0 Then
            dblTmozzo = dblDext
        Else
            dblTmozzo = dblHmozzo
        End If
        Utils.InitializeSizebox(objCShape, dblDint, dblDint, dblTmozzo)
        Utils.SetShapePosition(objCShape, 0, 0, 0)
        '
        'LE DIMENSIONI DEVONO ESSERE TERMINATE PRIMA DI SETTARE IL PROFILO E L'ASSE
        'riferimento il centro della sizebox e non della parte
        'Recupera il riferimento al profilo
        objPrCircle = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSketchComponent).Item(1)
        objProfile = objPrCircle.Profile
        For iLdx As Integer = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Count To 1 Step -1
            'rimuove i segmenti precedentemente creati
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Remove(iLdx)
        Next
        '
        objFeature = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Add
        objFeature.SetStartPoint(0, 0)
        objFeature.AddEllipse(0, 0, dblDint / 2)

        objFeature = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSolidComponent).Item(1)
        objFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.EyeSolidComponentAddCutFeature).Value = IronCADCOMInterop.EyeActivatedEditHandles.EyeEditHandleNegativeZ
        ' The bore is a cut as well.
        objFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.EyeSolidComponentSolidType) = IronCADCOMInterop.EyeShapeOperationTypes.EyeOperationTypeCut
        '
        objCShape.Update()
        objCShape.ResetSizeBox()
        CreateHoleIShape = objCShape
    End Function
    Private Function CreateBitmapRecess(ByVal objParent As Object) As Object
        '
        'crea lo shape figlio relativo all'offset per pignone
        '
        Dim objComp As Object
        Dim objCShape As Object
        Dim objPrCircle As Object
        Dim objProfile As Object
        Dim objFeature As Object
        Dim objVar As Object
        Dim dblDint As Double
        Dim dblTmozzo As Double
        Dim bExistShape As Boolean
        '
        dblDint = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD, m_iUnit)
        dblTmozzo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)
        'recupera o crea lo shape figlio relativo all'offset
        objCShape = Utils.GetIShapeByVarName(objParent, "Spur GearRecess")
        'setta il valore delle dimensioni
        If objCShape Is Nothing Then
            objComp = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeShapeComponent).Item(1)
            objCShape = objComp.Shapes(IronCADCOMInterop.EyeShapeTypes.EyeHollowsShape).Add
            objCShape.Name = "GearRecess"
            objVar = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Add
            objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 100).Value = "Spur GearRecess"
            '
            Utils.SetShapeAnchorPosition(objCShape, 0, 0, 0)
            '
            bExistShape = False
            '
        Else
            bExistShape = True
        End If

        Utils.InitializeSizebox(objCShape, dblDint, dblDint, dblTmozzo)
        Utils.SetShapePosition(objCShape, 0, 0, 0)
        '
        'LE DIMENSIONI DEVONO ESSERE TERMINATE PRIMA DI SETTARE IL PROFILO E L'ASSE
        'riferimento il centro della sizebox e non della parte
        'Recupera il riferimento al profilo
        objPrCircle = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSketchComponent).Item(1)
        objProfile = objPrCircle.Profile
        If Not bExistShape Then Utils.SetShapePosition(objProfile, 0, 0, 0)
        '
        For iLdx As Integer = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Count To 1 Step -1
            'rimuove i segmenti precedentemente creati
            objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Remove(iLdx)
        Next
        objFeature = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Add
        objFeature.SetStartPoint(0, 0)
        ' A strip 0.01 mm thick from the axis to the pitch radius on the bottom face; cut, it
        ' traces the pitch circle on the face, for example radius 20 for a 40 pitch diameter.
        objFeature.AddLineTo(dblDint / 2, 0)
        objFeature.AddLineTo(dblDint / 2, Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters))
        objFeature.AddLineTo(0, Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters))
        objFeature.AddLineTo(0, 0)
        '
        objFeature = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeProfileLineShape).Add
        ' The same 0.01 mm strip on the top face, from face width minus 0.01 mm up to the face
        ' width.
        objFeature.SetStartPoint(0, dblTmozzo)
        objFeature.AddLineTo(dblDint / 2, dblTmozzo)
        objFeature.AddLineTo(dblDint / 2, dblTmozzo - Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters))
        objFeature.AddLineTo(0, dblTmozzo - Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters))
        objFeature.AddLineTo(0, dblTmozzo)
        'recupera l'interno dello shape
        objFeature = objCShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeSolidComponent).Item(1)
        objFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.EyeSolidComponentAddCutFeature).Value = IronCADCOMInterop.EyeActivatedEditHandles.EyeEditHandleNegativeZ
        objFeature.Variable(IronCADCOMInterop.EyeSolidComponentVariables.EyeSolidComponentSolidType) = IronCADCOMInterop.EyeShapeOperationTypes.EyeOperationTypeCut
        '
        objCShape.Update()
        objCShape.ResetSizeBox()
        CreateBitmapRecess = objCShape
    End Function
#End Region

#Region "informazioni dei componenti BOM"
    Private Function GetBOMInformation() As Boolean
        '
        'Questa funzione ritorna i dati associati al componente Spur
        '
        Try
            Dim cIZElement As IZElement
            Dim cTmpIZPart As IZPart

            ' Converts the part to its API element and caches it, for the custom property and
            ' material code below and for setBOMInformations.
            cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
            cTmpIZPart = CType(cIZElement, IZPart)
            m_cIZElement = cIZElement

            m_strDescr = cTmpIZPart.BOMDescription()
            m_strPartNumber = cTmpIZPart.BOMPartNumber()
            m_bAddToBOM = cTmpIZPart.IncludedInBOM()
            'recupera le informazioni custom
            Try
                Dim cTmpIZCustomPropMgr As IZCustomPropMgr
                Dim iCounter As Integer
                Dim szTitle As String = ""
                Dim vValue As Object = Nothing

                cTmpIZCustomPropMgr = m_cIZElement.CustomPropMgr(True)

                ' ReDim 25 gives 26 rows; more than 25 properties get Count + 6 rows, so 30
                ' properties give 36.
                ReDim m_tDCustoms(25)
                If cTmpIZCustomPropMgr.Count > 25 Then
                    ReDim m_tDCustoms(cTmpIZCustomPropMgr.Count + 5)
                Else
                    ReDim m_tDCustoms(25)
                End If

                For iCounter = 0 To cTmpIZCustomPropMgr.Count() - 1
                    szTitle = ""
                    vValue = Nothing
                    ' Each row's title and value are fetched by index; a missing value is stored
                    ' as an empty string.
                    cTmpIZCustomPropMgr.GetAt(iCounter, szTitle, vValue)

                    m_tDCustoms(iCounter).strTitle = szTitle
                    m_tDCustoms(iCounter).strValue = If(vValue Is Nothing, "", vValue.ToString)
                Next
            Catch
            End Try
            'recupera il materiale
            Try
                Dim objPart As IZPartProperty
                objPart = CType(m_cIZElement, IZPartProperty)
                ' The material name goes straight into m_strMaterial; a failure here, like one in
                ' the custom block, is swallowed.
                objPart.GetMaterialName(m_strMaterial, Nothing)

            Catch
            End Try

            ' True only when the outer block completes; an earlier exception leaves the default
            ' False.
            GetBOMInformation = True
        Catch
        End Try

    End Function
    ''' <summary>
    ''' Pushes the fields into the part: name and links, BOM fields, custom properties, the stored
    ''' parameters through SetData, material and density, then authored state.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim strPartName As String = ""
        Dim strPartNameMode As String = ""

        m_objShapePart = objShape

        strPartName = m_strPartNumber

        ' Mode 1 names the part after the description; any other mode uses the part number.
        If m_iPartNameMode = 1 Then
            strPartName = m_strDescr
        End If

        If strPartName <> "" Then
            ' Mode 2 keeps the existing name, and an empty candidate name never renames.
            If m_iPartNameMode <> 2 Then
                m_objShapePart.name = strPartName
                Dim objLinks As Object = m_objShapePart.Links

                If Not objLinks Is Nothing Then
                    Dim objLen As Integer = objLinks.Count
                    ' Every link of the part gets the same name as the part.
                    For iLdx As Integer = 1 To objLen
                        objLinks.Item(iLdx).Name = strPartName
                    Next
                End If

            End If
        End If

        'setta le informazioni riguardanti la custominfos
        If m_cIZElement Is Nothing Then m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)

        Dim cIZPart As IZPart
        cIZPart = CType(m_cIZElement, IZPart)
        ' BOM fields are written unconditionally, empty strings included.
        cIZPart.BOMDescription() = m_strDescr
        cIZPart.BOMPartNumber() = m_strPartNumber
        cIZPart.IncludedInBOM() = m_bAddToBOM

        ' Guarantees at least rows 0 to 5 for the six gear properties written below.
        If m_tDCustoms Is Nothing Then
            ReDim m_tDCustoms(25)
        Else
            If m_tDCustoms.Length < 25 Then ReDim m_tDCustoms(25)
        End If
        '
        Dim cIZCustomPropMgr As IZCustomPropMgr
        cIZCustomPropMgr = m_cIZElement.CustomPropMgr(True)

        Dim iCounter As Integer
        Dim szTitle As String = ""
        Dim vValue As Object = Nothing

        'elimina le custom che erano presenti 
        For iCounter = 1 To cIZCustomPropMgr.Count
            ' The loop bound is read once, so always removing the first entry clears the list
            ' completely.
            cIZCustomPropMgr.RemoveAt(1)
        Next

        'aggiunge le custom 
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_TEETH, m_intZ, True)
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MODULUS, m_dblM, True)
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_PDIAM, m_dblD, True)
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_ODIAM, DiamTesta, True)
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_THICKNESS, m_dblLen, True)
        cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        ' Slots 0 to 5 mirror the six properties just added, replacing whatever GetBOMInformation
        ' put in those rows.
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_TEETH
        m_tDCustoms(0).strValue = m_intZ
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MODULUS
        m_tDCustoms(1).strValue = m_dblM
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_PDIAM
        m_tDCustoms(2).strValue = m_dblD
        m_tDCustoms(3).strTitle = My.Resources.CUSTOM_ODIAM
        m_tDCustoms(3).strValue = DiamTesta
        m_tDCustoms(4).strTitle = My.Resources.CUSTOM_THICKNESS
        m_tDCustoms(4).strValue = m_dblLen
        m_tDCustoms(5).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(5).strValue = m_strMaterial

        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For iLdx As Integer = 0 To m_tDCustoms.Length - 1
                    ' Rows with one of the six gear titles are skipped because those properties
                    ' were just added; other rows are re-added only when both title and value are
                    ' non-empty.
                    If m_tDCustoms(iLdx).strTitle <> My.Resources.CUSTOM_TEETH And _
                        m_tDCustoms(iLdx).strTitle <> My.Resources.CUSTOM_MODULUS And _
                        m_tDCustoms(iLdx).strTitle <> My.Resources.CUSTOM_PDIAM And _
                        m_tDCustoms(iLdx).strTitle <> My.Resources.CUSTOM_ODIAM And _
                        m_tDCustoms(iLdx).strTitle <> My.Resources.CUSTOM_THICKNESS And _
                        m_tDCustoms(iLdx).strTitle <> My.Resources.CUSTOM_MATERIAL Then

                        If m_tDCustoms(iLdx).strTitle <> "" And m_tDCustoms(iLdx).strValue <> "" Then
                            cIZCustomPropMgr.AddCustomProp(m_tDCustoms(iLdx).strTitle, m_tDCustoms(iLdx).strValue, True)
                        End If
                    End If
                Next
            End If
        End If

        ' SetData runs after the properties; its getters recompute tooth count, module and pitch
        ' diameter before storing them.
        SetData(m_objShapePart)

        'setta il materiale
        Try
            Dim objPart As IZPartProperty
            Dim dblOldDens As Double

            objPart = CType(m_cIZElement, IZPartProperty)

            dblOldDens = objPart.MassDensity

            Try
                ' Val reads the leading number of the version text, so "10.5" gives 10.5 and sets
                ' the material name.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    objPart.SetMaterialName(m_strMaterial, False)
                End If
            Catch
            End Try

            If m_dblDensity > 0 Then
                ' The density is scaled by 1000, so 7.85 becomes 7850; otherwise the density read
                ' above is written back.
                objPart.MassDensity = m_dblDensity * 1000
            Else
                objPart.MassDensity = dblOldDens
            End If

        Catch
        End Try

        'setta lo stato authoring
        m_objShapePart.AuthoredState = m_bAuthoredState

        ' Reached only when no step outside the guarded blocks threw.
        Return True
    End Function
#End Region

#Region "puntamento"
    ''' <summary>
    ''' Loads parameters from the part's first constraint component; a part without one leaves every
    ''' field unchanged.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)
        '
        'Questa sub determina l'assegnamento delle grandezze Interne
        '
        Dim iEle As Object

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Count > 0 Then

            iEle = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Item(1)

            'recupera l'identificativo del componente e le variabili relative allo shape
            m_strDesCode = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 2).Value ' descrizione codice modello
            ' The slot numbers must match SetData; both methods and the Get helpers use the same
            ' numbering.
            m_lIDType = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 0).Value ' identificatore

            'recupera l'identificativo dell'oggetto Spur
            m_intZ = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 1).Value ' numero denti
            m_dblM = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 2).Value ' modulo
            m_dblAp = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 3).Value ' angolo di pressione
            m_dblLen = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 4).Value ' lunghezza di dentatura
            m_dblDMozzo = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 5).Value ' diametro mozzo
            m_dblForo = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 6).Value ' diam. foro interno
            m_dblAltTot = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 7).Value ' altezza totale 
            m_bInternal = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 8).Value ' dentatura Interna
            m_dblD = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 10).Value ' diametro primitivo
            m_dblDa = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 11).Value ' diametro di testa   
            m_dblDf = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 12).Value ' diametro di piede
            m_dblDb = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 13).Value ' diametro di base
            ' Stored as −1 for True, so any non-zero value reads back as True.
            m_bFastMode = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 30).Value ' fast Mode
            m_iAutoPartNumber = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 34).Value ' cod. denominazione part number automatico
            m_iPartNameMode = iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 35).Value 'cod. denominazione shape automatico

            'variabili relative allo shape
            m_bAuthoredState = objShape.AuthoredState

            ' Units come from real slot 50; Unknown falls back to millimetres, which every later
            ' conversion then uses.
            m_iUnit = CType(iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 50).Value, ICAOCommon.UnitUtils.ICUnit)

            If m_iUnit = ICAOCommon.UnitUtils.ICUnit.IC_Unknown Then m_iUnit = ICAOCommon.UnitUtils.ICUnit.IC_Millimeters
        End If

    End Sub
    Private Sub SetData(ByVal objShape As Object)
        '
        'Questa sub salva nello shape le grandezze interne
        '
        Dim iEle As Object

        ' Creates the constraint component when the part has none, so the write always succeeds.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Count = 0 Then
            iEle = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Add
        Else
            iEle = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.EyeConstraintComponent).Item(1)
        End If

        'setta l'identificativo del componente e le variabili relative allo shape
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 0).Value = "IronPRO"
        ' The tag that IsSpurShape compares against.
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 1).Value = "PROGears.Spur"
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataString, 2).Value = m_strDesCode ' descrizione codice modello
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 0).Value = m_lIDType ' identificatore

        'setta l'identificativo dell'oggetto Spur
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 1).Value = NumeroDenti ' numero denti
        ' The tooth count written just before came from NumeroDenti, so the module written here is
        ' the stored diameter over that rounded count, and DiamPrimitivo below multiplies them
        ' back.
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 2).Value = Modulo ' modulo
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 3).Value = AngPressione ' angolo di pressione
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 4).Value = Lunghezza ' lunghezza di dentatura
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 5).Value = DiametroMozzo ' diametro mozzo
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 6).Value = DiamForo ' diam. foro interno
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 7).Value = AltezzaTotale ' altezza totale
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 8).Value = Interno ' dentatura Interna
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 10).Value = DiamPrimitivo ' diametro primitivo
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 11).Value = DiamTesta ' diametro di testa   
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 12).Value = DiamPiede ' diametro di piede
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 13).Value = DiamBase ' diametro di base
        ' CInt(True) is −1, which is what GetData and GetFastMode read back.
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 30).Value = CInt(m_bFastMode) ' fast Mode
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 34).Value = m_iAutoPartNumber ' cod. denominazione part number automatico
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 35).Value = m_iPartNameMode 'cod. denominazione shape automatico

        ' Unit code stored in real slot 50, read back by GetData.
        iEle.Variable(IronCADCOMInterop.EyeVariableComponentVariables.EyeSolidComponentDataReal64Six, 50).Value = m_iUnit
    End Sub
#End Region

#Region "funzioni di supporto per la posizione relativa del pignone"
    Public Sub setGearPositionRespectGear(ByVal objPartGear As Object, ByVal dInterax As Double, ByVal dPickPointX As Double, ByVal dPickPointY As Double, ByRef dPosX As Double, ByRef dPosY As Double, ByRef dPosZ As Double)

        Dim cICUtils As New ICAOCommon.UnitUtils

        ' The page sets the scene units for the conversion below.
        cICUtils.Page = objPartGear.page

        ' The centre distance is converted from millimetres to the page units of the position it
        ' shifts (the page set above).
        dInterax = cICUtils.ConvertUnits(Nothing, dInterax, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters, ICAOCommon.UnitUtils.ICUnit.icSceneUnit)

        Dim objPos0 As ICAOCommon.ICTransform
        Dim objPos As ICAOCommon.ICTransform
        Dim PinionX As Double
        Dim PinionY As Double
        Dim PinionZ As Double
        Dim dAngle As Double
        Dim dX As Double
        Dim dY As Double

        'recupera la posizione e la rotazione della parte riferimento
        Utils.GetShapePosition(objPartGear, PinionX, PinionY, PinionZ)
        Dim dRotationX As Double
        Dim dRotationY As Double
        Dim dRotationZ As Double
        Dim dRotationAngle As Double

        Utils.GetShapeRotation(objPartGear, dRotationX, dRotationY, dRotationZ, dRotationAngle)
        '
        objPos0 = New ICAOCommon.ICTransform
        ' Rebuilds the reference gear's placement from its position and its axis-angle rotation.
        objPos0.SetRotation(dRotationX, dRotationY, dRotationZ, dRotationAngle)
        objPos0.SetPosition(PinionX, PinionY, PinionZ)

        Dim p1X As Double = PinionX
        Dim p1Y As Double = 0
        Dim dInteraxX As Double
        Dim dInteraxY As Double
        'la rotazione e sull' asse Z quindi x e y trasposte
        dAngle = Utils.GetAngleBetweenTwoPoints(p1X, p1Y, dPickPointX, 0)
        ' The angle depends only on the reference x and the picked x, both y values being zero,
        ' and is in degrees: a 60 centre distance at 0° becomes (60, 0), at 180° (−60, 0).
        dInteraxX = dInterax * System.Math.Cos(dAngle * System.Math.PI / 180)
        dInteraxY = dInterax * System.Math.Sin(dAngle * System.Math.PI / 180)

        objPos = New ICAOCommon.ICTransform
        objPos.InheritTransform(objPos0)


        ' The shift is in the reference gear's local frame, so its rotation carries into the
        ' result.
        objPos.ShiftLocal(dInteraxX, dInteraxY, 0)

        objPos.GetPosition(dPosX, dPosY, dPosZ)

        TransformLocalPosToGlobal(dPosX, dPosY, dPosZ)


    End Sub
    ''' <summary>
    ''' Computes where to place this gear on a rack. The height is given in millimetres and applied
    ''' along the rack's local Y, at the picked point's place along the rack.
    ''' </summary>
    Public Sub setGearPositionRespectRack(ByVal objPartGear As Object, ByVal dHeight As Double, ByVal dPickPointX As Double, ByVal dPickPointY As Double, ByVal dPickPointZ As Double, ByRef dPosX As Double, ByRef dPosY As Double, ByRef dPosZ As Double)

        Dim cICUtils As New ICAOCommon.UnitUtils

        cICUtils.Page = objPartGear.page

        ' The height is converted from millimetres to the page units of the position it shifts
        ' (the page set above).
        dHeight = cICUtils.ConvertUnits(Nothing, dHeight, ICAOCommon.UnitUtils.ICUnit.IC_Millimeters, ICAOCommon.UnitUtils.ICUnit.icSceneUnit)

        Dim objPos0 As ICAOCommon.ICTransform
        Dim objPos As ICAOCommon.ICTransform
        Dim PinionX As Double
        Dim PinionY As Double
        Dim PinionZ As Double
        Dim dX As Double
        Dim dY As Double

        'recupera la posizione e la rotazione della parte riferimento
        Utils.GetShapePosition(objPartGear, PinionX, PinionY, PinionZ)
        Dim dRotationX As Double
        Dim dRotationY As Double
        Dim dRotationZ As Double
        Dim dRotationAngle As Double

        Utils.GetShapeRotation(objPartGear, dRotationX, dRotationY, dRotationZ, dRotationAngle)
        '
        objPos0 = New ICAOCommon.ICTransform
        ' Same reference placement as for a gear, here the rack's position and rotation.
        objPos0.SetRotation(dRotationX, dRotationY, dRotationZ, dRotationAngle)
        objPos0.SetPosition(PinionX, PinionY, PinionZ)

        objPos = New ICAOCommon.ICTransform
        objPos.InheritTransform(objPos0)
        objPos.ShiftLocal(dPickPointX, dPickPointY, 0)
        objPos.GetPosition(dPosX, dPosY, dPosZ)

        ' The pick is in the rack's parent's coordinates, as its position: its distance along the
        ' rack is the projection of (pick - rack position) on the rack's local x.
        Dim vPick As New ICAOCommon.ICVector4d
        vPick.SetPositionFromPoints(PinionX, dPickPointX, PinionY, dPickPointY, PinionZ, dPickPointZ)
        dX = vPick.Dot(objPos0.AxisVector(1))
        ' The height becomes the offset along the rack's local y.
        dY = dHeight

        objPos = New ICAOCommon.ICTransform
        objPos.InheritTransform(objPos0)
        ' The offset is that distance along local x and the converted height along local y.
        objPos.ShiftLocal(dX, dY, 0)

        objPos.GetPosition(dPosX, dPosY, dPosZ)
        '
        'trasforma da locale a globale
        TransformLocalPosToGlobal(dPosX, dPosY, dPosZ)
    End Sub
    ''' <summary>
    ''' Builds this part's rotation about its own axis, translates it by the given point and
    ''' multiplies in the part's size-box-to-parent transform. The combined matrix is returned, and
    ''' its translation holds the moved point.
    ''' </summary>
    Private Function TransformLocalPosToGlobal(ByVal dx As Double, ByVal dy As Double, ByVal dZ As Double) As ICAOCommon.ICMatrix4d
        'crea una trasformazione per inglobare dentro il punto la rotazione della parte e dello shape
        Dim objGear As New ICAOCommon.SceneUtils
        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dZ1 As Double
        Dim dAngle As Double
        Dim ObjAxe As ICAOCommon.ICVector4d
        Dim objtransForTr As ICAOCommon.ICMatrix4d
        Dim objtrans2 As ICAOCommon.ICMatrix4d
        Dim bResized As Boolean
        Dim objIShape As ICAOCommon.ICShape

        Utils.GetShapeRotation(m_objShapePart, dAxisX, dAxisY, dZ1, dAngle)
        ObjAxe = New ICAOCommon.ICVector4d
        objtransForTr = New ICAOCommon.ICMatrix4d
        ObjAxe.X = dAxisX : ObjAxe.Y = dAxisY : ObjAxe.Z = dZ1
        ' The rotation axis and angle come from this part, not from the reference part used by the
        ' callers.
        objtransForTr.SetRotationAboutArbitraryAxis(ObjAxe, dAngle, True)
        objtransForTr.SetTranslation(dx, dy, dZ, False)
        '
        objIShape = New ICAOCommon.ICShape
        objIShape.Shape = m_objShapePart
        ' Taken from the size box, so the part's size-box offset is folded into the result.
        objtrans2 = objIShape.SizeboxToParentTransform
        objtransForTr.MultiplySelfByMatrix(objtrans2)
        objtransForTr.GetTranslation(dx, dy, dZ)
        Return objtransForTr
    End Function
#End Region

End Class
