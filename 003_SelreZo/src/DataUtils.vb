' Fills Windows Forms combo boxes and an Infragistics list view from a profile library on disk,
' and looks up per-profile settings in text data files. Each routine rebuilds its path from
' GetLibraryFolder or GetPrefsFolder on every call, opens the folder or file afresh and reads it
' line by line. No state is shared between calls apart from the controls and ByRef arguments
' passed in. In every text format a line beginning with "#" is a comment. The four lookups in the
' BOM ini file share one scan: column 0 names a folder, column 1 a component or "<DEFAULT>", and
' later columns hold the part number, description, family file, default material and group
' material file.
Imports System
Imports Microsoft
Imports System.IO
Imports System.Text
Imports Infragistics.Win.UltraWinListView

Partial Module DataUtils
    ''' <summary>
    ''' Lists the name of each subfolder of Profiles as a group, in the order GetDirectories returns
    ''' them. Returns True when the folder exists and was read, even if it has no subfolders. A
    ''' missing folder or an exception leaves the combo empty and returns False.
    ''' </summary>
    Public Function populateComboGroup(ByVal cCombo As System.Windows.Forms.ComboBox) As Boolean
        Dim bOK As Boolean = False

        ' Clearing happens before the try, so stale groups never survive a failed read.
        cCombo.Items.Clear()

        Try

            ' The library folder is joined with no separator added, so its value must end in one
            ' for this path to resolve.
            Dim strPathFolder As String = GetLibraryFolder() & "Profiles\"

            If My.Computer.FileSystem.DirectoryExists(strPathFolder) = True Then

                Dim dirInfo As DirectoryInfo = New DirectoryInfo(strPathFolder)

                If Not dirInfo Is Nothing Then

                    Dim dirSubs() As DirectoryInfo = dirInfo.GetDirectories()

                    For i As Integer = 0 To dirSubs.Length - 1
                        cCombo.Items.Add(dirSubs(i).Name)
                    Next
                    bOK = True

                    ' Exit Try jumps straight to the Return with bOK already True. Every other
                    ' path through the nested checks falls through with bOK still False.
                    Exit Try

                End If

            End If

        Catch ex As Exception
            bOK = False
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' Rebuilds the list view with one item per .ics file in the named profile folder. Each item
    ''' shows the .jpg with the same base name, or a built-in placeholder if there is none. Returns
    ''' True once the folder is read, even if it holds no .ics files. A missing folder or an
    ''' exception returns False, possibly after some items were already added.
    ''' </summary>
    Public Function populateListView(ByVal cUltraLV As Infragistics.Win.UltraWinListView.UltraListView, ByVal strFolder As String) As Boolean
        Dim bOK As Boolean = False

        ' The images of the previous items are disposed before the items are cleared, since
        ' clearing alone would not release the loaded bitmaps. Errors in this cleanup are ignored
        ' so they never block the reload.
        If cUltraLV.Items.Count > 0 Then
            Try
                For Each itmOld As UltraListViewItem In cUltraLV.Items
                    Dim imgOld As System.Drawing.Image = TryCast(itmOld.Appearance.Image, System.Drawing.Image)
                    If Not imgOld Is Nothing Then imgOld.Dispose()
                Next
                cUltraLV.Items.Clear()
            Catch ex As Exception

            End Try
        End If

        ' Read once before the loop. It only chooses which placeholder resource is used for items
        ' without a preview.
        Dim bIsVellavik As Boolean = IsICVellavik()

        Try

            ' strFolder is appended as given, so "IPE" reads Profiles\IPE.
            Dim strPathFolder As String = GetLibraryFolder() & "Profiles\" & strFolder

            If My.Computer.FileSystem.DirectoryExists(strPathFolder) = True Then

                Dim dirInfo As DirectoryInfo = New DirectoryInfo(strPathFolder)

                If Not dirInfo Is Nothing Then

                    Dim fleInfo() As FileInfo = dirInfo.GetFiles("*.ics")

                    For i As Integer = 0 To fleInfo.Length - 1
                        ' Replace removes every ".ics" in the name, so "HEA100.ics" gives the item
                        ' value "HEA100" and the preview path ends in "HEA100.jpg" in the same
                        ' folder.
                        Dim strElementName As String = fleInfo(i).Name.Replace(".ics", "")
                        Dim strPathPrev As String = fleInfo(i).FullName.Replace(".ics", ".jpg")
                        Dim itmToSave As New Infragistics.Win.UltraWinListView.UltraListViewItem()
                        itmToSave.Value = strElementName
                        If IO.File.Exists(strPathPrev) Then
                            ' The loaded image belongs to the item until the next reload disposes
                            ' it.
                            itmToSave.Appearance.Image = System.Drawing.Image.FromFile(strPathPrev)
                        Else
                            If bIsVellavik Then
                                itmToSave.Appearance.Image = My.Resources.PreviewNotFoundPL
                            Else
                                itmToSave.Appearance.Image = My.Resources.PreviewNotFound
                            End If
                        End If

                        cUltraLV.Items.Add(itmToSave)
                    Next
                    bOK = True

                    Exit Try

                End If

            End If

        Catch ex As Exception
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' Fills the combo with the base names of the .ics files in one profile folder, the same names
    ''' populateListView uses as item values. As in populateComboGroup, a readable folder returns
    ''' True and a missing folder or an error returns False.
    ''' </summary>
    Public Function populateComboElements(ByVal cCombo As System.Windows.Forms.ComboBox, ByVal strFolder As String) As Boolean
        Dim bOK As Boolean = False

        cCombo.Items.Clear()

        Try

            Dim strPathFolder As String = GetLibraryFolder() & "Profiles\" & strFolder

            If My.Computer.FileSystem.DirectoryExists(strPathFolder) = True Then

                Dim dirInfo As DirectoryInfo = New DirectoryInfo(strPathFolder)

                If Not dirInfo Is Nothing Then

                    Dim fleInfo() As FileInfo = dirInfo.GetFiles("*.ics")

                    For i As Integer = 0 To fleInfo.Length - 1
                        cCombo.Items.Add(fleInfo(i).Name.Replace(".ics", ""))
                    Next
                    bOK = True

                    Exit Try

                End If

            End If

        Catch ex As Exception
            bOK = False
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' Lists the distinct first fields of a "|"-separated data file. Each key is compared only with
    ''' the last one added, so only consecutive duplicates are dropped: keys S235, S235, S355, S235
    ''' give S235, S355, S235. The result defaults to False and becomes True only when at least one
    ''' item was added.
    ''' </summary>
    Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As System.Windows.Forms.ComboBox) As Boolean

        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strFileData) = True Then
            Try
                ' Encoding.Default is used by every reader in this module, so each data file must
                ' be saved in that encoding.
                Dim reader As New StreamReader(strFileData, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {"|"}
                Dim StrSplit() As String
                Dim strOldLine As String = ""

                Do
                    strLine = reader.ReadLine()
                    If Not strLine Is Nothing Then
                        ' Tabs are stripped before the prefix checks, so an indented "#" or "@"
                        ' line is skipped as well.
                        strLine = strLine.Replace(vbTab, "")
                        If Not strLine Is Nothing Then
                            If Not strLine.StartsWith("#") And Not strLine.StartsWith("@") Then
                                StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                                If StrSplit(0) <> "" Then
                                    If StrSplit(0).Trim <> strOldLine Then
                                        cCombo.Items.Add(StrSplit(0).Trim)
                                        strOldLine = StrSplit(0).Trim
                                        populateComboMaterial = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                reader.Close()
            Catch ex As Exception
                populateComboMaterial = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Finds the first ";"-separated line with exactly three fields whose first field equals
    ''' strMaterial. Its second and third fields, trimmed, become the part number and description.
    ''' The key is compared case-sensitively and untrimmed, so "S235 ;p;d" does not match "S235". If
    ''' nothing matches, the ByRef outputs keep their values and the result stays False.
    ''' </summary>
    Public Function GetMaterialInfo(ByVal strPathMatFile As String, ByVal strMaterial As String, ByRef strPN As String, ByRef strDescr As String) As Boolean

        If My.Computer.FileSystem.FileExists(strPathMatFile) = True Then
            Try

                Dim reader As New StreamReader(strPathMatFile, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {";"}
                Dim StrSplit() As String

                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then

                        If Not strLine.StartsWith("#") Then
                            StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                            ' Lines with two or four fields are ignored entirely, not read in
                            ' part.
                            If StrSplit.Length = 3 Then
                                If StrSplit(0) = strMaterial Then
                                    strDescr = StrSplit(2).Trim
                                    strPN = StrSplit(1).Trim
                                    GetMaterialInfo = True
                                    Exit Do
                                End If
                            End If
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()


            Catch ex As Exception
            End Try
        End If

    End Function

    ''' <summary>
    ''' Adds the first tab-separated field of each non-comment line of Titles.dat in the Customs
    ''' preferences folder. Returns True only after the whole file is read. Any error is shown in a
    ''' message box and leaves the result False, with the names read so far still in the combo.
    ''' </summary>
    Public Function populateGridComboWithCustomNames(ByVal cCombo As System.Windows.Forms.ComboBox) As Boolean

        cCombo.Items.Clear()

        Dim strPathFile As String = GetPrefsFolder() & "\Customs\Titles.dat"

        If My.Computer.FileSystem.FileExists(strPathFile) = True Then
            Dim reader As StreamReader = Nothing
            Try

                reader = New StreamReader(strPathFile, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {vbTab}
                Dim StrSplit() As String

                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then

                        If Not strLine.StartsWith("#") Then

                            StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                            cCombo.Items.Add(StrSplit(0).Trim)

                        End If

                    End If

                Loop Until strLine Is Nothing

                populateGridComboWithCustomNames = True

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "SelreZo - File Reading", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Finally
                ' The Finally block closes the reader on both paths, including after the message
                ' box.
                If reader IsNot Nothing Then reader.Close()
            End Try
        End If

    End Function

    ''' <summary>
    ''' Loads one trimmed value per non-comment line from &lt;strTitle&gt;.dat in the Customs
    ''' folder. The combo is cleared only after the file opens, so a missing file leaves its
    ''' previous items in place. Errors are ignored.
    ''' </summary>
    Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As System.Windows.Forms.ComboBox)

        Dim strPathFile As String = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"

        If My.Computer.FileSystem.FileExists(strPathFile) = True Then
            Try

                Dim reader As New StreamReader(strPathFile, Encoding.Default)
                Dim strLine As String
                cCombo.Items.Clear()
                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then

                        If Not strLine.StartsWith("#") Then
                            cCombo.Items.Add(strLine.Trim)
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the third "|"-separated field, trimmed, of the first line whose trimmed first field
    ''' equals strMaterial; the comparison is case-sensitive. Lines with fewer than three fields are
    ''' skipped. No match, a missing file or an error gives an empty string.
    ''' </summary>
    Public Function GetMaterialFiniture(ByVal strPathMatFile As String, ByVal strMaterial As String) As String

        GetMaterialFiniture = ""

        If My.Computer.FileSystem.FileExists(strPathMatFile) = True Then
            Try
                Dim reader As New StreamReader(strPathMatFile, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {"|"}
                Dim StrSplit() As String

                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then

                        If Not strLine.StartsWith("#") Then
                            StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                            If StrSplit.Length > 2 Then
                                If StrSplit(0).Trim = strMaterial Then
                                    GetMaterialFiniture = StrSplit(2).Trim
                                    Exit Do
                                End If
                            End If
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()


            Catch ex As Exception
            End Try
        End If

    End Function

    ''' <summary>
    ''' Looks up the part number (column 2) and description (column 3) for a component within the
    ''' profile folder's block of the BOM ini file. Folder and component match case-insensitively,
    ''' and a "&lt;DEFAULT&gt;" row applies to any component. Returns True if any matching row had
    ''' at least four fields.
    ''' </summary>
    Public Function GetPartNumberAndDescription(ByVal strFolderName As String, ByVal strCompName As String, ByRef strPN As String, ByRef strDescr As String) As Boolean

        Dim strPathFileDefaults As String = GetLibraryFolder() & "Profiles\" & "GARSAVIKLib_BOM.ini"

        If My.Computer.FileSystem.FileExists(strPathFileDefaults) = True Then
            Try

                Dim reader As New StreamReader(strPathFileDefaults, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {";"}
                Dim StrSplit() As String
                Dim bResult As Boolean = False

                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then
                        ' Tabs are removed before splitting, so tabs used to pad columns never
                        ' affect matching.
                        strLine = strLine.Replace(vbTab, "")
                        If Not strLine.StartsWith("#") Then
                            ' Empty fields are kept here, so "IPE;<DEFAULT>;;Beam" keeps the
                            ' part number and description in their own columns. There is no Exit
                            ' Do on a match, so the last matching row in the folder's block with
                            ' at least four fields sets both values.
                            StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                            If StrSplit.Length >= 2 Then
                                ' bResult marks that the folder's block has started. The first
                                ' later row naming another folder ends the scan, so a folder's
                                ' rows must be contiguous. Lines with fewer than two fields, such
                                ' as blank ones, do not end the block.
                                If StrSplit(0).Trim.ToUpper = strFolderName.ToUpper Then
                                    bResult = True
                                    ' Row order decides the result. "IPE;IPE100;P1;D1" followed by
                                    ' "IPE;<DEFAULT>;P0;D0" gives P0 and D0 for IPE100, because
                                    ' the later row overwrites the earlier one.
                                    If StrSplit(1).Trim.ToUpper = strCompName.ToUpper Or StrSplit(1).Trim.ToUpper = "<DEFAULT>" Then
                                        If StrSplit.Length > 3 Then
                                            strDescr = StrSplit(3).Trim
                                            strPN = StrSplit(2).Trim
                                            GetPartNumberAndDescription = True
                                        End If
                                    End If
                                Else
                                    If bResult Then Exit Do
                                End If
                            End If
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()


            Catch ex As Exception
                ' The outputs may already have been set by a matching row before the error.
                MessageBox.Show(ex.ToString, "SelreZo - File Reading", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End If

    End Function

    ''' <summary>
    ''' Returns column 5 from the folder's block. Because the first match ends the scan, a
    ''' "&lt;DEFAULT&gt;" row placed before the component's own row takes precedence here, the
    ''' reverse of the part-number lookup. Nothing found, a missing file or an error shown in the
    ''' message box gives an empty string.
    ''' </summary>
    Public Function GetDefaultMaterial(ByVal strFolderName As String, ByVal strCompName As String) As String
        Dim strPathFileDefaults As String = GetLibraryFolder() & "Profiles\" & "GARSAVIKLib_BOM.ini"
        GetDefaultMaterial = ""

        If My.Computer.FileSystem.FileExists(strPathFileDefaults) = True Then
            Try

                Dim reader As New StreamReader(strPathFileDefaults, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {";"}
                Dim StrSplit() As String
                Dim bResult As Boolean = False

                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then
                        strLine = strLine.Replace(vbTab, "")
                        If Not strLine.StartsWith("#") Then
                            ' As in the part-number lookup, empty fields are kept here, so column
                            ' 5 stays positional even when earlier columns are blank. The first
                            ' matching row with more than five fields wins.
                            StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                            If StrSplit.Length >= 2 Then
                                If StrSplit(0).Trim.ToUpper = strFolderName.ToUpper Then
                                    bResult = True
                                    If StrSplit(1).Trim.ToUpper = strCompName.ToUpper Or StrSplit(1).Trim.ToUpper = "<DEFAULT>" Then
                                        If StrSplit.Length > 5 Then
                                            GetDefaultMaterial = StrSplit(5).Trim
                                            Exit Do
                                        End If
                                    End If
                                Else
                                    If bResult Then Exit Do
                                End If
                            End If
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()


            Catch ex As Exception
                MessageBox.Show(ex.ToString, "SelreZo - File Reading", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns column 6, the group material file, using the same first-match block scan as
    ''' GetDefaultMaterial. For example, "A;&lt;DEFAULT&gt;;p;d;f;m;g" splits into seven fields, so
    ''' folder A yields "g" for any component. A matching row with only six fields is passed over
    ''' and the scan continues.
    ''' </summary>
    Public Function GetGroupMaterialFile(ByVal strFolderName As String, ByVal strCompName As String) As String
        Dim strPathFileDefaults As String = GetLibraryFolder() & "Profiles\" & "GARSAVIKLib_BOM.ini"
        GetGroupMaterialFile = ""

        If My.Computer.FileSystem.FileExists(strPathFileDefaults) = True Then
            Try

                Dim reader As New StreamReader(strPathFileDefaults, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {";"}
                Dim StrSplit() As String
                Dim bResult As Boolean = False

                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then
                        strLine = strLine.Replace(vbTab, "")
                        If Not strLine.StartsWith("#") Then
                            ' Empty fields are kept, so "A;x;;;;;g" still puts g at index 6.
                            StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                            If StrSplit.Length >= 2 Then
                                If StrSplit(0).Trim.ToUpper = strFolderName.ToUpper Then
                                    bResult = True
                                    If StrSplit(1).Trim.ToUpper = strCompName.ToUpper Or StrSplit(1).Trim.ToUpper = "<DEFAULT>" Then
                                        If StrSplit.Length > 6 Then
                                            GetGroupMaterialFile = StrSplit(6).Trim
                                            Exit Do
                                        End If
                                    End If
                                Else
                                    If bResult Then Exit Do
                                End If
                            End If
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()


            Catch ex As Exception
                MessageBox.Show(ex.ToString, "SelreZo - File Reading", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Reads the family file named in column 4 of the BOM ini for this folder and component, then
    ''' merges its "key=value" lines into tCustoms. tCustoms is ByRef because Array.Resize may
    ''' replace it with a larger array. The caller must pass an initialised array, since its Length
    ''' is read. Returns True if at least one line was merged; otherwise it keeps the default False.
    ''' </summary>
    Public Function GetCustomDefined(ByVal strFolderName As String, ByVal strComponent As String, ByRef tCustoms() As tCustomData, ByVal iStartIndex As Integer) As Boolean

        Dim strFamily As String = ""

        Dim strPathFileDefaults As String = GetLibraryFolder() & "Profiles\" & "GARSAVIKLib_BOM.ini"
        If My.Computer.FileSystem.FileExists(strPathFileDefaults) = True Then
            Try

                Dim reader As New StreamReader(strPathFileDefaults, Encoding.Default)
                Dim strLine As String
                Dim strSep() As Char = {";"}
                Dim StrSplit() As String
                Dim bResult As Boolean = False

                Do
                    strLine = reader.ReadLine()

                    If Not strLine Is Nothing Then
                        strLine = strLine.Replace(vbTab, "")
                        If Not strLine.StartsWith("#") Then
                            ' Empty fields are kept, so the family file is the fifth field even
                            ' when a template is blank. The scan does not stop on a match, so the
                            ' last matching row in the folder's block wins, unless that row has too
                            ' few fields to replace an earlier value.
                            StrSplit = strLine.Split(strSep, StringSplitOptions.None)
                            ' A row needs at least three fields to count toward the folder block
                            ' here, where the other lookups need only two.
                            If StrSplit.Length >= 3 Then
                                If StrSplit(0).Trim.ToUpper = strFolderName.ToUpper Then
                                    bResult = True
                                    If StrSplit(1).Trim.ToUpper = strComponent.ToUpper Or StrSplit(1).Trim.ToUpper = "<DEFAULT>" Then
                                        If StrSplit.Length > 4 Then strFamily = StrSplit(4).Trim
                                    End If
                                Else
                                    If bResult Then Exit Do
                                End If
                            End If
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()

                If strFamily <> "" Then

                    ' The family file name is resolved relative to the Profiles folder, and the
                    ' second pass runs only when that file exists.
                    If My.Computer.FileSystem.FileExists(GetLibraryFolder() & "Profiles\" & strFamily) = True Then

                        reader = New StreamReader(GetLibraryFolder() & "Profiles\" & strFamily, Encoding.Default)

                        Dim strSepEqual() As Char = {"="}
                        Do
                            strLine = reader.ReadLine()
                            If Not strLine Is Nothing Then
                                strLine = strLine.Replace(vbTab, "")
                                If Not strLine.StartsWith("#") Then
                                    ' RemoveEmptyEntries drops blanks between separators: "k==v"
                                    ' gives k and v, "k=a=b" keeps only a as the value, and "=v"
                                    ' is skipped because it yields a single field.
                                    StrSplit = strLine.Split(strSepEqual, StringSplitOptions.RemoveEmptyEntries)
                                    If StrSplit.Length > 1 Then
                                        ' Every entry already holding this key is blanked first,
                                        ' so the key appears only once after the merge.
                                        For i = 0 To tCustoms.Length - 1
                                            If tCustoms(i).strTitle = StrSplit(0).Trim Then
                                                tCustoms(i).strTitle = Nothing
                                                tCustoms(i).strValue = Nothing
                                            End If
                                        Next
                                        Dim bSaved As Boolean = False
                                        ' The key then goes into the first slot whose title is
                                        ' Nothing or empty, since VB compares a string with
                                        ' Nothing as with "". Example: from [A=1, empty, B=2], the
                                        ' line "B=5" blanks B's slot and then fills index 1,
                                        ' giving [A=1, B=5, empty].
                                        For idx = 0 To tCustoms.Length - 1
                                            If tCustoms(idx).strTitle = StrSplit(0).Trim Or tCustoms(idx).strTitle = Nothing Then
                                                tCustoms(idx).strTitle = StrSplit(0).Trim
                                                tCustoms(idx).strValue = StrSplit(1).Trim
                                                bSaved = True
                                                Exit For
                                            End If
                                        Next
                                        ' When there is no free slot the array grows by one, so
                                        ' [A=1, B=2] and the line "C=7" become [A=1, B=2, C=7].
                                        If bSaved = False Then
                                            Array.Resize(tCustoms, tCustoms.Length + 1)
                                            tCustoms(tCustoms.Length - 1).strTitle = StrSplit(0).Trim
                                            tCustoms(tCustoms.Length - 1).strValue = StrSplit(1).Trim
                                            bSaved = True
                                        End If
                                        ' bSaved is always True by this point, so merging a single
                                        ' line is enough for the function to return True.
                                        GetCustomDefined = bSaved
                                    End If
                                End If

                            End If
                        Loop Until strLine Is Nothing

                        reader.Close()
                    End If

                End If


            Catch ex As Exception
                ' This message covers errors in either pass. Entries merged before the failure
                ' remain in tCustoms.
                MessageBox.Show(ex.ToString, "SelreZo - File Reading", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End If
    End Function

End Module
