Imports System.Xml

''' <summary>
''' Tests the generation of the vanilla mod by calling VanillaGame(True) and then checking the files
''' and XML catalogues it leaves behind. Each test regenerates the mod first, so the tests do not
''' depend on each other's order. The Catalogue helper loads catalogues from Bin, not from the
''' folder VanillaGame returns. The checks cover catalogue node counts, id formats, crew sizes and
''' category ordering.
''' </summary>
Public Class SettingsTests
    Private Shared Function Catalogue(ByVal name As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(Bin & "mods/vanilla_mod_for_SPC/" & name)
        Return doc
    End Function

    <Fact>
    Public Sub CreaVanillaBuildsTheDefaultModAndItsFourCatalogues()
        ' The returned string is the game folder, so the existence checks below resolve paths
        ' under it.
        Dim game As String = VanillaGame(True)
        Assert.True(File.Exists(game & "/mods/vanilla_mod_for_SPC/mod.info"))
        Assert.True(File.Exists(game & "/mods/vanilla_mod_for_SPC/resource/map/multi/steppe/0.mi"))
        Assert.True(File.Exists(game & "/mods/vanilla_mod_for_SPC/resource/set/breed/mp/ger/ger_marconist.set"))
        Assert.Equal(2, Catalogue("Maps.xml").SelectNodes("/maps/map").Count)
        Assert.Equal(16, Catalogue("Vehicles.xml").SelectNodes("/vehicles/vehicle").Count)
        Assert.Equal(8, Catalogue("Squads.xml").SelectNodes("/squads/squad").Count)
        ' Infantry gets only a lower bound, so adding more soldiers to the definitions keeps this
        ' passing.
        Assert.True(Catalogue("Infantry.xml").SelectNodes("/soldiers/soldier").Count >= 10)
        ' ReadAllText throws if the file is missing, so this requires anomalies.txt to exist and
        ' be empty.
        Assert.Equal("", File.ReadAllText(Bin & "mods/vanilla_mod_for_SPC/anomalies.txt"))
    End Sub

    <Fact>
    Public Sub CreaVeicoliIdsAreNationCategoryYearTypeAndCrewComesFromTheDefinition()
        VanillaGame(True)
        Dim doc As XmlDocument = Catalogue("Vehicles.xml")
        Dim t34 As XmlNode = doc.SelectSingleNode("//vehicle[type='t34']")
        ' The "41" in "3441t34" matches the 1941 start year, and the id ends with the type.
        Assert.Equal("3441t34", t34.Attributes("id").Value)
        Assert.Equal("1941", t34.SelectSingleNode("startdate/year").InnerText)
        Assert.Equal("mp/rus/tankman", t34.SelectSingleNode("charger").InnerText)
        Dim handler As New FileHandlerXML(Bin & "mods/vanilla_mod_for_SPC/Vehicles.xml")
        handler.ReadXML()
        ' ToDictionary throws on a repeated key, so this also requires each vehicle type to occur
        ' only once.
        Dim crew As Dictionary(Of String, Integer) = handler.getEntityTypes("/vehicles/vehicle").Cast(Of EntityType).ToDictionary(Function(t) t.type, Function(t) t.totmen)
        Assert.Equal(4, crew("t34"))      ' the places named in t34.def
        Assert.Equal(2, crew("ba64"))     ' a car's default crew: driver and commander
        Assert.Equal(3, crew("sdkfz251")) ' a carrier's: driver, gunner and commander
        Assert.Equal("zis5", doc.SelectSingleNode("//vehicle[type='zis3']/truck").InnerText)
        Assert.Equal("0", doc.SelectSingleNode("//vehicle[type='zis3']/category").InnerText)
    End Sub

    <Fact>
    Public Sub CreaSquadreInsertsParatroopAsCategoryThreeAndKeepsItsSquadsApart()
        VanillaGame(True)
        Dim doc As XmlDocument = Catalogue("Squads.xml")
        ' Array equality compares element by element, so the order matters and paratroop must come
        ' fourth.
        Assert.Equal({"rifle", "sapper", "marconist", "paratroop", "grenadier", "pioneer"}, doc.SelectNodes("//categories/category").Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray())
        Assert.Equal("03", doc.SelectSingleNode("//categories/category[.='paratroop']/@id").Value)
        Dim rifle As XmlNode = doc.SelectSingleNode("//squad[@id='30039rifle']")
        Assert.Equal("mp/rus/sergeant", rifle.SelectSingleNode("commander").InnerText)
        Assert.Equal(3, rifle.SelectNodes("members/member").Count)
        Assert.Equal("Rifle squad", rifle.SelectSingleNode("name").InnerText)
        ' The squad stores category "3", while the category id is the padded "03" that appears
        ' inside "40339paratroop".
        Assert.Equal("3", doc.SelectSingleNode("//squad[@id='40339paratroop']/category").InnerText)
    End Sub
End Class
