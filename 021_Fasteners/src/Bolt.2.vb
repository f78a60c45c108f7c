' Builds and edits a bolt fastener as an IronCAD compound shape: it reads its geometry rows from a
' norm data file, rebuilds the shape's history from them, and writes part number, description,
' custom properties, material, density and surface finish onto the part. Create makes a new
' compound shape and hands it to CreateInPart. ChangeMeasure rebuilds an existing shape for
' another size code. Both share the same row parsing, history clearing and CreateComponent call,
' and both finish in setBOMInformations. DblClick checks the licence and then reopens the stored
' data in dlgFasteners through OpenEditor. Every path writes m_objShapePart and the other m_
' fields, so later calls depend on what the last one loaded.
Option Strict Off
Option Explicit On

Imports ICAOCommon.UnitUtils
Imports ICADConverter
Imports VB = Microsoft.VisualBasic

Partial Public Class Bolt
	Inherits ICAOCommon.IC2DProjectedThreads
	
	#Region "Constants and Variables"
		#Region "Private Constants"
			
		#End Region
		
		#Region "Private Variables"
			'Component Object data variables
			
			'Dialog Property containing variables
			
			'Object Variables
		#End Region
	#End Region
	
	
	#Region "Form Events"
        ''' <summary>
        ''' Handles a double-click on the part: it finds the host API object, does nothing while any
        ''' host dialog is open, works out whether the licence is valid and passes that flag to
        ''' OpenEditor.
        ''' </summary>
        Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

            Dim VLicense As New IPROMain.IPROLic
            Dim lResp As Long, lRespret As Long
            Dim li_Ret As Boolean

            ' The IronCAD entry point is tried first and the Inovate one only if that failed; each
            ' attempt swallows its own exception.
            Dim oApp As Object = objPart.application
            Dim cIZApp As interop.ICApiIronCAD.IZBaseApp = Nothing
            Try
                cIZApp = oApp.ZIronCADApp()
            Catch ex As Exception
            End Try
            Try
                If cIZApp Is Nothing Then
                    cIZApp = oApp.ZInovateApp()
                End If
            Catch ex As Exception
            End Try
            ' The process ID limits the open-dialog check to windows of this host process, so the
            ' editor is not shown over a modal dialog that is still open.
            Dim iProcessID As Integer = cIZApp.GetProcessID
            Dim DCT As New IPROGetICOpenDialogs.GetICOpenWindows
            If DCT.AreAllDialogsClosed(iProcessID) = False Then
                Exit Sub
            End If

            'controllo la versione del fileXT
            If VLicense.IsIronCADAddinVersion = True Then
                ' In the add-in branch the licence check may show its own messages, because
                ' SilentMode is False. Only the Demo and FullVersion results set li_Ret; any other
                ' result leaves it False.
                VLicense.SilentMode = False
                Select Case VLicense.VerifyIronCADAddInLicense(cIZApp)
                    Case IPROMain.IPROLic.LicenseAddinType.IsDemo
                        li_Ret = True
                    Case IPROMain.IPROLic.LicenseAddinType.IsFullVersion
                        li_Ret = True
                End Select
            Else
                ' Outside the add-in, the check runs silently against the .lic file in the
                ' application folder. The licence counts as valid only when the returned value
                ' minus lRespret equals the fixed constant below.
                VLicense.SilentMode = True
                lResp = VLicense.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", , lRespret)
                If (lResp - lRespret) <> 15061985 Then
                    li_Ret = False
                Else
                    li_Ret = True
                End If
            End If

            ' The editor opens even when the licence failed; li_Ret only decides the form's
            ' LicenseExpired flag.
            OpenEditor(objPart, li_Ret)
        End Sub

        ''' <summary>
        ''' The double-click's work after the licence check: the fastener's data read back from the
        ''' shape and dlgFasteners opened on it (LicenseExpired when the check failed).
        ''' </summary>
        Friend Sub OpenEditor(ByVal objPart As Object, ByVal li_Ret As Boolean)
            Dim oApp As Object
            m_objShapePart = objPart
            ' Each step must succeed before the next one runs. If the stored data or the BOM
            ' information cannot be read, the method returns and no form appears.
            If Not GetData(objPart) Then Exit Sub
            LoadData()

            If Not GetBOMInformation() Then Exit Sub

            Dim frm As New dlgFasteners
            oApp = objPart.application
            ' The host window handle is wrapped so that the form can take the host window as its
            ' owner.
            Dim fhWnd As Integer = oApp.hwnd()
            Dim iwn As New Win32HWNDWrapper(New System.IntPtr(fhWnd))

            frm.LicenseExpired = Not (li_Ret)
            frm.OnEdit = True
            frm.ComponentToEdit = Me
            frm.PartToEdit = objPart
            ' Show is modeless, so the method returns at once while the form keeps its reference
            ' to this component and to the part.
            frm.Show(iwn)
        End Sub
	#End Region
	
    #Region "IC2DProjectedThreads  Implementation"
        ''' <summary>
        ''' Adds a new compound shape to the parent's shape history and fills it through
        ''' CreateInPart. The new shape is returned whatever CreateInPart reports.
        ''' </summary>
        Public Function Create(ByVal objParent As Object) As Object
            Dim DocUtils As ICAOCommon.SceneUtils
            Dim objCurrentShapeHistory As Object
            
            ' An ID is generated only while the ID is still 0, so an instance that already has one
            ' keeps it.
            If m_lngCompID = 0 Then m_lngCompID = Utils.GenerateUniqueID()

            DocUtils = New ICAOCommon.SceneUtils
            objCurrentShapeHistory = DocUtils.GetShapeHistory(objParent)
            
            m_objShapePart = objCurrentShapeHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.triCompoundShape).Add()
            CreateInPart(m_objShapePart)
            
            DocUtils = Nothing
            Return m_objShapePart
        End Function

        ''' <summary>
        ''' Loads the data rows for m_strCodice and m_dblL, stores the rows marked with "#" on the
        ''' shape, empties the shape history, rebuilds the geometry and sets the BOM data. It
        ''' returns setBOMInformations' result, or False (the Boolean default) when no data rows are
        ''' found.
        ''' </summary>
        Public Function CreateInPart(ByRef objShape As Object) As Boolean
            Dim strData() As String = Nothing
            Dim strCodice As String = ""

            ' The shape's behaviour is reset before it is rebuilt, and set again with CLASS_ID
            ' only after the new geometry and BOM data exist.
            Utils.ResetShapeBehavior(objShape)

            m_objShapePart = objShape

            Dim normsFolder As String = ""
            Dim normDataFolder As String = ""

            normsFolder = GetLibraryDataFolder(m_iIDNorma)
            normDataFolder = GetLibraryCompFolder(0)

            ' The data file path is the norm folder, then component folder 0, then m_strDataFile,
            ' joined with no separator added.
            If GetComponentData(normsFolder & normDataFolder & m_strDataFile, m_strCodice, m_dblL, m_iUnit, strData) Then
                ' The last data row, trimmed, becomes m_strPNData, which setBOMInformations puts
                ' in place of the <X> tag.
                m_strPNData = strData(UBound(strData)).Trim

                Dim k As Integer = 0
                ' ReDim to -1 leaves an empty array, so markers from an earlier load do not
                ' survive.
                ReDim Preserve m_strCustomDataComp(-1)

                ' Rows starting with "#" are collected with every "#" removed. For example,
                ' "#Finish=Zinc" is stored as "Finish=Zinc", and setBOMInformations later splits
                ' it at "=".
                For i As Integer = 0 To strData.Length - 1
                    If strData(i).Trim.StartsWith("#") = True Then
                        'Ho trovato il marcatore
                        ReDim Preserve m_strCustomDataComp(k)
                        m_strCustomDataComp(k) = strData(i).Trim.Replace("#", "")
                        k = k + 1
                    End If
                Next

                ' Storing the markers on the shape lets setBOMInformations read them back from the
                ' shape through GetCustomDataFileData.
                Utils.SetCustomDataFileData(objShape, m_strCustomDataComp)

                'Macro [Removes the current contents of the shape history.]
                Dim oUtils As Object = New ICAOCommon.SceneUtils
                Dim objHist As Object = oUtils.GetShapeHistory(objShape)
                Dim colSha As Object = objHist.Shapes
                Dim colCount As Integer = colSha.Count
                ' The shapes are removed from the last index down to 1, so that each removal does
                ' not shift the items still to be visited.
                For i As Integer = colCount To 1 Step -1
                    'Get the next shape in the collection.
                    Dim objSha As Object = colSha.item(i)
                    If Not objSha Is Nothing Then
                        'Remove it from the collection.
                        colSha.remove(objSha)
                    End If
                Next
                oUtils = Nothing

                ' CreateComponent builds the new geometry from the same rows into the now empty
                ' history.
                CreateComponent(strData, True)

                'Aggiorno le informazioni in elinfogrid
                Dim li_Ret As Boolean = setBOMInformations(m_objShapePart)

                ' The page is updated after the BOM data is written and before the behaviour is
                ' set again.
                m_objShapePart.Page.Update()

                Utils.SetShapeBehavior(m_objShapePart, CLASS_ID)

                ' The part is located in the scene tree, and its parent instance is renamed
                ' "<code> BoltAssembly" when it is an assembly fastener. Any failure here is
                ' ignored, so the rename is optional.
                Try
                    Dim oshape As Object
                    oshape = xFormShapeToTreeShape(m_objShapePart.application.activePage.shape.ChildShapes, m_objShapePart)

                    If Not oshape Is Nothing Then
                        Dim objInstance As Object = oshape.parent
                        Dim objShapeInstance As Object = objInstance.instanceshape

                        If isAnIronPROAssemblyFastener(objShapeInstance) Then
                            objShapeInstance.name = m_strCodice & " BoltAssembly"
                        End If
                    End If
                Catch ex As Exception

                End Try

                Return li_Ret
            End If
        End Function

        ''' <summary>
        ''' Rebuilds a shape already on the page for a new size code, using the length and unit
        ''' stored on it. It returns False when the stored data or the new rows cannot be read;
        ''' otherwise it returns setBOMInformations' result.
        ''' </summary>
        Public Function ChangeMeasure(ByRef objShape As Object, ByVal strNewMeasure As String) As Boolean
            Dim strData() As String = Nothing

            If GetData(objShape) Then
                m_objShapePart = objShape

                Dim normsFolder As String = ""
                Dim normDataFolder As String = ""

                normsFolder = GetLibraryDataFolder(m_iIDNorma)
                normDataFolder = GetLibraryCompFolder(0)

                ' A millimetre unit is switched to centimetres, so both metric units pass the next
                ' test. A bare code then gets the "M" prefix, for example "8" becomes "M8", while
                ' "M8" is left as it is.
                If m_iUnit = ICUnit.icMillimeters Then
                    m_iUnit = ICUnit.icCentimeters
                End If

                If m_iUnit = ICUnit.icCentimeters Then
                    If strNewMeasure.StartsWith("M") = False Then
                        strNewMeasure = "M" & strNewMeasure
                    End If
                End If

                ' The stored length is in page units and is converted to the component's unit
                ' before the data lookup, so the lookup and the BOM text use the same unit.
                Dim dblLength As Double = Utils.ConvertFromPageUnitToUnit(objShape.page, m_dblL, m_iUnit)

                ' The lookup uses the new code. m_strCodice is only replaced after rows are found,
                ' so a failed lookup leaves the old size in place.
                If GetComponentData(normsFolder & normDataFolder & m_strDataFile, strNewMeasure, dblLength, m_iUnit, strData) Then
                    m_strPNData = strData(UBound(strData)).Trim

                    Dim k As Integer = 0

                    ReDim Preserve m_strCustomDataComp(-1)
                    For i As Integer = 0 To strData.Length - 1
                        If strData(i).Trim.StartsWith("#") = True Then
                            'Ho trovato il marcatore
                            ReDim Preserve m_strCustomDataComp(k)
                            m_strCustomDataComp(k) = strData(i).Trim.Replace("#", "")
                            k = k + 1
                        End If
                    Next

                    Utils.SetCustomDataFileData(objShape, m_strCustomDataComp)

                    'Macro [Removes the current contents of the shape history.]
                    Dim oUtils As Object = New ICAOCommon.SceneUtils
                    Dim objHist As Object = oUtils.GetShapeHistory(objShape)
                    Dim colSha As Object = objHist.Shapes
                    Dim colCount As Integer = colSha.Count
                    For i As Integer = colCount To 1 Step -1
                        'Get the next shape in the collection.
                        Dim objSha As Object = colSha.item(i)
                        If Not objSha Is Nothing Then
                            'Remove it from the collection.
                            colSha.remove(objSha)
                        End If
                    Next
                    oUtils = Nothing

                    ' m_strCodice must hold the new code before CreateComponent and the naming
                    ' below, because both use it.
                    m_strCodice = strNewMeasure

                    CreateComponent(strData, True)

                    Dim docu As New ICAOCommon.SceneUtils
                    ' Here the instance is found as the shape's direct parent. The assembly rename
                    ' matches the one in CreateInPart.
                    Dim objShapeInst As Object = docu.GetShapeParent(m_objShapePart)
                    If isAnIronPROAssemblyFastener(objShapeInst) Then
                        objShapeInst.name = m_strCodice & " BoltAssembly"
                    End If
                    docu = Nothing

                    Return setBOMInformations(m_objShapePart)
                Else
                End If
            Else
            End If
        End Function

