Imports interop
Imports IPROTools

Namespace IPROActiveManager

    ''' <summary>
    ''' Lists the parts and assemblies of the active scene with their BOM part number and
    ''' description; what the user changes in the table is written back on OK.
    ''' </summary>
    Public Class IPROActiveManager

        ''' <summary>
        ''' Row i of the table is built from element i and written back to element i, so the
        ''' write-back relies on dlg.Rows keeping the order and count of cElements.
        ''' </summary>
        Public Sub StartApplication(ByVal cApp As ICApiIronCAD.IZBaseApp)
            Dim cElements As List(Of ICApiIronCAD.IZElement) = GetSceneParts(GetActiveScene(cApp))
            ' An empty scene shows no dialog at all.
            If cElements.Count = 0 Then Exit Sub
            Using dlg As New dlgToolTable("Active Manager", New String() {"Name", "Part number", "Description"}, False)
                For Each cElement As ICApiIronCAD.IZElement In cElements
                    Dim strNumber As String, strDescr As String
                    ' Every element that is not an assembly is cast to IZPart, so GetSceneParts
                    ' must give only parts and assemblies or CType throws.
                    If cElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cAssy As ICApiIronCAD.IZAssembly = CType(cElement, ICApiIronCAD.IZAssembly)
                        strNumber = cAssy.BOMPartNumber : strDescr = cAssy.BOMDescription
                    Else
                        Dim cPart As ICApiIronCAD.IZPart = CType(cElement, ICApiIronCAD.IZPart)
                        strNumber = cPart.BOMPartNumber : strDescr = cPart.BOMDescription
                    End If
                    dlg.grid.Rows.Add(cElement.Name, strNumber, strDescr)
                Next
                ' Cancel leaves every element as it was; nothing is written until OK.
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Dim cRows As List(Of String()) = dlg.Rows
                For i As Integer = 0 To cElements.Count - 1
                    Dim cElement As ICApiIronCAD.IZElement = cElements(i)
                    ' A blank name cell keeps the old name, and the name is set only when it
                    ' changed; part number and description are written unconditionally, so a
                    ' cleared cell clears the BOM field.
                    If cElement.Name <> cRows(i)(0) AndAlso cRows(i)(0) <> "" Then cElement.Name = cRows(i)(0)
                    If cElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cAssy As ICApiIronCAD.IZAssembly = CType(cElement, ICApiIronCAD.IZAssembly)
                        cAssy.BOMPartNumber = cRows(i)(1) : cAssy.BOMDescription = cRows(i)(2)
                    Else
                        Dim cPart As ICApiIronCAD.IZPart = CType(cElement, ICApiIronCAD.IZPart)
                        cPart.BOMPartNumber = cRows(i)(1) : cPart.BOMDescription = cRows(i)(2)
                    End If
                Next
            End Using
        End Sub

    End Class

End Namespace
