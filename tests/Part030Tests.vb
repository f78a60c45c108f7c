Imports ICAOCommon
Imports ICStandIn
Imports IPROMain
Imports Xunit

Public Class Part030Tests

    <Fact>
    Public Sub ConvertsToThePageUnitsOfTheElementsDocument()
        Dim doc As HostDoc = New HostApp(True).NewDoc()
        doc.Units = "in"
        Dim part As HostShape = doc.Root.AddChild("part", "Part")
        ' without a page the element's document gives the page units: 2 inches are 0.0508 m
        Dim cUnits As New IPROUnits(part)
        Assert.Equal(0.0508, cUnits.ConvertUnits(Nothing, 2, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS), 9)
        ' the stored unit index 5 (yards, passed as 6) in page units
        Assert.Equal(36.0, cUnits.ConvertUnits(Nothing, 1, CType(6, UnitUtils.ICUnit), IPROUnits.ICUnit.UNIT_PAGEUNITS), 9)
        ' without an element: millimetres
        Assert.Equal(2.0, New IPROUnits().ConvertUnits(Nothing, 2, IPROUnits.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.MM), 9)
    End Sub

End Class
