Imports System.IO

''' <summary>
''' Readers of the ring tables' normatives. The other readers are linked: the fasteners' (021,
''' DataUtils.Readers.vb), 003's density reader (DataUtils.Density.vb) and 017's size row reader
''' (DataUtils.Rows.vb). Lines starting with "#" are comments.
''' </summary>
Partial Module DataUtils
    ''' <summary>
    ''' Reads the registry values Norme#0, Norme#1 and so on until the first missing or empty one. A
    ''' gap ends the list, so Norme#2 is never read when Norme#1 is absent. Without the key, two
    ''' fixed entries are listed instead.
    ''' </summary>
    Public Function populateComboNorme(ByVal cCombo As ComboBox) As Boolean

        cCombo.Items.Clear()

        Try
            Dim regEtr As Microsoft.Win32.RegistryKey
            regEtr = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Seeger\\")

            If regEtr IsNot Nothing Then
                Dim ik As Integer = 0
                Dim strNorm As String

                While 1 = 1
                    strNorm = ""
                    ' A missing value comes back as Nothing, which VB string comparison treats as
                    ' "", so it ends the loop.
                    strNorm = regEtr.GetValue("Norme#" & ik)
                    If strNorm <> "" Then
                        cCombo.Items.Add(strNorm)
                    Else
                        Exit While
                    End If
                    ik += 1
                End While
            Else

                cCombo.Items.Add("UNI")
                cCombo.Items.Add("DIN")

            End If

            ' True means only that no exception occurred. An existing key with no Norme#0 value
            ' leaves the combo empty.
            Return True

        Catch ex As Exception
            Return False
        End Try


    End Function

End Module
