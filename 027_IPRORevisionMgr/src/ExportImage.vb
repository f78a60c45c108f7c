' Renders JPEG snapshots of the active IronCAD scene (the whole scene, only the current selection,
' or one element with its ancestors and descendants) and returns their file paths or shows them in
' a PictureBox. Each export saves the active camera, often swings it to an isometric view with
' CameraAlongAngleVect, calls ExportImage2 at a fixed size, rescales the file in place with
' ResizeImage and then restores the camera. Isolating one element relies on m_iAllIds, a flat list
' of element IDs filled by EvaluateElement; GetIDOfElementsToHide subtracts the IDs to keep from
' it. Selection export instead hides elements through the selection manager and unhides everything
' afterwards.
Imports interop.ICApiIronCAD
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Classe di gestione degli oggetti e delle scene di una revizione
''' </summary>
''' <remarks></remarks>
Public Class ExportImage

#Region "Campi privati"
    'oggetto che permette di ottenere tutti i componenti presenti in ICAD, e, per ciascuno di essi recuperare l'elemento ICAD corrispondente

    Private m_cIZBase As IZBaseApp
    ''' <summary>
    ''' Flat list of the IDs of each top-level element and, through EvaluateElement, of the elements
    ''' inside assemblies. It is filled once and not refreshed, so GetIDOfElementsToHide only
    ''' considers elements present when it was built.
    ''' </summary>
    Private m_iAllIds() As Integer

#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Walks the document that is active at construction time. Later calls read ActiveDoc again, so
    ''' exports target whatever document is active at that moment, while m_iAllIds keeps the IDs
    ''' gathered here.
    ''' </summary>
    Public Sub New(ByVal cIZBase As IZBaseApp)
        MyBase.New()
        m_cIZBase = cIZBase
        ' Starts as Nothing so EvaluateElement's first append creates the array. If the scene has
        ' no top-level elements it stays Nothing, and GetIDOfElementsToHide repeats the walk.
        m_iAllIds = Nothing
        ' all components at the first level
        Dim cIZSceneDoc As IZSceneDoc
        Dim iTopElem As IZElement
        cIZSceneDoc = m_cIZBase.ActiveDoc
        iTopElem = cIZSceneDoc.GetFirstChild
        ' GetFirstChild and GetNextChild act as a cursor on the document, so the loop ends when
        ' GetNextChild returns Nothing.
        Do While Not iTopElem Is Nothing
            EvaluateElement(iTopElem, m_iAllIds)
            iTopElem = cIZSceneDoc.GetNextChild()
        Loop
    End Sub
#End Region