#End Region

	#Region "Public Methods"
        ''''<summary>
        ''''Legge informazioni aggiuntive da file INI
        ''''</summary>
        ''''<remarks>
        ''''</remarks>
        Public Function ReloadIniInformations() As Boolean

            Dim normsFolder As String = ""

            normsFolder = GetLibraryDataFolder(m_iIDNorma)
            ' The trailing backslash is added here because the folder and the INI file name are
            ' joined directly.
            If normsFolder.EndsWith("\") = False Then
                normsFolder = normsFolder & "\"
            End If
            Dim normIniFile As String = GetLibraryINIFile(0) 'file inifile che contiene i dati

            ' The INI path is passed together with the data-file, norm and norm-description
            ' fields, and the Boolean from GetNormeInfoFromIni is returned unchanged.
            Return GetNormeInfoFromIni(normsFolder & normIniFile, m_strDataFile, m_strNorma, m_strNormDescr)
        End Function

        ''''<summary>
        ''''Assegna informazioni dall'inifile
        ''''</summary>
        ''''<remarks>
        ''''</remarks>
        Public Function setBOMInformations(ByVal objShape As Object) As Boolean

            Dim normsFolder As String = ""

            normsFolder = GetLibraryDataFolder(m_iIDNorma)

            m_objShapePart = objShape

            ' The length is converted once and used for the <L> tag and the length property below.
            Dim dblLength As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, m_dblL, m_iUnit)
            Dim strPartName As String = ""


            Dim iniFile As String = GetLibraryINIFile(0) 'file inifile che contiene i dati

            ' m_iAutoPartNumber chooses what is generated: 1 skips all text generation, 0 makes
            ' the part number and the description, 2 makes only the part number, and 3 makes only
            ' the description.
            If m_iAutoPartNumber <> 1 Then

                Dim bolttitle As String = ""
                Dim boltdescription As String = ""

                If GetPartNumberAndDescription(normsFolder, iniFile, m_iBoltType, bolttitle, boltdescription) Then

                    bolttitle = bolttitle.Trim.Replace(vbTab, "")

                    Dim bAutoDescr As Boolean = False
                    ' A title with "@" holds two templates: the part number before it and the part
                    ' name after it. For example, with "<C>x<L>@Bolt <C>", code M8 and length 40,
                    ' the part number is "M8x40" and the name is "Bolt M8".
                    If bolttitle.Contains("@") Then
                        Dim d() As Char = {"@"c}
                        Dim vDescr() As String = bolttitle.Split(d, StringSplitOptions.RemoveEmptyEntries)

                        bolttitle = vDescr(0).Trim
                        bAutoDescr = True

                        strPartName = vDescr(1).Trim

                        strPartName = strPartName.Replace("<C>", m_strCodice)
                        ' Lengths are rounded to 3 decimals and any comma becomes a dot, so
                        ' 12.34567 gives "12.346" whatever the locale. Each tag ends with ">", so
                        ' replacing <N> never changes <ND> and <M> never changes <Mc>.
                        strPartName = strPartName.Replace("<L>", Math.Round(dblLength, 3).ToString.Replace(",", "."))
                        strPartName = strPartName.Replace("<M>", m_strMatCode)
                        strPartName = strPartName.Replace("<N>", m_strNorma)
                        strPartName = strPartName.Replace("<ND>", m_strNormDescr)
                        strPartName = strPartName.Replace("<X>", m_strPNData)
                        strPartName = strPartName.Replace("<Mc>", "")
                        strPartName = strPartName.Replace("<Md>", "")
                    End If

                    If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                        m_strPartNumber = bolttitle
                        m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                        m_strPartNumber = m_strPartNumber.Replace("<L>", Math.Round(dblLength, 3).ToString.Replace(",", "."))
                        m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                        m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                        m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                        m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", "")
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", "")

                        ' Without "@" the part name is the part number, copied before the prefix
                        ' is added, so the name never carries m_strPNPrefix.
                        If Not bAutoDescr Then
                            strPartName = m_strPartNumber
                        End If
                        If m_bUsePNPrefix Then
                            m_strPartNumber = m_strPNPrefix & m_strPartNumber
                        End If

                    End If

                    ' The description template uses the same tags as the part number, and tabs are
                    ' removed first.
                    If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                        boltdescription = boltdescription.Trim.Replace(vbTab, "")
                        m_strDescription = boltdescription

                        m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                        m_strDescription = m_strDescription.Replace("<L>", Math.Round(dblLength, 3).ToString.Replace(",", "."))
                        m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                        m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                        m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                        m_strDescription = m_strDescription.Replace("<X>", m_strPNData)
                        m_strDescription = m_strDescription.Replace("<Mc>", "")
                        m_strDescription = m_strDescription.Replace("<Md>", "")
                    End If
                End If
            End If

            ' The element is looked up, and given its EDO, only once per instance; later calls
            ' reuse the cached m_cIZElement.
            If m_cIZElement Is Nothing Then
                m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
                Utils.AddEDOToElm(m_cIZElement)
            End If

            Dim cIzPart As interop.ICApiIronCAD.IZPart = m_cIZElement

            ' Part-name mode 1 uses the description as the name, and mode 2 never writes a name.
            ' An empty name is never written in any mode.
            If m_iPartNameMode = 1 Then
                strPartName = m_strDescription
            End If

            If strPartName <> "" Then
                If m_iPartNameMode <> 2 Then

                    Utils.SetPartName(
                        m_cIZElement, strPartName)
                End If
            End If

            ' The BOM fields are written on every call, including mode 1, where they keep whatever
            ' values the fields already held.
            cIzPart.BOMDescription = m_strDescription
            cIzPart.BOMPartNumber = m_strPartNumber
            cIzPart.IncludedInBOM = m_bAddToBOM 'Stabilisce se deve essere utilizzata nella BOM

            '============================== IMPOSTA DEI CUSTOM DATA ASSOCIATI AL PART CON ELINFOGRID
            If m_tDCustoms Is Nothing Then
                ' The array is created only once, with slots 0 to 50, and is reused by later
                ' calls. Slots 0 to 3 are reserved for material, measure, norm and length.
                ReDim m_tDCustoms(50) 'Impostata un grandezza massima per l'array: 50 valori.
            End If

            ' The "#" markers are read back from the shape rather than taken from the field, so
            ' this method also works on a shape loaded through GetData.
            m_strCustomDataComp = GetCustomDataFileData(m_objShapePart)

            Try

                Dim cp As interop.ICApiIronCAD.IZCustomPropMgr = m_cIZElement.CustomPropMgr(True) 'Gestore Custom Properties

                'Delete all the Custom Prop
                Try
                    ' All existing custom properties are removed, from the last index down, before
                    ' the set is rebuilt, so repeated calls do not pile up duplicates. A failure
                    ' while removing is ignored.
                    For cpi As Integer = cp.Count() - 1 To 0 Step -1
                        cp.RemoveAt(cpi)
                    Next cpi
                Catch ex As Exception
                End Try

                cp.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMatCode, True) 'Aggiunge la caratteristica personalizzata materiale
                cp.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True) 'Aggiunge la caratteristica personalizzata misura
                cp.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True) 'Aggiunge la caratteristica personalizzata norma
                m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MATERIAL
                m_tDCustoms(0).strValue = m_strMatCode
                m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MEASURE
                m_tDCustoms(1).strValue = m_strCodice
                m_tDCustoms(2).strTitle = My.Resources.CUSTOM_NORME
                m_tDCustoms(2).strValue = m_strNorma
                ' The length property is added only for a positive length. Otherwise slot 3 keeps
                ' whatever it held before.
                If dblLength > 0 Then
                    cp.AddCustomProp(My.Resources.CUSTOM_LENGTH, dblLength, True)
                    m_tDCustoms(3).strTitle = My.Resources.CUSTOM_LENGTH
                    m_tDCustoms(3).strValue = dblLength
                End If

                ' Defined properties are expected from slot 4 onward, after the four default
                ' slots.
                Dim iDefCount As Integer = 4 'contatore utilizzato per definire le custom data da inserire (4 sono quelle di "default")


                If GetCustomDefined(normsFolder, iniFile, m_iBoltType, m_tDCustoms, iDefCount) Then
                    ' Tags are substituted in every non-empty slot from 4 up. iDefCount is raised
                    ' by one for each of them, so it ends on the slot just after them when they
                    ' fill slots from 4 without gaps.
                    For i As Integer = 4 To m_tDCustoms.Length - 1
                        If m_tDCustoms(i).strValue <> "" Then
                            m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", m_strCodice)
                            m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<L>", Math.Round(dblLength, 3).ToString.Replace(",", "."))
                            m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", m_strMatCode)
                            m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", m_strNorma)
                            m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", m_strNormDescr)
                            m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", m_strPNData)
                            m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                            m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")
                            iDefCount = iDefCount + 1
                        End If
                    Next
                End If

                If Not m_tDCustoms Is Nothing Then
                    If m_tDCustoms.Length > 0 Then
                        For i As Integer = 0 To m_tDCustoms.Length - 1
                            ' The four default titles are skipped because they were added above.
                            ' Entries with no title or no value are skipped too.
                            If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME And m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH Then
                                If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                                    cp.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                                End If
                            End If
                        Next
                        If Not m_strCustomDataComp Is Nothing Then
                            If m_strCustomDataComp.Length > 0 Then
                                For i As Integer = 0 To m_strCustomDataComp.Length - 1
                                    If m_strCustomDataComp(i) <> "" Then
                                        ' Only the text between the first and second "=" becomes
                                        ' the value, so "A=B=C" gives A = B. An entry without "=",
                                        ' or with an empty side, is ignored.
                                        Dim strDef() As String = m_strCustomDataComp(i).Split(New Char() {"="c})
                                        If strDef.Length > 1 Then
                                            If strDef(0) <> "" And strDef(1) <> "" Then
                                                ' File entries are written into the slots after the
                                                ' INI ones, and only after the loop above has run,
                                                ' so they are not added to the part twice.
                                                m_tDCustoms(iDefCount).strTitle = strDef(0).Trim
                                                m_tDCustoms(iDefCount).strValue = strDef(1).Trim
                                                cp.AddCustomProp(strDef(0).Trim, strDef(1).Trim, True)
                                                iDefCount = iDefCount + 1
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Catch
            End Try

            '=============================================================================
            If Not m_bDontStoreData Then
                ' With m_bDontStoreData set, the component data is not written back to the shape,
                ' even though the BOM and property changes stay on the part.
                SetData(m_objShapePart)
            End If

            'e aggiorno anche il peso
            Try
                Dim cPart As interop.ICApiIronCAD.IZPartProperty = m_cIZElement
                Dim oldDens As Double = cPart.MassDensity
                Try
                    ' Val reads the leading number of the API version, so "12.0" gives 12. The
                    ' material name is only set from version 10 up, and any error from it is
                    ' ignored.
                    If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                        cPart.SetMaterialName(m_strMatCode, False)
                    End If
                Catch

                End Try

                ' A positive density is scaled by 1000, so 7.85 becomes 7850. Otherwise the
                ' density read before the material call is written back.
                If m_dblDensity > 0 Then
                    cPart.MassDensity = m_dblDensity * 1000 'la classe le tratta in kg/dm3
                Else
                    cPart.MassDensity = oldDens
                End If
            Catch
            End Try

            'Assign Surface Finish
            Try
                ' An empty texture name removes any surface finish instead of setting one.
                If m_strTexture <> "" Then

                    Utils.SetSurfaceFinish(cIzPart, m_strTexture)
                Else
                    Utils.RemoveSurfaceFinish(cIzPart)
                End If
            Catch
            End Try

            ' True is returned whether or not the INI lookups or the property writes succeeded.
            Return True

        End Function
	#End Region
	
	
End Class
