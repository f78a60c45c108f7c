Imports Microsoft.Win32
Imports interop
Imports IPROTools

Namespace IPROCodeGen

    ''' <summary>
    ''' Gives the selected parts and assemblies a code (custom property "Code") and marks them with
    ''' the code generator's extension object. A new code is the prefix kept in the registry
    ''' followed by the next number of its counter.
    ''' </summary>
    Public Class IPROCodeGen

        ''' <summary>
        ''' ProgID of the extension object that marks an element as coded; added once per element.
        ''' </summary>
        Friend Const EDO_PROGID As String = "IPROCodeGen.IPROCodeGenEDO"
        Friend Const CODE_PROP As String = "Code"

        Public Sub StartAddEDOCodeGen(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cElements As List(Of ICApiIronCAD.IZElement) = GetSelection(cApp).FindAll(AddressOf IsPartOrAssembly)
            If cElements.Count = 0 Then Exit Sub
            ' CreateSubKey opens the key or makes it; a missing value falls back to prefix "C" and
            ' counter 1.
            Dim regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT\CodeGen")
            Dim strPrefix As String = CStr(regKey.GetValue("Prefix", "C"))
            Dim iNext As Integer = CInt(regKey.GetValue("NextNumber", 1))
            Using dlg As New dlgToolTable("Code Generator", New String() {"Element", "Code"}, False)
                dlg.grid.Columns(0).ReadOnly = True
                For Each cElement As ICApiIronCAD.IZElement In cElements
                    Dim strCode As String = GetCode(cElement)
                    ' An element that already has a code keeps it and uses up no number.
                    If strCode = "" Then
                        ' With prefix "C" and counter 7 the code is "C00007"; "00000" pads to five
                        ' digits but keeps more, so 123456 gives "C123456".
                        strCode = strPrefix & iNext.ToString("00000")
                        iNext += 1
                    End If
                    dlg.grid.Rows.Add(cElement.Name, strCode)
                Next
                ' Cancel exits before the counter is saved, so the numbers shown are offered again
                ' next time.
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim cRows As List(Of String()) = dlg.Rows
                For i As Integer = 0 To cElements.Count - 1
                    Dim cExt As ICApiIronCAD.IZExtensibility = CType(cElements(i), ICApiIronCAD.IZExtensibility)
                    Try
                        ' The extension object is added only when missing, and any failure is
                        ' swallowed so the code is still written.
                        If cExt.GetExtensionObject(EDO_PROGID, False) Is Nothing Then cExt.AddExtensionObject(EDO_PROGID, True)
                    Catch ex As Exception
                    End Try
                    ' The Code cell is written as edited, an empty cell included.
                    cElements(i).CustomPropMgr(True).AddCustomProp(CODE_PROP, cRows(i)(1))
                Next
                ' The counter is advanced for every code proposed, even one the user then
                ' overwrote.
                regKey.SetValue("NextNumber", iNext)
            End Using
        End Sub

        ''' <summary>The element's code, or "" when it has none.</summary>
        Friend Shared Function GetCode(ByVal cElement As ICApiIronCAD.IZElement) As String
            ' A missing property or any error from the manager both yield "".
            Try
                Dim objValue As Object = cElement.CustomPropMgr(True).GetValueByName(CODE_PROP)
                If objValue IsNot Nothing Then Return objValue.ToString
            Catch ex As Exception
            End Try
            Return ""
        End Function

    End Class

End Namespace
