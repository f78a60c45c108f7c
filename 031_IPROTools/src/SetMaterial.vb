Imports System.IO
Imports interop
Imports IPROTools

Namespace IPROSetMaterial

    ''' <summary>
    ''' Applies a material of the shipped list (MaterialDir\Materials.dat, "name|density" lines,
    ''' '#' comments) to the selected parts, and to the parts inside selected assemblies.
    ''' </summary>
    Public Class SetMaterial

        Public Sub ApplyMaterialToSelection(ByVal zSelElements As ICApiIronCAD.IZArray)
            ' The list is built in file order, and the dialog shows the names in that same order,
            ' so a list box index is also an index into cMaterials.
            Dim cMaterials As List(Of KeyValuePair(Of String, Double)) = ReadMaterials(GetMaterialFile())
            Using dlg As New dlgToolList("Set Material", "Material:")
                For Each cMaterial As KeyValuePair(Of String, Double) In cMaterials
                    dlg.lstItems.Items.Add(cMaterial.Key)
                Next
                If dlg.ShowDialog() = DialogResult.OK AndAlso dlg.lstItems.SelectedIndex >= 0 Then
                    ' The selected index is mapped back into cMaterials, which holds the density
                    ' that goes with the name.
                    Dim cMaterial As KeyValuePair(Of String, Double) = cMaterials(dlg.lstItems.SelectedIndex)
                    ApplyMaterial(ToList(zSelElements), cMaterial.Key, cMaterial.Value)
                End If
            End Using
        End Sub

        Friend Shared Function GetMaterialFile() As String
            ' The folder from GetSuiteFolder ends in "\", so the file name is simply appended.
            Return GetSuiteFolder("MaterialDir", "DataFiles\Materials") & "Materials.dat"
        End Function

        ''' <summary>The materials of the file, in order; an unreadable density gives 0.</summary>
        Friend Shared Function ReadMaterials(ByVal strFile As String) As List(Of KeyValuePair(Of String, Double))
            Dim cList As New List(Of KeyValuePair(Of String, Double))
            If Not File.Exists(strFile) Then Return cList
            For Each strLine As String In File.ReadAllLines(strFile, System.Text.Encoding.Default)
                ' Blank lines and lines starting with "#" after leading spaces are skipped, so
                ' they never become materials.
                If strLine.Trim = "" OrElse strLine.TrimStart.StartsWith("#") Then Continue For
                Dim strFields() As String = strLine.Split("|"c)
                Dim dDensity As Double = 0
                ' Parsing uses the invariant culture, so "7.85" reads the same under any locale; a
                ' missing or unreadable density leaves 0.
                If strFields.Length > 1 Then Double.TryParse(strFields(1).Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dDensity)
                ' The name is the first field, trimmed; a line without "|" becomes a name with
                ' density 0.
                cList.Add(New KeyValuePair(Of String, Double)(strFields(0).Trim, dDensity))
            Next
            Return cList
        End Function

        ''' <summary>Sets name and density on every part below the elements; returns how many.</summary>
        Friend Shared Function ApplyMaterial(ByVal cElements As List(Of ICApiIronCAD.IZElement), ByVal strMaterial As String, ByVal dDensity As Double) As Integer
            Dim iCount As Integer = 0
            For Each cElement As ICApiIronCAD.IZElement In cElements
                Dim cParts As New List(Of ICApiIronCAD.IZElement)
                ' CollectParts adds the element itself when it is a part or assembly, then
                ' descends through assemblies depth first.
                CollectParts(cElement, cParts)
                For Each cPart As ICApiIronCAD.IZElement In cParts
                    ' Assemblies gathered by CollectParts are skipped, so only parts get a
                    ' material and are counted.
                    If cPart.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then Continue For
                    Dim cProp As ICApiIronCAD.IZPartProperty = CType(cPart, ICApiIronCAD.IZPartProperty)
                    cProp.SetMaterialName(strMaterial, False)
                    ' A density of 0, from an unreadable value, still sets the name but leaves the
                    ' part's density as it was.
                    If dDensity > 0 Then cProp.MassDensity = dDensity
                    ' A part reached twice, selected both on its own and through its assembly, is
                    ' set and counted twice.
                    iCount += 1
                Next
            Next
            Return iCount
        End Function

    End Class

End Namespace
