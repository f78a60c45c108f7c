' Implements a COM-visible holder-ring part that builds ring geometry inside a host shape, stores
' its parameters in the shape's equation component and fills BOM data and custom properties.
' Create or CreateInPart reads one size row from the library data file through GetComponentData,
' clears the shape's history, draws the ring in CreateComponent and then calls setBOMInformations,
' which ends with SetData to store the parameters. Editing runs the other way: the constructor or
' DblClick calls GetData to restore the stored parameters, LoadData to re-read the row without
' redrawing, and GetBOMInformation to read the current BOM values before the dialog opens. The
' fields are state shared by these calls, so GetData must run before LoadData, because LoadData
' needs the norm ID, data file, code and unit that GetData restores.
Imports System.Runtime.InteropServices

Imports System.Windows.Forms
Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

''' <summary>
''' The Guid is the same value as CLASS_ID, which SetShapeBehavior attaches to the shape.
''' ClassInterfaceType.None means no class interface is generated for COM clients.
''' </summary>
<Guid("D11F00B4-EAB9-11D4-85B0-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("AnelliTenuta.ANTenuta")> _
Public Class AnTenuta

    'Private Variable Attribute 

    Private m_iHRingType As Integer                             'IronPRO-ID-VAR-001
    ''' <summary>
    ''' D1 and D2 are kept in scene units. CreateComponent converts them from row fields 1 and 2,
    ''' and GetData restores them from text variables 10 and 11.
    ''' </summary>
    Private m_dblD1 As Double                                       'IronPRO-ID-VAR-010
    Private m_dblD2 As Double                                       'IronPRO-ID-VAR-011
    ''' <summary>
    ''' Converted from row field 3. CreateInPart also uses it, negated, as the Z offset of the
    ''' triball.
    ''' </summary>
    Private m_dblTh As Double
    ''' <summary>
    ''' Chosen from D1 by CreateComponent and passed to the ring drawing routines. It is not stored
    ''' on the shape, so it exists only after CreateComponent has run.
    ''' </summary>
    Private m_dblSm As Double
    ''' <summary>
    ''' Generated once, when it is still zero, in CreateInPart. It is stored as numeric variable 2.
    ''' </summary>
    Private m_lngCompID As Long                             'IronPRO-ID-VAR-002
    Private m_iDirection As Integer                             'IronPRO-ID-VAR-003
    ''' <summary>
    ''' Selects the library data folder through GetLibraryDataFolder, so it must be set before any
    ''' row or INI lookup.
    ''' </summary>
    Private m_iIDNorma As Integer                               'IronPRO-ID-VAR-005
    Private m_strNorma As String
    Private m_strNormDescr As String
    Private m_strCodice As String
    Private m_strMatCode As String                          'IronPRO-ID-VAR-016
    Private m_strDataFile As String                         'IronPRO-ID-VAR-015
    Private m_strFileMaterial As String
    ''' <summary>
    ''' Set only from text variable 2 in GetData and written back unchanged by SetData.
    ''' </summary>
    Private m_strDesCode As String
    ''' <summary>
    ''' Last field of the size row. It is substituted for the &lt;X&gt; token in part numbers,
    ''' descriptions, names and custom values.
    ''' </summary>
    Private m_strPNData As String

    'BOM DATA Information
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String                     'IronPRO-ID-VAR-047
    ''' <summary>
    ''' A value of 1 makes setBOMInformations keep the user's part number and description.
    ''' Automatic, OnlyPartNumber and OnlyDescription choose which of the two are rebuilt from the
    ''' library templates.
    ''' </summary>
    Private m_iAutoPartNumber As Integer                         'IronPRO-ID-VAR-004

    ''' <summary>
    ''' Compared with ModeNamePart values in setBOMInformations. DONTUSEPARTNAME leaves the shape
    ''' name untouched.
    ''' </summary>
    Private m_iPartNameMode As Integer                              'IronPRO-ID-VAR-048
    ''' <summary>
    ''' Resized to 50 entries by setBOMInformations, and to 26 entries or Count + 6 by
    ''' GetBOMInformation.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' Holds "Title=Value" strings taken from row fields that start with '#', with every '#'
    ''' removed.
    ''' </summary>
    Private m_strCustomDataComp() As String

    Private m_objShapePart As Object
    Private m_cIZElement As IZElement


    Private m_iUnit As ICUnit                                               'IronPRO-ID-VAR-050

    Private Const DENSITY As Double = 0.9

    ''' <summary>
    ''' The class GUID in brace form. SetShapeBehavior uses it to tie the shape back to this class.
    ''' </summary>
    Private Const CLASS_ID As String = "{D11F00B4-EAB9-11D4-85B0-00E08110F9CF}"

    ''' <summary>
    ''' Parameterless constructor for COM creation. All fields keep their defaults until Create,
    ''' CreateInPart or the setters fill them.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Loads the stored parameters, the size row (as DblClick does) and BOM data from an existing
    ''' shape. If the shape carries no ANTenuta data, the fields keep their defaults.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        GetData(m_objShapePart)
        LoadData()
        GetBOMInformation()
    End Sub

#Region "PROPERTY"
    Public Property UnitOfMeasure() As ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As ICUnit)
            m_iUnit = Value
        End Set
    End Property

    Public Property PartNameMode() As Integer
        Get
            Return m_iPartNameMode
        End Get
        Set(ByVal Value As Integer)
            m_iPartNameMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns D1 in scene units, not in the unit of the data file.
    ''' </summary>
    Public ReadOnly Property ShaftDiameter() As Double
        Get
            Return m_dblD1
        End Get
    End Property

    Public ReadOnly Property RingDiameter() As Double
        Get
            Return m_dblD2
        End Get
    End Property

    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property

    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    Public Property IDTypeComponent() As Integer
        Get
            Return m_iHRingType
        End Get
        Set(ByVal Value As Integer)
            m_iHRingType = Value
        End Set
    End Property

    Public Property IDNormativa() As Integer
        Get
            Return m_iIDNorma
        End Get
        Set(ByVal Value As Integer)
            m_iIDNorma = Value
        End Set
    End Property

    Public Property Normative() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property NormativeDescription() As String
        Get
            Return m_strNormDescr
        End Get
        Set(ByVal value As String)
            m_strNormDescr = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property

    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property FileMaterial() As String
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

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

    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

    Public Property Direction() As Integer
        Get
            Return m_iDirection
        End Get
        Set(ByVal Value As Integer)
            m_iDirection = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Runs when the user double-clicks the part. It checks that no host dialog is open and
    ''' evaluates the licence, then reloads the part's state and opens the edit dialog without
    ''' blocking. The licence result only sets a flag on the dialog; it does not stop the edit.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        'Valutazione degli stati delle licenze.............................................
        Dim clsIPROLic As New IPROMain.IPROLic
        Dim lTime As Long = 0
        Dim lTime2 As Long = 0
        Dim bLicense As Boolean = False

        Dim objApplication As Object = objPart.application
        Dim objZBaseApp As IZBaseApp = Nothing

        ' The host is tried first through ZIronCADApp and then through ZInovateApp. Each lookup's
        ' exception is swallowed so that the other one can still be tried.
        Try
            objZBaseApp = objApplication.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If objZBaseApp Is Nothing Then
                objZBaseApp = objApplication.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        Dim iProcessID As Integer = objZBaseApp.GetProcessID()

        Dim GetICOpenWin As New IPROGetICOpenDialogs.GetICOpenWindows
        ' The edit is abandoned when AreAllDialogsClosed returns False for the host process ID.
        Dim bDialogOpen As Boolean = GetICOpenWin.AreAllDialogsClosed(iProcessID)

        If bDialogOpen = False Then
            Exit Sub
        End If


        ' On the add-in path, base or full versions, whether permanent or time-limited, count as
        ' licensed. Any other status leaves bLicense False.
        If clsIPROLic.IsIronCADAddinVersion = True Then 'Licensing for IronCAD Addin  ***************************************
            clsIPROLic.SilentMode = False
            Dim licStatus As IPROMain.IPROLic.LicenseAddinType
            licStatus = clsIPROLic.VerifyIronCADAddInLicense(objApplication)
            Select Case licStatus
                Case IPROMain.IPROLic.LicenseAddinType.IPRO_BaseVersion_Permanent, IPROMain.IPROLic.LicenseAddinType.IPRO_BaseVersion_Time 'The software is actually licensed   
                    bLicense = True

                Case IPROMain.IPROLic.LicenseAddinType.IPRO_FullVersion_Permanent, IPROMain.IPROLic.LicenseAddinType.IPRO_FullVersion_Time  'The software is actually licensed  
                    bLicense = True

            End Select

        Else
            clsIPROLic.SilentMode = True
            ' The standalone path reads the licence file in the application folder. It counts as
            ' licensed only when lTime minus lTime2 equals the fixed constant tested below.
            lTime = clsIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lTime2)

            If lTime - lTime2 <> 15061985 Then 'Software not licensed  
                bLicense = False
            Else 'Software licensed  
                bLicense = True
            End If
        End If
        'END Check Licensing *********************************************************************************************

        m_objShapePart = objPart
        ' GetData returns False when the shape has no ANTenuta equation data. GetBOMInformation
        ' returns False on any exception. In either case no dialog opens.
        If Not GetData(m_objShapePart) Then Return
        LoadData()
        If Not GetBOMInformation() Then Return
        Dim frmEdit As New dlgHolderRings

        Dim objHost As Object = objPart.application
        Dim lIZhWnd As Integer = objHost.hwnd

        ' Wraps the host window handle so that Show makes the host main window the owner of the
        ' dialog.
        Dim iZWin32Wrapper As New Win32HWNDWrapper(lIZhWnd)

        frmEdit.OnEdit = True
        frmEdit.ComponentToEdit = Me
        ' The dialog receives the licence state as a flag and the part itself, so it can write
        ' changes back through this object.
        frmEdit.LicenseExpired = Not bLicense
        frmEdit.PartToEdit = objPart
        frmEdit.Show(iZWin32Wrapper)

    End Sub

    ''' <summary>
    ''' Starts every new ring in the Forward direction. It adds an empty imprint shape to the
    ''' parent's shape history and builds the ring inside it.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        m_iDirection = eDirectionType.Forward
        Dim SU As New SceneUtils
        Dim objAsmHistory As Object = SU.GetShapeHistory(objParent)

        m_objShapePart = objAsmHistory.Shapes(EyeShapeTypes.eImprintShape).Add
        CreateInPart(m_objShapePart)

        SU = Nothing

        Return m_objShapePart
    End Function

    ''' <summary>
    ''' Builds the ring inside objShape from the current fields. Code, data file, norm ID, unit and
    ''' ring type must already be set. It returns setBOMInformations' result, or the default False
    ''' when the code has no row in the data file, in which case the shape is left unchanged apart
    ''' from its reset behaviour.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        If m_lngCompID = 0 Then
            m_lngCompID = GenerateUniqueID()
        End If

        ResetShapeBehavior(objShape)

        m_objShapePart = objShape
        Dim strLibFolder As String = ""
        Dim strCmpFolder As String = ""

        strLibFolder = GetLibraryDataFolder(m_iIDNorma)
        strCmpFolder = GetLibraryCompFolder()

        Dim strValues() As String = Nothing

        ' Looks up the row for m_strCodice in the file at library folder + component folder + data
        ' file name. The unit argument tells CreateComponent how to convert the row's numbers.
        If GetComponentData(strLibFolder & strCmpFolder & m_strDataFile, m_strCodice, m_iUnit, strValues) = True Then
            ' <X> resolves to the last field of the row, as LoadData reads it.
            m_strPNData = strValues(strValues.Length - 1).Trim()
            Dim iCounter As Integer = 0
            ' ReDim to -1 empties the array before the '#' fields are collected. For example, a
            ' field "#Finish=Zinc" becomes "Finish=Zinc".
            ReDim Preserve m_strCustomDataComp(-1)
            For i As Integer = 0 To strValues.Length - 1
                If strValues(i).Trim().StartsWith("#") = True Then
                    ReDim Preserve m_strCustomDataComp(iCounter)
                    m_strCustomDataComp(iCounter) = strValues(i).Trim.Replace("#", "")
                    iCounter += 1
                End If


            Next
            ' Stores the collected pairs on the shape, where setBOMInformations reads them back
            ' with GetCustomDataFileData.
            SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

            Dim SUtils As Object = New SceneUtils
            Dim objAsmHistory As Object = SUtils.GetShapeHistory(objShape)
            Dim objColShape As Object = objAsmHistory.Shapes
            Dim iCount As Integer = objColShape.Count
            ' Deletes every existing shape in the history, walking from the last 1-based index
            ' down. Removing an item then does not shift the items still to be visited.
            For i As Integer = iCount To 1 Step -1
                Dim objShape1 As Object = objColShape.Item(i)
                If Not objShape1 Is Nothing Then SUtils.DeleteShape(objShape1)
            Next
            SUtils = Nothing
            ' True makes CreateComponent draw the geometry, not just compute the dimensions.
            CreateComponent(strValues, True)
            ' The page is updated before the behaviour, surface normal and triball are set on the
            ' new geometry.
            m_objShapePart.page.update()


            SetShapeBehavior(m_objShapePart, CLASS_ID)
            SetSurfaceNormal(m_objShapePart)
            ' Puts the triball at -Th on Z, so the anchor sits one thickness below the origin.
            SetTriBallPosition(m_objShapePart, 0, 0, -m_dblTh)
            Return setBOMInformations(m_objShapePart)
        Else
            'Comp is not present
        End If


    End Function

    ''' <summary>
    ''' Rebuilds part number, description, shape name, BOM fields and custom properties from the
    ''' library INI templates, then stores all parameters on the shape with SetData. Templates may
    ''' hold &lt;C&gt; code, &lt;M&gt; material, &lt;N&gt; norm, &lt;ND&gt; norm description and
    ''' &lt;X&gt; last row field. &lt;Mc&gt; and &lt;Md&gt; are filled from the material file only
    ''' in the part number and description.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim strLibFolder As String = ""
        Dim strCmpFolder As String = ""
        strLibFolder = GetLibraryDataFolder(m_iIDNorma)


        m_objShapePart = objShape
        Dim strNewName As String = ""
        Dim strIniCodeFileTitle As String = GetLibraryINIFile()
        If m_iAutoPartNumber <> 1 Then
            Dim strLibDesCode As String = ""


            Dim strLibTabName As String = ""
            ' Reads the part number template and the description template for this ring type from
            ' the library INI file.
            If GetPartNumberAndDescription(strLibFolder, strIniCodeFileTitle, Me.m_iHRingType, strLibTabName, strLibDesCode) = True Then

                strLibTabName = strLibTabName.Trim().Replace(vbTab, "")   'Partnumber forzato da file INI


                Dim strMc As String = ""
                Dim strMd As String = ""
                Dim bUseAutoName As Boolean = False

                ' A template "A@B" splits into part number template A and name template B. For
                ' example, "<C>-<M>@Ring <C>" with code 20 and material S gives part number "20-S"
                ' and name "Ring 20". <Mc> and <Md> are removed from the name template.
                If strLibTabName.Contains("@") Then
                    Dim schar() As Char = {"@"}
                    Dim sName() As String = strLibTabName.Split(schar, StringSplitOptions.RemoveEmptyEntries)

                    strLibTabName = sName(0).Trim
                    bUseAutoName = True
                    strNewName = sName(1).Trim
                    strNewName = strNewName.Replace("<C>", Me.m_strCodice)
                    strNewName = strNewName.Replace("<M>", Me.m_strMatCode)
                    strNewName = strNewName.Replace("<N>", Me.m_strNorma)
                    strNewName = strNewName.Replace("<ND>", Me.m_strNormDescr)
                    strNewName = strNewName.Replace("<X>", Me.m_strPNData)
                    strNewName = strNewName.Replace("<Mc>", "")
                    strNewName = strNewName.Replace("<Md>", "")

                End If
                If m_iAutoPartNumber = eModePartNumber.Automatic Or m_iAutoPartNumber = eModePartNumber.OnlyPartNumber Then
                    m_strPartNumber = strLibTabName

                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)

                    ' The material file is read only when a material token is present.
                    ' strCmpFolder is still empty here, so the path is the library folder plus the
                    ' material file name.
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then
                        GetMaterialInfo(strLibFolder & strCmpFolder & m_strFileMaterial, m_strMatCode, strMc, strMd)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strMc)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strMd)

                    End If
                    ' The name is copied before the prefix is added, so the prefix never appears
                    ' in the shape name.
                    If bUseAutoName = False Then strNewName = m_strPartNumber

                    If m_bUsePNPrefix = True Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If
                End If


                If m_iAutoPartNumber = eModePartNumber.Automatic Or m_iAutoPartNumber = eModePartNumber.OnlyDescription Then
                    strLibDesCode = strLibDesCode.Trim().Replace(vbTab, "")
                    m_strDescription = strLibDesCode

                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)

                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then
                        ' Reuses the material values if the part number step already fetched them.
                        If strMc = "" And strMd = "" Then GetMaterialInfo(strLibFolder & strCmpFolder & m_strFileMaterial, m_strMatCode, strMc, strMd)
                        m_strDescription = m_strDescription.Replace("<Mc>", strMc)
                        m_strDescription = m_strDescription.Replace("<Md>", strMd)
                    End If

                End If


            Else
                'Code not defined!
            End If
        Else    'User BOM Information
        End If
        If m_iPartNameMode = ModeNamePart.PARTNUMBER Then
            strNewName = m_strDescription
        End If
        ' An empty name is never assigned. Otherwise, unless the mode is DONTUSEPARTNAME, every
        ' link of the shape gets the same name as the shape.
        If strNewName = "" Then 'Carica piu' restrittivo: non deve mettere mai nome vuoto.
            'DO NOTHING
        ElseIf m_iPartNameMode <> ModeNamePart.DONTUSEPARTNAME Then
            m_objShapePart.name = strNewName
            Dim objColLnk As Object = m_objShapePart.Links()

            If Not objColLnk Is Nothing Then
                Dim iCount As Integer = objColLnk.Count
                For i As Integer = 1 To iCount
                    objColLnk.Item(i).Name = strNewName
                Next
            End If
        End If
        ' The same element is used as IZPart for the BOM fields and as IZPartProperty for the
        ' density below.
        Dim cIZElement As IZElement = XformShapeToIZElement(m_objShapePart)
        Dim cCustomProps As IZCustomPropMgr = cIZElement(True)


        Dim icmp As IZPart = cIZElement

        m_cIZElement = cIZElement
        icmp.BOMDescription = m_strDescription
        icmp.BOMPartNumber = m_strPartNumber
        icmp.IncludedInBOM = m_bAddToBOM

        m_strCustomDataComp = GetCustomDataFileData(m_objShapePart)
        ' Shrinking to -1 and growing to 49 leaves 50 fresh empty entries, so nothing from an
        ' earlier call survives.
        ReDim Preserve m_tDCustoms(-1)
        ReDim Preserve m_tDCustoms(49)

        cCustomProps = m_cIZElement(True)

        Try
            ' Removes every existing custom property, walking from the last index down, before
            ' adding them again, so repeated calls do not create duplicates.
            For i As Integer = cCustomProps.Count - 1 To 0 Step -1
                cCustomProps.RemoveAt(i)
            Next

            ' Measure and norm are always the first two properties and fill slots 0 and 1 of the
            ' array.
            cCustomProps.AddCustomProp(My.Resources.CUSTOM_MEASURE, Me.m_strCodice, True)
            cCustomProps.AddCustomProp(My.Resources.CUSTOM_NORME, Me.m_strNorma, True)

            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MEASURE               'Codice
            m_tDCustoms(0).strValue = Me.m_strCodice

            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_NORME       'Normativa
            m_tDCustoms(1).strValue = Me.m_strNorma

            Try
                ' GetCustomDefined fills INI-defined titles and values from slot 2 onward.
                Dim iCounter_0 As Integer = 2
                GetCustomDefined(strLibFolder, strIniCodeFileTitle, Me.m_iHRingType, m_tDCustoms, iCounter_0)

                ' Substitutes the tokens in every non-empty value from slot 1 on and drops <Mc>
                ' and <Md>. iCounter_0 grows by one for each such entry and becomes the slot where
                ' the pairs from the data file are written.
                For i As Integer = 1 To m_tDCustoms.Length - 1
                    If m_tDCustoms(i).strValue <> "" Then
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", Me.m_strCodice)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", Me.m_strMatCode)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", Me.m_strNorma)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", Me.m_strNormDescr)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", Me.m_strPNData)

                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")



                        iCounter_0 += 1
                    End If

                Next


                If Not m_tDCustoms Is Nothing Then
                    If m_tDCustoms.Length > 0 Then
                        For i As Integer = 0 To m_tDCustoms.Length - 1
                            ' Measure and norm are already added above, and length entries are
                            ' skipped. Only entries with both a title and a value become
                            ' properties.
                            If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH Then

                                If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then

                                    cCustomProps.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)

                                End If

                            End If
                        Next

                        If Not m_strCustomDataComp Is Nothing Then
                            If Not m_strCustomDataComp.Length = 0 Then
                                For ind As Integer = 0 To m_strCustomDataComp.Length - 1
                                    If Not m_strCustomDataComp(ind) = "" Then
                                        ' Needs a non-empty title and value on either side of '='.
                                        ' For example, "a=b=c" gives title "a" and value "b"; the
                                        ' text after the second '=' is dropped.
                                        Dim strSPlit() As String = m_strCustomDataComp(ind).Split("=")
                                        If strSPlit.Length > 1 Then
                                            If strSPlit(0) <> "" And strSPlit(1) <> "" Then

                                                m_tDCustoms(iCounter_0).strTitle = strSPlit(0).Trim()
                                                m_tDCustoms(iCounter_0).strValue = strSPlit(1).Trim()
                                                cCustomProps.AddCustomProp(strSPlit(0).Trim(), strSPlit(1).Trim(), True)

                                                iCounter_0 += 1
                                            End If
                                        End If


                                    End If

                                Next
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        'END.............................................................................................................

        Me.SetData(m_objShapePart)
        Try
            Dim cPartProp As IZPartProperty = cIZElement
            ' Writes 0.9 × 1000 = 900 as the mass density. Any exception from the host is ignored.
            cPartProp.MassDensity = 0.9 * 1000
        Catch ex As Exception
            'Do Nothing
            'Actually one volume part cannot assigned
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Parses row fields 1 to 3 with Val, which expects '.' as the decimal sign and stops at the
    ''' first character it cannot read. It converts them from m_iUnit to scene units and then, if
    ''' asked, draws the ring for the current type.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)


        'Convert dimensions
        m_dblD1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
        m_dblD2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
        m_dblTh = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)

        ' Sm depends on D1: below 30 mm it is 0.3 mm, from 30 to 60 mm inclusive it is 0.4 mm, and
        ' above that 0.5 mm. For example, D1 = 45 mm gives 0.4 mm. The limits are converted to
        ' scene units, so the comparison holds in any unit.
        If m_dblD1 < ConvertToSceneUnit(m_objShapePart.page, 30.0, ICUnit.eIMillimeter) Then
            m_dblSm = ConvertToSceneUnit(m_objShapePart.page, 0.3, ICUnit.eIMillimeter)
        ElseIf m_dblD1 >= ConvertToSceneUnit(m_objShapePart.page, 30.0, ICUnit.eIMillimeter) And _
               m_dblD1 <= ConvertToSceneUnit(m_objShapePart.page, 60.0, ICUnit.eIMillimeter) Then

            m_dblSm = ConvertToSceneUnit(m_objShapePart.page, 0.4, ICUnit.eIMillimeter)
        Else
            m_dblSm = ConvertToSceneUnit(m_objShapePart.page, 0.5, ICUnit.eIMillimeter)
        End If

        ' Only types A1, A2 and A3 draw geometry. For any other type, or when bUpdateGeometry is
        ' False, only the dimension fields are updated.
        Select Case m_iHRingType
            Case eHolderRingsType.A1
                If bUpdateGeometry = True Then CreateAnello1(m_objShapePart, m_dblD1, m_dblD2, m_dblTh, m_dblSm, m_iDirection)
            Case eHolderRingsType.A2
                If bUpdateGeometry = True Then CreateAnello2(m_objShapePart, m_dblD1, m_dblD2, m_dblTh, m_dblSm, m_iDirection)
            Case eHolderRingsType.A3
                If bUpdateGeometry = True Then CreateAnello3(m_objShapePart, m_dblD1, m_dblD2, m_dblTh, m_dblSm, m_iDirection)

        End Select  'Not Defined

    End Sub
    ''' <summary>
    ''' Re-reads the size row for the restored code and refreshes D1, D2, Th, Sm, the &lt;X&gt; data
    ''' and the '#' pairs without touching the geometry or the shape history. When the code has no
    ''' row, the fields keep the values GetData set.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim strLibFolder As String = ""
        Dim strCmpFolder As String = ""

        strLibFolder = GetLibraryDataFolder(m_iIDNorma)
        strCmpFolder = GetLibraryCompFolder()

        Dim strValues() As String = Nothing

        If GetComponentData(strLibFolder & strCmpFolder & m_strDataFile, m_strCodice, m_iUnit, strValues) = True Then


            m_strPNData = strValues(strValues.Length - 1).Trim()

            Dim iCount As Integer = 0
            ReDim Preserve m_strCustomDataComp(-1)
            For i As Integer = 0 To strValues.Length - 1
                If strValues(i).Trim().StartsWith("#") = True Then
                    ReDim Preserve m_strCustomDataComp(iCount)
                    m_strCustomDataComp(iCount) = strValues(i).Trim.Replace("#", "")
                    iCount += 1
                End If

            Next
            SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)

            CreateComponent(strValues, False)

        Else
            'Comp is not present
        End If

    End Function


    ''' <summary>
    ''' Copies the element's BOM description, part number and inclusion flag, and all its custom
    ''' properties, into the fields. The array has 26 slots, or Count + 6 when there are more than
    ''' 25 properties. It returns True on success and the default False on any exception.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Try
            Dim cIZElement As IZElement = XformShapeToIZElement(m_objShapePart)
            Dim cIZPart As IZPart = cIZElement

            m_cIZElement = cIZElement

            m_strDescription = cIZPart.BOMDescription
            m_strPartNumber = cIZPart.BOMPartNumber
            m_bAddToBOM = cIZPart.IncludedInBOM

            Dim cCustomProps As IZCustomPropMgr = cIZElement(True)
            ReDim m_tDCustoms(25)

            If cCustomProps.Count > 25 Then
                ReDim m_tDCustoms(cCustomProps.Count + 5)
            End If

            For i As Integer = 0 To cCustomProps.Count - 1
                Dim strTitle As String = ""
                Dim oValue As Object = Nothing
                cCustomProps.GetAt(i, strTitle, oValue)
                m_tDCustoms(i).strTitle = strTitle
                ' A property with no value becomes an empty string.
                m_tDCustoms(i).strValue = If(oValue Is Nothing, "", oValue.ToString)
            Next
            Return True
        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Stores the parameters in the first equation component of the shape, creating one if there is
    ''' none. Text variable 1 "ANTenuta" and numeric variable 0 set to 0 are the marker GetData
    ''' checks, so both must stay as they are.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)

        Dim objequation As Object
        If objShape.Components(EyeShapeComponentTypes.eEquationComponent).Count = 0 Then
            objequation = objShape.Components(EyeShapeComponentTypes.eEquationComponent).Add
        Else
            objequation = objShape.Components(EyeShapeComponentTypes.eEquationComponent).Item(1)
        End If

        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 0).Value = "IronPRO"
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 1).Value = "ANTenuta"
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 2).Value = Me.m_strDesCode
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 0).Value = 0 'NomSize
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 1).Value = Me.m_iHRingType
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 2).Value = CDbl(Me.m_lngCompID)
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 4).Value = Me.m_iAutoPartNumber
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 5).Value = Me.m_iIDNorma
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 3).Value = Me.m_iDirection
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 6).Value = 0 'NameWithCode

        ' The comma is replaced by a dot so that Val in GetData reads the number back under a
        ' comma-decimal culture. For example, "12,5" becomes "12.5".
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 10).value = Me.m_dblD1.ToString.Replace(",", ".")  'D1
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 11).value = Me.m_dblD2.ToString.Replace(",", ".")  'D2
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 13).Value = Me.m_strNorma

        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 14).Value = Me.m_strCodice
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 15).Value = Me.m_strDataFile
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 16).Value = Me.m_strMatCode
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 17).Value = Me.m_strFileMaterial
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 18).Value = Me.m_strNormDescr
        ' CInt(True) is -1, and GetData reads any non-zero value back as True.
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 47).Value = CInt(m_bUsePNPrefix)
        objequation.Variable(EyeVariableComponentVariables.eTextVariable, 47).Value = Me.m_strPNPrefix

        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 48).Value = Me.m_iPartNameMode
        objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 50).Value = Me.m_iUnit


    End Sub

    ''' <summary>
    ''' Restores every stored parameter when the first equation component carries the ANTenuta
    ''' marker and returns True. Otherwise it returns False and leaves all fields unchanged.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean

        Dim objequation As Object
        If objShape.Components(EyeShapeComponentTypes.eEquationComponent).Count > 0 Then
            objequation = objShape.Components(EyeShapeComponentTypes.eEquationComponent).Item(1)
            If objequation.Variable(EyeVariableComponentVariables.eTextVariable, 1).Value = "ANTenuta" And _
              objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 0).Value = 0 Then
                m_strDesCode = objequation.Variable(EyeVariableComponentVariables.eTextVariable, 2).Value
                m_iHRingType = objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 1).Value
                m_lngCompID = objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 2).Value
                m_iIDNorma = objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 5).Value
                m_iAutoPartNumber = objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 4).Value
                m_iDirection = objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 3).Value

                m_dblD1 = Val(objequation.Variable(EyeVariableComponentVariables.eTextVariable, 10).value)
                m_dblD2 = Val(objequation.Variable(EyeVariableComponentVariables.eTextVariable, 11).value)
                m_strNorma = objequation.Variable(EyeVariableComponentVariables.eTextVariable, 13).Value

                m_strCodice = objequation.Variable(EyeVariableComponentVariables.eTextVariable, 14).Value
                m_strDataFile = objequation.Variable(EyeVariableComponentVariables.eTextVariable, 15).Value

                m_strMatCode = objequation.Variable(EyeVariableComponentVariables.eTextVariable, 16).Value
                m_strFileMaterial = objequation.Variable(EyeVariableComponentVariables.eTextVariable, 17).Value
                m_strNormDescr = objequation.Variable(EyeVariableComponentVariables.eTextVariable, 18).Value
                m_bUsePNPrefix = objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 47).Value
                m_strPNPrefix = objequation.Variable(EyeVariableComponentVariables.eTextVariable, 47).Value

                m_iPartNameMode = objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 48).Value
                m_iUnit = objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 50).Value
                ' A stored unit of 0 falls back to millimetres, so a shape without a stored unit
                ' is read as millimetres.
                If m_iUnit = 0 Then
                    m_iUnit = ICUnit.eIMillimeter
                End If

                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Fills the custom array from index 1 to Count, sized Count + 1, so slot 0 stays empty.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As IZElement) As Boolean
        Dim cCustomProps As IZCustomPropMgr = cIZElem(True)

        ReDim m_tDCustoms(cCustomProps.Count)


        For i As Integer = 1 To cCustomProps.Count
            Dim strTitle As String = ""
            Dim strValue As String = ""
            cCustomProps.GetAt(i, strTitle, strValue)
            m_tDCustoms(i).strTitle = strTitle
            m_tDCustoms(i).strValue = strValue
        Next
    End Function

End Class
