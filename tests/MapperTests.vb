''' <summary>
''' Calls the Mapper dialog's confirm handler on a fresh game's red_front mod, reloads that mod's
''' maps through MapManager, and checks that each map was recorded once, with its world bounds and
''' its objectives' names and positions.
''' </summary>
Public Class MapperTests
    <Fact>
    Public Sub ConfermaClickRecordsEachMapOnceWithBoundsAndObjectives()
        _mowfolder = NewGame()
        _active_mod = "red_front"
        ' The mod folder is emptied first so maps recorded by earlier runs cannot be counted.
        If Directory.Exists(Bin & "mods/red_front") Then Directory.Delete(Bin & "mods/red_front", True)
        Directory.CreateDirectory(Bin & "mods/red_front")

        Using m As New Mapper
            m.mappe.Tag = "red_front"
            m.mappe.Items.AddRange({"steppe", "village"})
            m.mappe.SelectedIndex = 0
            m.ConfermaClick(Nothing, Nothing)
            m.ConfermaClick(Nothing, Nothing)
            m.mappe.SelectedIndex = 0
            ' Steppe is selected again and confirmed, yet only two maps may come back.
            m.ConfermaClick(Nothing, Nothing)
        End Using

        Dim manager As New MapManager(Nothing, "\map", _mowfolder, "\resource\game.pak")
        manager.LoadMaps()
        Assert.Equal({"village", "steppe"}, manager._maps.Cast(Of Map).Select(Function(m) m.Plan).ToArray())
        Dim steppe As Map = manager._maps(1)
        Assert.Equal({0.0F, 0.0F, 2000.0F, 2000.0F}, {steppe.getBound(0), steppe.getBound(1), steppe.getBound(2), steppe.getBound(3)})
        Assert.Equal({"Farm", "Hill 112", "Crossroads"}, steppe.Objectives.Cast(Of Point3D).Select(Function(o) o.Description).ToArray())
        Assert.Equal(1500.0F, CType(steppe.Objectives(1), Point3D).X)
        ' Village's bound 2 is 3000 while steppe's is 2000, so each map keeps its own bounds.
        Assert.Equal(3000.0F, CType(manager._maps(0), Map).getBound(2))
    End Sub
End Class
