' Keeps a revision history on a CAD element as nested attribute sets and copies the newest
' revision into the element's custom properties. Revisions live in the element's "IPRO_Revisions"
' attribute set. Each child attribute is named "Revision_" plus a zero-padded number and carries
' its own set holding Name, SDescr, LDescr, User, Validity and Picture. The add, edit and remove
' paths rebuild the custom properties through UpdateCustoms, which reads the list back through
' GetRevisions. Most errors are swallowed, so failures show up as False, 0, Nothing or an empty
' list rather than as exceptions.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD

''' <summary>
''' COM clients reach this class through the fixed Guid and ProgId, and with ClassInterfaceType.None
''' they see no generated class interface, so changing these attributes breaks existing
''' registrations.
''' </summary>
<Guid("BA5B7C81-52C4-4D4A-AAD5-1AC672B8B6A6"), ClassInterface(ClassInterfaceType.None), ProgId("IPRORevisionMgr.IPRORevisionMgr")> _
Public Class IPRORevisionMgr

#Region "Proprieta private"

    ''' <summary>
    ''' The element that every instance method reads and writes, through its attribute manager and
    ''' custom properties. It must be set through Element or SetElement before those methods run;
    ''' while it is Nothing, most of them swallow the error and return an empty result.
    ''' </summary>
    Private m_cIZElement As IZElement

#End Region