#Region "Metodi Privati"

    ''' <summary>
    ''' Stretches the image file to exactly destinationX by destinationY pixels, without keeping the
    ''' aspect ratio, and overwrites it as JPEG. For example, a 1200x1000 export resized to 300x200
    ''' scales the width by 0.25 and the height by 0.2. Returns True on success and False if
    ''' anything throws; callers ignore the result, so a failed resize leaves the unscaled export in
    ''' place.
    ''' </summary>
    Private Function ResizeImage(ByVal percorsoImmagine As String, ByVal destinationX As Integer, ByVal destinationY As Integer) As Boolean
        Try

            Dim bmp1 As System.Drawing.Bitmap = New System.Drawing.Bitmap(percorsoImmagine)

            Dim originalWidth As Integer = bmp1.Width
            Dim originalHeight As Integer = bmp1.Height

            'Create a new image with the destination  
            Dim resizedBMP As New Bitmap(destinationX, destinationY)
            Dim g As Graphics = Graphics.FromImage(resizedBMP)

            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            ' The source rectangle covers the whole original and the destination covers the whole
            ' new bitmap, so the full picture is scaled rather than cropped.
            g.DrawImage(bmp1, New Rectangle(0, 0, destinationX, destinationY), New Rectangle(0, 0, bmp1.Width, bmp1.Height), GraphicsUnit.Pixel)

            g.Dispose()
            ' A Bitmap loaded from a file keeps that file locked, so it is released before Save
            ' writes to the same path.
            bmp1.Dispose()
            resizedBMP.Save(percorsoImmagine, System.Drawing.Imaging.ImageFormat.Jpeg)

            bmp1.Dispose()
            resizedBMP.Dispose()

            Return True
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Export della EX_Img file In the Element
    ''' </summary>
    ''' <param name="iH"></param>
    ''' <param name="iW"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExportImageOfScene(ByVal iH As Integer, ByVal iW As Integer) As String
        ' Renders the whole active scene from the current camera, with no reorientation and
        ' nothing hidden, at 1200x1000, then rescales it to iW by iH. Returns the temp JPEG path,
        ' or an empty string if the active document is not a scene or any step throws; nothing
        ' here deletes the file.
        ExportImageOfScene = ""

        Try
            'creazione cartella temporanea
            Dim strTmpPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & System.IO.Path.GetRandomFileName & ".jpg"
            If My.Computer.FileSystem.FileExists(strTmpPath) Then My.Computer.FileSystem.DeleteFile(strTmpPath)

            If m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE Then
                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc

                'salvataggio parametri della camera
                Dim savedPosition = cIZSceneDoc.CameraMgr.ActiveCamera.Position
                ' These values are restored only on the success path, because a throw jumps
                ' straight to the Catch; Up is not saved since this method does not reorient the
                ' camera.
                Dim savedCenter = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
                Dim savedFieldOfView = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView

                'export immagine
                cIZSceneDoc.ExportImage2(strTmpPath, eZImageFormat.Z_IMAGE_JPG, 1200, 1000, True, Nothing)


                'resize Immagine
                ResizeImage(strTmpPath, iW, iH)

                'ripristino parametri della camera
                cIZSceneDoc.CameraMgr.ActiveCamera.Position = savedPosition
                cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = savedCenter
                cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = savedFieldOfView

                'valore di ritorno
                ExportImageOfScene = strTmpPath
            End If
        Catch ex As Exception
            ExportImageOfScene = ""
        End Try
    End Function

    ''' <summary>
    ''' Export della EX_Img file In the Element
    ''' </summary>
    ''' <param name="iH"></param>
    ''' <param name="iW"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''
    Public Function ExportImageOfSelection(ByVal iH As Integer, ByVal iW As Integer) As String
        ' Renders only the selected elements. Everything else is made the selection and hidden
        ' with HideSelectedElements, then an isometric JPEG is exported and the scene is unhidden.
        ' Returns the path, or an empty string when nothing is selected, the document is not a
        ' scene, or a step throws. cIZHiddenDoc is set once hiding starts, so the Catch knows
        ' whether visibility and selection need undoing.
        Dim cIZHiddenDoc As IZSceneDoc = Nothing
        Try
            'creazione cartella temporanea
            Dim strTmpPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & System.IO.Path.GetRandomFileName & ".jpg"
            If My.Computer.FileSystem.FileExists(strTmpPath) Then My.Computer.FileSystem.DeleteFile(strTmpPath)

            If m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE Then
                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc

                Dim iSelectionCount As Integer = 0
                Dim iSelectedElem As IZElement = Nothing

                ' Get Selected Elements and Counts
                Dim iCountLevel As Integer
                Dim cIZArray As IZArray
                ' The selection is captured before the calls below rebuild it; cIZArray keeps the
                ' original list for both loops.
                cIZArray = cIZSceneDoc.SelectionMgr.GetSelectedElementsZArray()

                'Selection Count
                cIZArray.Count(iSelectionCount)

                ' With nothing selected, no image is made and the method falls through to return
                ' an empty string.
                If iSelectionCount > 0 Then

                    ' Esport image with only selction Part
                    cIZHiddenDoc = cIZSceneDoc
                    ' Unhiding first means the complement is built over every element. Elements
                    ' the user had hidden before the call are not hidden again afterwards.
                    cIZSceneDoc.SelectionMgr.UnhideAllElements()
                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
                    ' Starting with all top-level elements selected, each chosen element and its
                    ' assembly ancestors are removed while their siblings are added. This turns
                    ' the selection into the complement of the chosen branches.
                    cIZSceneDoc.SelectionMgr.SelectAllTopLevelElements()

                    For iCountLevel = 0 To iSelectionCount - 1
                        cIZArray.Get(iCountLevel, iSelectedElem)

                        cIZSceneDoc.SelectionMgr.RemoveElementFromSelection(iSelectedElem)

                        ' Also walks up the hierarchy and over internally linked elements, so the
                        ' containers and linked elements of the selection stay out of the set that
                        ' will be hidden.
                        ManageSelectionElements(iSelectedElem, cIZSceneDoc)

                    Next iCountLevel

                    ' Hides exactly the complement built above, then clears the selection so it
                    ' can be reused.
                    cIZSceneDoc.SelectionMgr.HideSelectedElements()
                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()

                    ' This second pass re-selects each original element and forces IsHidden to
                    ' False. Assemblies and parts need separate casts; an element of another type
                    ' makes the cast throw and is skipped by the inner Catch.
                    For iCountLevel = 0 To iSelectionCount - 1
                        cIZArray.Get(iCountLevel, iSelectedElem)

                        cIZSceneDoc.SelectionMgr.AddElementToSelection(iSelectedElem, True)
                        Try
                            If iSelectedElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                                Dim cIZAssembly As IZAssembly
                                cIZAssembly = iSelectedElem
                                cIZAssembly.IsHidden = False
                            Else
                                Dim cIZPart As IZPart
                                cIZPart = iSelectedElem
                                cIZPart.IsHidden = False
                            End If
                        Catch ex As Exception
                        End Try
                    Next iCountLevel
                    cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
                    ' Redraw and Update make the hidden state current before ExportImage2 renders
                    ' it.
                    cIZSceneDoc.Redraw()
                    cIZSceneDoc.Update()

                    ' ----------------------------- END Export image with only selction Part  


                    'salvataggio parametri della camera
                    Dim savedPosition = cIZSceneDoc.CameraMgr.ActiveCamera.Position
                    Dim savedCenter = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
                    Dim savedFieldOfView = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView
                    ' Up is saved as well because CameraAlongAngleVect rewrites it.
                    Dim savedUp = cIZSceneDoc.CameraMgr.ActiveCamera.Up

                    ' The Finally restores the camera even when export or resize throws. The
                    ' exception then reaches the outer Catch, which unhides all elements and
                    ' clears the selection.
                    Try
                        CameraAlongAngleVect(cIZSceneDoc, 1, 1, 1)
                        'export immagine
                        cIZSceneDoc.ExportImage2(strTmpPath, eZImageFormat.Z_IMAGE_JPG, 1200, 1000, True, Nothing)

                        'resize Immagine
                        ResizeImage(strTmpPath, iW, iH)
                    Finally
                        'ripristino parametri della camera
                        cIZSceneDoc.CameraMgr.ActiveCamera.Position = savedPosition
                        cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = savedCenter
                        cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = savedFieldOfView
                        cIZSceneDoc.CameraMgr.ActiveCamera.Up = savedUp
                    End Try

                    'valore di ritorno
                    cIZSceneDoc.SelectionMgr.UnhideAllElements()
                    ' On this path UnhideAllElements has already run, so every element is visible
                    ' again when the path is returned.
                    Return strTmpPath
                End If
            End If
        Catch ex As Exception
            If Not cIZHiddenDoc Is Nothing Then
                Try
                    cIZHiddenDoc.SelectionMgr.UnhideAllElements()
                    cIZHiddenDoc.SelectionMgr.RemoveAllFromSelection()
                Catch ex2 As Exception
                End Try
            End If
            Return ""
        End Try
        ' Reached only when no image was made, because nothing was selected or the document is not
        ' a scene.
        ExportImageOfSelection = ""
    End Function

    ''' <summary>
    ''' Renders one element in isometric view. Every element outside its ancestor chain and subtree
    ''' is passed to ExportImage2 as an ID to hide, instead of being hidden in the scene. Returns
    ''' the temp JPEG path, or an empty string when the document is not a scene or a step throws.
    ''' </summary>
    Public Function ExportImageOfElement(ByVal cIZElement As IZElement, ByVal iH As Integer, ByVal iW As Integer) As String
        ExportImageOfElement = ""

        Try
            'creazione cartella temporanea
            Dim strTmpPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & System.IO.Path.GetRandomFileName & ".jpg"
            If My.Computer.FileSystem.FileExists(strTmpPath) Then My.Computer.FileSystem.DeleteFile(strTmpPath)

            If m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE Then
                Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc

                'salvataggio parametri della camera
                Dim savedPosition = cIZSceneDoc.CameraMgr.ActiveCamera.Position
                Dim savedCenter = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
                Dim savedFieldOfView = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView
                Dim savedUp = cIZSceneDoc.CameraMgr.ActiveCamera.Up

                Try
                    ' The camera turn and the ID gathering both happen inside the Try, so the
                    ' Finally restores the camera if either throws.
                    CameraAlongAngleVect(cIZSceneDoc, 1, 1, 1)
                    Dim iIDToHide() As Integer = GetIDOfElementsToHide(cIZSceneDoc, cIZElement)
                    'export immagine
                    cIZSceneDoc.ExportImage2(strTmpPath, eZImageFormat.Z_IMAGE_JPG, 1200, 1000, True, iIDToHide)


                    'resize Immagine
                    ResizeImage(strTmpPath, iW, iH)
                Finally
                    'ripristino parametri della camera
                    cIZSceneDoc.CameraMgr.ActiveCamera.Position = savedPosition
                    cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = savedCenter
                    cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = savedFieldOfView
                    cIZSceneDoc.CameraMgr.ActiveCamera.Up = savedUp
                End Try

                'valore di ritorno
                ExportImageOfElement = strTmpPath
            End If
        Catch ex As Exception
            ExportImageOfElement = ""
        End Try
    End Function

    ''' <summary>
    ''' Export immagine isometrica di un elemento ICAD
    ''' </summary>
    ''' <param name="cIZElement"></param>
    ''' <param name="strFolder"></param>
    ''' <param name="cPictureBox"></param>
    ''' <remarks></remarks>
    Public Sub DisplayPreviewImageOfElement(ByVal cIZElement As IZElement, ByVal strFolder As String, ByVal cPictureBox As PictureBox)
        ' Shows a cached preview of an element in a PictureBox. The JPEG is named after the
        ' element's Id inside strFolder and rendered only when that file is missing, so later
        ' calls for the same Id reuse it even if the model changed. Every exception is swallowed,
        ' so the cursor is reset at the end.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' The target size is ten times the box: a 150x100 box gives 1500x1000, larger than the
            ' 600x500 export, so ResizeImage enlarges it.
            Dim h As Integer = cPictureBox.Height * 10
            Dim w As Integer = cPictureBox.Width * 10
            Try


            Catch ex As Exception

            End Try

            Try
                'creazione cartella temporanea
                Dim strTmpPath As String = strFolder & "\" & cIZElement.Id.ToString & ".jpg"
                If Not My.Computer.FileSystem.FileExists(strTmpPath) Then
                    If m_cIZBase.ActiveDoc.Type = eZDocType.Z_SCENE Then
                        Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
                        Dim iIDToHide() As Integer = GetIDOfElementsToHide(cIZSceneDoc, cIZElement)

                        'salvataggio parametri della camera
                        Dim savedPosition = cIZSceneDoc.CameraMgr.ActiveCamera.Position
                        Dim savedCenter = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
                        Dim savedFieldOfView = cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView
                        Dim savedUp = cIZSceneDoc.CameraMgr.ActiveCamera.Up

                        CameraAlongAngleVect(cIZSceneDoc, 1, 1, 1)
                        'export immagine
                        Try

                            ' Rendered at 600x500, half the size used by the other exports. If
                            ' this throws, no cache file may exist, so nothing is shown and the
                            ' next call renders again.
                            cIZSceneDoc.ExportImage2(strTmpPath, eZImageFormat.Z_IMAGE_JPG, 600, 500, True, iIDToHide)

                            ResizeImage(strTmpPath, w, h)

                        Catch ex As Exception

                        End Try


                        'ripristino parametri della camera
                        cIZSceneDoc.CameraMgr.ActiveCamera.Position = savedPosition
                        cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = savedCenter
                        cIZSceneDoc.CameraMgr.ActiveCamera.FieldOfView = savedFieldOfView
                        cIZSceneDoc.CameraMgr.ActiveCamera.Up = savedUp
                        ' Redraw shows the restored view in the application window.
                        cIZSceneDoc.Redraw()
                    End If
                End If

                If My.Computer.FileSystem.FileExists(strTmpPath) Then
                    Try
                        ' The old image is disposed only after the new one is assigned, so the box
                        ' never holds a disposed image. Image.FromFile keeps the cache file locked
                        ' while it is displayed.
                        Dim oldImage As Image = cPictureBox.Image
                        cPictureBox.Image = Image.FromFile(strTmpPath)
                        If Not oldImage Is Nothing Then oldImage.Dispose()
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try

        Catch ex2 As Exception

        End Try
        Cursor.Current = Cursors.Default
    End Sub



    ''' <summary>
    ''' Keeps an element's branch out of the to-hide selection: its assembly ancestors are
    ''' deselected and their other children selected, then the same is done for each internally
    ''' linked element. The second loop runs only after all linked elements are processed, because
    ''' selecting siblings for one linked element can re-select another linked element or its
    ''' ancestor. Removing them last leaves them all unselected.
    ''' </summary>
    Private Sub ManageSelectionElements(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)
        Try
            SetParentSelectionStatus(cIZElem, cIZsceneDoc)
            Dim cIZSceneElem As IZSceneElement = cIZElem
            ' Returned as a late-bound Object, so .length and indexing are resolved at run time.
            Dim iColl As Object = cIZSceneElem.GetInternallyLinkedElements

            Dim count As Integer
            Dim newElem As IZElement
            For count = 0 To iColl.length - 1
                newElem = iColl(count)
                SetParentSelectionStatus(newElem, cIZsceneDoc)
            Next count

            For count = 0 To iColl.length - 1
                newElem = iColl(count)
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(newElem)
                FixParentSelectionStatus(newElem, cIZsceneDoc)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Climbs the parent chain while parents are assemblies, deselecting each parent and selecting
    ''' its other children. For part D in assembly C in assembly A, C is deselected and D's siblings
    ''' selected, then A is deselected and C's siblings selected. It stops at a parent that is
    ''' Nothing or not an assembly.
    ''' </summary>
    Private Sub SetParentSelectionStatus(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)
        Try
            Dim iParentElem As IZElement = cIZElem.GetParent
            If Not iParentElem Is Nothing Then
                If iParentElem.Type <> eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Return
                End If
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(iParentElem)
                Dim iChild As IZElement
                iChild = iParentElem.GetFirstChild
                While iChild IsNot Nothing
                    ' The element itself is skipped, so it stays unselected while its siblings
                    ' join the selection.
                    If iChild.Id <> cIZElem.Id Then
                        cIZsceneDoc.SelectionMgr.AddElementToSelection(iChild, True)
                    End If
                    ' GetNextChild is a cursor on this parent; the recursive call below starts on
                    ' a different element only after this loop ends.
                    iChild = iParentElem.GetNextChild
                End While
                SetParentSelectionStatus(iParentElem, cIZsceneDoc)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Deselects every assembly ancestor of the element, stopping at the first parent that is
    ''' Nothing or not an assembly. Unlike SetParentSelectionStatus, it selects no siblings.
    ''' </summary>
    Private Sub FixParentSelectionStatus(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)
        Try
            Dim iParentElem As IZElement = cIZElem.GetParent
            If Not iParentElem Is Nothing Then
                If iParentElem.Type <> eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Return
                End If
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(iParentElem)
                FixParentSelectionStatus(iParentElem, cIZsceneDoc)
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Metodi Privati"
    ''' <summary>
    ''' Camera along angle vect
    ''' </summary>
    ''' <param name="dirX"></param>
    ''' <param name="dirY"></param>
    ''' <param name="dirZ"></param>
    Private Sub CameraAlongAngleVect(ByVal cIZSceneDoc As IZSceneDoc, ByVal dirX As Integer, ByVal dirY As Integer, ByVal dirZ As Integer)
        'get the current CenterOfInterest point  and the current camera position
        Dim centerPointArr = cIZSceneDoc.CameraMgr.ActiveCamera.CenterOfInterest
        ' Moves the camera onto the line from the center of interest along (dirX, dirY, dirZ) and
        ' sets a matching up vector; callers pass (1,1,1) for an isometric view. The old distance
        ' is kept only when each component is 1 or -1, since the offset length is side times the
        ' length of the direction.
        Dim newPosPtArray = cIZSceneDoc.CameraMgr.ActiveCamera.Position
        Dim cameraUpArray = cIZSceneDoc.CameraMgr.ActiveCamera.Up
        Dim dirZUp As Integer
        'Get the vector from the center of interest to the camera's  current position 
        dirZUp = -1 * dirZ

        '...calulate for Pythagoras 
        Dim dist As Double = Math.Sqrt((centerPointArr(0) - newPosPtArray(0)) ^ 2 + (centerPointArr(1) - newPosPtArray(1)) ^ 2 + (centerPointArr(2) - newPosPtArray(2)) ^ 2)
        ' side = dist / sqrt(3), so the offset (side, side, side) has length dist. With dist 30,
        ' side is about 17.32 and the new position is center + (17.32, 17.32, 17.32), still 30
        ' away.
        Dim side As Double = Math.Sqrt((dist ^ 2) / 3)

        newPosPtArray(0) = centerPointArr(0) + (dirX * side)
        newPosPtArray(1) = centerPointArr(1) + (dirY * side)
        newPosPtArray(2) = centerPointArr(2) + (dirZ * side)

        ' The arrays read from the camera are modified and written back; the position is assigned
        ' before the up vector.
        cIZSceneDoc.CameraMgr.ActiveCamera.Position = newPosPtArray

        ' Up becomes (dirX*-dirZ, dirY*-dirZ, 1); for (1,1,1) that is (-1,-1,1), and its Z
        ' component is always 1.
        cameraUpArray(0) = (dirX * dirZUp)
        cameraUpArray(1) = (dirY * dirZUp)
        cameraUpArray(2) = 1

        cIZSceneDoc.CameraMgr.ActiveCamera.Up = cameraUpArray

    End Sub

    ''' <summary>
    ''' Restituisce gli id di tutti gli elementi che NON devono essere visualizzati nell'immagine generata
    ''' </summary>
    ''' <param name="cIZSceneDoc"></param>
    ''' <param name="cIZElementToDisplay"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetIDOfElementsToHide(ByVal cIZSceneDoc As IZSceneDoc, ByVal cIZElementToDisplay As IZElement) As Integer()
        'serve sempre almeno un elemento nell'array
        Dim iListIDToSearch(0) As Integer
        ' Repeats the constructor's walk when m_iAllIds is still Nothing, that is, when the scene
        ' had no top-level elements at construction time.
        If m_iAllIds Is Nothing Then
            ' all components at the first level
            Dim iTopElem As IZElement
            iTopElem = cIZSceneDoc.GetFirstChild
            Do While Not iTopElem Is Nothing
                EvaluateElement(iTopElem, m_iAllIds)
                iTopElem = cIZSceneDoc.GetNextChild()
            Loop
        End If


        'recupero parent
        iListIDToSearch(0) = cIZElementToDisplay.Id
        ' The keep list starts with the element's own Id and gains each ancestor's Id until
        ' GetParent returns Nothing, so no container of the element ends up in the hide list.
        Dim cIZCurrentParentElem As IZElement = cIZElementToDisplay
        Try
            Do
                cIZCurrentParentElem = cIZCurrentParentElem.GetParent()

                If Not cIZCurrentParentElem Is Nothing Then
                    Array.Resize(iListIDToSearch, iListIDToSearch.Length + 1)
                    iListIDToSearch(iListIDToSearch.Length - 1) = cIZCurrentParentElem.Id
                End If
            Loop While Not cIZCurrentParentElem Is Nothing
        Catch ex As Exception

        End Try

        'recupero childrens
        If cIZElementToDisplay.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            ' For an assembly, its Id is appended again together with every descendant's Id;
            ' repeats only cost extra comparisons.
            EvaluateElement(cIZElementToDisplay, iListIDToSearch)
        End If

        ' Set difference by linear search: each ID in m_iAllIds that is not in the keep list is
        ' appended. If A holds part B and assembly C, and C holds D, showing D keeps {D, C, A} and
        ' hides B. Returns Nothing when nothing is hidden, the same value ExportImageOfScene
        ' passes to ExportImage2.
        Dim iIDToHide() As Integer = Nothing
        For i As Integer = 0 To m_iAllIds.Length - 1
            Dim bFound As Boolean = False
            For j As Integer = 0 To iListIDToSearch.Length - 1
                If m_iAllIds(i) = iListIDToSearch(j) Then
                    bFound = True
                    Exit For
                End If
            Next j
            If Not bFound Then
                If iIDToHide Is Nothing Then
                    Array.Resize(iIDToHide, 1)
                    iIDToHide(0) = m_iAllIds(i)
                Else
                    Array.Resize(iIDToHide, iIDToHide.Length + 1)
                    iIDToHide(iIDToHide.Length - 1) = m_iAllIds(i)
                End If
            End If
        Next

        Return iIDToHide
    End Function

    ''' <summary>
    ''' Evaluates the element.
    ''' </summary>
    ''' <param name="cIZElement">The c i z element.</param>
    ''' <param name="iListID">The i list ID.</param>
    Private Sub EvaluateElement(ByVal cIZElement As IZElement, ByRef iListID() As Integer)
        ' Appends cIZElement's Id and, for an assembly, each child's Id, recursing into child
        ' assemblies; the array grows by one slot per Id. ByRef lets it create the array when it
        ' is Nothing. An exception stops the walk but keeps the Ids added so far.
        Try
            ' add the id
            If iListID Is Nothing Then
                Array.Resize(iListID, 1)
                iListID(0) = cIZElement.Id
            Else
                Array.Resize(iListID, iListID.Length + 1)
                iListID(iListID.Length - 1) = cIZElement.Id
            End If
            If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim iColl As Object
                ' GetChildren yields only direct children as a late-bound indexed collection;
                ' deeper levels come from the recursive call.
                iColl = cIZElement.GetChildren()
                For i As Integer = 0 To iColl.length - 1
                    Dim cIZChildElement As IZElement = iColl(i)
                    If iListID Is Nothing Then
                        Array.Resize(iListID, 1)
                        iListID(0) = cIZChildElement.Id
                    Else
                        Array.Resize(iListID, iListID.Length + 1)
                        iListID(iListID.Length - 1) = cIZChildElement.Id
                    End If
                    If cIZChildElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                        EvaluateElement(cIZChildElement, iListID)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
