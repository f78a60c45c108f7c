Imports Microsoft.VisualBasic
Imports System.Security
Imports interop
Imports interop.ICApiIronCAD
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports IPROMain

'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
''' CLASS: 	IPROCaptureScene
''' ---------------------------------------------------------
<ClassInterface(ClassInterfaceType.None)> _
<Guid("AD8D6237-1F48-4593-AFDF-818969953A3A")> _
 <ProgId("SelraTro.IPROCaptureScene")> _
 Public Class IPROCaptureScene

	Private m_cIZBase As ICApiIronCAD.IZBaseApp
	Private m_cPictureBox As System.Windows.Forms.PictureBox
	Private m_strPaintApp As String
	Private m_cOrgImage As System.Drawing.Image


	''' CONSTRUCTOR ''''''''''''''''''''''''''''''''''''
	''' <summary>
	''' Simple constructor for the class.</summary>
	''' 
	Public Sub New()
		' The name is passed to Process.Start without a path and is resolved through the Windows
		' search path.
		m_strPaintApp = "MSPaint"
	End Sub

	'This should be implemented in each sub command
	Public Sub OnDragDropCaptureScene(ByVal pDragDropHook As Object)

		Dim cIPROLic As IPROLic = New IPROLic

		Dim ulReponse As Long = 0
		Dim ulKey As Long = 0
		Dim bLicensed As Boolean = False

		' The host is late-bound. The scene API object is tried under two property names, and a
		' missing name only leaves m_cIZBase unset.
		Dim app As Object = pDragDropHook.application
		Dim hWnd As Integer


		Try
			m_cIZBase = CType(app.ZIronCADApp, ICApiIronCAD.IZBaseApp)
		Catch ex As Exception
		End Try

		Try
			If m_cIZBase Is Nothing Then
				m_cIZBase = CType(app.ZInovateApp, ICApiIronCAD.IZBaseApp)
			End If
		Catch ex As Exception
		End Try


		'verify license
		If cIPROLic.IsIronCADAddinVersion() = True Then

			cIPROLic.SilentMode = False

			' Only LIC_FULL and LIC_DBB_LIMITED_TIME enable the add-in. Any other result returns
			' before the dialog opens.
			Dim ReturnValue As IPROLic.LicenseAddinType = cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)

			If ReturnValue = IPROLic.LicenseAddinType.LIC_FULL Or _
				ReturnValue = IPROLic.LicenseAddinType.LIC_DBB_LIMITED_TIME Then
				bLicensed = True
			End If

		Else
			cIPROLic.SilentMode = False

			'oldest license
			ulReponse = cIPROLic.verifyLicense(Me.GetAppFolder() + "\IronPROXT.lic", "", ulKey)

			' The older licence check passes only when the response exceeds the key by exactly
			' this constant.
			If (ulReponse - ulKey) = 15061985 Then
				bLicensed = True
			Else
				bLicensed = False
			End If
		End If
		cIPROLic = Nothing


		'--- END DEMO
		If bLicensed = False Then
			Return
		End If


		hWnd = app.hwnd

		If Not (m_cIZBase Is Nothing) Then
			' Showing the modeless dialog with the host window as owner keeps it in front of the
			' host and tied to it.
			Dim win32Wrap As Win32HWNDWrapper = New Win32HWNDWrapper(CType(hWnd, IntPtr))
			Dim myForm As dlgImageMgr = New dlgImageMgr

			myForm.ICApplication = m_cIZBase
			myForm.ImageManager = Me
			' Every image method works on this picture box, so a start method must have run before
			' any of them.
			m_cPictureBox = myForm.PicBox 'CaptureImage picture box
			myForm.Show(win32Wrap)
		End If
	End Sub

	Public Sub StartApplication(ByVal objAppBase As object)
		m_cIZBase = CType(objAppBase, ICApiIronCAD.IZBaseApp)

		Dim hWnd As Integer
		' Unlike the drag-drop entry, the host window handle comes from the API frame, so
		' objAppBase must already be an IZBaseApp.
		hWnd = m_cIZBase.Frame.HWND


		Dim cIPROLic As IPROLic = New IPROLic

		Dim ulReponse As Long = 0
		Dim ulKey As Long = 0
		Dim bLicensed As Boolean = False

		'verify license
		If cIPROLic.IsIronCADAddinVersion() = True Then

			cIPROLic.SilentMode = False

			Dim ReturnValue As IPROLic.LicenseAddinType = cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)

			If ReturnValue = IPROLic.LicenseAddinType.LIC_FULL Or _
				ReturnValue = IPROLic.LicenseAddinType.LIC_DBB_LIMITED_TIME Then
				bLicensed = True
			End If

		Else
			cIPROLic.SilentMode = False

			'oldest license
			ulReponse = cIPROLic.verifyLicense(Me.GetAppFolder() + "\IronPROXT.lic", "", ulKey)

			If (ulReponse - ulKey) = 15061985 Then
				bLicensed = True
			Else
				bLicensed = False
			End If
		End If
		cIPROLic = Nothing


		'--- END DEMO
		If bLicensed = False Then
			Return
		End If


		If Not (m_cIZBase Is Nothing) Then
			Dim win32Wrap As Win32HWNDWrapper = New Win32HWNDWrapper(CType(hWnd, IntPtr))
			Dim myForm As dlgImageMgr = New dlgImageMgr

			myForm.ICApplication = m_cIZBase
			myForm.ImageManager = Me
			m_cPictureBox = myForm.PicBox 'CaptureImage picture box
			myForm.Show(win32Wrap)
		End If
	End Sub

	''' <summary>
	''' Both the shown image and the original are released. They hold GDI+ memory, and images loaded
	''' with FromFile also hold their files open.
	''' </summary>
	Public Sub TerminateClass()
		'release the images just in case
		If Not (m_cPictureBox.Image Is Nothing) Then
			m_cPictureBox.Image.Dispose()
		End If
		If Not (m_cOrgImage Is Nothing) Then
			m_cOrgImage.Dispose()
		End If
	End Sub

	Public Function GenerateExportedImage() As Boolean
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Try
			'release the images just in case
			If Not (m_cPictureBox.Image Is Nothing) Then
				m_cPictureBox.Image.Dispose()
				m_cPictureBox.Image = Nothing
			End If
			If Not (m_cOrgImage Is Nothing) Then
				m_cOrgImage.Dispose()
				m_cOrgImage = Nothing
			End If

			'Find the screen height
			Dim iHeight As Integer = My.Computer.Screen.WorkingArea.Height
			'Find the screen width
			Dim iWidth As Integer = My.Computer.Screen.WorkingArea.Width

			Dim strTmp As String = My.Computer.FileSystem.SpecialDirectories.Temp
			'https://msdn.microsoft.com/en-us/library/system.io.path.getrandomfilename(v=vs.110).aspx
			Dim strRandomName As String = System.IO.Path.GetRandomFileName()
			' The path is the temp folder, then the document file name, then a random name, then
			' ".jpg". The random part keeps repeated captures of the same document from reusing
			' one file.
			Dim strVal As String = System.IO.Path.Combine(strTmp, System.IO.Path.GetFileName(m_cIZBase.ActiveDoc.Name) & strRandomName & ".jpg")

			'delete the file, the file should'nt be there, but just in can be...
			If My.Computer.FileSystem.FileExists(strVal) Then
				Try
					My.Computer.FileSystem.DeleteFile(strVal)
				Catch ex As Exception
				End Try
			End If

			If m_cIZBase.ActiveDoc.Type = interop.ICApiIronCAD.eZDocType.Z_SCENE Then

				Dim cIZSceneDoc As ICApiIronCAD.IZSceneDoc = CType(m_cIZBase.ActiveDoc, ICApiIronCAD.IZSceneDoc)

				'saving camera setting for agusting the image after export

				Dim cCamPos As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Position
				Dim cCamCOI As Object = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest

				Dim dblOldVal As Double = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView


				'export the image
				cIZSceneDoc.ExportImage2(strVal, ICApiIronCAD.eZImageFormat.Z_IMAGE_JPG, iWidth, iHeight, True)


				'Re-establish the camera position and center of rotation since IronCAD changes that in the export.
				cIZSceneDoc.CameraMgr.ActiveCamera.Position = cCamPos
				cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = cCamCOI
				'set the camera view back to what it was
				cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dblOldVal

			Else
				' Any document that is not a scene is cast as a drawing. Another type throws here
				' and the function returns False.
				Dim cIZDrawingDoc As ICApiIronCAD.IZDrawingDoc = CType(m_cIZBase.ActiveDoc, ICApiIronCAD.IZDrawingDoc)

				' Drawings use these fixed export settings. The working area size above applies
				' only to scenes.
				cIZDrawingDoc.TDExportControl.DPI = 300
				cIZDrawingDoc.TDExportControl.Height = 906
				cIZDrawingDoc.TDExportControl.Width = 640
				cIZDrawingDoc.TDExportControl.CurveRepresentation = ICApiIronCAD.eZTDExportCurveRepresentation.Z_EXPORT_TRUE_CURVES
				cIZDrawingDoc.TDExportControl.ExportColors = True
				cIZDrawingDoc.TDExportControl.ColorDepth = ICApiIronCAD.eZTDExportColorDepth.Z_COLOR_DEPTH_24BIT
				cIZDrawingDoc.TDExportControl.JPGQuality = ICApiIronCAD.eZTDExportJPGQuality.Z_JPG_QUALITY_HIGHEST
				cIZDrawingDoc.TDExportControl.Transparency = True

				cIZDrawingDoc.TDExportControl.ExportSheet(cIZDrawingDoc.ActiveSheet, strVal, ICApiIronCAD.eZExportDrawingType.Z_TD_EXPORT_JPG)

			End If

			' The image is loaded twice so the picture box and m_cOrgImage own separate images.
			' Disposing the shown image after an edit must not destroy the source that later edits
			' read from.
			m_cPictureBox.Image = System.Drawing.Image.FromFile(strVal)
			m_cOrgImage = System.Drawing.Image.FromFile(strVal)

		Catch ex As Exception
			GenerateExportedImage = False
			Exit Function
		End Try

		GenerateExportedImage = True
		Exit Function
	End Function

	Public Function GenerateSelectedExportedImage() As Boolean
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            'release the images just in case
            If Not (m_cPictureBox.Image Is Nothing) Then
                m_cPictureBox.Image.Dispose()
                m_cPictureBox.Image = Nothing
            End If
            If Not (m_cOrgImage Is Nothing) Then
                m_cOrgImage.Dispose()
                m_cOrgImage = Nothing
            End If

            'Find the screen height
            Dim iHeight As Integer = My.Computer.Screen.WorkingArea.Height
            'Find the screen width
            Dim iWidth As Integer = My.Computer.Screen.WorkingArea.Width

            Dim strTmp As String = My.Computer.FileSystem.SpecialDirectories.Temp
            'https://msdn.microsoft.com/en-us/library/system.io.path.getrandomfilename(v=vs.110).aspx
            Dim strRandomName As String = System.IO.Path.GetRandomFileName()
            Dim strVal As String = System.IO.Path.Combine(strTmp, System.IO.Path.GetFileName(m_cIZBase.ActiveDoc.Name) & strRandomName & ".jpg")

            'delete the file, the file should'nt be there, but just in can be...
            If My.Computer.FileSystem.FileExists(strVal) Then
                Try
                    My.Computer.FileSystem.DeleteFile(strVal)
                Catch ex As Exception
                End Try
            End If

            If m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE Then
                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc

                Dim iSelectedCount As Integer = 0
                Dim cSelectElem As IZElement = Nothing
                ' The selection is read once here and reused in every loop below. The steps that
                ' follow clear and rebuild the live selection, so it cannot be queried again.
                Dim cIZArray As IZArray = cIZSceneDoc.SelectionMgr.GetSelectedElementsZArray()
                cIZArray.Count(iSelectedCount)

                If iSelectedCount > 0 Then
                    ' Start from a fully visible scene with an empty selection. Everything still
                    ' selected when HideSelectedElements runs will be hidden.
                    cIZSceneDoc.SelectionMgr.UnhideAllElements()
                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()

                    'SELECT ALL TOP LEVEL ELEMENT
                    cIZSceneDoc.SelectionMgr.SelectAllTopLevelElements()
                    'Hide all top level elements which are not selected
                    For i As Integer = 0 To iSelectedCount - 1 Step 1
                        cIZArray.Get(i, cSelectElem)
                        ' Deselect the chosen element, then deselect its assembly ancestors while
                        ' selecting their other children. The hide step then removes the siblings
                        ' but keeps the path to the chosen element.
                        cIZSceneDoc.SelectionMgr.RemoveElementFromSelection(cSelectElem)
                        ManageSelectionElements(cSelectElem, cIZSceneDoc)
                    Next
                    ' A later element's pass selects the siblings on its path, among them an earlier
                    ' element in another branch or its assemblies: every chosen path leaves the
                    ' selection again.
                    For i As Integer = 0 To iSelectedCount - 1 Step 1
                        cIZArray.Get(i, cSelectElem)
                        cIZSceneDoc.SelectionMgr.RemoveElementFromSelection(cSelectElem)
                        FixParentSelectionStatus(cSelectElem, cIZSceneDoc)
                    Next

                    'Hide elements, internally linked (i.e Proe/Catia/Pro/E/SW...) and their each child if hidden
                    Try
                        ' This hides every element still selected, meaning everything except the
                        ' chosen elements and their ancestors.
                        cIZSceneDoc.SelectionMgr.HideSelectedElements()
                    Catch ex As Exception

                    End Try


                    For i As Integer = 0 To iSelectedCount - 1 Step 1
                        cIZArray.Get(i, cSelectElem)

                        Dim cIZSceneElem As IZSceneElement = cSelectElem
                        Dim cIRList As Object = cIZSceneElem.GetInternallyLinkedElements
                        Dim nCnt = cIRList.length - 1
                        Dim n As Integer
                        Dim cSelElem As IZElement
                        For n = 0 To nCnt Step 1
                            cSelElem = Nothing
                            cSelElem = cIRList(n)
                            ' The linked list can contain the element itself. Skipping it by Id
                            ' keeps the chosen element visible while its linked elements are
                            ' hidden.
                            If Not (cSelElem.Id = cSelectElem.Id) Then
                                Try
                                    'Hide all top level elements will return the internally linked elements as well
                                    If (cSelElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                                        Dim cAssem As IZAssembly = cSelElem
                                        cAssem.IsHidden = True
                                    Else
                                        Dim cPart As IZPart = cSelElem
                                        cPart.IsHidden = True
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    Next


                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
                    For i As Integer = 0 To iSelectedCount - 1 Step 1
                        cIZArray.Get(i, cSelectElem)
                        ' Chosen elements are made visible again in case hiding a parent or a
                        ' linked element also hid them.
                        cIZSceneDoc.SelectionMgr.AddElementToSelection(cSelectElem, True)

                        Try
                            If (cSelectElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                                Dim cAssem As IZAssembly = cSelectElem
                                cAssem.IsHidden = False
                            Else
                                Dim cPart As IZPart = cSelectElem
                                cPart.IsHidden = False
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
                    'Redraw the scene and update
                    cIZSceneDoc.Redraw()
                    cIZSceneDoc.Update()

                    'saving camera setting for agusting the image after export
                    Dim cCamPos As Object = cIZSceneDoc.CameraMgr.ActiveCamera.Position
                    Dim cCamCOI As Object = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest

                    Dim dblOldVal As Double = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView


                    'export the image
                    cIZSceneDoc.ExportImage2(strVal, eZImageFormat.Z_IMAGE_JPG, iWidth, iHeight, True)

                    'Re-establish the camera position and center of rotation since IronCAD changes that in the export.
                    cIZSceneDoc.CameraMgr.ActiveCamera.Position = cCamPos
                    cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = cCamCOI
                    'set the camera view back to what it was
                    cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = dblOldVal


                    ''Show all hidden elements
                    For i As Integer = 0 To iSelectedCount - 1 Step 1
                        cIZArray.Get(i, cSelectElem)
                        Dim cIZSceneElem As IZSceneElement = cSelectElem
                        Dim cIRList As Object = cIZSceneElem.GetInternallyLinkedElements
                        Dim nCnt = cIRList.length - 1
                        Dim n As Integer
                        Dim cSelElem As IZElement
                        For n = 0 To nCnt Step 1
                            ' This undoes the hiding of linked elements done before the export,
                            ' using the same Id rule.
                            cSelElem = cIRList(n)
                            If Not (cSelElem.Id = cSelectElem.Id) Then
                                Try
                                    'Hide all top level elements will return the internally linked elements as well
                                    If (cSelElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                                        Dim cAssem As IZAssembly = cSelElem
                                        cAssem.IsHidden = False
                                    Else
                                        Dim cPart As IZPart = cSelElem
                                        cPart.IsHidden = False
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    Next

                    ' This restores full visibility after the export. The hide state is not kept.
                    cIZSceneDoc.SelectionMgr.UnhideAllElements()
                End If
            End If

            ' With no selection, or when the document is not a scene, no file is written. FromFile
            ' then throws and the function returns False.
            m_cPictureBox.Image = System.Drawing.Image.FromFile(strVal)
            m_cOrgImage = System.Drawing.Image.FromFile(strVal)

        Catch ex As Exception
            GenerateSelectedExportedImage = False
            Exit Function
        End Try

        GenerateSelectedExportedImage = True
        Exit Function
    End Function


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' FUNCTION:	ManageSelectionElements
    ''' --------------------------------------------------------------------------------------------------
    ''' This is method to manage the selection of hierarchy elements
    ''' Param: 	pElem:= Element for which need to mange seclection
    ''' cIZSceneDoc:= caller to SceneDoc interface to check document is ready to save or not?
    ''' 
    ''' HISTORY OF CHANGES:   2018/06/16 Created
    ''' 
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ManageSelectionElements(ByVal cIZElem As interop.ICApiIronCAD.IZElement, ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)

        Try
            'set the parent selection if closed assembly is assembly parent
            SetParentSelectionStatus(cIZElem, cIZsceneDoc)

            'Check the element is part/assembly i.e hierarchy elements
            'if element is part or assembly then get the list of internal child linked elements (II Part)
            'i.e. Pro/E, Unigraph, CATevent etc.
            Dim pSceneElem As interop.ICApiIronCAD.IZSceneElement = cIZElem
            Dim elemObjList As Object = pSceneElem.GetInternallyLinkedElements()
            Dim n = elemObjList.length - 1
            For i As Integer = 0 To n Step 1 'hide all internally linked elements like Catia/Pro/Sw
                Dim childElem As interop.ICApiIronCAD.IZElement = elemObjList(i)
                'if element is parent of closed assembly then remove the selection of the element
                'If it is root parent then do nothing
                SetParentSelectionStatus(childElem, cIZsceneDoc)
            Next

            ' Linked elements are deselected only after all of them have been through
            ' SetParentSelectionStatus. An earlier sibling pass can select a linked element again,
            ' so this second loop must come after the first.
            For j As Integer = 0 To elemObjList.length - 1 Step 1
                Dim childElem As interop.ICApiIronCAD.IZElement = elemObjList(j)
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(childElem) 'Remove linked elements from selection list
                FixParentSelectionStatus(childElem, cIZsceneDoc)
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' FUNCTION:	SetParentSelectionStatus
    ''' --------------------------------------------------------------------------------------------------
    ''' This is method to set the parent selection of internally linked elements i.e. Catia/Pro/E/SW etc.
    ''' 
    ''' Param: 	cIZElem:= Linked Element
    ''' cIZsceneDoc:= caller to check document is ready to save or not?
    ''' 
    ''' HISTORY OF CHANGES:   2018/06/16 Created
    ''' HISTORY OF CHANGES:	2018/09/17 Modified
    ''' 
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub SetParentSelectionStatus(ByVal cIZElem As interop.ICApiIronCAD.IZElement, ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)

        Try
            ' This walks up the hierarchy one level per recursion. It stops at the root or at the
            ' first parent that is not an assembly.
            Dim cParentElement As interop.ICApiIronCAD.IZElement = cIZElem.GetParent()

            'if element is parent of closed assembly then remove the selection of the element
            'If it is root parent then do nothing
            If Not cParentElement Is Nothing Then

                'If the parent element is part and Paretn of internally linked parts
                If cParentElement.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Exit Sub
                End If

                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cParentElement)

                'Iterate all child elements to check selection status
                Dim cChildElement As interop.ICApiIronCAD.IZElement = cParentElement.GetFirstChild()

                While Not cChildElement Is Nothing
                    If Not cChildElement.Id = cIZElem.Id Then
                        ' Siblings are selected so the hide step removes them, while the path to
                        ' cIZElem stays unselected.
                        cIZsceneDoc.SelectionMgr.AddElementToSelection(cChildElement, True)
                    End If
                    cChildElement = cParentElement.GetNextChild()
                End While

                SetParentSelectionStatus(cParentElement, cIZsceneDoc)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' FUNCTION:	FixParentSelectionStatus
    ''' --------------------------------------------------------------------------------------------------
    ''' This is method to fix the parent selection of internally linked elements i.e. Catia/Pro/E/SW etc.
    ''' 
    ''' Param: 	cIZElem:= Linked Element
    ''' cIZsceneDoc:= caller to check document is ready to save or not?
    ''' 
    ''' HISTORY OF CHANGES:   2018/06/16 Created
    ''' 
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub FixParentSelectionStatus(ByVal cIZElem As interop.ICApiIronCAD.IZElement, ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)

        Try
            ' Unlike SetParentSelectionStatus, this only deselects assembly ancestors and adds no
            ' siblings. A linked element's parents are kept visible without hiding anything more.
            Dim cParentElement As interop.ICApiIronCAD.IZElement = cIZElem.GetParent()

            'if element is parent of closed assembly then remove the selection of the element
            'If it is root parent then do nothing
            If Not cParentElement Is Nothing Then

                'If the parent element is part and Paretn of internally linked parts
                If cParentElement.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Exit Sub
                End If

                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cParentElement)
                FixParentSelectionStatus(cParentElement, cIZsceneDoc)
            End If
        Catch ex As Exception
        End Try
    End Sub

	Public Function CaptureICScreen() As Object
		'release the images just in case
		If Not (m_cPictureBox.Image Is Nothing) Then
			m_cPictureBox.Image.Dispose()
			m_cPictureBox.Image = Nothing
		End If
		If Not (m_cOrgImage Is Nothing) Then
			m_cOrgImage.Dispose()
			m_cOrgImage = Nothing
		End If

		Dim strTmp As String = My.Computer.FileSystem.SpecialDirectories.Temp
		'https://msdn.microsoft.com/en-us/library/system.io.path.getrandomfilename(v=vs.110).aspx
		Dim strRandomName As String = System.IO.Path.GetRandomFileName()
		Dim strVal As String = strTmp & "\" & System.IO.Path.GetFileName(m_cIZBase.ActiveDoc.Name) & strRandomName & ".jpg"


		'delete the file, the file should'nt be there, but just in can be...
		Try
			If My.Computer.FileSystem.FileExists(strVal) Then
				My.Computer.FileSystem.DeleteFile(strVal)
			End If
		Catch ex As Exception
		End Try

		Try
			Dim left As Integer
			Dim top As Integer
			Dim right As Integer
			Dim bottom As Integer

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' GetWindowRect returns screen coordinates, so the size is right minus left. For
            ' example, left 100 and right 1380 give a width of 1280. A zero or negative size
            ' throws in the Bitmap constructor and returns False.
            m_cIZBase.Frame.GetWindowRect(left, top, right, bottom)
			Dim b As New Bitmap(right - left, bottom - top, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
			Dim g As Graphics = Graphics.FromImage(b)

			' CopyFromScreen copies whatever pixels are on screen in that rectangle, including any
			' window lying over the host.
			g.CopyFromScreen(left, top, 0, 0, _
					   New Size(right - left, bottom - top))
			Cursor.Current = Cursors.Default


			m_cPictureBox.Image = b
			' Clone gives m_cOrgImage its own copy for the same reason. The adjustment methods
			' dispose the picture box image but keep reading m_cOrgImage.
			m_cOrgImage = CType(m_cPictureBox.Image.Clone(), System.Drawing.Image)


		Catch ex As Exception
			CaptureICScreen = False
			Exit Function
		End Try

		CaptureICScreen = True
	End Function

	Public Function StartPaint() As Boolean
		StartPaint = False
		Try

			If Not m_cPictureBox.Image Is Nothing Then
				'Retrieve the folder of the current doc
				Dim strTmp As String = System.IO.Path.GetDirectoryName(m_cIZBase.ActiveDoc.Name)
				If strTmp = "" Then
					'user pictures folder..................
					strTmp = My.Computer.FileSystem.SpecialDirectories.MyPictures
				End If

				'https://msdn.microsoft.com/en-us/library/system.io.path.getrandomfilename(v=vs.110).aspx
				Dim strRandomName As String = System.IO.Path.GetRandomFileName()
				Dim strFileName As String = System.IO.Path.Combine(strTmp, strRandomName & System.IO.Path.GetFileName(m_cIZBase.ActiveDoc.Name).Replace(".ics", ".jpg").Replace(".icd", ".jpg"))
				m_cPictureBox.Image.Save(strFileName)

				' The path is quoted so a folder with spaces stays a single argument. The host
				' thread then sleeps 5 seconds to give Paint time to open the file before it is
				' deleted. A failed delete is ignored and the file stays.
				System.Diagnostics.Process.Start(m_strPaintApp, """" & strFileName & """")
				' wait 5 seconds
				System.Threading.Thread.Sleep(5000)

				'delete temp file
				Try
					My.Computer.FileSystem.DeleteFile(strFileName)
				Catch ex As Exception
				End Try
			End If
			StartPaint = True
		Catch ex As Exception
			StartPaint = False
		End Try
	End Function

	Public Function CopyToClipboard() As Boolean
		CopyToClipboard = False
		Try
			If Not m_cPictureBox.Image Is Nothing Then
				' The clipboard is cleared first so only the image format remains on it.
				System.Windows.Forms.Clipboard.Clear()
				System.Windows.Forms.Clipboard.SetImage(m_cPictureBox.Image)
				CopyToClipboard = True
				Exit Function
			End If
		Catch ex As Exception
			CopyToClipboard = False
		End Try
	End Function


	Public Function SaveToFile() As Boolean
		SaveToFile = False
		Try
			If Not m_cPictureBox.Image Is Nothing Then
				Dim saveFileDialog1 As New SaveFileDialog()
				' The document name is a full path. Removing ".ics" leaves a name the dialog can
				' offer and a folder for InitialDirectory.
				Dim fileName As String = m_cIZBase.ActiveDoc.Name.Replace(".ics", "").Replace(".icd", "")
				saveFileDialog1.FileName = fileName

				If fileName <> "" Then
					saveFileDialog1.RestoreDirectory = False
					saveFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(fileName)
				Else
					saveFileDialog1.RestoreDirectory = True
				End If

				saveFileDialog1.Title = "SelraTro - Select Image file to save"
				saveFileDialog1.Filter = "PNG|*.png|JPG|*.jpg|TIF|*.tif|BMP|*.bmp|GIF|*.gif"
				saveFileDialog1.AddExtension = True


				If (saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
					Dim strExt As String = System.IO.Path.GetExtension(saveFileDialog1.FileName)
					Dim id As System.Drawing.Imaging.ImageFormat

					fileName = saveFileDialog1.FileName

					'Determine image format from file extension

					id = Imaging.ImageFormat.Jpeg
					' An extension not listed here is saved as JPEG. PNG is listed first in the
					' filter, so it is the dialog's default.
					Select Case strExt.ToLower()
						Case ".jpg"
							id = Imaging.ImageFormat.Jpeg
						Case ".tif"
							id = Imaging.ImageFormat.Tiff
						Case ".bmp"
							id = Imaging.ImageFormat.Bmp
						Case ".png"
							id = Imaging.ImageFormat.Png
						Case ".gif"
							id = Imaging.ImageFormat.Gif
					End Select

					m_cPictureBox.Image.Save(fileName, id)
					SaveToFile = True
					Exit Function
				End If
			End If
		Catch ex As Exception
			SaveToFile = False
		End Try
	End Function

	' R is red contrast or brightness 0-2 normal = 1, G is green and B is blue
	Public Sub setRGBBrightness(ByVal iValR As Integer, ByVal iValG As Integer, ByVal iValB As Integer, ByVal iBright As Integer, ByVal iGamma As Integer)

		Dim fRedValue As Single
		Dim fGreenValue As Single
		Dim fBlueValue As Single
		Dim fGamma As Single
		Dim fB As Single

		fB = CType((iBright / 100.0), Single)
		fRedValue = 1.0

		' The ColorMatrix translation row adds fB to each channel on a 0..1 scale. iBright 100
		' gives 0, so brightness is unchanged. 150 adds 0.5 (half of full intensity) and 50
		' subtracts 0.5.
		fB = fB - 1.0
		' Channel sliders are percentages. 100 gives a factor of 1.0 (unchanged) and 200 doubles
		' that channel before clamping.
		fRedValue = CType((iValR / 100.0), Single)
		fGreenValue = CType((iValG / 100.0), Single)
		fBlueValue = CType((iValB / 100.0), Single)
		' iGamma 100 gives gamma 1.0, which leaves the tones unchanged.
		fGamma = CType((iGamma / 100.0), Single)

		Dim ia2 As New System.Drawing.Imaging.ImageAttributes()

		Dim cmPicture As New System.Drawing.Imaging.ColorMatrix(New Single()() _
	   {New Single() {fRedValue, 0, 0, 0, 0}, New Single() {0, fGreenValue, 0, 0, 0}, _
	   New Single() {0, 0, fBlueValue, 0, 0}, New Single() {0, 0, 0, 1, 0}, _
	   New Single() {fB, fB, fB, 0, 1}})

		Dim rect As Rectangle
		rect = Rectangle.Round(m_cOrgImage.GetBounds(GraphicsUnit.Pixel))

		Dim iWidth As Integer
		iWidth = m_cOrgImage.Width
		Dim iHeight As Integer
		iHeight = m_cOrgImage.Height

		Dim newImage As New System.Drawing.Bitmap(iWidth, iHeight)

		Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(newImage)

		ia2.SetColorMatrix(cmPicture)

		ia2.SetGamma(fGamma)

		' Every adjustment redraws from m_cOrgImage, not from the picture box image. Calls
		' therefore replace each other instead of stacking: setting brightness 150 twice still
		' gives 150, not 200.
		g.DrawImage(m_cOrgImage, rect, 0, 0, iWidth, iHeight, _
		GraphicsUnit.Pixel, ia2)

		If Not (m_cPictureBox.Image Is Nothing) Then
			m_cPictureBox.Image.Dispose()
		End If

		m_cPictureBox.Image = newImage

		ia2.Dispose()
		g.Dispose()

	End Sub

	Public Sub setGreyScale(ByVal iBright As Integer, ByVal iGamma As Integer)

		Dim fB As Single
        Dim fGamma As Single

        fB = CType((iBright / 100.0), Single)

		fGamma = CType((iGamma / 100.0), Single)
		fB = fB - 1.0

		Dim ia2 As New System.Drawing.Imaging.ImageAttributes()

		Dim cmPicture As New System.Drawing.Imaging.ColorMatrix(New Single()() _
	   {
	   New Single() {0.3F, 0.3F, 0.3F, 0, 0}, _
	   New Single() {0.59F, 0.59F, 0.59F, 0, 0}, _
	   New Single() {0.11F, 0.11F, 0.11F, 0, 0}, _
	   New Single() {0, 0, 0, 1, 0}, _
	   New Single() {fB, fB, fB, 0, 1}})

		Dim rect As Rectangle
		rect = Rectangle.Round(m_cOrgImage.GetBounds(GraphicsUnit.Pixel))

		Dim iWidth As Integer
		iWidth = m_cOrgImage.Width
		Dim iHeight As Integer
		iHeight = m_cOrgImage.Height

		Dim newImage As New System.Drawing.Bitmap(iWidth, iHeight)

		Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(newImage)

		ia2.SetColorMatrix(cmPicture)

		ia2.SetGamma(fGamma)

		g.DrawImage(m_cOrgImage, rect, 0, 0, iWidth, iHeight, _
		GraphicsUnit.Pixel, ia2)


		If Not (m_cPictureBox.Image Is Nothing) Then
			m_cPictureBox.Image.Dispose()
		End If

		m_cPictureBox.Image = newImage

		ia2.Dispose()
		g.Dispose()
	End Sub

	Public Sub setSepia(ByVal iBright As Integer, ByVal iGamma As Integer)
		Dim fB As Single
		Dim fGamma As Single

		fB = CType((iBright / 100.0), Single)

		fGamma = CType((iGamma / 100.0), Single)
		fB = fB - 1.0

		Dim ia2 As New System.Drawing.Imaging.ImageAttributes()

		Dim cmPicture As New System.Drawing.Imaging.ColorMatrix(New Single()() _
	   {
	   New Single() {0.293F, 0.249F, 0.172F, 0, 0}, _
	   New Single() {0.669F, 0.586F, 0.434F, 0, 0}, _
	   New Single() {0.19F, 0.17F, 0.14F, 0, 0}, _
	   New Single() {0, 0, 0, 1, 0}, _
	   New Single() {fB, fB, fB, 0, 1}})

		Dim rect As Rectangle
		rect = Rectangle.Round(m_cOrgImage.GetBounds(GraphicsUnit.Pixel))

		Dim iWidth As Integer
		iWidth = m_cOrgImage.Width
		Dim iHeight As Integer
		iHeight = m_cOrgImage.Height

		Dim newImage As New System.Drawing.Bitmap(iWidth, iHeight)

		Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(newImage)

		ia2.SetColorMatrix(cmPicture)

		ia2.SetGamma(fGamma)

		g.DrawImage(m_cOrgImage, rect, 0, 0, iWidth, iHeight, _
		GraphicsUnit.Pixel, ia2)

		If Not (m_cPictureBox.Image Is Nothing) Then
			m_cPictureBox.Image.Dispose()
		End If

		m_cPictureBox.Image = newImage

		ia2.Dispose()
		g.Dispose()
	End Sub

	Public Sub setGamma(ByVal iGamma As Integer)

		Dim rect As Rectangle
		rect = Rectangle.Round(m_cOrgImage.GetBounds(GraphicsUnit.Pixel))

		Dim iWidth As Integer
		iWidth = m_cOrgImage.Width
		Dim iHeight As Integer
		iHeight = m_cOrgImage.Height

		Dim newImage As New System.Drawing.Bitmap(iWidth, iHeight)
		Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(newImage)


		Dim ia2 As New System.Drawing.Imaging.ImageAttributes()
		Dim fGamma As Single
		fGamma = CType((iGamma / 100.0), Single)

		ia2.SetGamma(fGamma)

		g.DrawImage(m_cOrgImage, rect, 0, 0, iWidth, iHeight, _
		GraphicsUnit.Pixel, ia2)

		If Not (m_cPictureBox.Image Is Nothing) Then
			m_cPictureBox.Image.Dispose()
		End If

		m_cPictureBox.Image = newImage

		ia2.Dispose()
		g.Dispose()
	End Sub

	Public Function Crop(ByVal cropX As Integer, ByVal cropY As Integer, ByVal cropWidth As Integer, ByVal cropHeight As Integer) As Boolean
		Try
			Dim rect As New Rectangle(cropX, cropY, cropWidth, cropHeight)

			'This is the image to be cropped.
			Dim img As New Bitmap(m_cPictureBox.Image, m_cPictureBox.Width, m_cPictureBox.Height)

			'This will be the cropped image;
			Dim bmp As New Bitmap(cropWidth, cropHeight)
			Dim g As Graphics = Graphics.FromImage(bmp)

			g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
			g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
			g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

			g.DrawImage(img, 0, 0, rect, GraphicsUnit.Pixel)

			If Not (m_cPictureBox.Image Is Nothing) Then
				m_cPictureBox.Image.Dispose()
			End If

			m_cPictureBox.Image = bmp

			If Not (m_cOrgImage Is Nothing) Then
				m_cOrgImage.Dispose()
			End If
			' The cropped result becomes the new original. Later colour adjustments start from it,
			' and any adjustment already shown is baked into it.
			m_cOrgImage = CType(m_cPictureBox.Image.Clone(), System.Drawing.Image)

			g.Dispose()

			Return True
		Catch
			Return False
		End Try
	End Function

	''' FUNCTION:	CaptureICScene
	''' --------------------------------------------------------------------------------------------------
	''' This function will capture a sub portion of IronCAD. The portion returned is the portion in the 
	''' currently active scene and window pane.
	''' 
	Private Sub CaptureICScene()
		Try
			Dim left As Integer
			Dim top As Integer
			Dim right As Integer
			Dim bottom As Integer

			Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

			'Retrieve the pane that is connected to the IC Application.
			Dim cIZsceneDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
			Dim cIZWindowMgr As interop.ICApiIronCAD.IZWindowMgr = cIZsceneDoc.WindowMgr
			Dim cIZWindow As interop.ICApiIronCAD.IZWindow = cIZWindowMgr.ActiveWindow

			' Only the active pane is captured, not the whole frame, and the result is saved to a
			' file and opened without passing through the picture box.
			cIZWindowMgr.ActivePane.GetWindowRect(left, top, right, bottom)
			Dim b As New Bitmap(right - left, bottom - top, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
			Dim g As Graphics = Graphics.FromImage(b)

			g.CopyFromScreen(left, top, 0, 0, _
					   New Size(right - left, bottom - top))

			Cursor.Current = Cursors.Default

			Dim saveFileDialog1 As New SaveFileDialog()
			Dim fileName As String = m_cIZBase.ActiveDoc.Name.Replace(".ics", "")
			saveFileDialog1.FileName = fileName

			If fileName <> "" Then
				saveFileDialog1.RestoreDirectory = False
				saveFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(fileName)
			Else
				saveFileDialog1.RestoreDirectory = True
			End If

			saveFileDialog1.Title = "SelraTro - Select Image file to save"
			saveFileDialog1.Filter = "JPG|*.jpg|TIF|*.tif|PNG|*.png|BMP|*.bmp|GIF|*.gif"
			saveFileDialog1.AddExtension = True


			If (saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
				Dim strExt As String = System.IO.Path.GetExtension(saveFileDialog1.FileName)
				Dim id As System.Drawing.Imaging.ImageFormat

				'Determine image format from file extension
				id = Imaging.ImageFormat.Jpeg
				Select Case strExt.ToLower()
					Case ".jpg"
						id = Imaging.ImageFormat.Jpeg
					Case ".tif"
						id = Imaging.ImageFormat.Tiff
					Case ".bmp"
						id = Imaging.ImageFormat.Bmp
					Case ".png"
						id = Imaging.ImageFormat.Png
					Case ".gif"
						id = Imaging.ImageFormat.Gif
				End Select

				'Save image to file
				b.Save(saveFileDialog1.FileName, id)
				Try
					System.Diagnostics.Process.Start(saveFileDialog1.FileName)
				Catch ex As Exception

				End Try

			End If

			g.Dispose()

		Catch ex As Exception
			'Do nothing for now.
		End Try

		Cursor.Current = Cursors.Default
	End Sub

	Private Function GetAppFolder() As String

		Dim strAppFolder As String = ""
		' When the key or value is missing this returns an empty string. The licence path then
		' becomes just "\IronPROXT.lic".
		Dim RegApp As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
		If (Not RegApp Is Nothing) Then
			strAppFolder = RegApp.GetValue("ApplDir")
		End If

		Return strAppFolder

	End Function


End Class