#Region "Proprieta pubbliche"

    Public Property Element() As IZElement
        Get
            Return m_cIZElement
        End Get
        Set(ByVal value As IZElement)
            m_cIZElement = value
        End Set
    End Property

    ''' <summary>
    ''' Takes Object so that late-bound callers can pass the element, and the conversion to
    ''' IZElement happens on assignment. An object that does not implement IZElement makes the
    ''' assignment throw here.
    ''' </summary>
    Public Sub SetElement(ByVal oElement As Object)
        m_cIZElement = oElement
    End Sub


#End Region

#Region "DragDropHook / DropDownHook"

    ''' <summary>
    ''' Entry point used from the drag-drop hook: it resolves the application object, runs a licence
    ''' check, and opens the manager window only when the check passes. Every failure path exits
    ''' silently without showing anything to the user.
    ''' </summary>
    Public Sub OnDragDropOpenRevisionDialog(ByVal pDragDropHook As Object)
        'Check license
        Dim oLic As New IPROMain.IPROLic
        Dim nRet As Long = 0
        Dim nInfo As Long = 0
        Dim bIsLicensed As Boolean = False
        ' The hook is late bound, so its application member is resolved at run time and an
        ' exception here is not caught.
        Dim oIronApp As Object = pDragDropHook.application
        Dim oApp As IZBaseApp = Nothing
        Try
            ' Each application member is tried in its own Try, so a host that lacks one of them
            ' leaves oApp as Nothing instead of aborting. The second member is tried only when the
            ' first gave nothing.
            oApp = oIronApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If oApp Is Nothing Then oApp = oIronApp.ZInovateApp
        Catch ex As Exception
        End Try

        'Controllo licenza
        If oLic.IsIronCADAddinVersion = True Then
            ' In the add-in path, exactly two licence results count as licensed; any other result
            ' leaves bIsLicensed False.
            oLic.SilentMode = False
            Select Case oLic.VerifyIronCADAddInLicense(oApp)
                Case IPROMain.IPROLic.LicenseAddinType.FULLVERSION
                    bIsLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.IRONFAMILYVERSION
                    bIsLicensed = True
            End Select
        Else
            oLic.SilentMode = False
            ' The licence file is expected in the application folder, and nInfo is filled by the
            ' call as a second output.
            nRet = oLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", nInfo)
            ' The licence counts as valid only when the difference between the two returned values
            ' equals this fixed constant.
            If (nRet - nInfo) <> 15061985 Then
                bIsLicensed = False
            Else
                'Licenza OK. Apro il form    
                bIsLicensed = True
            End If
        End If
        oLic = Nothing
        If bIsLicensed = False Then
            Exit Sub
        End If
        ' OpenRevisionDialog returns at once when oApp could not be resolved, so a licensed call
        ' can still show nothing.
        OpenRevisionDialog(oIronApp, oApp)
    End Sub

    ''' <summary>The manager window that follows a passed licence check.</summary>
    Friend Sub OpenRevisionDialog(ByVal oIronApp As Object, ByVal oApp As IZBaseApp)
        If oApp Is Nothing Then
            Exit Sub
        End If
        Try
            If Not oApp Is Nothing Then
                ' The main window handle is wrapped so that the modeless form gets the CAD window
                ' as its owner and stays above it.
                Dim hwndMainForm As Integer = oIronApp.hwnd
                'Questo dovrebbe risolvere il problema di mettere a 
                'TOPMOST la finestra:d'ora in poi Form.ShowDialog( new Win32Window( new IntPtr( hwndMainForm ) ) ); 
                '			if z is a Win32 window inside .NET
                Dim parentWindow As Win32HWNDWrapper = New Win32HWNDWrapper(New IntPtr(hwndMainForm))
                'La fenestra e stata aperta gia?
                Dim frmRev As dlgMainRevisionMgr = Nothing

                'Verifico se l'oggetto e' gia stato creato e aperto
                Try
                    ' One manager window per application is remembered as the value of an
                    ' "IPRORevisionManager" attribute on the application. A missing set, or an
                    ' exception raised before frmRev is assigned, leaves frmRev Nothing, so a new
                    ' window is created below.
                    Dim oAttSet As IZAttributeSet = oApp.AttributeMgr.GetAttributeSet("IPRORevisionManager")
                    If Not oAttSet Is Nothing Then
                        Dim oAtt As IZAttribute = oAttSet.Item("IPRORevisionManager")
                        frmRev = oAtt.AttributeValue
                        frmRev.WindowState = FormWindowState.Normal
                        frmRev.Activate()
                        frmRev.Focus()
                    End If
                Catch ex As Exception
                End Try
                'Non esiste. Istanzio il form, lo aggiungo al cad
                If frmRev Is Nothing Then
                    ' The attribute set is created and the form stored in it before Show. A later
                    ' drag-drop then finds this instance and brings it forward instead of opening
                    ' a second one.
                    frmRev = New dlgMainRevisionMgr
                    'create set and Revision dialog if does not already exist
                    Dim oAttSet As IZAttributeSet = oApp.AttributeMgr.CreateAttributeSet("IPRORevisionManager")
                    oAttSet.Add("IPRORevisionManager", frmRev, False)
                    frmRev.ICApplication = oApp
                    frmRev.Show(parentWindow)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Funzioni pubbliche"

    ''' <summary>
    ''' Interactive add: prefills the new-revision dialog, renders a preview image, and stores the
    ''' revision only when the user confirms with OK. It returns True only on that path, and a
    ''' cancel or any exception returns False.
    ''' </summary>
    Public Function AddNewRevision() As Boolean
        Dim bRet As Boolean = False
        Try
            Dim frmRev As New dlgNewRevision
            Dim strRevisionName As String = GetNextRevisionName()
            ' Count mode 0 shows the next letter name, and any other mode shows the next numeric
            ' index. Either way, the name that gets stored is strRevisionName, and the revision
            ' text box is not read back.
            If GetCountIndexMode() = 0 Then frmRev.txtRevision.Text = strRevisionName Else frmRev.txtRevision.Text = GetNextRevisionIndex()
            frmRev.DateValidity.Value = Now
            frmRev.txtUser.Text = System.Windows.Forms.SystemInformation.UserName

            'Image
            Dim strTempPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & System.IO.Path.GetRandomFileName()
            ' The preview is rendered through a new, randomly named folder under the user's temp
            ' directory, so concurrent calls do not share files.
            My.Computer.FileSystem.CreateDirectory(strTempPath)
            Dim cImgObj As New ExportImage(m_cIZElement.Application)
            cImgObj.DisplayPreviewImageOfElement(m_cIZElement, strTempPath, frmRev.PicPreview)

            'Aggiunta dati
            If frmRev.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Only the description, note, date and user are taken from the dialog, while the
                ' picture is whatever image the preview box holds at confirmation.
                Dim strSDescr As String = frmRev.txtDescr.Text
                Dim strLDescr As String = frmRev.txtNote.Text
                Dim dValidity As Date = frmRev.DateValidity.Value
                Dim strUser As String = frmRev.txtUser.Text
                ' The call goes to the overload that computes the key, writes the attributes and
                ' refreshes the custom properties.
                AddNewRevision(strRevisionName, strSDescr, strLDescr, strUser, dValidity, frmRev.PicPreview.Image)
                bRet = True
                Exit Try
            End If
            frmRev = Nothing
        Catch ex As Exception
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Interactive edit of the revision stored under strKeyIdx, the full attribute name such as
    ''' "Revision_00003". It returns False when the revisions set or the key is missing, when the
    ''' dialog is cancelled, or on any error.
    ''' </summary>
    Public Function EditRevision(ByVal strKeyIdx As String) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim oAttSet As IZAttributeSet = Nothing
            Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
            Try
                oAttSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
            Catch ex As Exception
            End Try

            If oAttSet Is Nothing Then
                Return False
            End If

            'Verifico se è già presente
            Dim oAttObj As ZAttribute = Nothing
            Try
                ' A missing key may either throw or return Nothing, and both cases end up in the
                ' Nothing check below.
                oAttObj = oAttSet.Item(strKeyIdx)
            Catch ex As Exception
            End Try
            If oAttObj Is Nothing Then
                Return False
            Else
                Dim oAttSetObj As IZAttributeSet = oAttObj.AttributeSet
                Dim strName As String = oAttSetObj.Item("Name").AttributeValue
                Dim strSDescr As String = oAttSetObj.Item("SDescr").AttributeValue
                Dim strLDescr As String = oAttSetObj.Item("LDescr").AttributeValue
                Dim dValidity As Date = oAttSetObj.Item("Validity").AttributeValue
                Dim strUser As String = oAttSetObj.Item("User").AttributeValue
                Dim byteImage As Byte()
                ' The Picture attribute is optional, so a revision without one edits with
                ' byteImage left Nothing.
                Try
                    byteImage = oAttSetObj.Item("Picture").AttributeValue
                Catch ex As Exception
                End Try
                Dim frmRev As New dlgNewRevision
                ' In numeric mode the number is taken from the key, so "Revision_00007" shows 7.
                ' In letter mode the stored name is shown.
                If GetCountIndexMode() = 0 Then frmRev.txtRevision.Text = strName Else frmRev.txtRevision.Text = (Val(strKeyIdx.Replace("Revision_", "")))
                frmRev.DateValidity.Value = dValidity
                frmRev.txtDescr.Text = strSDescr
                frmRev.txtNote.Text = strLDescr
                frmRev.txtUser.Text = strUser
                If frmRev.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    dValidity = frmRev.DateValidity.Value
                    strSDescr = frmRev.txtDescr.Text
                    strLDescr = frmRev.txtNote.Text
                    strUser = frmRev.txtUser.Text
                    ' The name and the stored picture bytes are written back unchanged; only the
                    ' date, descriptions and user come from the dialog.
                    UpdateRevision(strKeyIdx, strName, strSDescr, strLDescr, strUser, dValidity, byteImage)
                    bRet = True
                    Exit Try
                End If
                frmRev = Nothing
            End If
        Catch ex As Exception
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Appends a revision whose key number is one past the number in the last attribute's name, not
    ''' the count. For example, with 00001 and 00003 left after a delete, the next key is
    ''' Revision_00004. The set is created on first use, and custom properties are refreshed
    ''' afterwards even when the write fails.
    ''' </summary>
    Public Sub AddNewRevision(ByVal strName As String, ByVal strShortDescr As String, ByVal strLongDescr As String, ByVal strUser As String, ByVal dDate As Date, ByRef cImage As Image)
        Dim nLastIndex As Integer = 0
        Try
            'Verifico se esiste l'attribute set generale
            Dim oAttSet As IZAttributeSet = Nothing
            Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
            Try
                oAttSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
            Catch ex As Exception
            End Try

            If Not oAttSet Is Nothing Then
                Dim oAttObj As IZAttribute = Nothing
                ' Position Count is the last attribute, since the set is read from 1 to Count
                ' elsewhere.
                Try
                    'Leggo ultimo revision
                    oAttObj = oAttSet.ByIndex(oAttSet.Count)
                Catch ex As Exception
                End Try

                If Not oAttObj Is Nothing Then
                    ' Val reads the digits left after the prefix is removed, so "Revision_00003"
                    ' gives 3. A name without digits gives 0.
                    nLastIndex = Val(oAttObj.AttributeName.Replace("Revision_", ""))
                End If
            End If

            Try

                ' With no set or no readable last attribute, nLastIndex stays 0, so the first
                ' revision gets number 1.
                nLastIndex += 1
                If oAttSet Is Nothing Then
                    oAttSet = oAttMgr.CreateAttributeSet("IPRO_Revisions")
                End If
                'Scrivo i dati
                Dim strKeyIdx As String = nLastIndex.ToString.Trim
                ' The loop prepends one zero for each value from the current length up to 4. So 1
                ' becomes "00001", 12 becomes "00012" and 999 becomes "00999", while 1000 and
                ' above are left unpadded.
                If strKeyIdx.Length < 4 Then
                    For n = strKeyIdx.Length To 4
                        strKeyIdx = "0" & strKeyIdx
                    Next
                End If

                ' The child attribute is added with True as its third argument and then fetched by
                ' name, so that its own attribute set can hold the fields.
                oAttSet.Add("Revision_" & strKeyIdx, Nothing, True)
                Dim oAttObj As IZAttribute = oAttSet("Revision_" & strKeyIdx)
                Dim oNewAttSet As IZAttributeSet = oAttObj.AttributeSet
                oNewAttSet.Add("Name", strName, False)
                oNewAttSet.Add("SDescr", strShortDescr, False)
                oNewAttSet.Add("LDescr", strLongDescr, False)
                oNewAttSet.Add("User", strUser, False)
                oNewAttSet.Add("Validity", dDate, False)
                ' The image is stored as a byte array. EditRevision, GetRevisions and GetRevision
                ' read it back as Byte() under the same "Picture" name.
                oNewAttSet.Add("Picture", Utils.ConvertImageToByteArray(cImage), False)

            Catch ex As Exception
            End Try

            'Update Customs
            UpdateCustoms()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites all six fields under an existing key, keeping the key and therefore its number.
    ''' Nothing is written, and UpdateCustoms is not called, when the revisions set is missing or
    ''' any step throws.
    ''' </summary>
    Private Sub UpdateRevision(ByVal strKeyIdx As String, ByVal strName As String, ByVal strShortDescr As String, ByVal strLongDescr As String, ByVal strUser As String, ByVal dDate As Date, byteImage() As Byte)
        Try
            'Verifico se esiste l'attribute set generale
            Dim oAttSet As IZAttributeSet = Nothing
            Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
            Try
                oAttSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
            Catch ex As Exception
            End Try
            If Not oAttSet Is Nothing Then
                'Scrivo i dati
                Try

                    ' The same Add pattern as the new-revision path is used on the existing key,
                    ' and the fields are then re-added into that attribute's set.
                    oAttSet.Add(strKeyIdx, Nothing, True)
                    Dim oAttObj As IZAttribute = oAttSet(strKeyIdx)
                    Dim oNewAttSet As IZAttributeSet = oAttObj.AttributeSet
                    oNewAttSet.Add("Name", strName, False)
                    oNewAttSet.Add("SDescr", strShortDescr, False)
                    oNewAttSet.Add("LDescr", strLongDescr, False)
                    oNewAttSet.Add("User", strUser, False)
                    oNewAttSet.Add("Validity", dDate, False)
                    oNewAttSet.Add("Picture", byteImage, False)
                    'Update Customs
                    UpdateCustoms()
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the number of child attributes in the revisions set, or 0 when the set is missing or
    ''' the element is unset.
    ''' </summary>
    Public Function CountRevisions() As Integer
        Dim nRet As Integer = 0
        Try
            Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
            Dim oAttSet As IZAttributeSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
            If Not oAttSet Is Nothing Then
                nRet = oAttSet.Count
                Exit Try
            End If
        Catch ex As Exception
        End Try
        Return nRet
    End Function

    ''' <summary>
    ''' Uses the same rule as the key numbering in AddNewRevision, so the number shown in numeric
    ''' mode matches the key about to be created. An empty or missing set gives 1, and a last key of
    ''' Revision_00004 gives 5.
    ''' </summary>
    Public Function GetNextRevisionIndex() As Integer
        Dim nRet As Integer = 0
        Try
            'Verifico se esiste l'attribute set generale
            Dim oAttSet As IZAttributeSet = Nothing
            Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
            Try
                oAttSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
            Catch ex As Exception
            End Try

            If Not oAttSet Is Nothing Then
                Dim oAttObj As IZAttribute = Nothing
                Try
                    'Leggo ultimo revision
                    oAttObj = oAttSet.ByIndex(oAttSet.Count)
                Catch ex As Exception
                End Try

                If Not oAttObj Is Nothing Then
                    nRet = Val(oAttObj.AttributeName.Replace("Revision_", ""))
                End If
            End If
        Catch ex As Exception
        End Try
        ' The +1 is applied after the Try as well, so a failure still returns 1.
        Return nRet + 1
    End Function

    ''' <summary>
    ''' Deletes one revision after a Yes/No prompt and returns True only when the key existed and
    ''' Delete succeeded. The emptied revisions set itself stays on the element.
    ''' </summary>
    Public Function RemoveRevision(ByVal strKeyIdx As String) As Boolean
        Dim bRet As Boolean = False
        If MessageBox.Show(My.Resources.REV_SN_DELETEREVISION, "IPRORevisionMgr", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Custom properties are rebuilt after the Try whenever the user answered Yes, even if
            ' the key was absent or deletion failed.
            Try
                Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
                Dim oAttSet As IZAttributeSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
                If Not oAttSet Is Nothing Then
                    'Verifico se è già presente
                    Dim oAttObj As ZAttribute = Nothing
                    Try
                        oAttObj = oAttSet.Item(strKeyIdx)
                    Catch ex As Exception
                    End Try
                    If Not oAttObj Is Nothing Then
                        oAttSet.Delete(strKeyIdx)
                        bRet = True
                    End If
                End If
            Catch ex As Exception
                bRet = False
                Exit Try
            End Try

            'Update Customs
            UpdateCustoms()
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Drops the whole revisions set. bAskConfirm False skips the prompt, so callers can clear the
    ''' history without user interaction.
    ''' </summary>
    Public Function RemoveAllRevision(ByVal bAskConfirm As Boolean) As Boolean
        Dim bRet As Boolean = False
        Dim bDelete As Boolean = False
        If bAskConfirm Then
            If MessageBox.Show(My.Resources.REV_SN_DELETEREVISIONS, "IPRORevisionMgr", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                bDelete = True
            End If
        Else
            bDelete = True
        End If
        If bDelete Then
            Try
                Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
                Dim oAttSet As IZAttributeSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
                Try
                    If Not oAttSet Is Nothing Then
                        ' Because the set is removed entirely, the UpdateCustoms call that follows
                        ' finds no revisions and only clears the revision properties.
                        oAttMgr.RemoveAttributeSet("IPRO_Revisions")
                        bRet = True
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            'Update Customs
            UpdateCustoms()
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Derives a letter name from the last revision's number n. Values from 0 to 25 map to A–Z, so
    ''' no revisions gives "A" and a last key of 00001 gives "B". Above 25, a leading letter is
    ''' added.
    ''' </summary>
    Public Function GetNextRevisionName() As String
        Dim nRevisions As Integer = 0
        ' "A" is both the base character for the letter arithmetic and the result returned when an
        ' exception occurs.
        Dim strRet As String = "A"
        Dim strSymbol As String = ""
        Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
        Try
            'Verifico se esiste l'attribute set generale
            Dim oAttSet As IZAttributeSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
            If Not oAttSet Is Nothing Then
                Dim oAttObj As IZAttribute = oAttSet.ByIndex(oAttSet.Count)
                If Not oAttObj Is Nothing Then
                    nRevisions = Val(oAttObj.AttributeName.Replace("Revision_", ""))
                End If
            End If

            If nRevisions > 25 Then
                'Conto le Zeta
                Dim nConta As Integer = Int(nRevisions / 26)
                ' Int(n/26) selects the leading letter: 1 keeps "A", 2 gives "B". So 26 gives
                ' "AA", 51 gives "AZ" and 52 gives "BA".
                strSymbol = "A"
                If nConta > 1 Then
                    Dim [cChar] As Char = strSymbol.Chars(0)
                    [cChar] = System.Convert.ToChar(System.Convert.ToInt16([cChar]) + nConta - 1)
                    strSymbol = [cChar]
                End If
                ' The remainder picks the second letter: 26 gives "A", 51 gives "Z".
                nRevisions = nRevisions Mod 26
            End If
            Dim cChar2 As Char = strRet.Chars(0)
            ' The letter is computed from its character code, so an offset of 0 keeps "A" and 25
            ' gives "Z".
            cChar2 = System.Convert.ToChar(System.Convert.ToInt16(cChar2) + nRevisions)
            strRet = strSymbol & cChar2

        Catch ex As Exception
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Builds one Revision for each child attribute in stored order, so the last item is the
    ''' newest, which UpdateCustoms relies on. A missing set gives an empty list, never Nothing.
    ''' </summary>
    Public Function GetRevisions() As List(Of Revision)

        Dim collRet As New List(Of Revision)
        Try
            Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr

            Dim oAttSet As IZAttributeSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
            If Not oAttSet Is Nothing Then
                Dim nContaAtt As Integer = oAttSet.Count
                ' The attribute set is indexed from 1, so the loop runs from 1 to Count.
                For nX As Integer = 1 To nContaAtt
                    Dim oAttObj As ZAttribute = Nothing
                    Try
                        oAttObj = oAttSet.ByIndex(nX)
                    Catch ex As Exception
                    End Try

                    If Not oAttObj Is Nothing Then
                        Dim oAttSetObj As IZAttributeSet = oAttObj.AttributeSet
                        Dim strAttName As String = oAttObj.AttributeName
                        ' These reads are outside any inner Try. A missing field ends the whole
                        ' loop through the outer Catch, and the list then holds only the entries
                        ' read so far.
                        Dim strName As String = oAttSetObj.Item("Name").AttributeValue
                        Dim strSDescr As String = oAttSetObj.Item("SDescr").AttributeValue
                        Dim strLDescr As String = oAttSetObj.Item("LDescr").AttributeValue
                        Dim dValidity As Date = oAttSetObj.Item("Validity").AttributeValue
                        Dim strUser As String = oAttSetObj.Item("User").AttributeValue
                        Dim byteImage As Byte()
                        ' A missing Picture leaves byteImage Nothing, and the Revision is still
                        ' added.
                        Try
                            byteImage = oAttSetObj.Item("Picture").AttributeValue
                        Catch ex As Exception
                        End Try
                        Try
                            Dim o As New Revision(strAttName, strName, strSDescr, strLDescr, strUser, dValidity, byteImage)
                            collRet.Add(o)
                        Catch ex As Exception

                        End Try

                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return collRet
    End Function

    ''' <summary>
    ''' Returns the revision stored under the full key such as "Revision_00002", or Nothing when the
    ''' set or the key is missing or a field cannot be read.
    ''' </summary>
    Public Function GetRevision(ByVal strKeyIdx As String) As Revision

        Dim ret As Revision = Nothing

        Try
            Dim oAttMgr As IZAttributeMgr = m_cIZElement.AttributeMgr
            Dim oAttSet As IZAttributeSet = oAttMgr.GetAttributeSet("IPRO_Revisions")
            If Not oAttSet Is Nothing Then
                'Verifico se è già presente
                Dim oAttObj As ZAttribute = Nothing
                Try
                    oAttObj = oAttSet.Item(strKeyIdx)
                Catch ex As Exception
                End Try
                If Not oAttObj Is Nothing Then
                    Dim oAttSetObj As IZAttributeSet = oAttObj.AttributeSet
                    Dim strAttName As String = oAttObj.AttributeName
                    Dim strName As String = oAttSetObj.Item("Name").AttributeValue
                    Dim strSDescr As String = oAttSetObj.Item("SDescr").AttributeValue
                    Dim strLDescr As String = oAttSetObj.Item("LDescr").AttributeValue
                    Dim dValidity As Date = oAttSetObj.Item("Validity").AttributeValue
                    Dim strUser As String = oAttSetObj.Item("User").AttributeValue
                    Dim byteImage As Byte()
                    Try
                        byteImage = oAttSetObj.Item("Picture").AttributeValue
                    Catch ex As Exception
                    End Try
                    Try
                        Dim o As New Revision(strAttName, strName, strSDescr, strLDescr, strUser, dValidity, byteImage)
                        Return o
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception
            Return Nothing
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Removes every custom property whose key starts with one of nine revision titles, and then
    ''' re-adds five properties from the newest revision. If no revisions exist, the properties stay
    ''' cleared.
    ''' </summary>
    Public Sub UpdateCustoms()
        ' The custom property manager is obtained outside the Try blocks, so an unset element
        ' throws to the caller from here.
        Dim oCustoms As IZCustomPropMgr = m_cIZElement(True)
        'Prima ripulisco tutto
        Try
            ' The loop walks backwards so that RemoveAt does not shift the indexes still to be
            ' visited.
            For n As Integer = oCustoms.Count - 1 To 0 Step -1
                Dim strKey As String = ""
                Dim oVal As Object = Nothing
                oCustoms.GetAt(n, strKey, oVal)
                ' The comparison uses each resource title with every "%" removed, matched as a
                ' prefix of the stored key.
                If strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_ACTIVE.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                ElseIf strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_DESCR.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                ElseIf strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_NOTE.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                ElseIf strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_DATE.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                ElseIf strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_USER.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                ElseIf strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_ACTIVEDESCR.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                ElseIf strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_ACTIVEDATE.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                ElseIf strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_ACTIVENOTE.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                ElseIf strKey.StartsWith(My.Resources.REV_CUSTOM_TITLEREV_ACTIVEUSER.Replace("%", "")) Then
                    Try
                        oCustoms.RemoveAt(n)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try

        'Aggiungo quelle attuali
        Dim collRev As List(Of Revision) = GetRevisions()
        If Not collRev Is Nothing Then
            If collRev.Count > 0 Then
                ' The newest revision is the last element of the list, in the order the attribute
                ' set holds.
                Dim o As Revision = collRev(collRev.Count - 1)
                oCustoms.AddCustomProp(My.Resources.REV_CUSTOM_TITLEREV_ACTIVE, o.Name, True)
                Dim str As String = o.Validity.ToShortDateString()
                ' An empty value is replaced by a resource placeholder for the date, note,
                ' description and user, but not for the name.
                If str = "" Then str = My.Resources.SN_EMPTY_VALUE_FOR_CUSTOM
                oCustoms.AddCustomProp(My.Resources.REV_CUSTOM_TITLEREV_ACTIVEDATE, str, True)
                str = o.LongDescr
                If str = "" Then str = My.Resources.SN_EMPTY_VALUE_FOR_CUSTOM
                oCustoms.AddCustomProp(My.Resources.REV_CUSTOM_TITLEREV_ACTIVENOTE, str, True)
                str = o.ShortDescr
                If str = "" Then str = My.Resources.SN_EMPTY_VALUE_FOR_CUSTOM
                oCustoms.AddCustomProp(My.Resources.REV_CUSTOM_TITLEREV_ACTIVEDESCR, str, True)
                str = o.User
                If str = "" Then str = My.Resources.SN_EMPTY_VALUE_FOR_CUSTOM
                oCustoms.AddCustomProp(My.Resources.REV_CUSTOM_TITLEREV_ACTIVEUSER, str, True)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared check that works on any element passed as Object. It returns True as soon as the
    ''' revisions set exists, even after RemoveRevision has emptied it, and False when the set is
    ''' missing or the lookup throws.
    ''' </summary>
    Public Shared Function AreThereRevisions(ByVal objElement As Object) As Boolean
        Dim bRet As Boolean = False
        Dim oElement As IZElement = objElement
        Dim oAttSet As IZAttributeSet = Nothing
        Try
            oAttSet = oElement.AttributeMgr.GetAttributeSet("IPRO_Revisions")
        Catch ex As Exception
            Return False
        End Try
        If Not oAttSet Is Nothing Then
            bRet = True
        Else
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Read from the per-user VB program settings, with a default of 0 when the value is absent.
    ''' AddNewRevision and EditRevision treat 0 as letter names and any other value as numeric
    ''' indexes.
    ''' </summary>
    Public Function GetCountIndexMode() As Integer
        Return Val(GetSetting("IronPROXT-RevisionMgr", "Setting", "RevisionCountMode", 0))
    End Function

    Public Sub SetCountIndexMode(ByVal iMode As Integer)
        SaveSetting("IronPROXT-RevisionMgr", "Setting", "RevisionCountMode", iMode)
    End Sub

    ''' <summary>
    ''' The Boolean is stored as a number and read back through Val and CBool, so any nonzero stored
    ''' value reads as True, and a missing or zero entry as False.
    ''' </summary>
    Public Function GetExportImage() As Boolean
        Return CBool(Val(GetSetting("IronPROXT-RevisionMgr", "Setting", "ExportImage", 0)))
    End Function

    Public Sub SetExportImage(ByVal iMode As Boolean)
        SaveSetting("IronPROXT-RevisionMgr", "Setting", "ExportImage", Val(iMode))
    End Sub

    Public Function GetTabOrder() As Boolean
        Return CBool(Val(GetSetting("IronPROXT-RevisionMgr", "Setting", "TabOrder", 0)))
    End Function

    Public Sub SetTabOrder(ByVal iMode As Boolean)
        SaveSetting("IronPROXT-RevisionMgr", "Setting", "TabOrder", Val(iMode))
    End Sub

#End Region

#Region "Classe interna"
    ''' <summary>
    ''' Plain data holder for one revision as read from the attribute set. It is filled by
    ''' GetRevisions and GetRevision and read by UpdateCustoms and callers.
    ''' </summary>
    Public Class Revision
#Region "Proprieta private"
        Private m_strAttrName As String
        Private m_strName As String
        Private m_strSDescr As String
        Private m_strLDescr As String
        Private m_dValidity As Date
        Private m_strUser As String
        Private m_byteImage() As Byte

#End Region

#Region "Costruttori"
        Public Sub New()
        End Sub

        ''' <summary>
        ''' byteImage may be Nothing when the stored Picture attribute was missing.
        ''' </summary>
        Public Sub New(ByVal strAttrName As String, ByVal strName As String, ByVal strSDescr As String, ByVal strLDescr As String, ByVal strUser As String, ByVal dDate As Date, ByVal byteImage() As Byte)
            m_strAttrName = strAttrName
            m_strName = strName
            m_strLDescr = strLDescr
            m_strSDescr = strSDescr
            m_dValidity = dDate
            m_strUser = strUser
            m_byteImage = byteImage
        End Sub

