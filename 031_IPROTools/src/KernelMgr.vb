Imports Microsoft.Win32
Imports interop
Imports IPROTools

Namespace IPROKernelMgr

    ''' <summary>
    ''' Chooses the modeling kernel IronCAD gives new parts: value ModelingKernel of the running
    ''' version's General settings (HKCU Software\IronCAD\IRONCAD nn.0\General).
    ''' </summary>
    Public Class KernelMgr

        ''' <summary>
        ''' The list box shows these names in this order, and the chosen index is mapped back into
        ''' this array when saving, so the two must stay aligned.
        ''' </summary>
        Friend Shared ReadOnly Kernels() As String = {"ACIS", "Parasolid"}

        Public Sub StartKernelMgr(ByVal cApp As ICApiIronCAD.IZBaseApp)
            ' CreateSubKey opens the key or creates it, so reading and writing work even before
            ' IronCAD has stored a value.
            Dim regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GetGeneralKey(cApp))
            Using dlg As New dlgToolList("Kernel Manager", "Kernel of new parts:")
                dlg.lstItems.Items.AddRange(Kernels)
                ' A missing value, or one not in the list (IndexOf gives -1, case-sensitive),
                ' preselects the first entry.
                dlg.lstItems.SelectedIndex = Math.Max(0, Array.IndexOf(Kernels, CStr(regKey.GetValue("ModelingKernel", ""))))
                If dlg.ShowDialog() = DialogResult.OK AndAlso dlg.lstItems.SelectedIndex >= 0 Then
                    regKey.SetValue("ModelingKernel", Kernels(dlg.lstItems.SelectedIndex))
                End If
            End Using
        End Sub

        Friend Shared Function GetGeneralKey(ByVal cApp As ICApiIronCAD.IZBaseApp) As String
            ' Val reads the leading number of ApiVersion and CInt makes it whole; e.g. "22.0"
            ' gives 22, so the key is "...\IRONCAD 22.0\General".
            Return "Software\IronCAD\IRONCAD " & CInt(Val(cApp.ApiVersion)) & ".0\General"
        End Function

    End Class

End Namespace
