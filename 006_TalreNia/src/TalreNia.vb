Imports interop

''' <summary>
''' Part numbering, the entry the Numbering command calls with the selected elements: part numbers
''' are a project's number followed by the next serial of a series, formatted by the series.
''' </summary>
Public Module TalreNia

    ''' <summary>Opens the numbering dialog for the elements (empty slots are skipped there).</summary>
    Public Sub ApplyNumberingToElements(ByVal cElements() As ICApiIronCAD.IZElement)
        Dim dlg As New dlgSetPartNumber
        dlg.IZElements = cElements
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    ''' <summary>A serial as the series writes it: prefix, the number filled to the length, postfix.</summary>
    Public Function FormatSerial(ByVal strSerial As String, ByVal lNumber As Integer) As String
        Dim fields As String() = GetSeries(strSerial)
        Dim lLength As Integer = CInt(Val(fields(2)))
        Dim strFill As String = fields(3)
        If strFill = "" Then strFill = "0"
        Dim strNumber As String = CStr(lNumber)
        If lLength > strNumber.Length Then
            strNumber = strNumber.PadLeft(lLength, strFill.Chars(0))
        End If
        Return fields(4) & strNumber & fields(5)
    End Function

    ''' <summary>The next free serial of a project's series, formatted.</summary>
    Public Function GetSerialNumberString(ByVal strProject As String, ByVal strSerial As String) As String
        Return FormatSerial(strSerial, GetSerialNumberValue(strProject, strSerial))
    End Function

    ''' <summary>The serial that will be free once lQuantity more numbers are taken, formatted.</summary>
    Public Function GetSerialNumberCount(ByVal strProject As String, ByVal strSerial As String, ByVal lQuantity As Integer) As String
        Return FormatSerial(strSerial, GetSerialNumberValue(strProject, strSerial) + lQuantity)
    End Function

    Public Sub PopulateComboProject(ByVal combo As ComboBox)
        combo.Items.Clear()
        For Each row As String() In ReadTable(FILE_PROJECTS)
            combo.Items.Add(New ComboNumbering(row(0).Trim, If(row.Length > 1, row(1).Trim, "")))
        Next
    End Sub

    Public Sub PopulateComboSerials(ByVal combo As ComboBox)
        combo.Items.Clear()
        For Each row As String() In ReadTable(FILE_SERIES)
            combo.Items.Add(New ComboNumbering(row(0).Trim, If(row.Length > 1, row(1).Trim, "")))
        Next
    End Sub

    ''' <summary>The categories of Categories.dat in the preferences (first field; '#' lines skipped).</summary>
    Public Sub populateCategoryCombo(ByVal combo As ComboBox)
        combo.Items.Clear()
        Dim strPath As String = GetPrefsFolder() & "\Categories.dat"
        If My.Computer.FileSystem.FileExists(strPath) Then
            For Each sLine As String In System.IO.File.ReadAllLines(strPath, System.Text.Encoding.Default)
                If Not sLine.StartsWith("#") AndAlso sLine.Split(CChar(vbTab))(0).Trim <> "" Then
                    combo.Items.Add(sLine.Split(CChar(vbTab))(0).Trim)
                End If
            Next
        End If
    End Sub

    ''' <summary>The projects and series set-up (dlgFileNumbering).</summary>
    Public Sub SetNumberingInformations()
        Dim dlg As New dlgFileNumbering
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

End Module
