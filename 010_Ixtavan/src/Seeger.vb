Imports System.Runtime.InteropServices

''' <summary>
''' COM-visible class. With ClassInterfaceType.None, only explicitly implemented interfaces are
''' exposed.
''' </summary>
Public Class Seeger

    ' Public variables and properties
    Private m_iSeegerType As Integer
    Private m_dblD1 As Double
    Private m_dblDInt As Double
    Private m_dblDExt As Double
    Private m_dblS As Double
    Private m_dblDf As Double
    Private m_dblB As Double
    Private m_dblA As Double
    Private m_dblM As Double
    Private m_dblMS As Double
    Private m_dblN As Double
    Private m_dblH As Double
    Private m_lngCompID As Long
    Private m_lAssociatedRing As Long

    Private m_bHollowActive As Boolean
    Private m_bChamfHoll As Boolean
    Private m_iDirection As Integer
    Private m_strPNData As String
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    Private m_strCodice As String
    Private m_strMatCode As String
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strDesCode As String
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    Private m_iPartNameMode As Integer
    Private m_tDCustoms() As tCustomData
    Private m_strCustomDataComp() As String
    Private m_dblDensity As Double

    Private m_objShapePart As Object
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit

    '
    ' Class constructor
    '
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads the settings stored in the shape and its BOM values, so the object mirrors an existing
    ''' ring.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        '--------------------------
        ' Get the parameters values
        GetData(m_objShapePart)
        ' Get the BOM information             
        GetBOMInformation()
    End Sub


    ''' <summary>
    ''' Property to store or retrieve the length unit used 
    ''' </summary>
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Property to geta or set the material density
    ''' </summary>
    ''' <value>Material density in Kg/dm^3</value>
    ''' <returns>Material density in Kg/dm^3</returns>
    ''' <remarks></remarks>
    Public Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(ByVal Value As Double)
            ' Zero or negative values are ignored and the previous density is kept. A density of 0
            ' makes setBOMInformations keep the part's own density.
            If Value > 0 Then
                m_dblDensity = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property used to set or retrieve the part name mode
    ''' </summary>
    Public Property PartNameMode() As Integer
        Get
            Return m_iPartNameMode
        End Get
        Set(ByVal Value As Integer)
            m_iPartNameMode = Value
        End Set
    End Property
    ''' <summary>
    ''' Porperty used to get or set the component unique ID 
    ''' </summary>
    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property
    ''' <summary>
    ''' Property use to set or retrive the underlying Shape part
    ''' </summary>
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property
    ''' <summary>
    ''' Property used to set or retrieve the underlying IZParte
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property
    ''' <summary>
    ''' Property to set or retrieve the Seeger type
    ''' </summary>
    Public Property IDTypeComponent() As Integer
        Get
            Return m_iSeegerType
        End Get
        Set(ByVal Value As Integer)
            m_iSeegerType = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the ID Nomativa
    ''' </summary>
    Public Property IDNormativa() As Integer
        Get
            Return m_iIDNorma
        End Get
        Set(ByVal Value As Integer)
            m_iIDNorma = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the Normative
    ''' </summary>
    Public Property Normative() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the Normative description
    ''' </summary>
    Public Property NormativeDescription() As String
        Get
            Return m_strNormDescr
        End Get
        Set(ByVal Value As String)
            m_strNormDescr = Value
        End Set
    End Property
    ''' <summary> 
    ''' Property to set or retrieve the component code
    ''' </summary>
    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the component material
    ''' </summary>
    Public Property Material() As String
        Get
            Return m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the component file data
    ''' </summary>
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the material file
    ''' </summary>
    Public Property FileMaterial() As String
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the part number
    ''' </summary>
    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the component description
    ''' </summary>
    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrieve the "add to bom flag"
    ''' </summary>
    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrive the add prefix to part number flag
    ''' </summary>
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to set or retrive the prefix to be added to the part number
    ''' </summary>
    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property
    ''' <summary>
    ''' Property used to set or retrieve the automatic part number 
    ''' </summary>
    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Property used to set or retrieve customs properties for this component
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal value() As tCustomData)
            m_tDCustoms = value
        End Set
    End Property
    ''' <summary>
    ''' Porperty used to set or retrieve the direction
    ''' </summary>    
    Public Property Direction() As Integer
        Get
            Return m_iDirection
        End Get
        Set(ByVal Value As Integer)
            m_iDirection = Value
        End Set
    End Property
    ''' <summary>
    ''' Porperty used to set or retrieve the state of the Hollowed chmferd property
    ''' </summary>    
    Public Property IsHollowChamfered() As Boolean
        Get
            Return m_bChamfHoll
        End Get
        Set(ByVal Value As Boolean)
            m_bChamfHoll = Value
            ' Without a shape, only the field changes. With one, slot 25 of the first user-defined
            ' component is written at once, the same slot that SetData and GetData use.
            If m_objShapePart Is Nothing Then Exit Property
            If m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Count > 0 Then
                m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 25).Value = CInt(m_bChamfHoll)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Porperty used to set or retrieve the state of the Hollowed property
    ''' </summary>    
    Public Property IsHollowActive() As Boolean
        Get
            Return m_bHollowActive
        End Get
        Set(ByVal Value As Boolean)
            m_bHollowActive = Value
            ' Slot 26 holds the hollow state, the same slot SetData and GetData use.
            If m_objShapePart Is Nothing Then Exit Property
            If m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Count > 0 Then
                m_objShapePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Item(1).Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 26).Value = CInt(m_bHollowActive)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Method invocked when the double click event occours on the part 
    ''' it invoke the part dialog box used to edit the component parameters 
    ''' </summary>
    ''' <param name="objPart">Ironcad part invoking the dialog box</param>
    ''' <param name="x">The x position of the double click location</param>
    ''' <param name="Y">The y position of the double click location</param>
    ''' <remarks></remarks>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        '
        Dim objLic As New IPROMain.IPROLic
        Dim lRet As Long = 0
        Dim lRem As Long = 0
        Dim bValid As Boolean = False
        '
        '-- Get the license for the addin part        
        '
        Dim IronCADApp As Object = objPart.application
        Dim ZIronApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            ' Either application interface may be exposed. Each attempt is guarded so the other
            ' can be tried.
            ZIronApp = CType(IronCADApp.ZIronCADApp, interop.ICApiIronCAD.IZBaseApp)
        Catch ex As Exception
        End Try
        Try
            If ZIronApp Is Nothing Then ZIronApp = CType(IronCADApp.ZInovateApp, interop.ICApiIronCAD.IZBaseApp)
        Catch exCatch As Exception
        End Try
        Dim iProcessID As Integer = ZIronApp.GetProcessID()
        Dim objIRONCADwnd As New IPROGetICOpenDialogs.GetICOpenWindows
        ' Editing is refused while any dialog of the host process is open.
        If Not objIRONCADwnd.AreAllDialogsClosed(iProcessID) Then
            Exit Sub
        End If
        '--------------------
        'Verify the license
        If objLic.IsIronCADAddinVersion() Then
            objLic.SilentMode = False
            ' Results 1 and 4 count as licensed. Any other result opens the dialog in expired
            ' mode.
            Select Case objLic.VerifyIronCADAddInLicense(ZIronApp)
                Case 1, 4
                    bValid = True
                Case 0, 2, 3
                    bValid = False
            End Select
        Else
            objLic.SilentMode = True
            lRet = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lRem)
            ' The license counts only when the returned value minus the remainder equals the
            ' expected constant.
            If (lRet - lRem) = 15061985 Then
                bValid = True
            Else
                bValid = False
            End If
        End If
        EditSeeger(objPart, bValid)
    End Sub

    ''' <summary>
    ''' The double-click behind the licence check: reads the ring's data and opens the dialog in
    ''' edit mode (expired mode when the licence is not valid).
    ''' </summary>
    Friend Sub EditSeeger(ByVal objPart As Object, ByVal bValid As Boolean)
        '--------------------------
        ' Get the parameters values
        If GetData(objPart) Then
            m_objShapePart = objPart
            LoadData()
            '----------------------
            ' Get the BOM informtion            
            If GetBOMInformation() Then
                Dim dlgEditComp As New dlgIxtavan
                Dim IronCADApp2 As Object = objPart.application
                Dim hWndIronCAD As Integer = IronCADApp2.hwnd
                Dim mainHwndW32 As New Win32HWNDWrapper(hWndIronCAD)
                dlgEditComp.LicenseExpired = Not bValid
                dlgEditComp.OnEdit = True
                dlgEditComp.IDNormativa = m_iIDNorma
                dlgEditComp.ComponentToEdit = Me
                dlgEditComp.PartToEdit = objPart
                ' Shown modeless and owned by the host window.
                dlgEditComp.Show(mainHwndW32)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Subrotine to create a ixtavan using a dialog box where the various data are entered 
    ''' </summary>
    ''' <param name="objParent"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Create(ByVal objParent As Object) As Object
        '---------------------------------------------    
        ' Get the history of the shape passed
        Dim objSceneU As New ICAOCommon.SceneUtils
        Dim objHistory As Object
        '
        objHistory = objSceneU.GetShapeHistory(objParent)
        '
        ' Create a new shape to update
        m_objShapePart = objHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eShape).Add
        '                                      
        ' Create in the shape in the given part and history 
        CreateInPart(m_objShapePart)
        objSceneU = Nothing


        Return m_objShapePart

    End Function
    ''' <summary>
    ''' Function to create a 2D part in a given part with given length and history
    ''' </summary>
    ''' <param name="objShape">Ironcad shape object 2d to update</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim strValue() As String = Nothing
        ' Se lo shape ha un identificativo univoco assegnato
        ' usa quello senno crea un nuovo identificativo univoco
        '--------------------------------------------------------
        If m_lngCompID = 0 Then m_lngCompID = Utils.GenerateUniqueID
        '
        ' Set initial default values 
        '
        Utils.ResetShapeBehavior(objShape)
        m_objShapePart = objShape
        '
        '
        Dim strFolderData As String = ""
        Dim strFolderComponents As String = ""
        '
        '
        '
        ' Get the component data from the selected data file
        '
        strFolderData = Utils.GetLibraryDataFolder(m_iIDNorma)
        strFolderComponents = Utils.GetLibraryCompFolder(0)
        '--------------------------
        ' Get the parameters values
        If DataUtils.GetComponentData(strFolderData & strFolderComponents & m_strDataFile, m_strCodice, m_iUnit, strValue) Then
            ' The last field of the table row holds the part-number data, which replaces the <X>
            ' token in the part number, description, name and custom values.
            m_strPNData = strValue(strValue.Length - 1).Trim
            '---------------------------------------------------------
            ' Test if there is custom data to associate to the custom
            Dim iIndex As Integer = 0
            Array.Resize(m_strCustomDataComp, 0)
            For i As Integer = 0 To strValue.Length - 1
                ' Fields starting with "#" are per-size custom properties. Replace strips every
                ' "#" in the field, not only the first, so "#Finish=Zn" is stored as "Finish=Zn".
                If strValue(i).Trim.StartsWith("#") Then
                    Array.Resize(m_strCustomDataComp, iIndex + 1)
                    m_strCustomDataComp(iIndex) = strValue(i).Trim.Replace("#", "")
                    iIndex = iIndex + 1
                End If
            Next
            ' The list is stored on the shape so setBOMInformations can read it back through
            ' GetCustomDataFileData after the history is rebuilt.
            Utils.SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)
            '
            '----------------------------------------
            ' Empty the shape history
            Dim ObjSceneUtils As Object = New ICAOCommon.SceneUtils
            Dim objHistory As Object = ObjSceneUtils.GetShapeHistory(objShape)
            Dim objChilds As Object = objHistory.Shapes
            Dim iCount As Integer = objChilds.Count

            ' Deletes run from the last item down to 1 so the indexes still to be visited are not
            ' shifted by earlier deletions.
            For i As Integer = iCount To 1 Step -1
                Dim obj As Object = objChilds.Item(i)
                If Not obj Is Nothing Then ObjSceneUtils.DeleteShape(obj)
            Next
            ObjSceneUtils = Nothing
            '------------------------------------------
            ' Create the shaft or the hole in 2 dimensions
            CreateComponent(strValue, True)
            '--------------------------------------------------------
            ' Update the shape to take into account the changes made
            m_objShapePart.page.update()
            '----------------------------------------------------
            ' Set the position of the component to the 3D center
            Utils.SetTriBallPosition(m_objShapePart, 0, 0, -m_dblS)

            '
            ' Set the shape behavior
            ' 
            Utils.SetShapeBehavior(m_objShapePart, CLASS_ID)
            '
            ' Set the shape data as 
            '
            Return setBOMInformations(m_objShapePart)

        Else
            '
            ' Component data not found !!
        End If

    End Function
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        ' 
        Dim strFolderData As String = ""
        Dim strFolderComponents As String = ""
        '
        '
        '
        ' Get the component data from the selected data file
        '
        strFolderData = Utils.GetLibraryDataFolder(m_iIDNorma)
        '
        '
        Dim strFolderMaterials As String = ""
        '

        strFolderMaterials = ""

        m_objShapePart = objShape

        '--------------------------
        '  Auto part number
        Dim strIniFile As String = ""
        ' The INI file comes from library 0 regardless of the standard chosen.
        strIniFile = Utils.GetLibraryINIFile(0)
        Dim strName As String = ""
        ' m_iAutoPartNumber 1 skips all automatic text. With 0 both part number and description
        ' are built, with 2 only the part number and with 3 only the description.
        If m_iAutoPartNumber <> 1 Then

            Dim strDescription As String = ""
            Dim strGroup As String = ""
            If DataUtils.GetPartNumberAndDescription(strFolderData, strIniFile, m_iSeegerType, strGroup, strDescription) = True Then
                '
                ' Get group and subgroup
                '
                strGroup = strGroup.Trim.Replace(vbTab, "")
                Dim strMC As String = ""
                Dim strMD As String = ""

                Dim bExtendName As Boolean = False

                ' A group with "@" holds two templates: the part number before it and the part
                ' name after it. For "SG-<C>@Ring <C>" with code 20, the part number is "SG-20"
                ' and the name is "Ring 20". Empty entries are dropped, so both sides must be
                ' non-empty for index 1 to exist.
                If strGroup.Contains("@") Then
                    Dim strSeparators() As Char = {"@"}

                    Dim strSplitValues() As String

                    strSplitValues = strGroup.Split(strSeparators, StringSplitOptions.RemoveEmptyEntries)

                    strGroup = strSplitValues(0).Trim

                    bExtendName = True
                    strName = strSplitValues(1).Trim

                    strName = strName.Replace("<C>", m_strCodice)
                    strName = strName.Replace("<M>", m_strMatCode)
                    strName = strName.Replace("<N>", m_strNorma)
                    strName = strName.Replace("<ND>", m_strNormDescr)
                    strName = strName.Replace("<X>", m_strPNData)
                    ' In the name, material code and description tokens are removed, not looked
                    ' up.
                    strName = strName.Replace("<Mc>", "")
                    strName = strName.Replace("<Md>", "")
                End If


                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                    '
                    ' Look to see in there is a part number or not
                    '
                    m_strPartNumber = strGroup
                    '
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)
                    '
                    ' add material code if needed
                    '
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then
                        '
                        ' Estrae i valori di codice e descrizione
                        '

                        DataUtils.GetMaterialInfo(strFolderData & strFolderMaterials & m_strFileMaterial, m_strMatCode, strMC, strMD)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strMC)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strMD)
                    End If

                    ' Without "@", the name is the part number before the prefix is added, so the
                    ' name never carries the prefix.
                    If Not bExtendName Then
                        strName = m_strPartNumber
                    End If
                    If m_bUsePNPrefix Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If
                End If
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    'cerca se c'è una descrizione caricata

                    strDescription = strDescription.Trim.Replace(vbTab, "")
                    m_strDescription = strDescription
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)

                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then
                        '
                        ' Estrae i valori di codice e descrizione
                        '
                        If strMC = "" And strMD = "" Then
                            DataUtils.GetMaterialInfo(strFolderData & strFolderMaterials & m_strFileMaterial, m_strMatCode, strMC, strMD)
                        End If
                        m_strDescription = m_strDescription.Replace("<Mc>", strMC)
                        m_strDescription = m_strDescription.Replace("<Md>", strMD)

                    End If

                End If

            End If

        End If

        ' PartNameMode 1 names the part after the description and 2 never renames it. Any other
        ' value uses the template name. With m_iAutoPartNumber 1 the template name stays empty, so
        ' only mode 1 renames.
        If m_iPartNameMode = 1 Then
            strName = m_strDescription
        End If

        ' An empty name leaves the current part and link names untouched.
        If strName <> "" Then
            If m_iPartNameMode <> 2 Then
                m_objShapePart.name = strName
                '
                ' Set also the link part name 
                '
                Dim objLinks As Object = m_objShapePart.Links
                Dim iCount As Integer = 0

                If Not objLinks Is Nothing Then
                    iCount = objLinks.Count
                    ' Link collections are 1-based.
                    For i As Integer = 1 To iCount
                        objLinks.Item(i).Name = strName
                    Next
                End If
            End If

        End If

        Dim hole_IZE As interop.ICApiIronCAD.IZElement
        Dim hole_IZP As interop.ICApiIronCAD.IZPart

        hole_IZE = Utils.XformShapeToIZElement(m_objShapePart)
        hole_IZP = CType(hole_IZE, interop.ICApiIronCAD.IZPart)
        m_cIZElement = hole_IZE

        ' Set the value of the component descriptions
        hole_IZP.BOMDescription = m_strDescription
        hole_IZP.BOMPartNumber = m_strPartNumber
        hole_IZP.IncludedInBOM = m_bAddToBOM

        ' Get the custom data settings of the part
        '-----------------------------------------
        m_strCustomDataComp = Utils.GetCustomDataFileData(m_objShapePart)

        '--------------------------------------------------------------------------
        ' Get the custom data settings of the part and fill the required variables
        Try
            ' Resizing to 0 and then to 50 clears earlier entries and gives a fixed capacity of 50
            ' slots. An index past that throws inside this Try, and the remaining custom
            ' properties are skipped without notice.
            Array.Resize(m_tDCustoms, 0)
            Array.Resize(m_tDCustoms, 50)
            '
            ' Cleare all the custom data settings
            Dim cIZCustPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
            cIZCustPropMgr = m_cIZElement.CustomPropMgr(True)
            Try
                ' Properties are removed from the end so each RemoveAt index stays valid. A
                ' failure here leaves the rest in place and carries on.
                Dim i As Integer = cIZCustPropMgr.Count - 1
                While i >= 0
                    cIZCustPropMgr.RemoveAt(i)
                    i = i - 1
                End While
            Catch ex As Exception
            End Try

            '
            ' Set default custom data for the component and assign values

            cIZCustPropMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMatCode, True)
            cIZCustPropMgr.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
            cIZCustPropMgr.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)


            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MATERIAL
            m_tDCustoms(0).strValue = m_strMatCode
            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(1).strValue = m_strCodice
            m_tDCustoms(2).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(2).strValue = m_strNorma
            '
            ' Set to get the other custom data specified from the data file
            Dim iIndex As Integer = 3
            If DataUtils.GetCustomDefined(strFolderData, strIniFile, m_iSeegerType, m_tDCustoms, iIndex) Then
                For i As Integer = 3 To m_tDCustoms.Length - 1
                    If m_tDCustoms(i).strValue <> "" Then
                        ' Inserisce il valore nelle custom data
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", m_strCodice)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", m_strMatCode)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", m_strNorma)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", m_strNormDescr)
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", m_strPNData)
                        ' In custom values, material code and description tokens are dropped, not
                        ' looked up.
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                        m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")

                        iIndex = iIndex + 1
                    End If
                Next
            End If
            '
            ' Seet all the custom data defined within the customdatamanagermask
            '
            If Not m_tDCustoms Is Nothing Then
                If m_tDCustoms.Length > 0 Then
                    '
                    ' Add the other flag custom data as retrieved from the data base
                    '
                    For i As Integer = 0 To m_tDCustoms.Length - 1
                        ' Fixed titles are skipped because they were already added above. An entry
                        ' with an empty title or value is never written.
                        If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH Then
                            If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                                cIZCustPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                            End If
                        End If

                    Next
                    '
                    '
                    If Not m_strCustomDataComp Is Nothing Then
                        If m_strCustomDataComp.Length > 0 Then
                            '
                            For i As Integer = 0 To m_strCustomDataComp.Length - 1
                                ' Read the custom data for the component 
                                If m_strCustomDataComp(i) <> "" Then
                                    '
                                    ' check if you have a custom data setting for the current component
                                    Dim strCD() As String = m_strCustomDataComp(i).Split("="c)
                                    If strCD.Length > 1 Then
                                        If strCD(0) <> "" And strCD(1) <> "" Then
                                            '
                                            ' Set the custom data name and value
                                            '
                                            m_tDCustoms(iIndex).strTitle = strCD(0).Trim
                                            m_tDCustoms(iIndex).strValue = strCD(1).Trim
                                            '
                                            ' Assign the new custom data to the component
                                            '
                                            cIZCustPropMgr.AddCustomProp(strCD(0).Trim, strCD(1).Trim, True)
                                            iIndex = iIndex + 1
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

        'Set part information
        SetData(m_objShapePart)

        Try
            Dim cZPartProperty As interop.ICApiIronCAD.IZPartProperty
            cZPartProperty = CType(m_cIZElement, interop.ICApiIronCAD.IZPartProperty)
            '
            ' Get current density and restore if it was modified    
            '
            Dim dblDens As Double = cZPartProperty.MassDensity
            '
            ' Set the material name for v10 and higher
            '
            Try
                ' Val reads the leading number of the version string, so "10.0" counts as 10.
                ' Older versions keep their current material name.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    cZPartProperty.SetMaterialName(m_strMatCode, False)
                End If
            Catch ex As Exception
            End Try
            '
            ' Set the material density (if specified)
            '
            If m_dblDensity > 0 Then
                ' Density is held in kg/dm³ and the part takes kg/m³, so 7.85 becomes 7850.
                cZPartProperty.MassDensity = m_dblDensity * 1000
            Else
                cZPartProperty.MassDensity = dblDens
            End If

        Catch ex As Exception

        End Try
        Return True

    End Function
    ''' <summary>
    ''' Sub that removes the folro from a 3D seeger component
    ''' </summary>
    ''' <param name="objSeegerPart">The ironcad part of the 3D hole</param>
    ''' <remarks></remarks>
    Public Sub RemoveHollow(ByVal objSeegerPart As Object)
        Dim colHole As New Collection
        Dim i As Integer
        Dim objSceneUtils As New ICAOCommon.SceneUtils
        If m_cIZElement Is Nothing Then
            m_cIZElement = Utils.XformShapeToIZElement(objSeegerPart)
        End If
        HoleUtils.getCollectionOfHolesUsingID(objSeegerPart.application.activePage.shape.ChildShapes, m_cIZElement.Id, colHole)
        ' All grooves are suppressed before any is deleted. Each delete is guarded so one failure
        ' does not stop the rest.
        For i = 1 To colHole.Count
            colHole.Item(i).Suppressed = True
        Next
        For i = 1 To colHole.Count
            On Error Resume Next
            objSceneUtils.DeleteShape(colHole.Item(i))
            On Error GoTo 0
        Next

        colHole.Clear()
        colHole = Nothing
        objSceneUtils = Nothing
        objSeegerPart.Page.Update()
    End Sub
    ''' <summary>
    ''' Function that creates a 3d hollow in a seeger component
    ''' </summary>
    ''' <param name="objSeegerPart">The ironcad part of the 3D hole</param>    
    ''' <returns></returns>
    Public Function CreateHollow(ByVal objSeegerPart As Object) As Object
        '
        Dim objRitorno As Object = Nothing
        ' An existing groove is removed first, so repeated calls leave only one groove per ring.
        RemoveHollow(objSeegerPart)
        objSeegerPart.Page.Update()

        Dim hole2d_ize As interop.ICApiIronCAD.IZElement

        hole2d_ize = HoleUtils.FindElementToDrill(objSeegerPart, m_cIZElement)
        ' When no element to cut is found, nothing is created and Nothing is returned.
        If hole2d_ize IsNot Nothing Then

            Dim hole2d_izse As interop.ICApiIronCAD.IZSceneElement
            hole2d_izse = CType(hole2d_ize, interop.ICApiIronCAD.IZSceneElement)
            Dim hole2d_trans As interop.ICApiIronCAD.ZMathMatrix
            hole2d_trans = hole2d_izse.GetTransformToGlobal
            Dim matrice2d As ICAOCommon.ICMatrix4d = Utils.GetMatrix4dFromArray(CType(hole2d_trans.Data, Double()), objSeegerPart.page)

            Utils.printMatrix(matrice2d, "")

            m_lAssociatedRing = m_cIZElement.Id

            'IronCAD entities
            Dim objHistory2D As Object = Utils.XformIZElementToTShape(objSeegerPart.application.activepage, hole2d_ize)

            ' The groove is added as a solid under the target part's history component
            ' (eProfileComponent is 23, the component the ring bodies are added under). Without one,
            ' nothing is created.
            If objHistory2D.InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eProfileComponent).Count > 0 Then
                Dim objYourProfileComp As Object = objHistory2D.InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eProfileComponent).Item(1)
                Dim objShapes As Object = objYourProfileComp.Shapes(IronCADCOMInterop.EyeShapeTypes.eSolid2)

                Dim objChildShape As Object
                objChildShape = objShapes.Add()

                Dim hole3d_izse As interop.ICApiIronCAD.IZSceneElement
                hole3d_izse = CType(m_cIZElement, interop.ICApiIronCAD.IZSceneElement)
                Dim hole3d_trans As interop.ICApiIronCAD.ZMathMatrix
                hole3d_trans = hole3d_izse.GetTransformToGlobal

                Dim matrice3d As ICAOCommon.ICMatrix4d = Utils.GetMatrix4dFromArray(CType(hole3d_trans.Data, Double()), objSeegerPart.page)

                Utils.printMatrix(matrice3d, "")

                'retrieve the transformation between the two points, expressed as axis and angle of rotation
                Dim v As ICAOCommon.ICVector4d = Nothing
                Dim ang As Double
                matrice2d.GetVectorAxisAndAngle(v, ang)

                'applico alla matrice3d la stessa rotazione che c'è tra matrice2d e matrice3d
                Dim x3, y3, z3 As Double
                matrice3d.GetTranslation(x3, y3, z3)
                Dim x2, y2, z2 As Double
                matrice2d.GetTranslation(x2, y2, z2)
                ' Rotating by the negative angle removes the target's rotation from the ring's
                ' global rotation. What is left is the ring's rotation relative to the target.
                matrice3d.SetRotationAboutArbitraryAxis(v, -ang, True)

                '6] ricalcolare la rotazione e l'espostazione per lo shape
                Dim angleX As Double
                Dim angleY As Double
                Dim angleZ As Double
                Dim angleW As Double
                matrice3d.GetAxisAndAngle(angleX, angleY, angleZ, angleW)
                'Now, find the new position:

                Dim p1 As New ICAOCommon.ICVector4d
                ' The offset between the two global origins is rotated the same way. This gives
                ' the ring's origin in target coordinates, and x3, y3 and z3 are reused to hold
                ' it.
                p1.SetPosition(x3 - x2, y3 - y2, z3 - z2)
                p1.RotateAboutArbitraryAxis(v, -ang)
                p1.GetPosition(x3, y3, z3)

                ' Anchors are zeroed first so that the rotation and position below apply to the
                ' shape itself and not around an offset anchor.
                Utils.SetShapeAnchorRotation(objChildShape, 0, 0, 0, 0)
                Utils.SetShapeRotation(objChildShape, angleX, angleY, angleZ, angleW)
                Utils.SetShapeAnchorPosition(objChildShape, 0, 0, 0)
                Utils.SetShapePosition(objChildShape, x3, y3, z3)

                Select Case m_iSeegerType
                    ' The part's shaft types cut a shaft groove, and its hole types a hole groove. Any
                    ' other type leaves the child shape empty but still tagged. The chamfered
                    ' shaft groove uses MS where every other groove uses M, and 60 is passed as
                    ' the chamfer angle.
                    Case Is = SHAFT_GROOVE_TYPES(0), SHAFT_GROOVE_TYPES(1), SHAFT_GROOVE_TYPES(2)
                        If Not m_bChamfHoll Then
                            GeometryUtils.CreateHShaftSimple(objChildShape, m_dblD1, m_dblM, m_dblH, m_iDirection)
                        Else
                            GeometryUtils.CreateHShaftChamfered(objChildShape, m_dblD1, m_dblMS, m_dblH, 60, m_iDirection)
                        End If
                    Case Is = HOLE_GROOVE_TYPES(0), HOLE_GROOVE_TYPES(1), HOLE_GROOVE_TYPES(2)
                        If Not m_bChamfHoll Then
                            GeometryUtils.CreateHHoleSimple(objChildShape, m_dblD1, m_dblM, m_dblH, m_iDirection)
                        Else
                            GeometryUtils.CreateHHoleChamfered(objChildShape, m_dblD1, m_dblM, m_dblH, 60, m_iDirection)
                        End If
                End Select

                'Setto la proprietà dell'albero e la posizione e rotazione, infine aggiorno la shape
                SetHollowData(objChildShape)
                objSeegerPart.Page.Update()


                objRitorno = objChildShape

            End If

        End If

        Return objRitorno
    End Function
    '
    ' Subs and functions used internally and not exported
    '
    ''' <summary>
    ''' Reloads the table row for the stored code, refreshes the per-size custom list on the shape
    ''' and recomputes dimensions without touching geometry.
    ''' </summary>
    Private Function LoadData() As Boolean
        ' 
        Dim strValue() As String = Nothing
        Dim strFolderData As String = ""
        Dim strFolderComponents As String = ""
        '
        '
        '
        ' Get the component data from the selected data file
        '
        strFolderData = Utils.GetLibraryDataFolder(m_iIDNorma)
        strFolderComponents = Utils.GetLibraryCompFolder(0)
        '
        If DataUtils.GetComponentData(strFolderData & strFolderComponents & m_strDataFile, m_strCodice, m_iUnit, strValue) Then
            m_strPNData = strValue(strValue.Length - 1).Trim
            ' Get the custom data settings of the part
            '-----------------------------------------
            Dim iIndex As Integer = 0
            Array.Resize(m_strCustomDataComp, 0)
            For i As Integer = 0 To strValue.Length - 1
                If strValue(i).Trim.StartsWith("#") Then
                    Array.Resize(m_strCustomDataComp, iIndex + 1)
                    m_strCustomDataComp(iIndex) = strValue(i).Trim.Replace("#", "")
                    iIndex = iIndex + 1
                End If
            Next
            Utils.SetCustomDataFileData(m_objShapePart, m_strCustomDataComp)
            CreateComponent(strValue, False)
        End If
    End Function
    Private Function GetBOMInformation() As Boolean
        '-----------------------------------------------------------
        ' Impostazione dei valori predefiniti di default dell'addin
        ' recupera le custom data e le informazioni sulla bill of materilas 
        Try
            '
            ' Get basic BOM information
            ' 
            Dim hole_IZE As interop.ICApiIronCAD.IZElement
            Dim hole_IZP As interop.ICApiIronCAD.IZPart

            hole_IZE = Utils.XformShapeToIZElement(m_objShapePart)
            hole_IZP = CType(hole_IZE, interop.ICApiIronCAD.IZPart)
            m_cIZElement = hole_IZE

            m_strDescription = hole_IZP.BOMDescription
            m_strPartNumber = hole_IZP.BOMPartNumber
            m_bAddToBOM = hole_IZP.IncludedInBOM
            '
            ' Get BOM custom data
            '--------------------------------------------------------------------------
            ' Get the custom data settings of the part and fill the required variables
            Dim cIZCustPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
            cIZCustPropMgr = m_cIZElement.CustomPropMgr(True)
            ' Slots 0 to 25 are always allocated. When the part holds more than 25 properties, the
            ' array grows to Count plus 6 slots.
            m_tDCustoms = New tCustomData(25) {}
            '
            ' Try to file the custom data items number assigned to the selection
            If cIZCustPropMgr.Count > 25 Then
                m_tDCustoms = New tCustomData(cIZCustPropMgr.Count + 5) {}
            End If
            For i As Integer = 0 To cIZCustPropMgr.Count - 1
                Dim strTitle As String = ""
                Dim objValue As Object = Nothing
                cIZCustPropMgr.GetAt(i, strTitle, objValue)
                m_tDCustoms(i).strTitle = strTitle
                m_tDCustoms(i).strValue = If(objValue Is Nothing, "", objValue.ToString)
            Next
            Return True
        Catch ex As Exception
            Exit Function
        End Try
    End Function
    Private Sub SetData(ByVal objShape As Object)
        '------------------------------------------------------------------------
        ' Questa routine serve per settare il contenuto delle variabili dell'addin        
        Dim objVar As Object
        ' Settings live in the first user-defined component, which is created when missing.
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Count = 0 Then
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Add
        Else
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Item(1)
        End If
        '
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 0).Value = "IronPRO"
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 1).Value = PART_CODE
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 2).Value = m_strDesCode
        '
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 0).Value = 0
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 1).Value = m_iSeegerType
        ' The ID is stored as a Double. It round-trips exactly only while it stays within 2^53.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 2).Value = CDbl(m_lngCompID)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 4).Value = m_iAutoPartNumber
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 5).Value = m_iIDNorma
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 3).Value = m_iDirection
        ' Slot 6 is 0 for a ring and 1 for its groove, as SetHollowData writes.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 6).Value = 0
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 7).Value = CInt(m_bChamfHoll)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 8).Value = m_iPartNameMode
        '
        '
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 13).Value = m_strNorma
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 14).Value = m_strCodice
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 15).Value = m_strDataFile
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 16).Value = m_strMatCode
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 17).Value = m_strFileMaterial
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 18).Value = m_strNormDescr
        '
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 25).Value = CInt(m_bChamfHoll)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 26).Value = CInt(m_bHollowActive)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 47).Value = CInt(m_bUsePNPrefix)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 47).Value = m_strPNPrefix

        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 50).Value = m_iUnit
    End Sub

    ''' <summary>
    ''' Returns True only when the shape holds ring settings.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        '---------------------------------------------------------------------------
        ' Questa routine serve per recuperare i valori salvata nella shape passata
        Dim objVar As Object
        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Count > 0 Then
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Item(1)
            ' Only components tagged PART_CODE with slot 0 equal to 0 are read. Groove shapes carry
            ' HOLLOW_CODE and are rejected. On rejection the function returns False and leaves all
            ' fields unchanged.
            If objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 1).Value = PART_CODE And _
                objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 0).Value = 0 Then
                m_strDesCode = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 2).Value
                m_iSeegerType = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 1).Value
                m_lngCompID = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 2).Value
                m_iIDNorma = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 5).Value
                m_iAutoPartNumber = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 4).Value
                m_iDirection = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 3).Value
                m_bChamfHoll = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 7).Value
                m_iPartNameMode = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 8).Value

                m_strNorma = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 13).Value
                m_strCodice = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 14).Value
                m_strDataFile = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 15).Value
                m_strMatCode = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 16).Value
                m_strFileMaterial = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 17).Value
                m_strNormDescr = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 18).Value

                ' Slot 25 overwrites the value read from slot 7. SetData writes the same flag to
                ' both slots.
                m_bChamfHoll = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 25).Value
                m_bHollowActive = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 26).Value

                m_bUsePNPrefix = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 47).Value
                m_strPNPrefix = objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 47).Value

                ' The unit is stored as an integer. An invalid unit falls back to millimeters so
                ' the size tables still convert.
                m_iUnit = CType(CInt(objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 50).Value), ICAOCommon.UnitUtils.ICUnit)
                If m_iUnit = ICAOCommon.UnitUtils.ICUnit.eInvalidUnits Then
                    m_iUnit = ICAOCommon.UnitUtils.ICUnit.eICMillimeters
                End If

                Return True
            End If
        End If
    End Function


    ''' <summary>
    ''' Tags a groove shape with the ring's type, standard, code, data file, size and unit.
    ''' </summary>
    Private Sub SetHollowData(ByVal objShape As Object)
        '------------------------------------------------------------------------
        ' Questa routine serve per settare il contenuto delle variabili dell'addin 
        ' custom string variable
        Dim objVar As Object

        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Count = 0 Then
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Add
        Else
            objVar = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eUserDefinedComponent).Item(1)
        End If
        '
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 0).value = "IronPRO"
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 1).value = HOLLOW_CODE
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 2).value = ""
        '
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 0).value = 0
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 1).value = m_iSeegerType
        ' Slot 2 holds the ring's element Id here instead of a component ID. RemoveHollow finds
        ' the groove through that Id.
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 2).value = CDbl(m_lAssociatedRing)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 5).Value = m_iIDNorma
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 6).Value = 1
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 7).Value = CInt(m_bChamfHoll)
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 10).Value = m_dblD1

        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 13).Value = m_strNorma
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 14).Value = m_strCodice
        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eCustomStringVariable, 15).Value = m_strDataFile

        objVar.Variable(IronCADCOMInterop.EyeVariableComponentVariables.eComponentPropertyVariable, 50).Value = m_iUnit
    End Sub
    Private Function GetCustomData(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Boolean
        ' Get the custom data settings of the part
        '-----------------------------------------
        Dim cCUSTOM As interop.ICApiIronCAD.IZCustomPropMgr
        cCUSTOM = cIZElem.CustomPropMgr(True)
        m_tDCustoms = New tCustomData(cCUSTOM.Count) {}
        For i As Integer = 1 To cCUSTOM.Count
            Dim strTitle As String = ""
            Dim strValue As String = ""
            cCUSTOM.GetAt(i, strTitle, strValue)
            m_tDCustoms(i).strTitle = strTitle
            m_tDCustoms(i).strValue = strValue
        Next
    End Function


End Class
