' Builds and maintains a custom steel part: a profile model file is loaded into the scene, its
' features are copied into one part, and the part's I-shapes then get their length, taper reshape
' angles, connectors and BOM/custom properties. Every parameter is saved in the part's variable
' component by SetData and read back by GetData, and each constructor, update and edit path calls
' GetData first and goes on only if it succeeds. Create and CreateInPart build the part,
' UpdatePart and setBOMInformations regenerate it, and PreUpdate and DblClick run
' UpdateCustomSteel and EditCustomSteel only after a licence result is accepted. Connector
' transforms come from the I-shape geometry and taper angles, or from matrices saved in a named
' attribute set.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

''' <summary>
''' COM-visible with no generated class interface; the GUID here matches CLASS_ID, which
''' CreateInPart passes to SetShapeBehavior to bind the shape to this class.
''' </summary>
<GuidAttribute("C0CD8BB4-66E9-4B4E-ACEF-80F70EBCE132"), ClassInterface(ClassInterfaceType.None), ProgIdAttribute("SelreZo.SelreZo")> _
Public Class SelreZo

   ''' <summary>
   ''' Unique component ID; Create generates one only while it is still 0, and SetData stores it as
   ''' double variable 6.
   ''' </summary>
   Private m_lngCompID As Long
   Private m_dblL As Double 'LUNGHEZZA PEZZO
   ''' <summary>
   ''' Saved as double variable 3 and read back as Boolean, so any nonzero stored value loads as
   ''' True.
   ''' </summary>
   Private m_bUseDecimalInLen As Boolean
   ''' <summary>
   ''' A negative value means "do not round": length rounding is skipped, and the &lt;L&gt; template
   ''' token then uses 3 decimals.
   ''' </summary>
   Private m_iNumOfDecimals As Integer
   ''' <summary>
   ''' Taper angles are kept as positive values; getTaperReshapeInfo takes the absolute value of the
   ''' reshape angles and setTaperReshapeInfo writes them negated.
   ''' </summary>
   Private m_dStartTaperAngle As Double
   ''' <summary>
   ''' Orientation code 0..3, which stands for 0, 90, 180 and 270 degrees in the reshape direction
   ''' variables and in the orientation custom properties.
   ''' </summary>
   Private m_iStartTaperOrientation As Integer
   Private m_dEndTaperAngle As Double
   Private m_iEndTaperOrientation As Integer

   Private m_strMatCode As String 'MATERIAL CODE
   Private m_strFileMaterial As String 'MATERIAL FILE NAME
   Private m_strDesCode As String 'Descrizione IPRO
   Private m_strPartNumber As String 'PRODUCT COD
   Private m_strDescription As String 'PRODUCT DESC
   Private m_bAddToBOM As Boolean 'ADD TO BOM
   Private m_bUsePNPrefix As Boolean
   Private m_strPNPrefix As String
   Private m_iAutoPartNumber As Integer '0=NO, 1=Profil, 2=ComName, 3=BOMD
   ''' <summary>
   ''' Besides 0 and 1, setBOMInformations also checks for 2, which skips renaming the shape and its
   ''' links altogether.
   ''' </summary>
   Private m_iPartNameMode As Integer '0=COM 1=DESC
   ''' <summary>
   ''' Sized to 26 entries (ReDim 25) by default; setBOMInformations and AddCustom fill free slots,
   ''' and entries with an empty title count as free.
   ''' </summary>
   Private m_tDCustoms() As tCustomData 'array of custom structures (Title,Value)
   ''' <summary>
   ''' Multiplied by 1000 when written to MassDensity and divided by 1000 when read back, e.g. 7.85
   ''' is stored as 7850.
   ''' </summary>
   Private m_dblDensity As Double ' (In gr)
   ''' <summary>
   ''' Set True whenever the element already has two or more connectors; CreateAttachPoints rebuilds
   ''' connectors when this is True and removes all of them when it is False.
   ''' </summary>
   Private m_bCreateConnectors As Boolean

   'PRIVATE
   Private m_objShapePart As Object
   ''' <summary>
   ''' Filled on demand through UTILS.XformShapeToIZElement; most methods check for Nothing first,
   ''' so it can be left empty until first needed.
   ''' </summary>
   Private m_cIZElement As IZElement
   ''' <summary>
   ''' Together with m_strGroupName this locates the profile file (Profiles\group\model.ics), and
   ''' VerifyCustomSteel matches parts by both values.
   ''' </summary>
   Private m_strProfileModelName As String
   Private m_strGroupName As String
   ''' <summary>
   ''' Name of the unsuppressed plain I-shape whose name starts with "_"; ElaborateConfig
   ''' unsuppresses only the child with this name.
   ''' </summary>
   Private m_strActiveIShapeName As String


   ''' <summary>
   ''' Filled by GetIShapeSteels; index 0 is treated as the reference I-shape for taper and
   ''' attach-point geometry.
   ''' </summary>
   Private m_cIShapeList As ArrayList
   ''' <summary>
   ''' Length stored at the last save (double variable 5); the sizebox height is rewritten only when
   ''' the current length differs from it by more than 0.1 mm.
   ''' </summary>
   Private m_dblPreviousLen As Double

   'CONST
   Const CLASS_ID As String = "{C0CD8BB4-66E9-4B4E-ACEF-80F70EBCE132}"

   ''' <summary>
   ''' Leaves every field at its default; Create and CreateInPart then read group, model, length and
   ''' options, so those must be set through the properties first.
   ''' </summary>
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Loads state from an existing shape; when GetData fails the shape reference is set to Nothing,
   ''' so ShapePart returning Nothing tells the caller the shape was not a custom steel.
   ''' </summary>
   Public Sub New(ByVal objShapePart As Object)
      '-----IRONPLATE VERSION----------
      ''----Constructor from SKP collection--
      m_objShapePart = objShapePart
      If Me.GetData(objShapePart) Then
         'Update Taper Rehape Info Get for first ShapeI it's not important to calculate real updated values
         ' Need only default taper angle reshape info
         getTaperReshapeInfo(m_cIShapeList.Item(0))
         ' Reads BOM fields, custom properties and density into the fields, overwriting what
         ' GetData did not cover.
         Me.GetBOMInformation()
         If m_cIZElement Is Nothing Then m_cIZElement = UTILS.XformShapeToIZElement(m_objShapePart)
         Dim cIZConnM As IZConnectorMgr = m_cIZElement
         ' Two or more connectors means the start and end connectors made by CreateAttachPoints
         ' are present, so connector generation is kept on for later updates.
         If cIZConnM.GetConnectorsCount() >= 2 Then
            m_bCreateConnectors = True
         End If
      Else
         m_objShapePart = Nothing
      End If


   End Sub

   ''' <summary>
   ''' Same as the single-argument constructor, but the element is supplied by the caller instead of
   ''' being derived from the shape.
   ''' </summary>
   Public Sub New(ByVal cIZElement As IZElement, ByVal objShapePart As Object)
      '-----IRONCAD VERSION----------
      ''----Constructor from SKP collection--
      m_cIZElement = cIZElement
      m_objShapePart = objShapePart
      If Me.GetData(objShapePart) Then
         'Update Taper Rehape Info Get for first ShapeI it's not important to calculate real updated values
         ' Need only default taper angle reshape info
         getTaperReshapeInfo(m_cIShapeList.Item(0))
         Me.GetBOMInformation()
         Dim cIZConnM As IZConnectorMgr = m_cIZElement
         If cIZConnM.GetConnectorsCount() >= 2 Then
            m_bCreateConnectors = True
         End If

      Else
         m_objShapePart = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Returns the field's own list, so callers and this object share the same I-shape objects.
   ''' </summary>
   Public ReadOnly Property ISHapeList() As ArrayList
      Get
         Return m_cIShapeList
      End Get
   End Property

   Public Property CreateConnectors() As Boolean
      Get
         Return m_bCreateConnectors
      End Get
      Set(ByVal value As Boolean)
         m_bCreateConnectors = value
      End Set
   End Property
   Public Property ProfilModelName() As String
      Get
         Return m_strProfileModelName
      End Get
      Set(ByVal value As String)
         m_strProfileModelName = value
      End Set
   End Property
   Public Property ActiveIShapeName() As String
      Get
         Return m_strActiveIShapeName
      End Get
      Set(ByVal value As String)
         m_strActiveIShapeName = value
      End Set
   End Property
   Public Property ProfilGroup() As String
      Get
         Return m_strGroupName
      End Get
      Set(ByVal value As String)
         m_strGroupName = value
      End Set
   End Property
   Public Property PartNameMode() As Integer
      Get
         Return m_iPartNameMode
      End Get
      Set(ByVal value As Integer)
         m_iPartNameMode = value
      End Set
   End Property
   Public Property StartTaperAngle() As Double
      Get
         Return m_dStartTaperAngle
      End Get
      Set(ByVal value As Double)
         m_dStartTaperAngle = value
      End Set
   End Property

   Public Property EndTaperAngle() As Double
      Get
         Return m_dEndTaperAngle
      End Get
      Set(ByVal value As Double)
         m_dEndTaperAngle = value
      End Set
   End Property
   Public Property StartTaperOrientation() As Integer
      Get
         Return m_iStartTaperOrientation
      End Get
      Set(ByVal value As Integer)
         m_iStartTaperOrientation = value
      End Set
   End Property

   Public Property EndTaperOrientation() As Integer
      Get
         Return m_iEndTaperOrientation
      End Get
      Set(ByVal value As Integer)
         m_iEndTaperOrientation = value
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
   Public Property CompUniqueID() As Long
      Get
         Return m_lngCompID
      End Get
      Set(ByVal value As Long)
         m_lngCompID = value
      End Set
   End Property
   Public Property Length() As Double
      Get
         Return m_dblL
      End Get
      Set(ByVal value As Double)
         m_dblL = value
      End Set
   End Property
   Public Property Material() As String
      Get
         Return m_strMatCode
      End Get
      Set(ByVal value As String)
         m_strMatCode = value
      End Set
   End Property
   Public Property FileMaterial() As String
      Get
         Return m_strFileMaterial
      End Get
      Set(ByVal value As String)
         m_strFileMaterial = value
      End Set
   End Property
   Public Property PartNumber() As String
      Get
         Return m_strPartNumber
      End Get
      Set(ByVal value As String)
         m_strPartNumber = value
      End Set
   End Property

   Public Property Description() As String
      Get
         Return m_strDescription
      End Get
      Set(ByVal value As String)
         m_strDescription = value
      End Set
   End Property

   Public Property AddToBOM() As Boolean
      Get
         Return m_bAddToBOM
      End Get
      Set(ByVal value As Boolean)
         m_bAddToBOM = value
      End Set
   End Property

   Public Property AddPrefixTOPartNumber() As Boolean
      Get
         Return m_bUsePNPrefix
      End Get
      Set(ByVal value As Boolean)
         m_bUsePNPrefix = value
      End Set
   End Property
   Public Property PrefixPartNumber() As String
      Get
         Return m_strPNPrefix
      End Get
      Set(ByVal value As String)
         m_strPNPrefix = value
      End Set
   End Property
   Public Property PartNumberAuto() As Integer
      Get
         Return m_iAutoPartNumber
      End Get
      Set(ByVal value As Integer)
         m_iAutoPartNumber = value
      End Set
   End Property
   Public Property CustomData() As tCustomData()
      Get
         Return m_tDCustoms
      End Get
      Set(ByVal value As tCustomData())
         m_tDCustoms = value
      End Set
   End Property

   Public Property UseDecimalInLen() As Boolean
      Get
         Return m_bUseDecimalInLen
      End Get
      Set(ByVal value As Boolean)
         m_bUseDecimalInLen = value
      End Set
   End Property
   Public Property NumOfDecimalInLen() As Integer
      Get
         Return m_iNumOfDecimals
      End Get
      Set(ByVal value As Integer)
         m_iNumOfDecimals = value
      End Set
   End Property

   Public Property Density() As Double
      Get
         Return m_dblDensity
      End Get
      Set(ByVal value As Double)
         ' Zero or negative values are ignored and the previous density is kept, which keeps the
         ' ×1000 conversion from ever writing a non-positive MassDensity.
         If value > 0 Then
            m_dblDensity = value
         End If
      End Set
   End Property

   ''' <summary>
   ''' Replaces the held shape with the one given and runs its Update with update events disabled in
   ''' between.
   ''' </summary>
   Public Sub Update(ByVal objShape As Object)
      m_objShapePart = objShape

      UTILS.DisableUpdateEvent(objShape)
      objShape.Update()
      UTILS.EnableUpdateEvent(objShape)
   End Sub

   ''' <summary>
   ''' Entry point for regeneration: finds the CAD application, checks the licence silently, and
   ''' calls UpdateCustomSteel only when the check passes.
   ''' </summary>
   Public Sub PreUpdate(ByVal objShape As Object)

      Dim objIpaBaseApp As New IPROMain.IPROLic

      Dim lVerEn As Long = 0
      Dim lExpDate As Long = 0
      Dim bOK As Boolean = False

      '*********************************************************************

      Dim objApp As Object = objShape.application
      ' Filled from ZIronCADApp first, then from ZInovateApp; each lookup sits in its own Try, so
      ' a host without that property just leaves it Nothing.
      Dim objCadApp As IZBaseApp = Nothing

      Try
         objCadApp = objApp.ZIronCADApp
      Catch e As Exception
      End Try

      Try
         If (objCadApp Is Nothing) Then objCadApp = objApp.ZInovateApp
      Catch e As Exception
      End Try

      ' The add-in path accepts only results 1 and 4 from VerifyIronCADAddInLicense; any other
      ' result leaves bOK False and skips the update.
      If (objIpaBaseApp.IsIronCADAddinVersion() = True) Then

         objIpaBaseApp.SilentMode = True
         Select Case objIpaBaseApp.VerifyIronCADAddInLicense(objCadApp)
            Case 1
               '------Developer Mode------------
               bOK = True
            Case 4
               '------Valide License------------
               bOK = True
         End Select

      Else

         objIpaBaseApp.SilentMode = True
         ' The licence file is read from the application folder; the check passes only when the
         ' returned value minus lVerEn equals the one constant below.
         lExpDate = objIpaBaseApp.verifyLicense(UTILS.GetAppFolder() & "\IronPROXT.lic", "", lVerEn)

         Select Case lExpDate - lVerEn
            Case 15061985
               '-------Developer Mode-----------
               bOK = True
            Case Else
               bOK = False
         End Select

      End If

      If (bOK = True) Then UpdateCustomSteel(objShape)
   End Sub

   ''' <summary>The regeneration, from right behind the licence check.</summary>
   Friend Sub UpdateCustomSteel(ByVal objShape As Object)
      ' X, Y, Z carry the position of the last unsuppressed I-shape from the first loop into the
      ' second; they stay 0 if every I-shape is suppressed.
      Dim X As Double
      Dim Y As Double
      Dim Z As Double

         m_objShapePart = objShape

         If Me.GetData(objShape) Then


            If Me.GetBOMInformation() Then
               ' Held as a local but not used later in this method.
               Dim cIZSceneDoc As IZSceneDoc = m_cIZElement.OwningDoc
               ' Rounds before the length is compared and written, e.g. 1234.5678 with 2 decimals
               ' becomes 1234.57.
               If m_iNumOfDecimals >= 0 Then
                  m_dblL = Math.Round(m_dblL, m_iNumOfDecimals)
               End If

               Dim objShapeI As Object
               For K = 0 To m_cIShapeList.Count - 1
                  objShapeI = m_cIShapeList(K)
                  Dim objSizeboxComponent As Object = objShapeI.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
                  ' An I-shape whose height is driven by an expression is never overwritten;
                  ' others are changed only when the length moved by more than 0.1 mm in scene
                  ' units since the last save, e.g. previous 1000 and new 1000.05 mm leaves the
                  ' height alone.
                  If objSizeboxComponent.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Expression = "" Then
                     If Math.Abs(m_dblPreviousLen - m_dblL) > UTILS.ConvertMMtoScene(m_objShapePart.page, 0.1) Then
                        objSizeboxComponent.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value = m_dblL
                     End If
                  End If
                  If objShapeI.suppressed = False Then
                     '
                     ' Mod 20150908 per rendere piu compatibile il codice.
                     UTILS.GetShapePosition(objShapeI, X, Y, Z)
                  End If
               Next

               ' Every suppressed I-shape is moved to the active one's position, so whichever
               ' I-shape is unsuppressed later already sits in the same place.
               For K = 0 To m_cIShapeList.Count - 1
                  objShapeI = m_cIShapeList(K)
                  If objShapeI.suppressed = True Then
                     '
                     ' Mod 20150908 per rendere piu compatibile il codice.
                     UTILS.SetShapePosition(objShapeI, X, Y, Z)
                  End If
               Next
               ' Rebuilds part number, description, name, material and custom properties, then
               ' writes all parameters back with SetData.
               Me.setBOMInformations(m_objShapePart)
               'setBOMInformation method is already calling updateTaperReshape
               If CType(m_cIZElement, IZConnectorMgr).GetConnectorsCount() >= 2 Then UpdateConnectors()
               m_objShapePart.update()

            End If

         End If

   End Sub

   ''' <summary>
   ''' Double-click handler: does nothing while any dialog of the CAD process is open, then checks
   ''' the licence with SilentMode False and opens the editor only when it passes.
   ''' </summary>
   Public Sub DblClick(ByVal objPart As Object, ByVal X As Long, ByVal Y As Long)

      Dim objIpaBaseApp As New IPROMain.IPROLic

      Dim lVerEn As Long = 0
      Dim lExpDate As Long = 0
      Dim bOK As Boolean = False

      Dim objApp As Object = objPart.application
      Dim objCadApp As IZBaseApp = Nothing

      Try
         objCadApp = objApp.ZIronCADApp
      Catch ex As Exception
      End Try

      Try
         If (objCadApp Is Nothing) Then objCadApp = objApp.ZInovateApp
      Catch ex As Exception
      End Try

      '******************************************************
      Dim lAppId As Integer = objCadApp.GetProcessID()
      Dim cTICDlg As New IPROGetICOpenDialogs.GetICOpenWindows

      ' Any dialog still open for this process ends the handler before licensing is checked.
      If (cTICDlg.AreAllDialogsClosed(lAppId) = False) Then
         Exit Sub
      End If
      '******************************************************


      If (objIpaBaseApp.IsIronCADAddinVersion() = True) Then

         ' Unlike PreUpdate, this check runs with SilentMode False.
         objIpaBaseApp.SilentMode = False
         Select Case objIpaBaseApp.VerifyIronCADAddInLicense(objCadApp)
            Case 1
               '------Developer Mode------------
               bOK = True
            Case 4
               '------Valide License------------
               bOK = True
         End Select

      Else

         objIpaBaseApp.SilentMode = False
         ' Same licence-file check as in PreUpdate, using the same constant difference to accept.
         lExpDate = objIpaBaseApp.verifyLicense(UTILS.GetAppFolder() & "\IronPROXT.lic", "", lVerEn)

         Select Case lExpDate - lVerEn
            Case 15061985
               '-------Developer Mode-----------
               bOK = True
            Case Else
               bOK = False
         End Select

      End If

      If (bOK = False) Then Exit Sub
      EditCustomSteel(objPart)
   End Sub

   ''' <summary>The edit, from right behind the licence check.</summary>
   Friend Sub EditCustomSteel(ByVal objPart As Object)
      Dim objApp As Object

      '******************************************************
      'LICENSE OK
      '******************************************************

      m_objShapePart = objPart
      ' Both GetData and GetBOMInformation must succeed before the dialog opens, so the dialog
      ' always starts from the part's stored state.
      If Me.GetData(objPart) Then

         If Me.GetBOMInformation() Then

            If m_cIZElement Is Nothing Then
               m_cIZElement = UTILS.XformShapeToIZElement(m_objShapePart)
            End If

            Dim cIZConnM As IZConnectorMgr = m_cIZElement
            ' Marks connector generation on when the part already has the two end connectors, so
            ' the dialog sees the current setting.
            If (cIZConnM.GetConnectorsCount() >= 2) Then
               m_bCreateConnectors = True
            End If

            Dim dalg As New dlgCustomSteels

            objApp = objPart.application
            Dim iPtr As Integer = objApp.hwnd

            ' Wraps the host window handle so the dialog opens owned by the CAD window; Show
            ' returns without waiting for the dialog to close.
            Dim myIWin32 As New Win32HWNDWrapper(iPtr)

            dalg.ICPage = m_objShapePart.page
            dalg.OnEdit = True
            ' The dialog receives this object itself, so changes it makes go into this instance's
            ' fields.
            dalg.ComponentToEdit = Me
            dalg.PartToEdit = objPart
            dalg.Show(myIWin32)

         End If
      End If

   End Sub

   ''' <summary>
   ''' Makes a new temporary shape under the parent's shape history, sets its density, builds it
   ''' with CreateInPart and returns the new shape.
   ''' </summary>
   Public Function Create(ByVal objParent As Object) As Object

      '*********************************************************
      ' Cerco il Createcomponent per capire qual'e' la finestra
      ' superiore.
      '*********************************************************

      If (m_lngCompID = 0) Then
         ' Keeps an ID that was already assigned, so a caller can preset CompUniqueID.
         m_lngCompID = UTILS.GenerateUniqueID()
      End If

      Dim objSceneUtils As New ICAOCommon.SceneUtils

      Dim objParentTemp As Object
      ' The new shape is added to the collection returned by GetShapeHistory, not directly to the
      ' parent passed in.
      objParentTemp = objSceneUtils.GetShapeHistory(objParent)

      '*********************************************************

      m_objShapePart = objParentTemp.Shapes(EyeShapeTypes.eyeTemp).Add
      m_cIZElement = UTILS.XformShapeToIZElement(m_objShapePart)

      Try
         Dim cIZPartProperty As IZPartProperty = m_cIZElement
         ' Density is written only when positive; any failure of the part-property cast or the
         ' assignment is swallowed and creation goes on.
         If (m_dblDensity > 0) Then cIZPartProperty.MassDensity = m_dblDensity * 1000
      Catch ex As Exception
      End Try

      Me.CreateInPart(m_objShapePart)

      objSceneUtils = Nothing
      Return m_objShapePart
   End Function
   ''' <summary>
   ''' Loads the profile file for the current group and model, replaces the part's features with the
   ''' profile's, sizes every I-shape to m_dblL and restores the earlier position; it always ends by
   ''' binding the shape behaviour to this class.
   ''' </summary>
   Public Function CreateInPart(ByRef objShape As Object) As Boolean
      m_objShapePart = objShape
      ' Rounding happens before any I-shape height is written, so the stored length and the
      ' geometry agree.
      If m_iNumOfDecimals >= 0 Then
         m_dblL = Math.Round(m_dblL, m_iNumOfDecimals)
      End If

      Dim strStartFolder As String

      'Ipro 2015

      strStartFolder = UTILS.GetLibraryFolder & "Profiles\" & m_strGroupName & "\"

      'INIZIO CREAZIONE
      Dim strStepFileName As String = strStartFolder & m_strProfileModelName & ".ics"

      If My.Computer.FileSystem.FileExists(strStepFileName) Then

         Dim cIZElementRoot As IZElement = Nothing
         Dim cIZSceneDoc As IZSceneDoc = m_cIZElement.Application.ActiveDoc


         Dim Assem As IZAssembly
         ' A temporary assembly, hidden by suppression, that will receive the loaded root;
         ' removing it later also removes the loaded part from the scene.
         Assem = cIZSceneDoc.CreateAssembly

         Dim EZ As IZElement
         EZ = Assem

         'nasconde assembly.
         EZ.SetSuppressState(True)


         Dim bCancelled As Boolean

         Dim cIZBaseApp As IZBaseApp
         cIZBaseApp = m_cIZElement.Application

         Dim cIZBaseSetup As IZBaseAppSetups
         cIZBaseSetup = cIZBaseApp
         ' Silent mode is saved here and restored on both the error exit and the normal path.
         Dim bPrevSilentMode As Boolean = cIZBaseSetup.SilentMode
         cIZBaseSetup.SilentMode = True

         Dim cIZDoc As IZDoc = Nothing

         ' Only the third OpenFile2 argument differs between the Inovate product type and others.
         If cIZBaseApp.ProductType = eZProductType.Z_PT_INOVATE Then
            cIZDoc = cIZBaseApp.OpenFile2(strStepFileName, True, True, bCancelled)
         Else
            cIZDoc = cIZBaseApp.OpenFile2(strStepFileName, True, False, bCancelled)
         End If


         Dim cIZSceneDoccon As IZSceneDoc = cIZDoc
         Dim cIZSceneDocProperty As IZSceneDocProperty = cIZDoc

         Dim cIZSceneDocCurrent As IZSceneDocProperty = cIZSceneDoc

         ' The loaded document takes the current document's length unit before its geometry is
         ' used.
         cIZSceneDocProperty.LengthUnit = cIZSceneDocCurrent.LengthUnit
         cIZElementRoot = cIZSceneDoccon.GetFirstChild


         If Not (cIZElementRoot Is Nothing) Then
            '*********************************************************
            'CONTROL

            If cIZElementRoot.Type <> eZElementType.Z_ELEMENT_PART Then
               MessageBox.Show(My.Resources.SN_NOTVALIDELEMENT, "IPROSteels", MessageBoxButtons.OK, MessageBoxIcon.Warning)
               cIZElementRoot.RemoveEx(False)
               EZ.RemoveEx(False)
               cIZDoc.Close2(True)
               cIZBaseSetup.SilentMode = bPrevSilentMode
               Exit Function
            End If

            Dim X, Y, Z As Double

            ' Behaviour is reset before the features change and set again by SetShapeBehavior at
            ' the end.
            UTILS.ResetShapeBehavior(objShape)

            ' Attachment matrices from an earlier profile are dropped so that only the new file's
            ' connectors get stored below.
            If Me.AreAttachmentAttrStored Then
               Me.RemoveAttachmentAttrStored()
            End If

            If (m_cIZElement Is Nothing) Then
               m_cIZElement = UTILS.XformShapeToIZElement(m_objShapePart)
            End If

            Dim cIZPart As IZPart
            cIZPart = m_cIZElement

            ' #################################################################################################################
            'Cerco i nomi

            Dim cIZPartFeatureMgr As IZPartFeatureMgr = m_cIZElement
            ' Number of features on the target part before the rebuild; they are deleted in the
            ' loop below.
            Dim NC As Integer = cIZPartFeatureMgr.GetFeaturesCount()

            If (NC > 0) Then

               Try
                  ' Existing features are removed from the last index down so the remaining
                  ' indices stay valid. Before each removal, the translation of unsuppressed
                  ' features is captured, so the lowest-index unsuppressed feature wins. Its
                  ' values are converted from system units to scene units and later used to
                  ' place the I-shapes. With no unsuppressed feature, X, Y, Z stay 0. Any error
                  ' silently ends the removal at that point.
                  For K As Integer = NC To 1 Step -1


                     Dim cFeature As IZElement = cIZPartFeatureMgr.GetFeatureAt(K - 1)

                     If Not cFeature.GetStateStatus(eZElementState.Z_SUPPRESSED) Then


                        Dim cIZSSceneElement As IZSceneElement = cFeature
                        Dim cIZMathM As IZMathMatrix = cIZSSceneElement.GetPositionTransform

                        cIZMathM.GetTranslation(X, Y, Z)
                        '
                        ' MOD 20150911 ok usiamo le interconnessioni per fare l'update delle posizioni.
                        X = UTILS.ConvertToSceneUnit(m_objShapePart.page, X, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
                        Y = UTILS.ConvertToSceneUnit(m_objShapePart.page, Y, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
                        Z = UTILS.ConvertToSceneUnit(m_objShapePart.page, Z, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
                     End If
                     cFeature.Remove()
                  Next

               Catch ex As Exception
               End Try

            End If

            ' Moves the loaded root under the hidden temporary assembly before its data is read
            ' and its features are copied.
            Assem.AddChild(cIZElementRoot)
            Dim cIZPartFeatureMgrProfilato As IZPartFeatureMgr = cIZElementRoot
            Dim cIZPartProfilato As IZPart = cIZElementRoot

            ' Memorizzo le info originali per ripristinare l'originale.
            m_strDescription = cIZPartProfilato.BOMDescription
            m_strPartNumber = cIZPartProfilato.BOMPartNumber

            ' The target part takes the profile root's name.
            m_cIZElement.Name = cIZElementRoot.Name

            cIZPart.BOMDescription = cIZPartProfilato.BOMDescription
            cIZPart.BOMPartNumber = cIZPartProfilato.BOMPartNumber

            Dim cIZConnMgr As IZConnectorMgr
            cIZConnMgr = cIZElementRoot

            ' The profile's connector transforms are saved as matrix attributes, so
            ' CreateAttachPoints can later rebuild lateral connectors from them.
            If (cIZConnMgr.GetConnectorsCount() > 0) Then
               Me.StoreAttachmentAttr(cIZConnMgr)
            End If

            ' #################################################################################################################

            For J As Integer = 0 To cIZPartFeatureMgrProfilato.GetFeaturesCount() - 1
               Try
                  Dim cIZProperty As IZFeature
                  cIZProperty = cIZPartFeatureMgrProfilato.GetFeatureAt(J)
                  cIZProperty.CopyFeatureTo(cIZPart)
               Catch ex As Exception
               End Try
            Next


            ' Carichiamo le I-Shapes Se non e' stato gia' fatto.

            Me.GetIShapeSteels()
            For K As Integer = 0 To m_cIShapeList.Count - 1
               Dim objShapeI As Object = m_cIShapeList.Item(K)

               '
               ' mod 20150909
               ' I-Shape will be positioned on 0,0,0 for further operation
               ' The real insert position was already stored before...

               UTILS.SetShapePosition(objShapeI, 0, 0, 0)
               UTILS.SetShapeRotation(objShapeI, 0, 0, 0, 0)
            Next


            ' Removing the temporary assembly and closing the loaded document without keeping it
            ' discards the source part; the copied features stay on the target.
            EZ.Remove()
            cIZDoc.Close2(True)

            ' Per I-shape: set the length, clear the Y rotation, update, lock the position, then
            ' place it at the X, Y, Z taken from the removed features (0,0,0 when none was
            ' unsuppressed).
            For K As Integer = 0 To m_cIShapeList.Count - 1
               Dim objShapeI As Object = m_cIShapeList.Item(K)
               Dim objSizeboxComponent As Object = objShapeI.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
               objSizeboxComponent.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value = m_dblL
               Dim objPosAnchorComponent As Object = objShapeI.Components(EyeShapeComponentTypes.eyePositionAndAnchorComponent).Item(1)
               objPosAnchorComponent.Variable(EyePositionAndAnchorComponentVariables.eyeRotation_Y).value = 0
               objShapeI.update()

               UTILS.SetLockPosition(objShapeI)
               '
               ' Mod 20150908 per rendere piu compatibile il codice.
               ' La I-Shapes viene inserite nelle sue posizioni originali.
               UTILS.SetShapePosition(objShapeI, X, Y, Z)

            Next

            ' Writes taper values, attach points and BOM data for the freshly built part.
            Me.UpdatePart(m_objShapePart)

         End If
         cIZBaseSetup.SilentMode = bPrevSilentMode
      End If

      UTILS.SetShapeBehavior(m_objShapePart, CLASS_ID)

   End Function

   ''' <summary>
   ''' Regenerates an existing part: unlike UpdateCustomSteel it writes the length into every
   ''' I-shape with no expression or change check, then taper, connectors and BOM; it returns the
   ''' result of setBOMInformations, which is always True.
   ''' </summary>
   Public Function UpdatePart(ByRef objShape As Object) As Boolean

      m_objShapePart = objShape
      If (m_iNumOfDecimals >= 0) Then
         m_dblL = Math.Round(m_dblL, m_iNumOfDecimals)
      End If

      For K As Integer = 0 To m_cIShapeList.Count - 1
         Dim objShapeI As Object = m_cIShapeList.Item(K)
         Dim objSizeboxComponent As Object = objShapeI.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
         objSizeboxComponent.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value = m_dblL
         objShapeI.update()
      Next


      ' Taper is written before attach points because CreateAttachPoints only makes lateral
      ' connectors at an end whose taper angle is 0.
      setTaperReshapeInfo()
      CreateAttachPoints()


      m_objShapePart.update()
      m_objShapePart.Page.Update()

      ' Also saves all parameters through SetData, called at the end of setBOMInformations.
      Return Me.setBOMInformations(m_objShapePart)


   End Function

   ''' <summary>
   ''' Builds part number and description from templates, renames the shape and its links, sets
   ''' material, density, finish and BOM fields, rewrites all custom properties and finally saves
   ''' the parameters; it always returns True.
   ''' </summary>
   Public Function setBOMInformations(ByVal objShape As Object) As Boolean

      Dim strTmp As String = ""


      ' A copy of the length taken before anything else runs; every <L> substitution below uses
      ' this value.
      Dim dblTmp As Double = m_dblL


      ' Mode 1 skips template lookup entirely, leaving part number and description as they are.
      If m_iAutoPartNumber <> 1 Then
         '
         'PRIMA VERIFICA SE IL GRUPPO E' DEFINITO
         Dim strPdTemplate As String = ""
         Dim strPnTemplate As String = ""
         Dim strMatCod As String = ""

         ' Templates come from the profile data for this group and model; when none is defined,
         ' part number and description are left unchanged.
         If DataUtils.GetPartNumberAndDescription(m_strGroupName, m_strProfileModelName, strPnTemplate, strPdTemplate) Then


            'SE E' DEFINITO CE' LA DESCRIZIONE PARAMETRICA
            'ELIMINO I TAB
            strPnTemplate = strPnTemplate.Trim.Replace(vbTab, "")

            If strMatCod <> "" And m_strMatCode = "" Then
               'SE IL CODICE MATERIALE NON E' STATO SELEZIONATO 
               'LO IMPONGO QUELLO DI DEFAULT PER QUESTO PROFILO
               m_strMatCode = strMatCod
            End If

            Dim strTmpTmp As String = ""

            ' Modes 0 and 2 fill the part number from its template; mode 3 leaves it as is.
            If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
               '
               'IL NUMERO CODICE VIENE RECUPERATO DA FILE SE O SOLO SE L'UTENTE 
               'NON HA SCELTO ALCUN TIPO DI NUMERAZIONE AUTOMATICA.

               m_strPartNumber = strPnTemplate

               ' Token rules: <C> model, <L> length, <M> material, <N> group, <A1>/<O1> start/end
               ' angle, <A2>/<O2> start/end orientation code; e.g. "<N>-<C>x<L>" with HEA, HEA200,
               ' 1234.5678 and 1 decimal gives "HEA-HEA200x1234.6".
               m_strPartNumber = m_strPartNumber.Replace("<C>", m_strProfileModelName)
               If m_iNumOfDecimals >= 0 Then
                  ' Commas become dots, so a length formatted with a decimal comma still gives
                  ' "1234.6".
                  m_strPartNumber = m_strPartNumber.Replace("<L>", Math.Round(dblTmp, m_iNumOfDecimals).ToString().Replace(",", "."))
               Else
                  m_strPartNumber = m_strPartNumber.Replace("<L>", Math.Round(dblTmp, 3).ToString().Replace(",", "."))
               End If

               m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
               m_strPartNumber = m_strPartNumber.Replace("<N>", m_strGroupName)

               m_strPartNumber = m_strPartNumber.Replace("<A1>", m_dStartTaperAngle.ToString().Replace(",", "."))
               m_strPartNumber = m_strPartNumber.Replace("<A2>", m_iStartTaperOrientation.ToString())
               m_strPartNumber = m_strPartNumber.Replace("<O1>", m_dEndTaperAngle.ToString().Replace(",", "."))
               m_strPartNumber = m_strPartNumber.Replace("<O2>", m_iEndTaperOrientation.ToString())

               ' strTmp keeps the part number without the prefix; the prefix is added to it again
               ' later only if it is missing.
               strTmp = m_strPartNumber


               If m_bUsePNPrefix Then
                  m_strPartNumber = m_strPNPrefix & m_strPartNumber
               End If
            End If


            '3) DESCRIZIONE 
            ' SE DEVE ESSERE NUMERATO PRIMA GENERO IL CODICE E POI LA DESC IN QUANTO DIPENDE DA ESSO
            If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
               strPdTemplate = strPdTemplate.Trim.Replace(vbTab, "")

               ' In mode 3 this picks up the existing part number, which already carries any
               ' prefix.
               strTmp = m_strPartNumber
               m_strDescription = strPdTemplate



               m_strDescription = m_strDescription.Replace("<C>", m_strProfileModelName)
               If m_iNumOfDecimals >= 0 Then
                  m_strDescription = m_strDescription.Replace("<L>", Math.Round(dblTmp, m_iNumOfDecimals).ToString().Replace(",", "."))
               Else
                  m_strDescription = m_strDescription.Replace("<L>", Math.Round(dblTmp, 3).ToString().Replace(",", "."))
               End If

               m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
               m_strDescription = m_strDescription.Replace("<N>", m_strGroupName)

               m_strDescription = m_strDescription.Replace("<A1>", m_dStartTaperAngle.ToString().Replace(",", "."))
               m_strDescription = m_strDescription.Replace("<A2>", m_iStartTaperOrientation.ToString())
               m_strDescription = m_strDescription.Replace("<O1>", m_dEndTaperAngle.ToString().Replace(",", "."))
               m_strDescription = m_strDescription.Replace("<O2>", m_iEndTaperOrientation.ToString())


            End If

         End If

      End If

      ' With name mode 1 the shape is named after the description instead of the part number; e.g.
      ' auto mode 1 and name mode 0 leave strTmp empty, so the shape is not renamed.
      If m_iPartNameMode = 1 Then strTmp = m_strDescription

      '6. ASSEGNAZIONE DEL NUMERO ARTICOLO E NOME COMPONENTE SE RICHIESTO
      ' AGGIUTO IL PREFISSO AL CODICE SE E' PREVISTO DALL'UTENTE  

      If strTmp <> "" Then
         If m_iPartNameMode <> 2 Then
            If m_bUsePNPrefix Then
               ' The prefix is added only when missing, so a part number that already has it is
               ' not prefixed twice.
               If Not strTmp.StartsWith(m_strPNPrefix) Then
                  strTmp = m_strPNPrefix & strTmp
               End If
            End If

            m_objShapePart.name = strTmp
            'cerca il nome degli eventuali oggetti linkati.

            Dim objLinks As Object = m_objShapePart.Links


            If Not (objLinks Is Nothing) Then
               Dim Count As Integer = objLinks.Count
               Dim Index As Integer
               ' Links are indexed from 1, and every linked object gets the same name as the
               ' shape.
               For Index = 1 To Count Step 1
                  objLinks.Item(Index).Name = strTmp
               Next
            End If

         End If
      End If

      If m_cIZElement Is Nothing Then m_cIZElement = UTILS.XformShapeToIZElement(m_objShapePart)
      Dim cIZPar As IZPart
      cIZPar = m_cIZElement


      Try
         Dim cIZPartProperty As IZPartProperty
         cIZPartProperty = m_cIZElement
         Dim dblMD As Double
         ' The current density is read first so it can be written back unchanged when no density
         ' of our own is set.
         dblMD = cIZPartProperty.MassDensity
         ' The material name is set only when the host API version is 10 or later.
         If Val(m_cIZElement.Application.ApiVersion) >= 10.0 Then
            cIZPartProperty.SetMaterialName(m_strMatCode, False)
         End If
         If (m_dblDensity > 0) Then
            cIZPartProperty.MassDensity = m_dblDensity * 1000


            Dim strProgFilesFolder As String = UTILS.GetMaterialFolder()
            If Not strProgFilesFolder.EndsWith("\") Then
               strProgFilesFolder = strProgFilesFolder & "\"
            End If
            ' The finish is looked up in the material file named by m_strFileMaterial, inside the
            ' material folder.
            Dim strFullMaterialFileName As String = strProgFilesFolder & m_strFileMaterial


            Dim strTxt As String = DataUtils.GetMaterialFiniture(strFullMaterialFileName, m_strMatCode)
            If strTxt <> "" Then

               SetSurfaceFinish(m_cIZElement, strTxt)
            Else
               ' With no finish defined for the material, an RGB string is used, which
               ' SetSurfaceFinish parses into a flat colour.
               SetSurfaceFinish(m_cIZElement, "192, 192, 192")
            End If

         Else
            cIZPartProperty.MassDensity = dblMD

         End If
      Catch ex As Exception
      End Try

      cIZPar.BOMDescription = m_strDescription
      cIZPar.BOMPartNumber = m_strPartNumber
      cIZPar.IncludedInBOM = m_bAddToBOM

      ' SI PASSA A LICENZA IRONPRO 4 ECCO IL PROPRIO SISTEMA DI PROPRIETA
      Dim strStartAngleTitle As String
      Dim strEndAngleTitle As String
      Dim strStartOrientTitle As String
      Dim strEndOrientTitle As String
      ' Allocates 26 entries when no array exists yet, so AddCustom below has slots to write into.
      If m_tDCustoms Is Nothing Then
         ReDim m_tDCustoms(25)
      End If
      Dim cIZCustomPropMgr As IZCustomPropMgr = m_cIZElement.CustomPropMgr(True)

      ' Removes index 1 Count times, which empties the manager whatever order it uses.
      For K As Integer = 1 To cIZCustomPropMgr.Count()
         'REMOVE TUTTE LE PROPRIETA
         cIZCustomPropMgr.RemoveAt(1)
      Next

      cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMatCode, True)
      cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strProfileModelName, True)
      cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_NORME, m_strGroupName, True)
      ' AddCustom mirrors each written property into the array, so the reserved titles are skipped
      ' in the final loop instead of being added twice.
      AddCustom(My.Resources.CUSTOM_MATERIAL, m_strMatCode)
      AddCustom(My.Resources.CUSTOM_MEASURE, m_strProfileModelName)
      AddCustom(My.Resources.CUSTOM_NORME, m_strGroupName)

      ' Length is written only when positive, so a zero-length part gets no length property.
      If m_dblL > 0 Then
         cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_LENGTH, m_dblL, True)
         AddCustom(My.Resources.CUSTOM_LENGTH, CStr(m_dblL))
      End If
      '
      ' Scrittura delle custom schede da IPRO
      '
      If DataUtils.GetCustomDefined(m_strGroupName, m_strProfileModelName, m_tDCustoms, 4) Then
         For K As Integer = 0 To m_tDCustoms.Length - 1

            If m_tDCustoms(K).strValue <> "" Then

               m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<C>", m_strProfileModelName)
               If m_iNumOfDecimals >= 0 Then
                  m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<L>", Math.Round(dblTmp, m_iNumOfDecimals).ToString().Replace(",", "."))
               Else
                  m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<L>", Math.Round(dblTmp, 3).ToString().Replace(",", "."))
               End If

               m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<M>", m_strMatCode)
               m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<N>", m_strGroupName)

               m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<A1>", m_dStartTaperAngle.ToString().Replace(",", "."))
               m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<A2>", m_iStartTaperOrientation.ToString())
               m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<O1>", m_dEndTaperAngle.ToString().Replace(",", "."))
               m_tDCustoms(K).strValue = m_tDCustoms(K).strValue.Replace("<O2>", m_iEndTaperOrientation.ToString())


            End If
         Next
      End If

      strStartAngleTitle = UTILS.GetStartCutAngleName()
      strEndAngleTitle = UTILS.GetEndCutAngleName()
      strStartOrientTitle = UTILS.GetStartOrientationCutAngleName()
      strEndOrientTitle = UTILS.GetEndOrientationCutAngleName()

      ' A zero angle forces its orientation to 0, so the stored orientation and the cut type never
      ' keep a direction for an untapered end.
      If m_dStartTaperAngle = 0 Then
         m_iStartTaperOrientation = 0
      End If
      If m_dEndTaperAngle = 0 Then
         m_iEndTaperOrientation = 0
      End If


      cIZCustomPropMgr.AddCustomProp(strStartAngleTitle, m_dStartTaperAngle.ToString().Replace(",", "."), True)
      cIZCustomPropMgr.AddCustomProp(strEndAngleTitle, m_dEndTaperAngle.ToString().Replace(",", "."), True)

      ' Codes 0..3 are written as 0, 90, 180, 270 degrees; any other code writes no orientation
      ' property.
      Select Case m_iStartTaperOrientation
         Case 0
            cIZCustomPropMgr.AddCustomProp(strStartOrientTitle, 0, True)
         Case 1
            cIZCustomPropMgr.AddCustomProp(strStartOrientTitle, 90, True)
         Case 2
            cIZCustomPropMgr.AddCustomProp(strStartOrientTitle, 180, True)
         Case 3
            cIZCustomPropMgr.AddCustomProp(strStartOrientTitle, 270, True)
      End Select

      Select Case m_iEndTaperOrientation
         Case 0
            cIZCustomPropMgr.AddCustomProp(strEndOrientTitle, 0, True)
         Case 1
            cIZCustomPropMgr.AddCustomProp(strEndOrientTitle, 90, True)
         Case 2
            cIZCustomPropMgr.AddCustomProp(strEndOrientTitle, 180, True)
         Case 3
            cIZCustomPropMgr.AddCustomProp(strEndOrientTitle, 270, True)
      End Select

      Dim strCutType As String = setCutType()


      cIZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_CUTTYPE, strCutType, True)

      If Not m_tDCustoms Is Nothing Then
         If m_tDCustoms.Length > 0 Then
            For K As Integer = 0 To m_tDCustoms.Length - 1


               ' Reserved titles are written explicitly above, so they are filtered out here to
               ' avoid duplicates; entries with an empty title or value are skipped.
               If m_tDCustoms(K).strTitle <> My.Resources.CUSTOM_MATERIAL And _
                  m_tDCustoms(K).strTitle <> My.Resources.CUSTOM_MEASURE And _
                  m_tDCustoms(K).strTitle <> My.Resources.CUSTOM_NORME And _
                  m_tDCustoms(K).strTitle <> My.Resources.CUSTOM_LENGTH And _
                  m_tDCustoms(K).strTitle <> strStartAngleTitle And _
                  m_tDCustoms(K).strTitle <> strEndAngleTitle And _
                  m_tDCustoms(K).strTitle <> My.Resources.CUSTOM_CUTTYPE And _
                  m_tDCustoms(K).strTitle <> strStartOrientTitle And _
                  m_tDCustoms(K).strTitle <> strEndOrientTitle Then

                  If m_tDCustoms(K).strTitle <> "" And m_tDCustoms(K).strValue <> "" Then
                     cIZCustomPropMgr.AddCustomProp(m_tDCustoms(K).strTitle, m_tDCustoms(K).strValue, True)
                  End If
               End If

            Next
         End If


      End If

      ' Saving the parameters last means the stored state includes the forced orientations and any
      ' new part number settings.
      Me.SetData(m_objShapePart)
      Return True
   End Function

   ''' <summary>
   ''' Writes one title/value pair into m_tDCustoms: it first clears every entry with the trimmed
   ''' title, then stores into the first entry whose title matches or is empty; with no free slot
   ''' nothing is stored.
   ''' </summary>
   Private Sub AddCustom(ByVal strTitle As String, ByVal strValue As String)

      Dim K As Integer
      For K = 0 To m_tDCustoms.Length - 1
         If m_tDCustoms(K).strTitle = strTitle.Trim Then
            m_tDCustoms(K).strTitle = Nothing
            m_tDCustoms(K).strValue = Nothing
         End If
      Next

      For K = 0 To m_tDCustoms.Length - 1
         ' In VB an empty string equals Nothing, so entries with a title of "" also count as free
         ' slots.
         If m_tDCustoms(K).strTitle = strTitle.Trim Or m_tDCustoms(K).strTitle = Nothing Then
            m_tDCustoms(K).strTitle = strTitle
            m_tDCustoms(K).strValue = strValue
            Exit For
         End If
      Next
   End Sub
   ''' <summary>
   ''' Tries the finish string three ways in order: a file under the application Images folder, then
   ''' a full file path, then an "r, g, b" colour; if none applies, the finish is left as is.
   ''' </summary>
   Private Sub SetSurfaceFinish(ByVal cIZPart As IZPart, ByVal strTexture As String)

      Dim objTexture As ZSurfaceFinish



      Dim strProgFilesFolder As String = UTILS.GetAppFolder()
      If My.Computer.FileSystem.FileExists(strProgFilesFolder & "\Images\" & strTexture) Then


         objTexture = cIZPart.SurfaceFinish
         objTexture.CreateTexture(strProgFilesFolder & "\Images\" & strTexture)
         cIZPart.Regenerate()

      Else
         If My.Computer.FileSystem.FileExists(strTexture) Then
            objTexture = cIZPart.SurfaceFinish
            objTexture.CreateTexture(strTexture)
            cIZPart.Regenerate()

         Else


            Dim strRGB() As String
            Dim ir As Integer
            Dim ig As Integer
            Dim ib As Integer

            strRGB = Split(strTexture, ",")
            ' Needs at least three parts; "192, 192, 192" splits into three, Val ignores the
            ' leading spaces and gives RGB(192, 192, 192).
            If UBound(strRGB) > 1 Then
               ir = Val(strRGB(0))
               ig = Val(strRGB(1))
               ib = Val(strRGB(2))

               objTexture = cIZPart.SurfaceFinish
               ' The texture is removed first so that the flat colour is what shows.
               objTexture.RemoveTexture()
               objTexture.Color = RGB(ir, ig, ib)
               cIZPart.Regenerate()

            End If

         End If

      End If

   End Sub
   ''' <summary>
   ''' Builds the cut-type text for the custom property: "A" when both ends are square, otherwise a
   ''' letter chosen by orientation codes, then "a=" and possibly "b=" angle values.
   ''' </summary>
   Private Function setCutType() As String

      Dim strTypeCut As String = ""
      Dim strA As String = ""
      Dim strB As String = ""

      If m_dStartTaperAngle = 0 And m_dEndTaperAngle = 0 Then
         Return "A"

      Else
         ' Both ends tapered: e.g. start 45 with code 1 and end 30 with code 3 gives "P, a=45,
         ' b=30"; a code pair not listed leaves the letter empty, giving ", a=45, b=30".
         If m_dStartTaperAngle <> 0 And m_dEndTaperAngle <> 0 Then
            strA = "a=" & m_dStartTaperAngle.ToString().Replace(",", ".")
            strB = "b=" & m_dEndTaperAngle.ToString().Replace(",", ".")

            If m_iStartTaperOrientation = 1 And m_iEndTaperOrientation = 1 Then
               strTypeCut = "J"
            ElseIf m_iStartTaperOrientation = 1 And m_iEndTaperOrientation = 3 Then
               strTypeCut = "P"
            ElseIf m_iStartTaperOrientation = 3 And m_iEndTaperOrientation = 1 Then
               strTypeCut = "M"
            ElseIf m_iStartTaperOrientation = 0 And m_iEndTaperOrientation = 2 Then
               strTypeCut = "K"
            ElseIf m_iStartTaperOrientation = 0 And m_iEndTaperOrientation = 0 Then
               strTypeCut = "L"
            ElseIf m_iStartTaperOrientation = 3 And m_iEndTaperOrientation = 3 Then
               strTypeCut = "N"

            End If
         Else
            ' One end tapered: start codes 1, 0, 3 give F, B, C; end codes 1, 0 give F, B; e.g.
            ' end 30 with code 0 gives "B, a=30".
            If m_dStartTaperAngle <> 0 Then
               strA = "a=" & m_dStartTaperAngle.ToString().Replace(",", ".")
               If m_iStartTaperOrientation = 1 Then
                  strTypeCut = "F"
               ElseIf m_iStartTaperOrientation = 0 Then
                  strTypeCut = "B"
               ElseIf m_iStartTaperOrientation = 3 Then
                  strTypeCut = "C"
               End If
            End If
            If m_dEndTaperAngle <> 0 Then
               strA = "a=" & m_dEndTaperAngle.ToString().Replace(",", ".")
               If m_iEndTaperOrientation = 1 Then
                  strTypeCut = "F"
               ElseIf m_iEndTaperOrientation = 0 Then
                  strTypeCut = "B"
               End If
            End If
         End If
         Dim s As String
         s = strTypeCut
         If strA <> "" Then
            s = s & ", " & strA
         End If
         If strB <> "" Then
            s = s & ", " & strB
         End If
         Return s
      End If

   End Function

   ''' <summary>
   ''' Writes taper values to the I-shapes, then moves the connectors, which needs at least two
   ''' existing connectors because index 0 and 1 are addressed.
   ''' </summary>
   Public Sub updateTaperReshape()
      setTaperReshapeInfo()
      UpdateConnectors()
      m_objShapePart.update()
      m_objShapePart.page.update()
   End Sub

   ''' <summary>
   ''' Applies the same length and position logic as UpdateCustomSteel inside one Try, so an error
   ''' on any I-shape stops the loops silently; attach points and BOM are rebuilt in any case.
   ''' </summary>
   Public Sub updateSteelInformation(ByVal objPart As Object)
      Dim iXpos As Double
      Dim iYpos As Double
      Dim iZpos As Double
      Try
         ' iXpos, iYpos, iZpos end up holding the last unsuppressed I-shape's position, and every
         ' suppressed one is moved there.
         For K As Integer = 0 To m_cIShapeList.Count - 1
            Dim objShapeI As Object = m_cIShapeList.Item(K)
            Dim objSizeboxComponent As Object = objShapeI.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
            If objSizeboxComponent.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Expression = "" Then
               If Math.Abs(m_dblPreviousLen - m_dblL) > UTILS.ConvertMMtoScene(m_objShapePart.page, 0.1) Then
                  objSizeboxComponent.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value = m_dblL
               End If
            End If
            If objShapeI.suppressed = False Then
               '
               ' Mod 20150908 per rendere piu compatibile il codice.
               UTILS.GetShapePosition(objShapeI, iXpos, iYpos, iZpos)

            End If
         Next
         For K As Integer = 0 To m_cIShapeList.Count - 1
            Dim objShapeI As Object = m_cIShapeList.Item(K)
            If objShapeI.suppressed = True Then
               UTILS.SetShapePosition(objShapeI, iXpos, iYpos, iZpos)
            End If
         Next
      Catch ex As Exception
      End Try

      CreateAttachPoints()
      setBOMInformations(objPart)
      objPart.update()
      objPart.page.update()
   End Sub

   Private Sub CreateComponent(ByVal strValues() As String, ByVal dS As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit)

   End Sub

   ''' <summary>
   ''' Reads BOM fields, inclusion flag, custom properties and density from the element; errors in
   ''' either block are swallowed and the result is always True.
   ''' </summary>
   Private Function GetBOMInformation() As Boolean
      Try

         If (m_cIZElement Is Nothing) Then
            m_cIZElement = UTILS.XformShapeToIZElement(m_objShapePart)
         End If

         Dim cIZPart As IZPart
         cIZPart = m_cIZElement

         m_strDescription = cIZPart.BOMDescription
         m_strPartNumber = cIZPart.BOMPartNumber
         m_bAddToBOM = cIZPart.IncludedInBOM

         Dim cIZCustomPropMgr As IZCustomPropMgr
         cIZCustomPropMgr = m_cIZElement.CustomPropMgr(True)

         ' Array size is 26 entries, or Count + 6 when the manager has more than 25, so every
         ' property read here fits.
         ReDim m_tDCustoms(25)
         If cIZCustomPropMgr.Count > 25 Then

            ReDim m_tDCustoms(cIZCustomPropMgr.Count + 5)
         End If
         For K As Integer = 0 To cIZCustomPropMgr.Count - 1
            Dim strTitle As String = ""
            Dim Value As Object = Nothing

            ' Properties are read with 0-based indices into entries of the same index; a null
            ' value becomes "".
            cIZCustomPropMgr.GetAt(K, strTitle, Value)

            m_tDCustoms(K).strTitle = strTitle
            m_tDCustoms(K).strValue = If(Value Is Nothing, "", Value.ToString)


         Next

      Catch ex As Exception
      End Try

      Try
         Dim cIZPartProperty As IZPartProperty
         cIZPartProperty = m_cIZElement

         ' Stored MassDensity is divided by 1000, the reverse of the ×1000 applied when writing.
         m_dblDensity = cIZPartProperty.MassDensity / 1000
      Catch ex As Exception
      End Try

      Return True
   End Function

   ''' <summary>
   ''' Writes only the decimals setting (double variable 7), creating the variable component when
   ''' the shape has none.
   ''' </summary>
   Public Sub StoreNumOfDecimals()
      Dim cIZVariableComponent As Object
      If m_objShapePart.Components(EyeShapeComponentTypes.eyeVariableComponent).Count = 0 Then
         cIZVariableComponent = m_objShapePart.Components(EyeShapeComponentTypes.eyeVariableComponent).Add
      Else
         cIZVariableComponent = m_objShapePart.Components(EyeShapeComponentTypes.eyeVariableComponent).Item(1)
      End If

      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 7).Value = m_iNumOfDecimals

   End Sub


   ''' <summary>
   ''' Slot layout shared with GetData: string 1 "CustomSteel" is the marker GetData checks; strings
   ''' 10/11 model/group, 16/17 material code/file, 3 active I-shape, 47 prefix; doubles 2 name
   ''' mode, 3 decimals flag, 4 auto mode, 5 previous length, 6 ID, 7 decimals, 47 prefix flag.
   ''' </summary>
   Private Sub SetData(ByVal objShape As Object)

      Dim cIZVariableComponent As Object
      If objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Count = 0 Then
         cIZVariableComponent = objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Add
      Else
         cIZVariableComponent = objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Item(1)
      End If

      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 0).Value = "IronPRO"
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 1).Value = "CustomSteel"

      'DESCRIZIONE IPRO
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 2).Value = m_strDesCode
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 0).Value = 0 'ID
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 2).Value = m_iPartNameMode
      ' CInt(True) is -1, stored as a double; GetData turns any nonzero value back into True.
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 3).Value = CInt(m_bUseDecimalInLen)

      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 4).Value = m_iAutoPartNumber
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 6).Value = CDbl(Me.m_lngCompID)
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 7).Value = m_iNumOfDecimals
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 10).Value = Me.m_strProfileModelName
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 11).Value = Me.m_strGroupName
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 16).Value = Me.m_strMatCode
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 17).Value = Me.m_strFileMaterial
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 47).Value = CInt(m_bUsePNPrefix)
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 47).Value = m_strPNPrefix
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 3).Value = m_strActiveIShapeName
      ' The previous length written here is the field loaded by GetData, so this method does not
      ' change the 0.1 mm threshold reference.
      cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 5).Value = m_dblPreviousLen

   End Sub

   ''' <summary>
   ''' Returns True only when the shape carries the "CustomSteel" marker and at least one I-shape is
   ''' found; otherwise it falls through and returns False, though fields read before the I-shape
   ''' check keep their new values.
   ''' </summary>
   Private Function GetData(ByVal objShape As Object) As Boolean

      If objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
         Dim cIZVariableComponent As Object
         cIZVariableComponent = objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Item(1)

         ' Any other marker value, or no variable component at all, leaves every field untouched.
         If cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 1).Value = "CustomSteel" Then


            m_strDesCode = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 2).Value
            m_iPartNameMode = CInt(cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 2).Value)     'FromName

            m_bUseDecimalInLen = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 3).Value

            m_iAutoPartNumber = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 4).Value
            m_lngCompID = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 6).Value
            m_iNumOfDecimals = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 7).Value
            m_strProfileModelName = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 10).Value
            m_strGroupName = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 11).Value
            m_strMatCode = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 16).Value
            m_strFileMaterial = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 17).Value
            m_bUsePNPrefix = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 47).Value
            m_strPNPrefix = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 47).Value

            m_dblPreviousLen = cIZVariableComponent.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 5).Value

            ' Order matters: the I-shape list must be loaded before taper, length and active name
            ' are taken from it.
            Me.GetIShapeSteels()
            If m_cIShapeList.Count > 0 Then
               getTaperReshapeInfo(m_cIShapeList.Item(0))
               ' The length is always taken from the geometry, the greatest height among
               ' unsuppressed I-shapes, not from a stored value.
               m_dblL = getSizeboxLenghtOfComponent()
               m_strActiveIShapeName = getActiveIShapeName()
               Return True
            End If

         End If
      End If
   End Function

   ''' <summary>
   ''' Copies custom properties into m_tDCustoms sized Count + 1, reading with indices 1..Count into
   ''' entries of the same index, so entry 0 stays empty.
   ''' </summary>
   Private Function GetCustomData(ByVal cIZElem As IZElement) As Boolean

      Dim cIZCustomPropMgr As IZCustomPropMgr
      cIZCustomPropMgr = cIZElem.CustomPropMgr(True)
      ReDim m_tDCustoms(cIZCustomPropMgr.Count)

      For K As Integer = 1 To cIZCustomPropMgr.Count()
         Dim strNameCustom As String = ""
         Dim strValueCustom As String = ""
         cIZCustomPropMgr.GetAt(K, strNameCustom, strValueCustom)
         m_tDCustoms(K).strTitle = strNameCustom
         m_tDCustoms(K).strValue = strValueCustom

      Next

   End Function

   ''' <summary>
   ''' Reads taper state from one I-shape's solid component: rotation angle and direction go to the
   ''' end values, pitch angle and direction to the start values, the reverse of
   ''' setTaperReshapeInfo.
   ''' </summary>
   Private Sub getTaperReshapeInfo(ByVal objIShape As Object)
      '
      ' Add 20150916
      ' Gestione del Taper Tramite la IShape.

      If Not (objIShape Is Nothing) Then
         Dim objReshape As Object = objIShape.Components(EyeShapeComponentTypes.eyeSolidComponent).Item(1)
         ' Absolute value, since setTaperReshapeInfo stores angles negated; e.g. a pitch angle of
         ' -30 loads as a start angle of 30.
         m_dEndTaperAngle = Math.Abs(objReshape.Variable(EyeSolidComponentVariables.eyeSolidRotationAngleAxis).Value)
         m_dStartTaperAngle = Math.Abs(objReshape.Variable(EyeSolidComponentVariables.eyeSolidPitchAngleAxis).Value)

         Dim iE As Integer = objReshape.Variable(EyeSolidComponentVariables.eyeSolidRotationDirectionAxis).Value
         Dim [iF] As Integer = objReshape.Variable(EyeSolidComponentVariables.eyeSolidPitchDirectionAxis).Value

         ' Directions 0, 90, 180, 270 map to codes 0..3; any other direction leaves the current
         ' code unchanged.
         Select Case [iF]
            Case 0
               m_iStartTaperOrientation = 0
            Case 90
               m_iStartTaperOrientation = 1
            Case 180
               m_iStartTaperOrientation = 2
            Case 270
               m_iStartTaperOrientation = 3
         End Select
         Select Case iE
            Case 0
               m_iEndTaperOrientation = 0
            Case 90
               m_iEndTaperOrientation = 1
            Case 180
               m_iEndTaperOrientation = 2
            Case 270
               m_iEndTaperOrientation = 3
         End Select
      End If
   End Sub

   ''' <summary>
   ''' Writes the same taper to every I-shape: angles negated, start orientation into the pitch
   ''' direction and end orientation into the rotation direction; e.g. start 30 with code 1 gives
   ''' pitch -30 and direction 90.
   ''' </summary>
   Private Sub setTaperReshapeInfo()
      '
      ' Add 20150916
      ' Gestione del Tampering Tramite la IShape.
      Dim objReshape As Object
      Dim objIShape As Object = Nothing

      If Not (m_cIShapeList Is Nothing) Then
         For K = 0 To m_cIShapeList.Count - 1
            objIShape = m_cIShapeList(K)
            objReshape = objIShape.Components(EyeShapeComponentTypes.eyeSolidComponent).Item(1)
            Dim iE As Integer
            Select Case m_iStartTaperOrientation
               Case 0
                  iE = 0
               Case 1
                  iE = 90
               Case 2
                  iE = 180
               Case 3
                  iE = 270
            End Select
            Dim [iF] As Integer
            Select Case m_iEndTaperOrientation
               Case 0
                  [iF] = 0
               Case 1
                  [iF] = 90
               Case 2
                  [iF] = 180
               Case 3
                  [iF] = 270
            End Select

            objReshape.Variable(EyeSolidComponentVariables.eyeSolidRotationAngleAxis).Value = -m_dEndTaperAngle 'TopLat
            objReshape.Variable(EyeSolidComponentVariables.eyeSolidPitchAngleAxis).Value = -m_dStartTaperAngle 'BottomLat
            objReshape.Variable(EyeSolidComponentVariables.eyeSolidRotationDirectionAxis).Value = [iF]
            objReshape.Variable(EyeSolidComponentVariables.eyeSolidPitchDirectionAxis).Value = iE

            objReshape.Variable(CType(60, EyeSolidComponentVariables)).Value = 1
            objReshape.Variable(CType(61, EyeSolidComponentVariables)).Value = 1

         Next
      End If

   End Sub

   ''' <summary>
   ''' Returns the numeric value of the length custom property, or 0 when it is missing or cannot be
   ''' read.
   ''' </summary>
   Private Function getPreviousLenInCustomData(ByVal cIZElement As IZElement) As Double
      Dim cIZCustomPropMgr As IZCustomPropMgr
      cIZCustomPropMgr = cIZElement.CustomPropMgr(True)

      Try
         Dim objTmp As Object = Nothing
         objTmp = cIZCustomPropMgr.GetValueByName(My.Resources.CUSTOM_LENGTH)
         getPreviousLenInCustomData = objTmp
      Catch e As Exception
         Exit Function
      End Try
   End Function

   ''' <summary>
   ''' Rebuilds connectors when m_bCreateConnectors is True (two end connectors, then lateral ones),
   ''' otherwise removes every connector; ends with a shape update.
   ''' </summary>
   Public Sub CreateAttachPoints()

      If m_cIZElement Is Nothing Then m_cIZElement = UTILS.XformShapeToIZElement(m_objShapePart)

      If m_bCreateConnectors Then
         Dim cIZConnMgr As IZConnectorMgr = m_cIZElement
         Dim cIZMathUtility As IZMathUtility
         Dim dblMatrix() As Double

         ' Index 0 is removed Count times, which clears the list without holding on to indices
         ' that shift.
         For K As Integer = cIZConnMgr.GetConnectorsCount() - 1 To 0 Step -1
            Try
               cIZConnMgr.RemoveConnectorByIndex(0)
            Catch ex As Exception
            End Try
         Next

         cIZMathUtility = m_cIZElement.Application
         ReDim dblMatrix(15)

         ' The two end connectors are created first, so they take indices 0 and 1, which
         ' UpdateConnectors relies on; their matrices here are placeholders until UpdateConnectors
         ' sets real transforms.
         If cIZConnMgr.GetConnectorsCount() < 2 Then
            Dim cIZMatrix As ZMathMatrix = cIZMathUtility.CreateMathMatrix(dblMatrix)
            cIZConnMgr.CreateConnector(eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N", cIZMatrix)
            cIZMatrix = cIZMathUtility.CreateMathMatrix(dblMatrix)
            cIZConnMgr.CreateConnector(eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N", cIZMatrix)
         End If

         ' With no stored attachment matrices, four B connectors are made only when the start is
         ' square and four T connectors only when the end is square.
         If Not Me.AreAttachmentAttrStored() Then
            If m_dStartTaperAngle = 0 Then
               For K As Integer = 1 To 4
                  If Not ConnectorExist(cIZConnMgr, "B" & K) Then
                     Dim cIZMatrix As ZMathMatrix = cIZMathUtility.CreateMathMatrix(dblMatrix)
                     cIZConnMgr.CreateConnector(eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N (B" & K & ")", cIZMatrix)
                  End If
               Next
            End If
            If m_dEndTaperAngle = 0 Then
               For K As Integer = 1 To 4
                  If Not ConnectorExist(cIZConnMgr, "T" & K) Then
                     Dim cIZMatrix As ZMathMatrix = cIZMathUtility.CreateMathMatrix(dblMatrix)
                     cIZConnMgr.CreateConnector(eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N (T" & K & ")", cIZMatrix)
                  End If
               Next
            End If
         Else
            Me.CreateAttachPointsReadingAttr(cIZConnMgr)
         End If

         UpdateConnectors()

      Else
         Dim cIZConnMgr As IZConnectorMgr = m_cIZElement
         If cIZConnMgr.GetConnectorsCount() > 0 Then
            For K As Integer = cIZConnMgr.GetConnectorsCount() - 1 To 0 Step -1
               Try
                  cIZConnMgr.RemoveConnectorByIndex(0)
               Catch ex As Exception
               End Try
            Next

            ' The part is shifted 0.1 up and 0.1 back with a behaviour variable changed in
            ' between, so the net position is unchanged.
            If m_objShapePart.Components(CType(25, EyeShapeComponentTypes)).count > 0 Then
               Dim objBehavior As Object = m_objShapePart.Components(CType(25, EyeShapeComponentTypes)).Item(1)
               objBehavior.Variable(CType(1, EyeBehaviorComponentVariables)).Value = CType(3, EyeMoveBehaviorTypes)
               m_objShapePart.update()
               m_objShapePart.shift(0, 0, 0.1, True)
               objBehavior.Variable(CType(1, EyeBehaviorComponentVariables)).Value = CType(1, EyeMoveBehaviorTypes)
               m_objShapePart.shift(0, 0, -0.1, True)
            End If
         End If
      End If

      m_objShapePart.update()

   End Sub

   ''' <summary>
   ''' Matches by prefix "IPROSteels_N (" followed by the given name, so "B1" finds "IPROSteels_N
   ''' (B1)".
   ''' </summary>
   Private Function ConnectorExist(ByVal cIZConnMgr As IZConnectorMgr, ByVal strNameToSearch As String) As Boolean

      Dim bFound As Boolean = False

      For K As Integer = 0 To cIZConnMgr.GetConnectorsCount() - 1
         Dim strName As String = cIZConnMgr.GetConnectorNameByIndex(K)
         If strName.StartsWith("IPROSteels_N (" & strNameToSearch) Then
            bFound = True
            Exit For
         End If
      Next

      Return bFound
   End Function

   ''' <summary>
   ''' Places connectors 0 and 1 at the start and end matrices, then places or removes lateral
   ''' connectors per end depending on taper, or reuses stored attachment matrices when that
   ''' attribute set exists.
   ''' </summary>
   Private Sub UpdateConnectors()

      m_objShapePart.update()

      If m_cIZElement Is Nothing Then m_cIZElement = UTILS.XformShapeToIZElement(m_objShapePart)

      Dim cIZConnMgr As IZConnectorMgr = m_cIZElement
      Dim cIZMathUtility As IZMathUtility = m_cIZElement.Application

      Dim cIZStartMatrix As ZMathMatrix = getStartPointMatrix()
      Dim iConnId As Integer = cIZConnMgr.GetConnectorIdByIndex(0)
      ' Expects at least two connectors; CreateAttachPoints ensures the end pair is created first.
      cIZConnMgr.SetConnectorTransform(iConnId, cIZStartMatrix)

      Dim cIZEndMatrix As ZMathMatrix = getEndPointMatrix()
      iConnId = cIZConnMgr.GetConnectorIdByIndex(1)
      cIZConnMgr.SetConnectorTransform(iConnId, cIZEndMatrix)

      If Not Me.AreAttachmentAttrStored() Then

         If m_dStartTaperAngle = 0 Then
            ' Lateral matrices are numbered by the order in which the B connectors are found,
            ' starting at 1, not by the number in their names.
            Dim iIdx As Integer = 1
            For K As Integer = 0 To cIZConnMgr.GetConnectorsCount() - 1
               Dim strName As String = cIZConnMgr.GetConnectorNameByIndex(K)
               If strName.StartsWith("IPROSteels_N (B") Then
                  iConnId = cIZConnMgr.GetConnectorIdByIndex(K)
                  Dim cIZMatrix As ZMathMatrix = getBottomLatMatrix(iIdx)
                  cIZConnMgr.SetConnectorTransform(iConnId, cIZMatrix)
                  iIdx += 1
               End If
            Next
         Else
            ' A tapered start gets no bottom lateral connectors; removal runs backwards so the
            ' remaining indices stay valid.
            For K As Integer = cIZConnMgr.GetConnectorsCount() - 1 To 0 Step -1
               Dim strName As String = cIZConnMgr.GetConnectorNameByIndex(K)
               If strName.StartsWith("IPROSteels_N (B") Then cIZConnMgr.RemoveConnectorByIndex(K)
            Next
         End If

         If m_dEndTaperAngle = 0 Then
            Dim iIdx As Integer = 1
            For K As Integer = 0 To cIZConnMgr.GetConnectorsCount() - 1
               Dim strName As String = cIZConnMgr.GetConnectorNameByIndex(K)
               If strName.StartsWith("IPROSteels_N (T") Then
                  iConnId = cIZConnMgr.GetConnectorIdByIndex(K)
                  Dim cIZMatrix As ZMathMatrix = getTopLatMatrix(iIdx)
                  cIZConnMgr.SetConnectorTransform(iConnId, cIZMatrix)
                  iIdx += 1
               End If
            Next
         Else
            ' Same as for the bottom: a tapered end removes all T connectors, scanning from the
            ' last index.
            For K As Integer = cIZConnMgr.GetConnectorsCount() - 1 To 0 Step -1
               Dim strName As String = cIZConnMgr.GetConnectorNameByIndex(K)
               If strName.StartsWith("IPROSteels_N (T") Then cIZConnMgr.RemoveConnectorByIndex(K)
            Next
         End If

      Else
         Me.UpdateAttachPointsReadingAttr(cIZConnMgr)
      End If

   End Sub

   ''' <summary>
   ''' Shifts this shape's anchor by half the size difference between two I-shapes when a placement
   ''' attaches to a start or end point; the index pair selects the axis and sign.
   ''' </summary>
   Private Sub SetAnchorPosition(ByVal objMasterShape As Object, ByVal objSlaveShape As Object, ByVal cPlacement As Placement)

      If cPlacement.AttachedToStart Or cPlacement.AttachedToEnd Then
         Debug.Print("Punto su Profilato esistente " & cPlacement.OverDropAttachPointIndex)
         Debug.Print("Punto su Profilato inserito  " & cPlacement.LandingAttachPointIndex)
         Debug.Print("")

         Dim objMasterIShape As Object = m_cIShapeList.Item(0)
         Dim objSlaveIShape As Object = Me.GetIShapeSteel(objMasterShape)

         ' Does nothing when either I-shape cannot be found.
         If objSlaveIShape Is Nothing Or objMasterIShape Is Nothing Then Exit Sub

         Dim t_dblMaster_W As Double
         Dim t_dblMaster_H As Double
         Dim t_dblMaster_L As Double

         Dim t_dblSlave_W As Double
         Dim t_dblSlave_H As Double
         Dim t_dblSlave_L As Double

         GetSizeBox(objMasterIShape, t_dblMaster_L, t_dblMaster_W, t_dblMaster_H)
         GetSizeBox(objSlaveIShape, t_dblSlave_L, t_dblSlave_W, t_dblSlave_H)

         'al momento l'attaccamento avviene solo tra I-shape, quindi solo con 9 punti di attach,
         'di cui 5 punti posizioni superiore e 4 punti inferiori. Per adesso trascuro i casi con punto di attacco non I-shape.

         If cPlacement.LandingAttachPointIndex = 0 Then
            Select Case cPlacement.OverDropAttachPointIndex
               'TOP
               Case 2
                  ' e.g. slave length 200 and master length 160 give +20 on X for index 2 and -20
                  ' for index 4.
                  UTILS.SetShapeAnchorPositionX(m_objShapePart, (t_dblSlave_L - t_dblMaster_L) / 2)
               Case 3
                  UTILS.SetShapeAnchorPositionY(m_objShapePart, (t_dblSlave_W - t_dblMaster_W) / 2)

               'BOTTOM
               Case 4
                  UTILS.SetShapeAnchorPositionX(m_objShapePart, -(t_dblSlave_L - t_dblMaster_L) / 2)
               Case 5
                  UTILS.SetShapeAnchorPositionY(m_objShapePart, -(t_dblSlave_W - t_dblMaster_W) / 2)

               'LEFT
               Case 6
                  UTILS.SetShapeAnchorPositionX(m_objShapePart, -(t_dblSlave_L - t_dblMaster_L) / 2)
               Case 7
                  UTILS.SetShapeAnchorPositionY(m_objShapePart, -(t_dblSlave_W - t_dblMaster_W) / 2)

               'RIGHT
               Case 8
                  UTILS.SetShapeAnchorPositionX(m_objShapePart, (t_dblSlave_L - t_dblMaster_L) / 2)
               Case 9
                  UTILS.SetShapeAnchorPositionY(m_objShapePart, (t_dblSlave_W - t_dblMaster_W) / 2)
            End Select
         End If

         ' Over-drop index 0 or 1 sets Z to half the slave length for landing 2 or 4, or half the
         ' slave width for 3 or 5.
         If cPlacement.OverDropAttachPointIndex = 0 Then
            Select Case cPlacement.LandingAttachPointIndex
               ' TOP o BOTTOM
               Case 2, 4
                  UTILS.SetShapeAnchorPositionZ(m_objShapePart, t_dblSlave_L / 2)
               ' LEFT o RIGHT
               Case 3, 5
                  UTILS.SetShapeAnchorPositionZ(m_objShapePart, t_dblSlave_W / 2)
            End Select
         End If

         If cPlacement.OverDropAttachPointIndex = 1 Then
            Select Case cPlacement.LandingAttachPointIndex

               ' TOP o BOTTOM
               Case 2, 4
                  UTILS.SetShapeAnchorPositionZ(m_objShapePart, t_dblSlave_L / 2)
               ' LEFT o RIGHT
               Case 3, 5
                  UTILS.SetShapeAnchorPositionZ(m_objShapePart, t_dblSlave_W / 2)
            End Select

         End If
      End If
   End Sub

   ''' <summary>
   ''' Largest sizebox height among unsuppressed plain I-shapes, e.g. 1000 unsuppressed and 1500
   ''' suppressed give 1000; 0 when none qualifies.
   ''' </summary>
   Public Function getSizeboxLenghtOfComponent() As Double

      Dim dblLenMax As Double = 0

      'qui prende IShape figlio del gruppo ShapeI
      For K As Integer = 0 To m_cIShapeList.Count - 1
         Dim objShapeI As Object = m_cIShapeList.Item(K)
         If objShapeI.suppressed = False And objShapeI.type = EyeShapeTypes.eyeShape Then
            Dim dblLen As Double
            Dim objCompSizebox As Object = objShapeI.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
            dblLen = objCompSizebox.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value

            If dblLen > dblLenMax Then
               dblLenMax = dblLen
            End If
         End If
      Next

      Return dblLenMax
   End Function


   ''' <summary>
   ''' First unsuppressed plain I-shape whose name starts with "_", or "" when none matches.
   ''' </summary>
   Public Function getActiveIShapeName() As String

      Dim strActiveIShapeName As String = ""
      For K As Integer = 0 To m_cIShapeList.Count - 1
         Dim objShapeI As Object = m_cIShapeList.Item(K)
         If objShapeI.suppressed = False And objShapeI.type = EyeShapeTypes.eyeShape Then
            If objShapeI.name.StartsWith("_") Then

               strActiveIShapeName = objShapeI.name
               Exit For
            End If
         End If
      Next

      Return strActiveIShapeName
   End Function
   ''' <summary>
   ''' Applies the active I-shape choice to every matching steel under this part's parent, walking
   ''' it recursively.
   ''' </summary>
   Public Sub ApplyConfigToAssembly()

      Dim cIZElementGroup As IZElement = m_cIZElement.GetParent()

      If cIZElementGroup.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
         ElaborateConfig(cIZElementGroup, True)
      Else
         ElaborateConfig(cIZElementGroup, False)

      End If
   End Sub

   ''' <summary>
   ''' Walks every top-level element of the active document.
   ''' </summary>
   Public Sub ApplyConfigToScene()

      Dim cIZSceneDoc As IZSceneDoc = m_cIZElement.Application.ActiveDoc

      Dim cElement As IZElement = cIZSceneDoc.GetFirstChild

      Do Until cElement Is Nothing

         ElaborateConfig(cElement, True)
         cElement = cIZSceneDoc.GetNextChild

      Loop

   End Sub


   ''' <summary>
   ''' Prefers the length stored in double variable 5; when that is 0 it falls back to the length
   ''' custom property.
   ''' </summary>
   Private Function getPreviousLength(ByVal objShapePart As Object, ByVal cIZElement As IZElement) As Double
      Dim dblPrevLen As Double = 0

      If (objShapePart.Components(EyeShapeComponentTypes.eyeVariableComponent).Count > 0) Then
         Dim objCompoIPRO As Object = objShapePart.Components(EyeShapeComponentTypes.eyeVariableComponent).Item(1)
         dblPrevLen = objCompoIPRO.Variable(EyeVariableComponentVariables.eyeVariableDoubleVariable, 5).Value
      End If
      If dblPrevLen = 0 Then dblPrevLen = getPreviousLenInCustomData(cIZElement)
      Return dblPrevLen
   End Function
   ''' <summary>
   ''' For each part with the same group and model, unsuppresses only the "_" I-shape named
   ''' m_strActiveIShapeName, gives it the previous length when positive, and suppresses the other
   ''' "_" I-shapes; assemblies and unknown elements are walked recursively.
   ''' </summary>
   Private Sub ElaborateConfig(ByVal cIZElement As IZElement, ByVal bElaborateAssemblies As Boolean)

      If cIZElement.Type = eZElementType.Z_ELEMENT_PART Then

         Dim objTShape As Object = UTILS.XformIZElementToTShape(m_objShapePart.Page, cIZElement)
         Dim objIPart As Object = objTShape.instanceshape
         Debug.Print(objIPart.name)
         If UTILS.isAnIronPROSteel(objIPart) Then
            If VerifyCustomSteel(objIPart) Then

               Dim objShapeI As Object = Nothing
               Dim dblPrevLen As Double = getPreviousLength(objIPart, cIZElement)

               ' Shapes in the group are indexed from 1; an error on one shape skips only that
               ' shape.
               For K As Integer = 1 To objIPart.components(EyeShapeComponentTypes.eyeShapeGroupComponent).Item(1).Shapes.count()
                  Try
                     objShapeI = objIPart.components(EyeShapeComponentTypes.eyeShapeGroupComponent).Item(1).Shapes.item(K)
                     If objShapeI.type = EyeShapeTypes.eyeShape Then
                        Dim strTMP As String = objShapeI.name.ToString
                        If strTMP.StartsWith("_") Then
                           If strTMP = m_strActiveIShapeName Then
                              objShapeI.suppressed = False
                              If dblPrevLen > 0 Then
                                 Dim objSizeboxComponent As Object = objShapeI.Components(EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
                                 objSizeboxComponent.Variable(EyeSizeboxComponentVariables.eyeSizeboxHeightVariable).Value = dblPrevLen
                                 objShapeI.update()
                              End If
                           Else
                              objShapeI.suppressed = True
                           End If
                        End If
                     End If
                  Catch ex As Exception
                  End Try
               Next

               objIPart.update()
            End If

         End If

      ElseIf cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or _
             cIZElement.Type = eZElementType.Z_ELEMENT_UNKNOWN Then
         Dim cElement As IZElement = cIZElement.GetFirstChild
         Do Until cElement Is Nothing
            ElaborateConfig(cElement, bElaborateAssemblies)
            cElement = cIZElement.GetNextChild
         Loop

      End If

      ' Runs after every call, so a recursive walk updates the page once per element visited.
      m_objShapePart.page.update()

   End Sub


   ''' <summary>
   ''' True only when both group (string 11) and model (string 10) equal this object's values.
   ''' </summary>
   Private Function VerifyCustomSteel(ByVal objShape As Object) As Boolean

      Dim objCompoIPRO As Object
      VerifyCustomSteel = False


      If objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
         objCompoIPRO = objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Item(1)
         If m_strGroupName = objCompoIPRO.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 11).Value Then
            If m_strProfileModelName = objCompoIPRO.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 10).Value Then
               VerifyCustomSteel = True
            End If
         End If
      End If

   End Function


   ''' <summary>
   ''' True when the "IPROSteelC_Attachments" set exists; a failed lookup counts as not stored.
   ''' </summary>
   Private Function AreAttachmentAttrStored() As Boolean

      Dim cIZAttributeSet As IZAttributeSet = Nothing
      AreAttachmentAttrStored = False

      Try
         cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROSteelC_Attachments")
      Catch e As Exception
      End Try

      If Not cIZAttributeSet Is Nothing Then
         AreAttachmentAttrStored = True
      End If

   End Function

   Private Sub RemoveAttachmentAttrStored()

      Dim cIZAttributeSet As IZAttributeSet = Nothing

      Try
         m_cIZElement.AttributeMgr.RemoveAttributeSet( _
                                          "IPROSteelC_Attachments")
      Catch e As Exception
      End Try

   End Sub

   ''' <summary>
   ''' Replaces the attachment set's contents with one "Point_J" attribute per connector, holding
   ''' the 16 matrix values joined by ";" with dot decimals.
   ''' </summary>
   Private Sub StoreAttachmentAttr(ByVal cIZConnMgr As IZConnectorMgr)


      Dim cIZAttributeSet As IZAttributeSet = Nothing

      Try
         cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet( _
                                            "IPROSteelC_Attachments")
      Catch e As Exception
      End Try

      If cIZAttributeSet Is Nothing Then
         cIZAttributeSet = m_cIZElement.AttributeMgr.CreateAttributeSet( _
                                                  "IPROSteelC_Attachments")
      End If

      If Not cIZAttributeSet Is Nothing Then
         Dim iAttValnum As Integer = cIZAttributeSet.Count
         ' Deleted from the last index down so that earlier indices stay valid.
         For iAttVal = iAttValnum To 1 Step -1
            Debug.Print(cIZAttributeSet.Item(iAttVal).AttributeName)
            cIZAttributeSet.Delete(cIZAttributeSet.Item(iAttVal).AttributeName)
         Next
      End If

      For J As Integer = 0 To cIZConnMgr.GetConnectorsCount() - 1


         Dim cIZMatrixTemp As IZMathMatrix
         cIZMatrixTemp = cIZConnMgr.GetConnectorTransformByIndex(J)

         Dim strMat As String = ""
         For k As Integer = 0 To cIZMatrixTemp.Data.length - 1
            ' Each value ends with ";", so 16 values split into 17 parts later; readers use only
            ' the first 16.
            strMat = strMat & (cIZMatrixTemp.Data(k).ToString.Replace(",", ".") & ";")
         Next

         cIZAttributeSet.Add("Point_" & J, strMat, True)
      Next
   End Sub

   ''' <summary>
   ''' Creates lateral connectors from stored matrices: attribute n becomes "IPROSteels_N (Bn)" if
   ''' the start is square and "(Tn)" if the end is square, both with the same matrix.
   ''' </summary>
   Private Sub CreateAttachPointsReadingAttr(ByVal cIZConnMgr As IZConnectorMgr)

      Dim cIZAttributeSet As IZAttributeSet = Nothing
      Try
         cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet( _
                            "IPROSteelC_Attachments")
      Catch e As Exception
      End Try

      If Not cIZAttributeSet Is Nothing Then
         Dim iAttValnum As Integer = cIZAttributeSet.Count
         '
         For iAttVal = 1 To iAttValnum

            Debug.Print(cIZAttributeSet.Item(iAttVal).AttributeName)

            Dim cIZAttribute As IZAttribute = cIZAttributeSet.Item(iAttVal)
            Dim DblTemplArray(15) As Double

            ' Mod 20150902
            Dim strArray() As String = CType(cIZAttribute.AttributeValue, String).Split(";")
            For M As Integer = 0 To 15
               ' Val reads text with a dot decimal point, which matches the dot that
               ' StoreAttachmentAttr always writes.
               DblTemplArray(M) = Val(strArray(M))
            Next


            Try

               Dim cIZMathUtility As IZMathUtility = m_cIZElement.Application
               Dim cIZMatrixTemp As ZMathMatrix
               cIZMatrixTemp = cIZMathUtility.CreateMathMatrix(DblTemplArray)
               If m_dStartTaperAngle = 0 Then
                  cIZConnMgr.CreateConnector(eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N (B" & iAttVal & ")", cIZMatrixTemp)
               End If
               If m_dEndTaperAngle = 0 Then
                  cIZConnMgr.CreateConnector(eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N (T" & iAttVal & ")", cIZMatrixTemp)
               End If
            Catch ex As Exception
            End Try
         Next
      End If
   End Sub

   ''' <summary>
   ''' Repositions stored lateral connectors relative to the first I-shape: a bottom connector gets
   ''' stored Z plus the I-shape's Z, a top connector gets the I-shape's top minus stored Z.
   ''' </summary>
   Private Sub UpdateAttachPointsReadingAttr(ByVal cIZConnMgr As IZConnectorMgr)

      Dim cIZAttributeSet As IZAttributeSet = Nothing

      Try
         cIZAttributeSet = m_cIZElement.AttributeMgr.GetAttributeSet( _
                            "IPROSteelC_Attachments")
      Catch ex As Exception

      End Try

      If Not cIZAttributeSet Is Nothing Then


         ' Aggiunto il 20151209 al fine di regolare la posizione 
         ' Originale degli ATTACH-POINT.
         Dim objShape As Object = m_cIShapeList(0)
         Dim iL As Double = 0
         Dim iW As Double = 0
         Dim iH As Double = 0
         Dim iX As Double = 0
         Dim iY As Double = 0
         Dim iZ As Double = 0

         GetSizeBox(objShape, iL, iW, iH)
         UTILS.GetShapePosition(objShape, iX, iY, iZ)

         Dim iAttValnum As Integer = cIZAttributeSet.Count

         For iAttVal = 1 To iAttValnum

            Debug.Print(cIZAttributeSet.Item(iAttVal).AttributeName)

            Dim cIZAttribute As IZAttribute = cIZAttributeSet.Item(iAttVal)
            Dim DblTemplArray(15) As Double
            Dim strArray() As String = CType(cIZAttribute.AttributeValue, String).Split(";")
            For M As Integer = 0 To 15
               DblTemplArray(M) = Val(strArray(M))
            Next


            Try
               Dim X As Double
               Dim Y As Double
               Dim Z As Double
               Dim cIZMathUtility As IZMathUtility = m_cIZElement.Application
               Dim cIZMatrixTemp As ZMathMatrix
               cIZMatrixTemp = cIZMathUtility.CreateMathMatrix(DblTemplArray)
               cIZMatrixTemp.GetTranslation(X, Y, Z)

               Dim iZPosition As Object = Z + UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, iZ, ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER)
               ' e.g. stored Z 10, I-shape at Z 0 with height 1000 (in millimetres) give bottom Z
               ' 10 and top Z 990.
               Dim iZPos2 As Object = UTILS.ConvertFromPageUnitToUnit(m_objShapePart.page, (iZ + iH), ICAOCommon.UnitUtils.ICUnit.ICUN_MILLIMETER) - Z


               ' Element 14 of the data array is replaced with the new Z before the matrix is
               ' rebuilt.
               DblTemplArray(14) = Convert.ToDouble(iZPosition)

               cIZMatrixTemp = cIZMathUtility.CreateMathMatrix(DblTemplArray)

               Dim iIndexBottomConn As Integer = UTILS.GetConnectorIndexByName(m_cIZElement, "IPROSteels_N (B" & iAttVal & ")")
               ' A connector that is not found gives a negative index and is skipped, e.g. B
               ' connectors removed for a tapered start.
               If iIndexBottomConn >= 0 Then cIZConnMgr.SetConnectorTransformByIndex(iIndexBottomConn, cIZMatrixTemp)

               DblTemplArray(14) = Convert.ToDouble(iZPos2)

               cIZMatrixTemp = cIZMathUtility.CreateMathMatrix(DblTemplArray)

               Dim iIndexTopConn As Integer = UTILS.GetConnectorIndexByName(m_cIZElement, "IPROSteels_N (T" & iAttVal & ")")
               If iIndexTopConn >= 0 Then cIZConnMgr.SetConnectorTransformByIndex(iIndexTopConn, cIZMatrixTemp)
            Catch ex As Exception
            End Try
         Next
      End If
   End Sub

End Class