#End Region

#Region "Proprieta pubbliche"
        Public Property ByteImage() As Byte()
            Get
                Return m_byteImage
            End Get
            Set(ByVal value As Byte())
                m_byteImage = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the full attribute name such as "Revision_00003", which is the key that
        ''' EditRevision, RemoveRevision and GetRevision expect.
        ''' </summary>
        Public Property KeyIndex() As String
            Get
                Return m_strAttrName
            End Get
            Set(ByVal value As String)
                m_strAttrName = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_strName
            End Get
            Set(ByVal value As String)
                m_strName = value
            End Set
        End Property
        Public Property ShortDescr() As String
            Get
                Return m_strSDescr
            End Get
            Set(ByVal value As String)
                m_strSDescr = value
            End Set
        End Property

        Public Property LongDescr() As String
            Get
                Return m_strLDescr
            End Get
            Set(ByVal value As String)
                m_strLDescr = value
            End Set
        End Property

        Public Property User() As String
            Get
                Return m_strUser
            End Get
            Set(ByVal value As String)
                m_strUser = value
            End Set
        End Property

        Public Property Validity() As Date
            Get
                Return m_dValidity
            End Get
            Set(ByVal value As Date)
                m_dValidity = value
            End Set
        End Property

#End Region

    End Class

#End Region

End Class
