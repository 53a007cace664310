Public Class MapperTests
    <Fact>
    Public Sub ConfermaClickRecordsEachMapOnceWithBoundsAndObjectives()
        _mowfolder = VanillaGame()
        _active_mod = "mapper_test"
        Directory.CreateDirectory(_mowfolder & "/mods/mapper_test/resource/map")
        Process.Start("cp", "-r " & _mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/multi " & _mowfolder & "/mods/mapper_test/resource/map/").WaitForExit()
        If Directory.Exists(Bin & "mods/mapper_test") Then Directory.Delete(Bin & "mods/mapper_test", True)
        Directory.CreateDirectory(Bin & "mods/mapper_test")

        Using m As New Mapper
            m.mappe.Tag = "mapper_test"
            m.mappe.Items.AddRange({"steppe", "village"})
            m.mappe.SelectedIndex = 0
            m.ConfermaClick(Nothing, Nothing)
            m.ConfermaClick(Nothing, Nothing)
            m.mappe.SelectedIndex = 0
            m.ConfermaClick(Nothing, Nothing)
        End Using

        Dim manager As New MapManager(Nothing, "\map", _mowfolder, "\resource\game.pak")
        manager.LoadMaps()
        Assert.Equal({"village", "steppe"}, manager._maps.Cast(Of Map).Select(Function(m) m.Plan).ToArray())
        Dim steppe As Map = manager._maps(1)
        Assert.Equal({0.0F, 0.0F, 2000.0F, 2000.0F}, {steppe.getBound(0), steppe.getBound(1), steppe.getBound(2), steppe.getBound(3)})
        Assert.Equal({"Farm", "Hill 112", "Crossroads"}, steppe.Objectives.Cast(Of Point3D).Select(Function(o) o.Description).ToArray())
        Assert.Equal(1500.0F, CType(steppe.Objectives(1), Point3D).X)
        Assert.Equal(3000.0F, CType(manager._maps(0), Map).getBound(2))
    End Sub
End Class
