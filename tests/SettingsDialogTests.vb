Imports System.Xml

Public Class SettingsDialogTests
    ''' <summary>Answers the Mapper dialog as a user confirming every listed map.</summary>
    Private Shared Sub ConfirmMaps(ByVal dialog As Form)
        Dim mapper As Mapper = TryCast(dialog, Mapper)
        If mapper IsNot Nothing Then
            ' Confirm is clicked once per listed item, so every map in the list is recorded;
            ' dialogs other than Mapper are only closed.
            For Each item As Object In mapper.mappe.Items
                mapper.ConfermaClick(Nothing, Nothing)
            Next
        End If
        ' Closing ends the dialog shown by the code under test, so the scan can go on.
        dialog.Close()
    End Sub

    ''' <summary>Picks a file in Mono's file dialog as a user typing its whole path.</summary>
    Private Shared Sub PickFile(ByVal dialog As Form, ByVal file As String)
        ' A breadth-first walk over the whole control tree, using a queue, finds controls however
        ' deeply they sit in nested containers.
        Dim controls As New List(Of Control)
        Dim pending As New Queue(Of Control)({dialog})
        Do While pending.Count > 0
            Dim c As Control = pending.Dequeue()
            controls.Add(c)
            For Each child As Control In c.Controls
                pending.Enqueue(child)
            Next
        Loop
        ' The first editable combo box (DropDown style) is the path field.
        controls.OfType(Of ComboBox).First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = file
        ' The "&" mnemonic marker is stripped, so a caption "&Open" still matches "Open".
        controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
    End Sub

    ''' <summary>The settings dialog on the default mod's game, after Scan\Edit answered Yes throughout (and picked squads, if given, in the file dialog).</summary>
    Private Shared Function ScanRedFront(Optional ByVal squads As String = Nothing) As frmSettings
        Dim form As MainForm = StartMainForm()
        ' Every mod folder in the program's mods directory except the one ending in
        ' vanilla_mod_for_SPC is deleted, so the scan starts from the default mod alone.
        For Each other As String In Directory.GetDirectories(Bin & "mods").Where(Function(d) Not d.EndsWith("vanilla_mod_for_SPC"))
            Directory.Delete(other, True)
        Next
        Dim settings As New frmSettings
        settings.txtFolderFow.Text = _mowfolder
        ' The Shown handler is called directly because the form is never displayed.
        settings.FrmSettingsShown(settings, EventArgs.Empty)
        ' Dialogs whose type is named DialogForm get the squads file typed in; every other dialog
        ' goes through ConfirmMaps; the rest are answered Yes.
        Using New DialogAnswerer(DialogResult.Yes, Sub(dialog) If dialog.GetType().Name = "DialogForm" Then PickFile(dialog, squads) Else ConfirmMaps(dialog))
            settings.Scan_modsClick(settings, EventArgs.Empty)
        End Using
        ' The form is returned undisposed; each caller disposes it.
        Return settings
    End Function

    <Fact>
    Public Sub ScanEditAddsTheGamesModWithItsCatalogues()
        Using settings As frmSettings = ScanRedFront()
            Assert.Contains("red_front", Field(Of ComboBox)(settings, "mods_list").Items.Cast(Of String))
        End Using
        ' Scanning also makes red_front the active mod.
        Assert.Equal("red_front", _active_mod)
        Dim maps As New XmlDocument
        maps.Load(Bin & "mods/red_front/Maps.xml")
        ' Plans are expected in document order, steppe then village.
        Assert.Equal({"steppe", "village"}, maps.SelectNodes("//plan").Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray())
        Assert.True(File.ReadAllText(Bin & "mods/red_front/Vehicles.xml").Contains("3441t34"))
        Assert.True(File.ReadAllText(Bin & "mods/red_front/Squads.xml").Contains("40439grenadier"))
    End Sub

    <Fact>
    Public Sub ScanEditReadsSpaceSeparatedSetsPlaceholderNamesCrewExtensionsAndTrucksOfItsOwn()
        Dim game As String = VanillaGame()
        Dim red As String = game & "/mods/red_front/resource/"
        Dim backup As String = game & "/red_front_backup"
        ' The game's red_front folder is copied with cp before being altered, and restored in
        ' Finally by deleting it and moving the copy back, so later tests see the original even if
        ' the scan fails.
        Process.Start("cp", "-r " & game & "/mods/red_front " & backup).WaitForExit()
        Dim prebuilt As String = Bin & "-vehicle/tank_heavy/is2.def"
        Try
            ' the documented layout, with spaces; a gun towed by a truck that truckers.xml lacks
            File.WriteAllText(red & "set/multiplayer/units/vehicles.set", File.ReadAllText(red & "set/multiplayer/units/vehicles.set").Replace(vbTab, " ").Replace("c1(zis5)", "c1(gaz)"))
            Directory.CreateDirectory(red & "entity/-vehicle/car/gaz")
            ' Giving gaz an entity definition lets it be listed as a vehicle of its own, as the
            ' assert on type gaz checks.
            File.WriteAllText(red & "entity/-vehicle/car/gaz/gaz.def", "{entity ""gaz""}" & vbLf)
            ' A squad with the placeholder name %unnamed is appended.
            File.AppendAllText(red & "set/multiplayer/units/squads.set", "{squad name(%unnamed) c1(sergeant:1) }" & vbLf)
            ' The pz4 definition holds only an extension line; its crew comes from crew.ext,
            ' giving the gunner mp/ger/tankman.
            File.WriteAllText(red & "entity/-vehicle/tank_medium/pz4/pz4.def", "{extension ""crew.ext""}" & vbLf)
            File.WriteAllText(red & "entity/-vehicle/tank_medium/pz4/crew.ext", "{crew_human place(driver)}" & vbLf & "{crew_human place(gunner)}" & vbLf & "}" & vbLf)
            Directory.CreateDirectory(Path.GetDirectoryName(prebuilt))
            ' The prebuilt crew file in the program's folder gives is2 the driver mp/rus/sergeant.
            File.WriteAllText(prebuilt, "driver,sergeant" & vbLf)
            ' With squads.set moved out of the mod, squads can only come from the file picked in
            ' the dialog, and the grenadier squad must still be found.
            File.Move(red & "set/multiplayer/units/squads.set", game & "/my_squads.set") ' picked in the file dialog
            ScanRedFront(game & "/my_squads.set").Dispose()
        Finally
            File.Delete(prebuilt)
            Directory.Delete(game & "/mods/red_front", True)
            Process.Start("mv", backup & " " & game & "/mods/red_front").WaitForExit()
        End Try
        ' The asserts come after Finally, so the game folder is restored before any check fails;
        ' results are read from the program's copy.
        Dim vehicles As New XmlDocument
        vehicles.Load(Bin & "mods/red_front/Vehicles.xml")
        Assert.NotNull(vehicles.SelectSingleNode("//vehicle[@id='3441t34']"))
        Assert.Equal("gaz", vehicles.SelectSingleNode("//vehicle[type='zis3']/truck").InnerText)
        Assert.NotNull(vehicles.SelectSingleNode("//vehicle[type='gaz']"))
        Assert.Equal("mp/ger/tankman", vehicles.SelectSingleNode("//vehicle[type='pz4']/gunner").InnerText)
        Assert.Equal("mp/rus/sergeant", vehicles.SelectSingleNode("//vehicle[type='is2']/driver").InnerText)
        Assert.True(File.ReadAllText(Bin & "mods/red_front/Squads.xml").Contains("40439grenadier"))
    End Sub

    <Fact>
    Public Sub RecreatingTheDefaultModRebuildsItWhenTheProgramsCopyIsGone()
        Dim game As String = VanillaGame()
        ' Only the program's copy of the default mod is deleted, and choosing the game folder with
        ' Yes answers must rebuild it there and in the game.
        Directory.Delete(Bin & "mods/vanilla_mod_for_SPC", True)
        Using settings As New frmSettings
            settings.txtFolderFow.Text = game
            Using New DialogAnswerer(DialogResult.Yes)
                settings.BtnFolderFowClick(settings, EventArgs.Empty)
            End Using
        End Using
        Assert.True(File.Exists(Bin & "mods/vanilla_mod_for_SPC/Squads.xml"))
        Assert.True(File.Exists(game & "/mods/vanilla_mod_for_SPC/mod.info"))
    End Sub

    <Fact>
    Public Sub ChoosingAModJustAddedReloadsTheMainWindowsModAndMaps()
        Dim game As String = VanillaGame()
        Dim texts As String = game & "/mods/vanilla_mod_for_SPC/localization/"
        Directory.CreateDirectory(texts)
        ' The default mod gets its own #dlg_frontend.lng unless an SPC_ copy is present; choosing
        ' a mod must leave the text "own" in place and no SPC_ file behind.
        If Not File.Exists(texts & "SPC_#dlg_frontend.lng") Then File.WriteAllText(texts & "#dlg_frontend.lng", "own")
        Using settings As frmSettings = ScanRedFront()
            ' Setting SelectedItem raises the list's change event, which reloads the main window's
            ' mod and map list.
            Field(Of ComboBox)(settings, "mods_list").SelectedItem = "red_front"
        End Using
        Dim form As MainForm = mow.My.MyProject.Forms.MainForm
        Assert.Equal("red_front", form.active_mod.Text)
        Assert.Equal({"steppe", "village"}, form.mappe.Items.Cast(Of String).ToArray())
        Assert.True(File.Exists(game & "/mods/red_front/localization/mission/single/SPC/campaign.lng"))
        ' Mission texts go into red_front's localization, and none are left in the default mod.
        Assert.False(Directory.Exists(game & "/mods/vanilla_mod_for_SPC/localization/mission"))
        Assert.Equal("own", File.ReadAllText(texts & "#dlg_frontend.lng"))
        Assert.False(File.Exists(texts & "SPC_#dlg_frontend.lng"))
        ' red_front has no vision set of its own: the one made for the missions goes again.
        Assert.True(File.Exists(game & "/mods/red_front/resource/set/vision/single.inc"))
        ' pulisce_mod must remove both the vision folder and SPC_vision.
        form.pulisce_mod()
        Assert.False(Directory.Exists(game & "/mods/red_front/resource/set/vision"))
        Assert.False(Directory.Exists(game & "/mods/red_front/resource/set/SPC_vision"))
    End Sub

    <Fact>
    Public Sub CloneDeleteAndCloseWorkOnTheListedMods()
        Using settings As frmSettings = ScanRedFront()
            Dim mods As ComboBox = Field(Of ComboBox)(settings, "mods_list")
            ' red_front is made active before cloning so the clone is taken from it.
            _active_mod = "red_front"
            mods.SelectedItem = "red_front"
            Using New DialogAnswerer(DialogResult.Yes)
                settings.Clone_modClick(settings, EventArgs.Empty)
            End Using
            Assert.Contains("{name ""red_front_clone""}", File.ReadAllText(_mowfolder & "/mods/red_front_clone/mod.info"))
            Assert.True(File.Exists(Bin & "mods/red_front_clone/Squads.xml"))

            ' The clone's Squads.xml is removed, then closing with OK answers must leave no active
            ' mod.
            File.Delete(Bin & "mods/red_front_clone/Squads.xml")
            Using New DialogAnswerer(DialogResult.OK)
                mods.SelectedItem = "red_front_clone"
                _active_mod = "red_front_clone"
                settings.ChiudiClick(settings, EventArgs.Empty)
            End Using
            Assert.Null(_active_mod)

            Using New DialogAnswerer(DialogResult.Yes)
                ' Deleting removes the mod from the list and from the program's folder but keeps
                ' the game's folder, which the test removes itself.
                settings.Del_modClick(settings, EventArgs.Empty)
            End Using
            Assert.DoesNotContain("red_front_clone", mods.Items.Cast(Of String))
            Assert.False(Directory.Exists(Bin & "mods/red_front_clone"))
            Assert.True(Directory.Exists(_mowfolder & "/mods/red_front_clone"))
        End Using
        Directory.Delete(_mowfolder & "/mods/red_front_clone", True)
    End Sub

    <Fact>
    Public Sub ImportingAMapFolderAddsItToTheModAndTheMainWindow()
        Dim form As MainForm = StartMainForm()
        ' Only the GUID parent is created, so cp -r creates hills as a copy of steppe's map
        ' folder.
        Dim source As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "hills")
        Directory.CreateDirectory(Path.GetDirectoryName(source))
        Process.Start("cp", "-r " & _mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/multi/steppe " & source).WaitForExit()
        Using settings As New frmSettings
            ' The mods list is filled by hand with the default mod and the folder browser is
            ' preset, so the import reads source without a real dialog.
            Field(Of ComboBox)(settings, "mods_list").Items.Add("vanilla_mod_for_SPC")
            Field(Of ComboBox)(settings, "mods_list").SelectedIndex = 0
            Field(Of FolderBrowserDialog)(settings, "folderBrowser").SelectedPath = source
            Using New DialogAnswerer(DialogResult.OK)
                settings.Import_mapClick(settings, EventArgs.Empty)
            End Using
        End Using
        ' The map lands under map/multi with its folder's name, and appears in Maps.xml and the
        ' main window's list.
        Assert.True(File.Exists(_mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/multi/hills/0.mi"))
        Assert.Contains("<plan>hills</plan>", File.ReadAllText(Bin & "mods/vanilla_mod_for_SPC/Maps.xml"))
        Assert.Contains("hills", form.mappe.Items.Cast(Of String))
    End Sub
End Class
