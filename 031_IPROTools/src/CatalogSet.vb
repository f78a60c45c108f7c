Imports interop
Imports IPROTools

Namespace IPROCatalogSet

    ''' <summary>
    ''' Puts the selected parts and assemblies into IronCAD's active catalog, each under the entry
    ''' name given in the dialog (the element's name at first).
    ''' </summary>
    Public Class PROCatalogSet

        Public Sub StartIPROCatalogSet(ByVal cApp As ICApiIronCAD.IZBaseApp)
            ' Only parts and assemblies from the selection are kept; with none the user is told
            ' what to select.
            Dim cElements As List(Of ICApiIronCAD.IZElement) = GetSelection(cApp).FindAll(AddressOf IsPartOrAssembly)
            If cElements.Count = 0 Then
                MessageBox.Show("Select the parts or assemblies to put into the active catalog.", "Catalog Set", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Using dlg As New dlgToolTable("Catalog Set", New String() {"Element", "Catalog entry"}, False)
                ' The element column is read-only so row i keeps naming element i; the entry
                ' column starts as the element's name.
                dlg.grid.Columns(0).ReadOnly = True
                For Each cElement As ICApiIronCAD.IZElement In cElements
                    dlg.grid.Rows.Add(cElement.Name, cElement.Name)
                Next
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim cRows As List(Of String()) = dlg.Rows
                ' Entries go into whichever catalog is active when OK is pressed; a blank entry
                ' cell keeps the name AddEntry gave.
                Dim cCatalog As ICApiIronCAD.IZCatalog = cApp.CatalogMgr.ActiveCatalog
                For i As Integer = 0 To cElements.Count - 1
                    Dim cEntry As ICApiIronCAD.IZCatalogEntry = cCatalog.AddEntry(cElements(i))
                    If cRows(i)(1) <> "" Then cEntry.Name = cRows(i)(1)
                Next
            End Using
        End Sub

    End Class

End Namespace
