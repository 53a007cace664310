''' <summary>Rules of the readers and of the map that the mission rests on.</summary>
Public Class RulesTests
    <Fact>
    Public Sub ASectionEndsAtAClosingBraceInTheFirstColumnOfALaterLine()
        Dim text As New FileHandler("unused")
        ' Lines go straight into FileArray, and "{other}" follows the section's closing brace.
        text.FileArray.AddRange({"{map", "{camera 0 0 10 10}", "}", "{other}"})
        ' The section runs from "{map" to the first line starting with "}", joined with
        ' Environment.NewLine, so "{other}" is left out.
        Assert.Equal(String.Join(Environment.NewLine, "{map", "{camera 0 0 10 10}", "}"), text.findSection("map"))
    End Sub

    <Fact>
    Public Sub ADecimalIsReadWithADotOrAComma()
        ' Both separators give 1.5, and a string with no separator gives the whole number 1500.
        Assert.Equal(New Single() {1.5F, 1.5F, 1500.0F}, {Local.StringToFloat("1.5"), Local.StringToFloat("1,5"), Local.StringToFloat("1500")})
    End Sub

    <Fact>
    Public Sub AnEntityKeepsTheDayOfItsServiceDates()
        Dim file As String = Path.GetTempFileName()
        System.IO.File.WriteAllText(file, "<vehicles><vehicle id=""3441t34""><type>t34</type><startdate><year>1941</year><month>6</month><day>22</day></startdate></vehicle></vehicles>")
        Dim catalogue As New FileHandlerXML(file)
        catalogue.ReadXML()
        ' The start date is built from its year, month and day elements: 1941, 6, 22.
        Assert.Equal(New Date(1941, 6, 22), CType(catalogue.getEntityTypes("/vehicles/vehicle")(0), EntityType).startdate)
    End Sub

    <Fact>
    Public Sub AMapKeepsAZoneForEachOfItsFourEdges()
        Dim file As String = Path.GetTempFileName()
        ' The four zones are strips 100 units wide along each edge of a 2000 by 2000 map; zone 3
        ' is 0 1900 2000 2000.
        System.IO.File.WriteAllText(file, "<maps><map><plan>steppe</plan><zones><zone>0 0 100 2000</zone><zone>0 0 2000 100</zone><zone>1900 0 2000 2000</zone><zone>0 1900 2000 2000</zone></zones></map></maps>")
        Dim catalogue As New FileHandlerXML(file)
        catalogue.ReadXML()
        Dim manager As New MapManager(Nothing, "\map", "", "")
        catalogue.ReadMaps(manager)
        Assert.Equal(1900.0F, CType(manager._maps(0), Map).getZone(3).Y1)
    End Sub

    <Fact>
    Public Sub UnitsEnteringAlongAnEdgeAreSpreadAlongIt()
        ' Seeding Random with 1 makes the draws repeatable; bounds 0 and 1 are set to 0, bounds 2
        ' and 3 to 2000.
        Dim map As New Map(New Random(1), "x\map", "", "")
        For Each bound As Integer In {0, 1, 2, 3}
            map.setBound(bound, If(bound < 2, 0, 2000))
        Next
        For Each edge As Integer In {0, 1, 2, 3}
            Dim points As System.Drawing.PointF() = Enumerable.Range(0, 20).Select(Function(i) map.getRandomLineLocation(edge, 0.1, 0.1, 0.1)).ToArray()
            ' On even edges the coordinate along the edge is Y, on odd edges X; twenty draws must
            ' differ at least once and all lie between 180 and 1800.
            Dim along As Single() = points.Select(Function(p) If(edge Mod 2 = 0, p.Y, p.X)).ToArray()
            Assert.True(along.Distinct().Count() > 1, "edge " & edge)
            Assert.All(along, Sub(v) Assert.InRange(v, 180.0F, 1800.0F))
        Next
    End Sub
End Class
