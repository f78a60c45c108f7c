' Serves as the drag-drop and double-click handler that places library files as elements in the
' active scene. OnDragDropInsertElement, OnDragDropCreateCatalogEntry, DropHook and DblClick each
' find the host application object, stop if a dialog is already open or the licence check fails,
' and copy the drop's page, parent shape, position, rotation and nearest master connector into the
' m_ fields. They then open dlgInsert, which gets Me and works through InsertElement,
' ReplaceElement, CreateCatalogEntry and the attachment methods, so those methods depend on fields
' that an entry point has already set. Data that must stay with a shape goes into its first
' variable component: triName slot 2 holds the library path, triNumber slot 2 the proxy flag, and
' triNumber slots 3 to 5 the master element ID and the master and slave connector indexes.
Imports IPROMain
Imports ICAOCommon
Imports System.IO
Imports System.Runtime.InteropServices
Imports IPROInsert.SetConnector
Imports IPROGetICOpenDialogs
Imports interop.ICApiIronCAD
Imports IronCADCOMInterop
''' <summary>
''' CLASS_ID repeats this Guid in braces and is written onto every inserted shape with
''' SetShapeBehavior, so the two strings must stay identical.
''' </summary>
<System.Runtime.InteropServices.ProgId("IPROInsert.IPROInsert"), _
System.Runtime.InteropServices.Guid("BEE030EB-1C35-4778-831C-62D5E864DAD4"), _
System.Runtime.InteropServices.ClassInterface(ClassInterfaceType.None)> _
Public Class IPROInsert

    'local variable(s) to hold property value(s)
    Private m_cIZBase As IZBaseApp    'local copy
    ''' <summary>
    ''' Copied from the hook's RightButtonDown in ShowInsertDialog.
    ''' </summary>
    Private m_bDropRight As Boolean
    ''' <summary>
    ''' Rotation angle that goes with the axis in m_cVecRotation; the pair is passed as one unit to
    ''' SetShapeRotation and filled as one unit by GetShapeRotation or setPositionOnFace.
    ''' </summary>
    Private m_dRotAngle As Double
    ''' <summary>
    ''' Page of the current drop or double-click; used to turn elements into shapes, to build the
    ''' proxy shape and to give UnitUtils its page units.
    ''' </summary>
    Private m_objPage As Object
    ''' <summary>
    ''' Element being inserted, edited or replaced (the slave side of an attachment); InsertElement
    ''' overwrites it with the newly created element.
    ''' </summary>
    Private m_cIZElement As IZElement
    ''' <summary>
    ''' Library file path. DropHook fills it from a proxy shape, DblClick from the shape's variable
    ''' component, and either one replaces it with the external link path when the element is
    ''' linked.
    ''' </summary>
    Private m_strFileName As String
    ''' <summary>
    ''' True only when GetExternallyLinkedInfo returned a non-empty path for m_cIZElement.
    ''' </summary>
    Private m_bIsLinked As Boolean
    ''' <summary>
    ''' Element under the drop that owns the master connector; Nothing when the drop hit no part or
    ''' the lookup failed.
    ''' </summary>
    Private m_cIZElementOverDrop As IZElement
    ''' <summary>
    ''' Index of the chosen master connector; -1 means none, and InsertElement tries an attachment
    ''' only when it is 0 or more.
    ''' </summary>
    Private m_iIdxOverDropAttachPoint As Integer
    ''' <summary>
    ''' Index of the chosen slave connector on m_cIZElement; -1 lets InsertElement pick one with
    ''' GetClosedAttachment.
    ''' </summary>
    Private m_iIdxSlaveAttachPoint As Integer
    ''' <summary>
    ''' Shape that receives the new element. InsertElement reads its systemid: 0 means import at
    ''' scene level, and any other value means add as a child of that shape's assembly.
    ''' </summary>
    Private m_objShapeParent As Object
    ''' <summary>
    ''' Insertion position in page units; VerifyAttachments and GetClosedAttachment also use it as
    ''' the reference point for nearest-connector distances.
    ''' </summary>
    Private m_cVecPosition As ICVector4d
    ''' <summary>
    ''' Rotation axis stored in X, Y and Z; the angle is kept separately in m_dRotAngle.
    ''' </summary>
    Private m_cVecRotation As ICVector4d
    ''' <summary>
    ''' Unit normal of the face that was hit; set only by setPositionOnFace.
    ''' </summary>
    Private m_cVecNormal As ICVector4d
    ''' <summary>
    ''' Position first computed for a face drop; later edits to m_cVecPosition do not change it.
    ''' </summary>
    Private m_cVecInitialPosition As ICVector4d
    ''' <summary>
    ''' Fastener parent transform taken from the hook, with its translation row converted to page
    ''' units by GetMatrix4dFromArray.
    ''' </summary>
    Private m_cMtrxParent As ICMatrix4d

    Private Const CLASS_ID As String = "{BEE030EB-1C35-4778-831C-62D5E864DAD4}"

    ''' <summary>
    ''' These read-only accessors let dlgInsert read the host app, page, element and link state that
    ''' an entry point captured before opening it.
    ''' </summary>
    Public ReadOnly Property IZBase() As IZBaseApp
        Get
            IZBase = m_cIZBase
        End Get
    End Property

    Public ReadOnly Property Page() As Object
        Get
            Page = m_objPage
        End Get
    End Property

    Public ReadOnly Property IZElement() As IZElement
        Get
            IZElement = m_cIZElement
        End Get
    End Property

    Public ReadOnly Property IsLinked() As Boolean
        Get
            IsLinked = m_bIsLinked
        End Get
    End Property

    ''' <summary>
    ''' Entry point for making a catalog entry from a drop. The guard steps are the same as in the
    ''' other entry points, and it ends in ShowCatalogEntryDialog only when a licence is found.
    ''' </summary>
    Public Sub OnDragDropCreateCatalogEntry(ByVal pDragDropHook As Object)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lLicenseFromFile As Long
        Dim lConversionNumber As Long
        Dim bLicense As Boolean
        Dim objICapp As Object
        Dim lProcessID As Integer
        Dim cGetICOpenWindows As GetICOpenWindows
        Dim hWndOpenDialogs As Integer

        bLicense = False
        objICapp = pDragDropHook.application
        m_cIZBase = Nothing
        Try
            ' Exceptions are swallowed so that the second property can be tried; GetProcessID
            ' below needs one of the two to succeed.
            m_cIZBase = objICapp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBase Is Nothing Then
                m_cIZBase = objICapp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        '
        'Check if any dialog from IPRO Insert is open. The user can switch from an app to another 
        'App and exit the dialog open by mistake leaving ICad disabled. In that case we need to prevent
        'IPRO from opening another dialog. This prevent also multiple inserts being createded by the user
        lProcessID = m_cIZBase.GetProcessID
        cGetICOpenWindows = New GetICOpenWindows
        ' The host process ID picks which windows are checked, and a False result means a dialog
        ' from this add-in is still open, so nothing more happens.
        hWndOpenDialogs = cGetICOpenWindows.AreAllDialogsClosed(lProcessID)
        If hWndOpenDialogs = False Then
            Exit Sub
        End If
        'Check License
        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROLic.LicenseAddinType.LicenseAddin_IronPRO
                    bLicense = True
                Case IPROLic.LicenseAddinType.LicenseAddin_FreeVersion
                    bLicense = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lLicenseFromFile = cIPROLic.verifyLicense(GetAppFolder & _
                                                       "\IronPROXT.lic", "", lConversionNumber)
            If (lLicenseFromFile - lConversionNumber) = 15061985 Then
                bLicense = True
            Else
                bLicense = False
            End If
        End If
        If bLicense = False Then Exit Sub
        ' Reached only after both the open-dialog check and the licence check pass.
        ShowCatalogEntryDialog(pDragDropHook)
    End Sub

    ''' <summary>The catalogue entry dialog that follows a passed licence check.</summary>
    Friend Sub ShowCatalogEntryDialog(ByVal pDragDropHook As Object)
        Dim objICapp As Object
        '
        Dim cdlgIPROInsert As New dlgInsert
        '
        ' obtenir informations depuis ICad
        '
        objICapp = pDragDropHook.application
        ' Stored so that CreateCatalogEntry, which the dialog may call later, can build its proxy
        ' shape on this page.
        m_objPage = pDragDropHook.Page
        '
        'Cree un wrapper hwnd pour conserver hwnd proprietaire
        '
        Dim hwnd As Integer
        hwnd = objICapp.hwnd
        ' The dialog is shown with the host's main window handle as its owner, so it stays tied to
        ' that window.
        Dim hwndwr As New Win32HWNDWrapper(hwnd)
        '
        cdlgIPROInsert.OnEdit = False
        ' Puts the dialog in catalog-entry mode and gives it Me, so it can reach
        ' CreateCatalogEntry and the captured state.
        cdlgIPROInsert.OpenToCreateCatalogEntry = True
        cdlgIPROInsert.IPROInsert = Me
        cdlgIPROInsert.Show(hwndwr)
    End Sub

    ''' <summary>
    ''' Entry point for inserting a library element. It also runs when DropHook recognises a proxy
    ''' shape, and by then DropHook has already set m_strFileName.
    ''' </summary>
    Public Sub OnDragDropInsertElement(ByVal pDragDropHook As Object)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lLicenseFromFile As Long
        Dim lConversionNumber As Long
        Dim bLicense As Boolean
        Dim objICapp As Object
        Dim lProcessID As Integer
        Dim cGetICOpenWindows As GetICOpenWindows
        Dim hWndOpenDialogs As Integer

        bLicense = False
        objICapp = pDragDropHook.application
        m_cIZBase = Nothing
        Try
            m_cIZBase = objICapp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBase Is Nothing Then
                m_cIZBase = objICapp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        '
        'Check if any dialog from IPRO Insert is open. The user can switch from an app to another 
        'App and exit the dialog open by mistake leaving ICad disabled. In that case we need to prevent
        'IPRO from opening another dialog. This prevent also multiple inserts being createded by the user
        lProcessID = m_cIZBase.GetProcessID
        cGetICOpenWindows = New GetICOpenWindows
        hWndOpenDialogs = cGetICOpenWindows.AreAllDialogsClosed(lProcessID)
        If hWndOpenDialogs = False Then
            Exit Sub
        End If
        'Check License
        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROLic.LicenseAddinType.LicenseAddin_IronPRO
                    bLicense = True
                Case IPROLic.LicenseAddinType.LicenseAddin_FreeVersion
                    bLicense = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lLicenseFromFile = cIPROLic.verifyLicense(GetAppFolder & _
                                                       "\IronPROXT.lic", "", lConversionNumber)
            If (lLicenseFromFile - lConversionNumber) = 15061985 Then
                bLicense = True
            Else
                bLicense = False
            End If
        End If
        If bLicense = False Then Exit Sub
        ' Placement is worked out only after the licence check, so a refused drop changes none of
        ' the position fields.
        ShowInsertDialog(pDragDropHook)
    End Sub

    ''' <summary>The drop's placement and the insert dialog that follow a passed licence check.</summary>
    Friend Sub ShowInsertDialog(ByVal pDragDropHook As Object)
        Dim objICapp As Object
        'Reset attributes before dialog is displayed
        m_cVecPosition = New ICVector4d
        ' New vectors on every call keep a previous drop's position or rotation from leaking into
        ' this one.
        m_cVecRotation = New ICVector4d
        m_cVecNormal = New ICVector4d
        m_cVecInitialPosition = New ICVector4d
        'Collect all information needed
        m_bDropRight = pDragDropHook.RightButtonDown

        ' obtenir informations depuis ICad
        '
        m_objPage = pDragDropHook.Page
        'Cette propriété renvoie l’objet TShape parent de la primitive du menu contextuel ou de la primitive
        'sélectionnée dans la zone de dessin. Si ces deux primitives sont sélectionnées simultanément dans
        'la zone de dessin, la propriété renvoie un objet TShape chargé de regrouper les primtives de tous les objets
        m_objShapeParent = pDragDropHook.Page.shape()
        '
        'Access to SelectedItems if more than one shape (with same parent) is selected
        If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
            'check if is a compound shape
            If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1).type = EyeShapeTypes.triGroupShape Then
                ' When the first selected shape is a group, it becomes the parent, replacing the
                ' page's shape.
                m_objShapeParent = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
            End If
        End If

        'Cette propriété retourne ou définit un tableau représentant les 12 éléments de la
        'matrice 3 x 4 des coordonnées d’objets pointés. Cette propriété est utilisée pour
        'réaliser des opérations mathématiques avec des matrices
        'this property dosen't work with compond shapes
        '
        Dim dFastenerParentMatrix(15) As Double
        m_cMtrxParent = New ICMatrix4d
        Try
            ' When GetFastenerParent succeeds it replaces the parent chosen above and fills the 16
            ' matrix values; when it throws, the earlier parent stays and the array keeps its
            ' default values.
            m_objShapeParent = pDragDropHook.GetFastenerParent(dFastenerParentMatrix)
        Catch ex As Exception
        End Try
        ' Built from whatever the array holds after the call above; setPositionOnFace uses it for
        ' face drops.
        m_cMtrxParent = GetMatrix4dFromArray(dFastenerParentMatrix, pDragDropHook.Page)
        '
        'Get the Position and orientation of DropHook
        If pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeFace Then
            ' A face hit takes X and Y from HitElement.PointX and PointY and Z from PickPointZ.
            ' setPositionOnFace then overwrites the position with a value computed from the pick
            ' point and the face normal.
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ
            'New method to obtain the rotation matrix to drop element on a face
            setPositionOnFace(pDragDropHook, m_cMtrxParent)
        ElseIf pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Or _
               pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeVertex Then
            ' Edge, vertex and all other hits take the first hit point as they are and get no
            ' rotation (a zero axis and a zero angle); both branches do the same thing.
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
            m_cVecRotation.SetPosition(0, 0, 0)
            m_dRotAngle = 0
        Else
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
            m_cVecRotation.SetPosition(0, 0, 0)
            m_dRotAngle = 0
        End If

        'Reset Master and Slave Attachment point
        m_cIZElementOverDrop = Nothing
        ' Cleared before the hit test so that a drop on empty space cannot keep a previous drop's
        ' master connector.
        m_iIdxOverDropAttachPoint = -1
        m_iIdxSlaveAttachPoint = -1
        'if drop on ground element will be None
        If pDragDropHook.HitElement IsNot Nothing Then
            Dim objHitPart As Object
            objHitPart = pDragDropHook.HitElement.part(True)
            If objHitPart IsNot Nothing Then
                ' Has to run after the position block, because it measures connector distances
                ' from m_cVecPosition.
                VerifyAttachments(objHitPart)
            End If
        End If

        Dim cdlgIPROInsert As New dlgInsert
        '
        objICapp = pDragDropHook.application
        '
        'Cree un wrapper hwnd pour conserver hwnd proprietaire
        '
        Dim hwnd As Integer
        hwnd = objICapp.hwnd
        Dim hwndwr As New Win32HWNDWrapper(hwnd)
        '
        cdlgIPROInsert.OnEdit = False
        ' m_strFileName was set by DropHook from the proxy shape, so the dialog opens on the
        ' library file that was dragged.
        cdlgIPROInsert.LibraryFileName = m_strFileName
        cdlgIPROInsert.IPROInsert = Me
        cdlgIPROInsert.Show(hwndwr)

    End Sub

    ''' <summary>
    ''' Handles a shape dropped into the scene. A proxy shape from a catalog entry is deleted and
    ''' replaced by a normal insert. Any other shape gets the guard checks, then its element,
    ''' attachment info and link state are recorded, and a one-shot timer is started.
    ''' </summary>
    Public Sub DropHook(ByVal objShape As Object, ByVal pDragDropHook As Object)
        'Check if drop is ipro compound shape is for Part
        If IsTempShape(objShape, m_strFileName) Then
            'delete shape
            Dim cSceneUtils As New SceneUtils
            ' Because m_strFileName is passed ByRef above, it now holds the library path stored in
            ' the proxy, and OnDragDropInsertElement passes that path to the dialog.
            Call cSceneUtils.DeleteShape(objShape)
            'insert element in page
            OnDragDropInsertElement(pDragDropHook)
            Exit Sub
        End If

        Dim cIPROLic As New IPROMain.IPROLic
        Dim lLicenseFromFile As Long
        Dim lConversionNumber As Long
        Dim bLicense As Boolean
        Dim objICapp As Object
        Dim lProcessID As Integer
        Dim cGetICOpenWindows As GetICOpenWindows
        Dim hWndOpenDialogs As Integer

        bLicense = False
        objICapp = objShape.application
        m_cIZBase = Nothing
        Try
            m_cIZBase = objICapp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBase Is Nothing Then
                m_cIZBase = objICapp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        '
        'Check if any dialog from IPRO Insert is open. The user can switch from an app to another 
        'App and exit the dialog open by mistake leaving ICad disabled. In that case we need to prevent
        'IPRO from opening another dialog. This prevent also multiple inserts being createded by the user
        lProcessID = m_cIZBase.GetProcessID
        cGetICOpenWindows = New GetICOpenWindows
        hWndOpenDialogs = cGetICOpenWindows.AreAllDialogsClosed(lProcessID)
        If hWndOpenDialogs = False Then
            'This will prevent that shape can be inserted before any dialog is open
            Dim cSceneUtils As New SceneUtils
            ' The dropped shape is removed so that it does not stay in the scene while another
            ' insert dialog is still pending.
            Call cSceneUtils.DeleteShape(objShape)
            Exit Sub
        End If
        'Check License
        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROLic.LicenseAddinType.LicenseAddin_IronPRO
                    bLicense = True
                Case IPROLic.LicenseAddinType.LicenseAddin_FreeVersion
                    bLicense = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lLicenseFromFile = cIPROLic.verifyLicense(GetAppFolder & _
                                                       "\IronPROXT.lic", "", lConversionNumber)
            If (lLicenseFromFile - lConversionNumber) = 15061985 Then
                bLicense = True
            Else
                bLicense = False
            End If
        End If
        If bLicense = False Then Exit Sub
        '
        ' obtenir nom de fichier de l’élément IronCAD standard
        '
        m_cIZElement = XformShapeToIZElement(objShape)
        'Reset Master and Slave Attachment point
        m_cIZElementOverDrop = Nothing
        m_iIdxOverDropAttachPoint = -1
        m_iIdxSlaveAttachPoint = -1
        ' Writes defaults first (element 0, indexes -1) so the shape always carries attachment
        ' slots, even when no part was hit.
        SetAttachmentInfo(objShape, 0, -1, -1)
        If pDragDropHook.HitElement IsNot Nothing Then
            Dim objHitPart As Object
            objHitPart = pDragDropHook.HitElement.part(True)
            If objHitPart IsNot Nothing Then
                VerifyAttachments(objHitPart)
                ' At this point the slave index is still -1, so the shape records only the master
                ' element and the nearest master connector.
                SetAttachmentInfo(objShape, m_cIZElementOverDrop.ID, m_iIdxOverDropAttachPoint, _
                                  m_iIdxSlaveAttachPoint)
            End If
        End If
        '
        'Verify if is linked external file
        m_bIsLinked = False
        ' Assemblies and parts are read through their own interfaces. A non-empty linked path
        ' replaces m_strFileName, and any exception leaves m_bIsLinked False.
        Try
            If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim zIZAssembly As IZAssembly = m_cIZElement
                Dim strFilename As String
                Dim bIsLinked As Boolean = True
                With zIZAssembly
                    strFilename = .GetExternallyLinkedInfo(bIsLinked)
                    If strFilename <> "" Then
                        m_strFileName = strFilename
                        m_bIsLinked = True
                    End If
                End With
            Else
                Dim zIZPart As IZPart = m_cIZElement
                Dim strFilename As String
                Dim bIsLinked As Boolean = True
                With zIZPart
                    strFilename = .GetExternallyLinkedInfo(bIsLinked)
                    If strFilename <> "" Then
                        m_strFileName = strFilename
                        m_bIsLinked = True
                    End If
                End With
            End If
        Catch ex As Exception

        End Try
        '
        ' Use timer to prevent haniging of icad when dialog is show (from drop event in ICad)
        '
        Dim eventTimer As New Timer
        ' The tick handler only turns the timer off, so it fires once, about 150 milliseconds
        ' after the drop.
        AddHandler eventTimer.Tick, New System.EventHandler(AddressOf OnTimedEvent)
        eventTimer.Interval = 150
        eventTimer.Enabled = True

    End Sub

    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As System.EventArgs)
        'Stop timer
        Dim mytimer As Timer = CType(source, Timer)
        mytimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Edit entry point for a double-clicked shape. It reads the stored library path and attachment
    ''' info, looks up the master element by its ID, reads the shape's current placement, and opens
    ''' dlgInsert in edit mode. Any exception in the main block means no dialog is shown.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lLicenseFromFile As Long
        Dim lConversionNumber As Long
        Dim bLicense As Boolean
        Dim objICapp As Object
        Dim lProcessID As Integer
        Dim cGetICOpenWindows As GetICOpenWindows
        Dim hWndOpenDialogs As Integer

        bLicense = False
        objICapp = objPart.application
        m_cIZBase = Nothing
        Try
            m_cIZBase = objICapp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBase Is Nothing Then
                m_cIZBase = objICapp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        '
        'Check if any dialog from IPRO Insert is open. The user can switch from an app to another 
        'App and exit the dialog open by mistake leaving ICad disabled. In that case we need to prevent
        'IPRO from opening another dialog. This prevent also multiple inserts being createded by the user
        lProcessID = m_cIZBase.GetProcessID
        cGetICOpenWindows = New GetICOpenWindows
        hWndOpenDialogs = cGetICOpenWindows.AreAllDialogsClosed(lProcessID)
        If hWndOpenDialogs = False Then
            Exit Sub
        End If
        'Check License
        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROLic.LicenseAddinType.LicenseAddin_IronPRO
                    bLicense = True
                Case IPROLic.LicenseAddinType.LicenseAddin_FreeVersion
                    bLicense = True
            End Select
        Else

            ' In this branch the licence class runs with SilentMode True; the drop handlers use
            ' False.
            cIPROLic.SilentMode = True
            lLicenseFromFile = cIPROLic.verifyLicense(GetAppFolder & _
                                                       "\IronPROXT.lic", "", lConversionNumber)
            If (lLicenseFromFile - lConversionNumber) = 15061985 Then
                bLicense = True
            Else
                bLicense = False
            End If
        End If

        '
        Try
            '
            ' obtenir nomchemin d'accès et nom de fichier de l’élément IronCAD standard
            '
            'reset part attributes
            m_cIZElement = XformShapeToIZElement(objPart)
            ' Returns an empty string when the shape has no variable component; a linked path
            ' found below replaces it.
            m_strFileName = GetLibraryPathName(objPart)

            Dim iMasterElementId As Integer = 0
            'Get index of attach selected in Master part
            GetAttachmentInfo(objPart, iMasterElementId, m_iIdxOverDropAttachPoint, _
                              m_iIdxSlaveAttachPoint)
            m_cIZElementOverDrop = Nothing
            'Get IZElement of Master Part
            If iMasterElementId > 0 Then
                Try
                    Dim zIZScene As IZSceneDoc = CType(m_cIZBase.ActiveDoc, IZSceneDoc)
                    Dim zIZSceneUtil As IZSceneDocUtility = CType(zIZScene, IZSceneDocUtility)
                    ' On failure, m_cIZElementOverDrop stays Nothing.
                    m_cIZElementOverDrop = zIZSceneUtil.GetElementById(iMasterElementId)
                    System.Diagnostics.Debug.Print(m_cIZElementOverDrop.Name)
                Catch ex As Exception
                End Try
            End If
            'Clean part for matrix and translation
            Dim cSceneShapeUtils As New SceneUtils
            ' DblClick gets the parent from SceneUtils rather than from a hook, because no drop
            ' hook exists on a double-click.
            m_objShapeParent = cSceneShapeUtils.GetShapeParent(objPart)
            m_objPage = objPart.page

            '
            'Verify if is linsked external file
            m_bIsLinked = False
            Try
                If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim zIZAssembly As IZAssembly = m_cIZElement
                    Dim strFilename As String
                    Dim bIsLinked As Boolean = True
                    With zIZAssembly
                        strFilename = .GetExternallyLinkedInfo(bIsLinked)
                        If strFilename <> "" Then
                            m_strFileName = strFilename
                            m_bIsLinked = True
                        End If
                    End With
                Else
                    Dim zIZPart As IZPart = m_cIZElement
                    Dim strFilename As String
                    Dim bIsLinked As Boolean = True
                    With zIZPart
                        strFilename = .GetExternallyLinkedInfo(bIsLinked)
                        If strFilename <> "" Then
                            m_strFileName = strFilename
                            m_bIsLinked = True
                        End If
                    End With
                End If
            Catch ex As Exception

            End Try


            '
            ' obtenir vecteur(position et orientation) correspondant à la primitive
            '
            Dim dPosX, dPosY, dPosZ As Double
            Dim dRotX, dRotY, dRotZ As Double
            ' The shape's current position and axis-angle rotation become the vectors that
            ' ReplaceElement and the dialog will reuse.
            Call GetShapePosition(objPart, dPosX, dPosY, dPosZ)
            Call GetShapeRotation(objPart, dRotX, dRotY, dRotZ, _
                           m_dRotAngle)

            m_cVecPosition = New ICVector4d
            m_cVecRotation = New ICVector4d
            m_cVecPosition.SetPosition(dPosX, dPosY, dPosZ)
            m_cVecRotation.SetPosition(dRotX, dRotY, dRotZ)
            '
            Dim cdlgIPROInsert As New dlgInsert
            '
            ' obtenir informations depuis ICad
            '
            objICapp = objPart.application
            '
            'Cree un wrapper hwnd pour conserver hwnd proprietaire
            '
            Dim hwnd As Integer
            hwnd = objICapp.hwnd
            Dim hwndwr As New Win32HWNDWrapper(hwnd)
            '
            cdlgIPROInsert.OnEdit = True
            cdlgIPROInsert.LibraryFileName = m_strFileName
            cdlgIPROInsert.IPROInsert = Me
            cdlgIPROInsert.Show(hwndwr)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the element from strFileName at the stored position and rotation, under the stored
    ''' parent, and returns it. It returns Nothing when the file does not exist, when the parent
    ''' gives no element, or when any step throws. The host's silent mode is turned on for the
    ''' import and restored in Finally whatever the outcome.
    ''' </summary>
    Public Function InsertElement(ByVal strFileName As String, ByVal bLinked As Boolean) As IZElement
        InsertElement = Nothing
        If File.Exists(strFileName) Then
            Dim cIZBseSetup As IZBaseAppSetups = m_cIZBase
            Dim bPrevSilentMode As Boolean = cIZBseSetup.SilentMode
            cIZBseSetup.SilentMode = True

            Try
                'Verify if inserting in part or assembly
                If m_objShapeParent.systemid = 0 Then

                    'get zIZSceneDoc
                    Dim cIZScene As IZSceneDoc = m_cIZBase.ActiveDoc
                    m_cIZElement = cIZScene.ImportModel(strFileName, bLinked)

                    Dim objTshapeNew As Object
                    objTshapeNew = XformIZElementToTShape(m_objPage, m_cIZElement)

                    SetShapePosition(objTshapeNew.instanceshape, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
                    SetShapeRotation(objTshapeNew.instanceshape, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)

                    ' Marks the new shape with this class's ID and records the library path.
                    ' SetLibraryPathName also zeroes slots 3 and 4, which is why SetAttachmentInfo
                    ' runs after it.
                    SetShapeBehavior(objTshapeNew.instanceshape, CLASS_ID)
                    SetLibraryPathName(objTshapeNew.instanceshape, strFileName)
                    InsertElement = m_cIZElement

                    ' An attachment needs all three: a master element, a master connector index of
                    ' 0 or more, and at least one connector on the new element.
                    If m_cIZElementOverDrop Is Nothing = False Then
                        System.Diagnostics.Debug.Print(m_cIZElementOverDrop.Name)
                        If m_iIdxOverDropAttachPoint >= 0 Then
                            Dim zIZElementMgr As IZConnectorMgr = CType(m_cIZElement, IZConnectorMgr)
                            If zIZElementMgr.GetConnectorsCount > 0 Then
                                'get closest connector index
                                If m_iIdxSlaveAttachPoint < 0 Then
                                    ' Keeps a slave index already chosen (from DblClick or the
                                    ' dialog) and searches only when it is -1; if no connector
                                    ' matches, -1 is returned and no attachment is made.
                                    m_iIdxSlaveAttachPoint = GetClosedAttachment()
                                End If
                                If m_iIdxSlaveAttachPoint >= 0 Then
                                    SetAttachmentInfo(objTshapeNew.instanceshape, m_cIZElementOverDrop.ID, m_iIdxOverDropAttachPoint, _
                                     m_iIdxSlaveAttachPoint)
                                    'Set attachments position and orientation
                                    setConnectorPosition(m_cIZElementOverDrop, m_cIZElement, _
                                    m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint, False)
                                End If
                            End If
                        End If
                    End If

                Else
                    ' The parent shape must map to an assembly; when it gives Nothing,
                    ' InsertElement returns Nothing and only the page update runs.
                    Dim cIZElement1 As IZElement = XformShapeToIZElement(m_objShapeParent)
                    If cIZElement1 IsNot Nothing Then
                        Dim zIZAssembly As IZAssembly = cIZElement1
                        m_cIZElement = zIZAssembly.AddChildFromExternalFile(strFileName, bLinked)

                        Dim objTshapeNew As Object
                        objTshapeNew = XformIZElementToTShape(m_objPage, m_cIZElement)

                        SetShapePosition(objTshapeNew.instanceshape, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
                        SetShapeRotation(objTshapeNew.instanceshape, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)

                        SetShapeBehavior(objTshapeNew.instanceshape, CLASS_ID)
                        SetLibraryPathName(objTshapeNew.instanceshape, strFileName)
                        InsertElement = m_cIZElement

                        If m_cIZElementOverDrop Is Nothing = False Then
                            If m_iIdxOverDropAttachPoint >= 0 Then
                                Dim zIZElementMgr As IZConnectorMgr = CType(m_cIZElement, IZConnectorMgr)
                                If zIZElementMgr.GetConnectorsCount > 0 Then
                                    If m_iIdxSlaveAttachPoint < 0 Then
                                        m_iIdxSlaveAttachPoint = GetClosedAttachment()
                                    End If
                                    If m_iIdxSlaveAttachPoint >= 0 Then
                                        SetAttachmentInfo(objTshapeNew.instanceshape, m_cIZElementOverDrop.ID, m_iIdxOverDropAttachPoint, _
                                        m_iIdxSlaveAttachPoint)
                                        'Set attachments position and orientation
                                        setConnectorPosition(m_cIZElementOverDrop, m_cIZElement, _
                                        m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint, False)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' The page is refreshed once, after either branch, so the new shape and its
                ' placement are drawn.
                m_objPage.update()
            Catch ex As Exception
            Finally
                cIZBseSetup.SilentMode = bPrevSilentMode
            End Try
        End If
    End Function

    ''' <summary>
    ''' Replaces m_cIZElement with the element from strFileName, keeping its parent, position,
    ''' rotation and stored connector indexes. It needs m_cVecPosition and m_cVecRotation from an
    ''' earlier DblClick or ShowInsertDialog, because it calls SetPosition on them rather than
    ''' creating them.
    ''' </summary>
    Public Function ReplaceElement(ByVal strFileName As String, ByVal bLinked As Boolean) As IZElement
        ReplaceElement = Nothing
        If File.Exists(strFileName) Then
            'disable lateral menu
            Try
                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
                Dim selection As IZSelectionMgr = cIZSceneDoc.SelectionMgr
                If selection IsNot Nothing Then
                    Dim cIZInteractor As IZInteractor = selection.CreateInteractor()
                    If cIZInteractor IsNot Nothing Then
                        ' Starting and stopping an interactor on the selection manager is all this
                        ' block does; any failure is ignored and the replace goes on.
                        cIZInteractor.Start()
                        cIZInteractor.Stop()
                        cIZInteractor = Nothing
                    End If
                End If
            Catch ex As Exception
            End Try
            Dim objTshape As Object
            Try
                objTshape = XformIZElementToTShape(m_objPage, m_cIZElement)
                If objTshape IsNot Nothing Then
                    Dim objParentPartElm As Object = objTshape.parent()
                    'Control to Allow Replace when element is inside a part ie c_Rectangle
                    Try
                        ' A parent with tsid above 0 gives its instance shape as the parent;
                        ' otherwise, or if reading tsid throws, the parent object itself is used.
                        If objParentPartElm.tsid > 0 Then
                            'if element is in a part ie c_Rectangle
                            m_objShapeParent = objParentPartElm.instanceshape()
                        Else
                            m_objShapeParent = objParentPartElm
                        End If
                    Catch ex As Exception
                        m_objShapeParent = objParentPartElm
                    End Try
                    '
                    Dim dPosX, dPosY, dPosZ As Double
                    Dim dRotX, dRotY, dRotZ As Double
                    ' Position and rotation are read from the old element. It is removed only
                    ' after InsertElement returns the new one; a failing InsertElement leaves the
                    ' old element and returns Nothing.
                    GetShapePosition(objTshape.instanceshape, dPosX, dPosY, dPosZ)
                    Call GetShapeRotation(objTshape.instanceshape, dRotX, dRotY, dRotZ, _
                                          m_dRotAngle)
                    'Redefine position and orientation
                    m_cVecPosition.SetPosition(dPosX, dPosY, dPosZ)
                    m_cVecRotation.SetPosition(dRotX, dRotY, dRotZ)
                    'Element is replaced by deleting old element
                    Dim cIZOldElement As IZElement = m_cIZElement
                    'Insert new element with position, orientation and parent from old element
                    ReplaceElement = InsertElement(strFileName, bLinked)
                    If ReplaceElement IsNot Nothing Then
                        cIZOldElement.Remove()
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

    End Function

    ''' <summary>
    ''' Fills the master and slave combos with connectors: the current index goes first, then the
    ''' remaining ones in ascending order. Each item's value is the index and its text is "(i)
    ''' name_type". For example, slave index 2 named "Pin_M (3)" shows as "(2)  Pin_M". Returns True
    ''' only when a master element exists and no exception occurs.
    ''' </summary>
    Public Function PopulateUltraComboWithAttachments(ByVal cComboMaster As Infragistics.Win.UltraWinEditors.UltraComboEditor, _
                                                      ByVal cComboSlave As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean
        Dim bLoaded As Boolean = False
        Try
            ' Both lists are cleared first, so a False result can leave them empty or partly
            ' filled.
            cComboMaster.Items.Clear()
            cComboSlave.Items.Clear()
            If m_cIZElementOverDrop IsNot Nothing Then
                Dim cIZElementMgr As IZConnectorMgr = CType(m_cIZElementOverDrop, IZConnectorMgr)
                'Populate master with attachments
                Dim strName As String = GetAttachmentName(cIZElementMgr.GetConnectorNameByIndex _
                                        (m_iIdxOverDropAttachPoint))
                Dim strType As String = GetAttachmentType(cIZElementMgr.GetConnectorNameByIndex _
                                        (m_iIdxOverDropAttachPoint))
                cComboMaster.Items.Add(m_iIdxOverDropAttachPoint, "(" & m_iIdxOverDropAttachPoint _
                                       & ")  " & strName & "_" & strType)

                For iIdx As Integer = 0 To cIZElementMgr.GetConnectorsCount - 1
                    If iIdx <> m_iIdxOverDropAttachPoint Then
                        strName = GetAttachmentName(cIZElementMgr.GetConnectorNameByIndex _
                                            (iIdx))
                        strType = GetAttachmentType(cIZElementMgr.GetConnectorNameByIndex _
                                            (iIdx))
                        cComboMaster.Items.Add(iIdx, "(" & iIdx _
                                               & ")  " & strName & "_" & strType)
                    End If
                Next
                'Populate Slave with attachments
                Dim cIZElementMgrSlave As IZConnectorMgr = CType(m_cIZElement, IZConnectorMgr)
                'slave has already get attachments
                strName = GetAttachmentName(cIZElementMgrSlave.GetConnectorNameByIndex _
                                        (m_iIdxSlaveAttachPoint))
                strType = GetAttachmentType(cIZElementMgrSlave.GetConnectorNameByIndex _
                                        (m_iIdxSlaveAttachPoint))
                cComboSlave.Items.Add(m_iIdxSlaveAttachPoint, "(" & m_iIdxSlaveAttachPoint _
                                           & ")  " & strName & "_" & strType)

                For iIdx As Integer = 0 To cIZElementMgrSlave.GetConnectorsCount - 1
                    If iIdx <> m_iIdxSlaveAttachPoint Then
                        strName = GetAttachmentName(cIZElementMgrSlave.GetConnectorNameByIndex _
                                            (iIdx))
                        strType = GetAttachmentType(cIZElementMgrSlave.GetConnectorNameByIndex _
                                            (iIdx))
                        cComboSlave.Items.Add(iIdx, "(" & iIdx _
                                               & ")  " & strName & "_" & strType)
                    End If
                Next
                bLoaded = True
            End If
        Catch ex As Exception

        End Try
        PopulateUltraComboWithAttachments = bLoaded
    End Function

    ''' <summary>
    ''' Records the master index the user chose, writes it to the element's shape and moves the
    ''' element to match. It needs m_cIZElementOverDrop to be set, because its ID is read.
    ''' bApplyConstraint is passed straight to setConnectorPosition.
    ''' </summary>
    Public Sub ChangeMasterAttachment(ByVal iMasterIdx As Integer, ByVal bApplyConstraint As Boolean)
        m_iIdxOverDropAttachPoint = iMasterIdx
        Dim objTshape As Object
        objTshape = XformIZElementToTShape(m_objPage, m_cIZElement)
        SetAttachmentInfo(objTshape.instanceshape, m_cIZElementOverDrop.ID, m_iIdxOverDropAttachPoint, _
         m_iIdxSlaveAttachPoint)

        setConnectorPosition(m_cIZElementOverDrop, m_cIZElement, _
        m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint, bApplyConstraint)

    End Sub

    ''' <summary>
    ''' Same as ChangeMasterAttachment, but for the slave index; the master element must be set here
    ''' too.
    ''' </summary>
    Public Sub ChangeSlaveAttachment(ByVal iSlaveIdx As Integer, ByVal bApplyConstraint As Boolean)
        m_iIdxSlaveAttachPoint = iSlaveIdx
        Dim objTshape As Object
        objTshape = XformIZElementToTShape(m_objPage, m_cIZElement)
        SetAttachmentInfo(objTshape.instanceshape, m_cIZElementOverDrop.ID, m_iIdxOverDropAttachPoint, _
         m_iIdxSlaveAttachPoint)

        setConnectorPosition(m_cIZElementOverDrop, m_cIZElement, _
        m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint, bApplyConstraint)
    End Sub

    ''' <summary>
    ''' Adds a connector constraint only when a master element exists and both indexes are 0 or
    ''' more; otherwise it does nothing.
    ''' </summary>
    Public Sub ApplyConstraintToAttachments()
        If m_cIZElementOverDrop IsNot Nothing Then
            If m_iIdxOverDropAttachPoint >= 0 And m_iIdxSlaveAttachPoint >= 0 Then
                Call CreateConnectorConstraint(m_cIZElementOverDrop, m_cIZElement, _
        m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the active catalog entry for strFileName by building a proxy shape that carries the
    ''' path and the proxy flag, then deletes the shape from the scene. It needs m_objPage, which
    ''' ShowCatalogEntryDialog sets. Any failure is swallowed, and no entry is made.
    ''' </summary>
    Public Sub CreateCatalogEntry(ByVal strFileName As String)
        ' Set before CreateTEMPShape, which copies it into the proxy's variable component.
        m_strFileName = strFileName
        Try
            Dim objTshape As Object
            objTshape = CreateTEMPShape()
            SetShapeBehavior(objTshape, CLASS_ID)
            '
            'Find the "active catalog::
            '
            Dim cIZCatalogMgr As IZCatalogMgr
            Dim cIZActiveCatalog As IZCatalog
            Dim cIZCatEntry As IZCatalogEntry
            Dim strparts() As String
            '
            cIZCatalogMgr = m_cIZBase.CatalogMgr
            cIZActiveCatalog = cIZCatalogMgr.ActiveCatalog
            cIZCatEntry = cIZActiveCatalog.AddEntry(objTshape)
            strparts = Split(Path.GetDirectoryName(m_strFileName), Path.DirectorySeparatorChar)
            ' The entry takes the name of the file's folder, for example "Lib\Bolts\M6\part.ics"
            ' gives "M6".
            cIZCatEntry.Name = strparts(strparts.Length - 1)
            Dim cSceneUtils As New SceneUtils

            Call cSceneUtils.DeleteShape(objTshape)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the shape is a proxy made by CreateTEMPShape, using the number in slot 2 of
    ''' its first variable component, where any nonzero value means True. When that component
    ''' exists, the ByRef strFileName is overwritten with slot 2's name even if the flag is 0.
    ''' </summary>
    Private Function IsTempShape(ByVal objShape As Object, _
                             ByRef strFileName As String) As Boolean
        IsTempShape = False
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVarComp As Object
            objVarComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            IsTempShape = objVarComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value
            strFileName = objVarComp.Variable(EyeVariableComponentVariables.triName, 2).Value
        End If
    End Function

    ''' <summary>
    ''' Uses the first variable component, or adds one if there is none, stores the path in name
    ''' slot 2 and sets number slots 3 and 4 to 0. Slot 5 is left unchanged.
    ''' </summary>
    Private Sub SetLibraryPathName(ByVal objShape As Object, _
                             ByVal strFileName As String)
        Dim objVarComp As Object
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objVarComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        Else
            objVarComp = objShape.Components(EyeShapeComponentTypes.triVariable).add
        End If
        objVarComp.Variable(EyeVariableComponentVariables.triName, 2).Value = strFileName
        objVarComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value = 0
        objVarComp.Variable(EyeVariableComponentVariables.triNumber, 4).Value = 0

    End Sub

    ''' <summary>
    ''' Returns an empty string when the shape has no variable component.
    ''' </summary>
    Private Function GetLibraryPathName(ByVal objShape As Object) As String
        GetLibraryPathName = ""
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVarComp As Object
            objVarComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetLibraryPathName = objVarComp.Variable(EyeVariableComponentVariables.triName, 2).Value
        End If
    End Function

    ''' <summary>
    ''' Same component rule as SetLibraryPathName: number slots 3, 4 and 5 take the master element
    ''' ID and the master and slave connector indexes.
    ''' </summary>
    Private Sub SetAttachmentInfo(ByVal objShape As Object, ByVal iElementID As Integer, _
                                  ByVal iMasterAttachmentID As Integer, ByVal iSlaveAttachmentID As Integer)
        Dim objVarComp As Object
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objVarComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        Else
            objVarComp = objShape.Components(EyeShapeComponentTypes.triVariable).add
        End If
        objVarComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value = iElementID
        objVarComp.Variable(EyeVariableComponentVariables.triNumber, 4).Value = iMasterAttachmentID
        objVarComp.Variable(EyeVariableComponentVariables.triNumber, 5).Value = iSlaveAttachmentID
    End Sub

    ''' <summary>
    ''' Reads the slots written by SetAttachmentInfo. It returns False without touching the ByRef
    ''' arguments when the shape has no variable component.
    ''' </summary>
    Private Function GetAttachmentInfo(ByVal objShape As Object, ByRef iElementID As Integer, _
                                  ByRef iMasterAttachmentID As Integer, ByRef iSlaveAttachmentID As Integer) As Boolean
        GetAttachmentInfo = False
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objVarComp As Object
            objVarComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            iElementID = objVarComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value
            iMasterAttachmentID = objVarComp.Variable(EyeVariableComponentVariables.triNumber, 4).Value
            iSlaveAttachmentID = objVarComp.Variable(EyeVariableComponentVariables.triNumber, 5).Value
            GetAttachmentInfo = True
        End If
    End Function
    ''' <summary>
    ''' mtx holds 16 values in row order. The rotation part is copied as is, and only the
    ''' translation row (entries 12 to 14) is converted from system units (metres) to page units;
    ''' for example, 0.0254 becomes 25.4 on a millimetre page.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d

        ' mtx is read four values per row into dMtx(row, column); only row 3 goes through
        ' UnitUtils, with ConvertUnits asked to convert from kInches to kPageUnits.
        Dim dMtx(3, 3) As Double
        Dim cICUnit As New UnitUtils
        Dim cIC4Dmatrix As New ICMatrix4d

        cICUnit.Page = objPage
        dMtx(0, 0) = mtx(0)  '1,1
        dMtx(0, 1) = mtx(1)  '1,2
        dMtx(0, 2) = mtx(2)  '1,3
        dMtx(0, 3) = mtx(3)  '1,4
        dMtx(1, 0) = mtx(4)  '2,1
        dMtx(1, 1) = mtx(5)  '2,2
        dMtx(1, 2) = mtx(6)  '2,3
        dMtx(1, 3) = mtx(7)  '2,4
        dMtx(2, 0) = mtx(8)  '3,1
        dMtx(2, 1) = mtx(9)  '3,2
        dMtx(2, 2) = mtx(10) '3,3
        dMtx(2, 3) = mtx(11) '3,4
        dMtx(3, 0) = cICUnit.ConvertUnits(Nothing, mtx(12), UnitUtils.ICUnit.kInches, UnitUtils.ICUnit.kPageUnits) '4,1
        dMtx(3, 1) = cICUnit.ConvertUnits(Nothing, mtx(13), UnitUtils.ICUnit.kInches, UnitUtils.ICUnit.kPageUnits) '4,2
        dMtx(3, 2) = cICUnit.ConvertUnits(Nothing, mtx(14), UnitUtils.ICUnit.kInches, UnitUtils.ICUnit.kPageUnits) '4,3
        dMtx(3, 3) = mtx(15) '4,4
        cIC4Dmatrix.SetMatrix(dMtx)
        GetMatrix4dFromArray = cIC4Dmatrix
    End Function
    ''' <summary>
    ''' Computes the placement for a face drop. A rotation is built that moves the origin and +Z
    ''' onto the pick point and the face normal, and it is multiplied by the parent matrix. The
    ''' translation and axis-angle are taken from the product and written to the initial position,
    ''' position, rotation and angle fields. For example, a normal of (0, 0, 5) becomes (0, 0, 1),
    ''' which gives no rotation relative to +Z.
    ''' </summary>
    Private Sub setPositionOnFace(ByVal hook As Object, ByVal mtxIC As ICMatrix4d)
        'Get the dropPosition
        Dim origin As New ICVector4d
        Dim zAxis As ICVector4d
        Dim icMtx As ICMatrix4d
        Dim rotPoint As ICVector4d
        Dim newTransX, newTransY, newTransZ As Double
        Dim newVecRotX, newVecRotY, newVecRotZ, newRotAngle As Double
        'get the dropPosition
        Dim pickPointX As Double = hook.HitElement.PickPointX
        Dim pickPointY As Double = hook.HitElement.PickPointY
        Dim pickPointZ As Double = hook.HitElement.PickPointZ

        origin.SetPosition(pickPointX, pickPointY, pickPointZ)
        'Get the normal vector of face
        Dim hitNormalX As Double = hook.HitNormalX(hook.ShapePath.Count)
        Dim hitNormalY As Double = hook.HitNormalY(hook.ShapePath.Count)
        Dim hitNormalZ As Double = hook.HitNormalZ(hook.ShapePath.Count)
        zAxis = New ICVector4d
        zAxis.SetPosition(hitNormalX, hitNormalY, hitNormalZ)
        zAxis.Normalize()
        Me.m_cVecNormal.SetPosition(zAxis.X, zAxis.Y, zAxis.Z)
        '
        Dim zDefaultDir As New ICVector4d
        zDefaultDir.SetPosition(0, 0, 1)
        Dim zOrig As New ICVector4d
        zOrig.SetPosition(0, 0, 0)
        ' set the rotation
        icMtx = New ICMatrix4d
        icMtx.SetRotationFromPtAndVecToPtAndVec(zOrig, zDefaultDir, origin, zAxis)
        '
        icMtx.MultiplySelfByMatrix(mtxIC)
        icMtx.GetTranslation(newTransX, newTransY, newTransZ)
        icMtx.GetAxisAndAngle(newVecRotX, newVecRotY, newVecRotZ, newRotAngle)
        ' When the product equals the parent matrix, the translation is taken from the pick point
        ' transformed by the parent matrix instead of from the product.
        If mtxIC.IsMatrixEqual(icMtx) Then
            rotPoint = mtxIC.MultiplyByPoint(origin)
            rotPoint.GetPosition(newTransX, newTransY, newTransZ)

        End If
        m_cVecInitialPosition.SetPosition(newTransX, newTransY, newTransZ)
        m_cVecPosition.SetPosition(newTransX, newTransY, newTransZ)
        m_cVecRotation.SetPosition(newVecRotX, newVecRotY, newVecRotZ)
        m_dRotAngle = newRotAngle

    End Sub
    ''' <summary>
    ''' Sets m_cIZElementOverDrop from the hit shape and picks the connector closest to
    ''' m_cVecPosition. Because the start distance is 1.0E+18 and the comparison is strict, the
    ''' first readable connector always wins at first and ties keep the lower index. For example,
    ''' distances 4 and 3 select index 1. When no connector can be read the index stays -1, while
    ''' the master element remains set.
    ''' </summary>
    Private Sub VerifyAttachments(ByVal objTShape As Object)
        'reset iditem overdrop
        m_iIdxOverDropAttachPoint = -1
        Try
            m_cIZElementOverDrop = XFormTShapeToIZElement(m_cIZBase.ActiveDoc, objTShape)
            Dim zIZElementMgr As IZConnectorMgr = CType(m_cIZElementOverDrop, IZConnectorMgr)
            If zIZElementMgr.GetConnectorsCount > 0 Then
                Dim dDist As Double = 1.0E+18
                For iIdx As Integer = 0 To zIZElementMgr.GetConnectorsCount - 1
                    Dim cIC4DMatrix As ICVector4d
                    cIC4DMatrix = GetConnectorPositionByIndex(m_cIZElementOverDrop, iIdx)
                    If cIC4DMatrix IsNot Nothing Then
                        Dim dX As Double = Math.Sqrt((cIC4DMatrix.X - m_cVecPosition.X) ^ 2 + _
                                           (cIC4DMatrix.Y - m_cVecPosition.Y) ^ 2 + _
                                           (cIC4DMatrix.Z - m_cVecPosition.Z) ^ 2)
                        If dX < dDist Then
                            m_iIdxOverDropAttachPoint = iIdx
                            dDist = dX
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns a connector's global position in page units, built from the connector's local
    ''' transform multiplied by the element's global transform. Any exception, or a missing
    ''' connector transform, returns Nothing, and callers skip that connector.
    ''' </summary>
    Private Function GetConnectorPositionByIndex(ByVal cIZElm As IZElement, ByVal iIndex As Integer) As ICVector4d
        GetConnectorPositionByIndex = Nothing
        Try
            Dim zIZSceneElement As IZSceneElement = cIZElm
            Dim cIZMtx4x4 As IZMathMatrix = zIZSceneElement.GetTransformToGlobal()
            Dim zIZConnectorMgr As IZConnectorMgr = cIZElm
            If iIndex <= zIZConnectorMgr.GetConnectorsCount Then
                Dim cIZMtxConnector As IZMathMatrix = zIZConnectorMgr.GetConnectorTransformByIndex(iIndex)
                If cIZMtxConnector IsNot Nothing Then
                    cIZMtxConnector.MultiplyBy(cIZMtx4x4)
                    Dim dPosX As Double
                    Dim dPosY As Double
                    Dim dPosZ As Double
                    cIZMtxConnector.GetTranslation(dPosX, dPosY, dPosZ)
                    Dim cICUnit As New UnitUtils
                    cICUnit.Page = m_objPage
                    ' The translation is read in system units (metres) and converted so it compares
                    ' with the drop coordinates.
                    dPosX = cICUnit.ConvertUnits(Nothing, dPosX, UnitUtils.ICUnit.kInches, UnitUtils.ICUnit.kPageUnits)
                    dPosY = cICUnit.ConvertUnits(Nothing, dPosY, UnitUtils.ICUnit.kInches, UnitUtils.ICUnit.kPageUnits)
                    dPosZ = cICUnit.ConvertUnits(Nothing, dPosZ, UnitUtils.ICUnit.kInches, UnitUtils.ICUnit.kPageUnits)
                    Dim cVecPos As New ICVector4d
                    cVecPos.SetPosition(dPosX, dPosY, dPosZ)
                    GetConnectorPositionByIndex = cVecPos
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Picks a slave connector whose name matches the master connector's name and whose type fits.
    ''' A master of type "N" accepts any type, two empty types match, "M" accepts "F", and "F"
    ''' accepts "M". The closest match to m_cVecPosition is chosen, and -1 is returned when nothing
    ''' matches.
    ''' </summary>
    Private Function GetClosedAttachment() As Integer
        GetClosedAttachment = -1
        Dim zIZElementMgrOverDrop As IZConnectorMgr = CType(m_cIZElementOverDrop, IZConnectorMgr)
        Dim zIZElementMgrSlave As IZConnectorMgr = CType(m_cIZElement, IZConnectorMgr)
        'slave has already get attachments
        Dim strNameOVerDrop As String = GetAttachmentName(zIZElementMgrOverDrop.GetConnectorNameByIndex _
                                (m_iIdxOverDropAttachPoint))
        Dim strTypeOVerDrop As String = GetAttachmentType(zIZElementMgrOverDrop.GetConnectorNameByIndex _
                                (m_iIdxOverDropAttachPoint))

        Dim dDist As Double = 1.0E+18
        For iIdx As Integer = 0 To zIZElementMgrSlave.GetConnectorsCount - 1
            Dim strName As String = GetAttachmentName(zIZElementMgrSlave.GetConnectorNameByIndex _
                                (iIdx))
            Dim strType As String = GetAttachmentType(zIZElementMgrSlave.GetConnectorNameByIndex _
                                (iIdx))
            'M on M and M = N, F on F or M, M on F and F on M
            If strNameOVerDrop = strName Then
                If strTypeOVerDrop = "N" Or (strTypeOVerDrop = "" And strType = "") Or _
                    (strTypeOVerDrop = "M" And strType = "F") Or (strTypeOVerDrop = "F" And strType = "M") Then
                    Dim cIC4DMatrix As ICVector4d
                    cIC4DMatrix = GetConnectorPositionByIndex(m_cIZElement, iIdx)
                    If cIC4DMatrix IsNot Nothing Then
                        Dim dX As Double = Math.Sqrt((cIC4DMatrix.X - m_cVecPosition.X) ^ 2 + _
                                           (cIC4DMatrix.Y - m_cVecPosition.Y) ^ 2 + _
                                           (cIC4DMatrix.Z - m_cVecPosition.Z) ^ 2)
                        If dX < dDist Then
                            GetClosedAttachment = iIdx
                            dDist = dX
                        End If
                    End If
                End If
            End If
        Next

    End Function
    ''' <summary>
    ''' Removes an index suffix by cutting at "(" together with the character before it, then keeps
    ''' only the text before the first "_". For example, "Pin_M (3)" becomes "Pin_M" and then "Pin".
    ''' A "(" or "_" in position 0 is ignored.
    ''' </summary>
    Private Function GetAttachmentName(ByVal strName As String) As String
        Dim iIdx As Integer = strName.IndexOf("(")
        'Take out index
        If iIdx > 0 Then
            strName = strName.Substring(0, iIdx - 1)
        End If
        'Take out type of attachment
        iIdx = strName.IndexOf("_")
        If iIdx > 0 Then
            'only the name is important
            strName = strName.Substring(0, iIdx)
        End If

        Return strName
    End Function
    ''' <summary>
    ''' Returns the single character after the first "_". For example, "Pin_M (3)" gives "M", and a
    ''' name with no "_" is returned whole.
    ''' </summary>
    Private Function GetAttachmentType(ByVal strName As String) As String
        'Take out type of attachment
        Dim iIdx As Integer = strName.IndexOf("_")
        If iIdx > 0 Then
            'only the type is important
            strName = strName.Substring(iIdx + 1, 1)
        End If

        Return strName
    End Function
    ''' <summary>
    ''' Builds the catalog proxy: a compound shape added to the page shape's history, holding one
    ''' extrude with a 0.5-radius circular profile in a 1 by 1 by 1 size box. The compound's
    ''' variable component stores m_strFileName in name slot 2 and 1 in number slot 2, which is how
    ''' IsTempShape recognises the proxy after a drop.
    ''' </summary>
    Private Function CreateTEMPShape() As Object
        Dim objShape As Object
        'CompShape
        Dim objCompShape As Object
        Dim objComponent As Object
        'Shape
        Dim objTShape As Object
        Dim objTprofile As Object
        Dim objTPath As Object
        Dim cSceneUtils As SceneUtils
        Dim objhistory As Object

        objShape = m_objPage.shape
        cSceneUtils = New SceneUtils
        objhistory = cSceneUtils.GetShapeHistory(objShape)
        'create the proxy compound shape
        objCompShape = objhistory.Shapes(EyeShapeTypes.triCompoundShape).Add()
        ' From here on, objhistory refers to the compound's own history, so the extrude is created
        ' inside the compound rather than at page level.
        objhistory = objCompShape.Components(EyeShapeComponentTypes.triHistory).Item(1)
        'Create the representative shape
        objTShape = objhistory.Shapes(EyeShapeTypes.triExtrudeShape).Add()
        InitializeSizebox(objTShape, 1, 1, 1)
        SetShapePosition(objTShape, 0, 0, 0)
        SetShapeRotation(objTShape, 0, 0, 0, 0)
        SetShapeAnchorPosition(objTShape, 0.5, 0.5, 0)
        ' Added as ending Compound Shape that can be recoverable as CAD standard Shape
        objTShape.name = "TEMP-Shape"
        objComponent = objTShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objTprofile = objComponent.Profile
        SetShapePosition(objTprofile, 0.5, 0.5, 0)
        objTPath = objTprofile.Components(EyeShapeComponentTypes.triPath).Add()

        objTPath.SetStartPoint(0, 0)
        objTPath.AddEllipse(0, 0, 0.5)
        objTShape.ResetSizeBox()

        Dim objComp As Object
        objComp = objCompShape.Components(EyeShapeComponentTypes.triVariable).add

        objComp.Variable(EyeVariableComponentVariables.triName, 2).Value = m_strFileName
        objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value = 1
        Return objCompShape
    End Function

End Class
