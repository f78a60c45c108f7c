' Fills an Infragistics list view with one item per .ics file found in the Tabs subfolder of the
' library folder. Each item shows a .jpg of the same name as its image, or a built-in placeholder
' when no .jpg exists. The library folder comes from GetLibraryFolder, and the choice of
' placeholder comes from IsICVellavik, both in Utils. A repeated call first clears the existing
' items and disposes their images, so it can be rerun, for instance on resize, without piling up
' image handles.
Imports interop.ICApiIronCAD

Namespace IPROTabsAndSlots
Module DataUtils

#Region "Populate UltraListView"
    '
    ' Populates UltraListView with TABS (use for Loading or on Form Resize to recalculate the size of the images)
    '
    Public Function populateListView(ByVal cUltraLV As Infragistics.Win.UltraWinListView.UltraListView) As Boolean
        ' Stays False unless the Tabs folder exists and its files are listed; any exception during
        ' loading also leaves it False.
        Dim bRtrn As Boolean = False
        'CLEAR ULTRALISTVIEW
        If cUltraLV.Items.Count > 0 Then
            Try
                ' Images are collected before Clear and disposed only after it, so no item still
                ' in the list shows a disposed image; a failure anywhere in this block is
                ' swallowed and loading goes on.
                Dim cOldImages As New System.Collections.Generic.List(Of System.Drawing.Image)
                For Each cOldItem As Infragistics.Win.UltraWinListView.UltraListViewItem In cUltraLV.Items
                    Dim cOldImage As System.Drawing.Image = TryCast(cOldItem.Appearance.Image, System.Drawing.Image)
                    If cOldImage IsNot Nothing Then cOldImages.Add(cOldImage)
                Next
                cUltraLV.Items.Clear()
                For Each cOldImage As System.Drawing.Image In cOldImages
                    cOldImage.Dispose()
                Next
            Catch ex As Exception
                'do nothing
            End Try
        End If

        ' Read once here rather than once per file, because each call opens the registry.
        Dim bIsICVellavik As Boolean = IsICVellavik()

        'GET LIBRARY DIRECTORY (AND TABS FOLDER/DIR)
        Try
            ' The registry value is joined without adding a separator, so it must already end in a
            ' backslash; a missing value leaves just the relative path Tabs\.
            Dim sPath As String = GetLibraryFolder() & "Tabs\"
            If My.Computer.FileSystem.DirectoryExists(sPath) Then
                Dim cDirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sPath)
                If cDirInfo IsNot Nothing Then
                    Dim cFiles() As System.IO.FileInfo = cDirInfo.GetFiles("*.ics")

                    ' Order is whatever GetFiles returns, which is not guaranteed to be sorted; an
                    ' existing but empty folder still returns True with no items.
                    For i = 0 To cFiles.Length - 1
                        Dim sTabName As String = System.IO.Path.GetFileNameWithoutExtension(cFiles(i).Name)
                        Dim sPreviewFile As String = cFiles(i).FullName
                        ' Example: Tabs\Slot.ics looks for Tabs\Slot.jpg in the same folder.
                        sPreviewFile = System.IO.Path.ChangeExtension(sPreviewFile, ".jpg")

                        Dim cUltraListViewItem As Infragistics.Win.UltraWinListView.UltraListViewItem = New Infragistics.Win.UltraWinListView.UltraListViewItem
                        cUltraListViewItem.Value = sTabName

                        If System.IO.File.Exists(sPreviewFile) Then
                            ' Image.FromFile keeps the .jpg file open until the image is disposed,
                            ' which the clearing step at the top does on the next call.
                            cUltraListViewItem.Appearance.Image = System.Drawing.Image.FromFile(sPreviewFile)
                        Else
                            If bIsICVellavik Then
                                cUltraListViewItem.Appearance.Image = My.Resources.PreviewNotFoundPL
                            Else
                                cUltraListViewItem.Appearance.Image = My.Resources.PreviewNotFound
                            End If
                        End If

                        cUltraLV.Items.Add(cUltraListViewItem)

                    Next

                    bRtrn = True

                End If 'IF NOT DirInfo IS NOTHING.....

            End If 'IF NOT DIRECTORYEXISTS (PATH)...

        Catch ex As Exception
            'do nothing
        End Try

        Return bRtrn

    End Function
#End Region

End Module
End Namespace
