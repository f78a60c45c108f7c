''' <summary>
''' Fills combo boxes from text files in the Customs subfolder of the folder given by
''' GetPrefsFolder. Both routines clear the combo first, read the file line by line in the system
''' default encoding, skip lines starting with "#", and add trimmed text. A missing file leaves the
''' combo empty. One lists the first tab-separated field of each line of Titles.dat; the other lists
''' whole lines of the file named by strTitle.
''' </summary>
Module DataUtils
	Public Function populateGridComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean
		Dim strLine As String
		Dim fields() As String
		Dim fileReader As System.IO.StreamReader = Nothing
		Dim strFileName As String
		Dim bError As Boolean
			
		cCombo.Items.Clear()
		
		' A missing file is not an error, so the combo stays empty and the function returns True;
		' it returns False only when reading throws, after showing the exception text.
		strFileName = GetPrefsFolder() & "\Customs\Titles.dat"
		If My.Computer.FileSystem.FileExists(strFileName) Then
			Try
				fileReader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
				Dim listSeparator() As Char = {ControlChars.Tab}
				Do
					strLine = fileReader.ReadLine()
					' Process tiles.dat line data here
					If Not strLine Is Nothing Then
						If Not strLine.StartsWith("#") Then
							' For the line "Weight<TAB>kg" only "Weight" is added; a blank line
							' splits into one empty field, so an empty item is added.
							fields = strLine.Split(listSeparator, StringSplitOptions.None)
							cCombo.Items.Add(fields(0).Trim)
						End If
					End If
				Loop Until strLine Is Nothing
				fileReader.Close()
				' Catch handler required if any statements above might generate an error
			Catch ex As Exception
				MessageBox.Show(ex.ToString, "IPROExport  - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
				bError = True
			Finally
				If fileReader IsNot Nothing Then fileReader.Close()
			End Try
		End If
		Return Not bError
	End Function
	
	Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)
		Dim strLine As String
		Dim fileReader As System.IO.StreamReader = Nothing
		Dim strFileName As String
			
		strFileName = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"
		cCombo.Items.Clear()
		
		If My.Computer.FileSystem.FileExists(strFileName) Then
			' Unlike the titles routine, read errors are ignored here, so the combo keeps whatever
			' lines were added before the failure.
			Try
				fileReader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)
				Do
					strLine = fileReader.ReadLine()
					' Process tiles.dat line data here
					If Not strLine Is Nothing Then
						If Not strLine.StartsWith("#") Then
							cCombo.Items.Add(strLine.Trim)
						End If
					End If
				Loop Until strLine Is Nothing
				fileReader.Close()
				' Catch handler required if any statements above might generate an error
			Catch ex As Exception
			Finally
				If fileReader IsNot Nothing Then fileReader.Close()
			End Try
		End If
	End Sub
End Module
