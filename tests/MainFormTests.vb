''' <summary>
''' Drives MainForm through its event handlers in xUnit tests, calling handlers such as
''' Panel4MouseDown, nuovoMouseDown and Crea_simClick directly instead of through real input. The
''' helpers build state in layers. NewMission picks nations, map and date. Place adds units on the
''' minimap. Battle adds three units and sends the T-34 to an objective. DrawPath clicks a path.
''' Assertions read shared module state such as mezzi_simulati, _mowfolder and meteo as well as the
''' form's controls, so records left by one helper are what the next step and the assertions see.
''' Several tests change shared flags, the thread culture, PATH or the game folder and put them back
''' in Finally blocks or at their end.
''' </summary>
Public Class MainFormTests
    ''' <summary>
    ''' Builds a single click (click count 1, wheel delta 0) at panel-relative coordinates, used for
    ''' mouse down, move and click handlers alike.
    ''' </summary>
    Private Shared Function Click(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        Return New MouseEventArgs(button, 1, x, y, 0)
    End Function

    ''' <summary>Russians against Germans on the steppe, 1 June 1943, with the placement panel open.</summary>
    Private Shared Function NewMission() As MainForm
        Dim form As MainForm = StartMainForm()
        ' The nations are chosen before the date because choosing them resets the calendar's
        ' MinDate. For this pair it becomes 21 June 1941, so 1 June 1943 is accepted.
        form.cboPlayer.SelectedIndex = 2
        form.cboComputer.SelectedIndex = 3
        form.mappe.SelectedItem = "steppe"
        Field(Of MonthCalendar)(form, "Calendar").SetDate(New Date(1943, 6, 1))
        ' The handler is invoked directly with an empty EventArgs, as the button would do, and it
        ' opens the placement panel the later helpers rely on.
        form.btnNewMission_Click(form, EventArgs.Empty)
        Return form
    End Function

    ''' <summary>Chooses side and unit type as the placement panel does, then right-clicks the map.</summary>
    Private Shared Function Place(ByVal form As MainForm, ByVal side As Integer, ByVal category As String, ByVal unit As String, ByVal x As Integer, ByVal y As Integer) As String
        Field(Of ComboBox)(form, "fazione").SelectedIndex = side
        Field(Of RadioButton)(form, category).Checked = True
        Dim elenco As ListBox = Field(Of ListBox)(form, "elenco")
        ' Clearing the selection first makes the next assignment a real change, so the list's
        ' selection-changed handling runs even when the same unit was already selected.
        elenco.SelectedIndex = -1
        ' List items are the display name padded with spaces, a comma and an id. Matching on the
        ' name plus a space picks the exact unit and not a longer name that shares its first
        ' characters.
        elenco.SelectedItem = elenco.Items.Cast(Of String).First(Function(s) s.StartsWith(unit & " "))
        form.Panel4MouseDown(form.panel4, Click(MouseButtons.Right, x, y))
        ' The new unit's record is appended to its side's list, and field 5 of that
        ' semicolon-separated record is the generated name used as the control and shape key.
        Return mezzi_simulati(side).Cast(Of String).Last().Split(";"c)(5)
    End Function

    <Fact>
    Public Sub ChoosingTheNationsSetsTheEarliestDate()
        Dim form As MainForm = StartMainForm()
        Dim calendar As MonthCalendar = Field(Of MonthCalendar)(form, "Calendar")
        form.cboPlayer.SelectedIndex = 2
        form.cboComputer.SelectedIndex = 3
        ' Player index 2 against computer index 3 gives 21 June 1941 as the earliest date.
        ' Changing only the computer to index 0 moves it to 10 May 1940.
        Assert.Equal(New Date(1941, 6, 21), calendar.MinDate)
        form.cboComputer.SelectedIndex = 0
        Assert.Equal(New Date(1940, 5, 10), calendar.MinDate)
    End Sub

    <Fact>
    Public Sub ChoosingAMapShowsItWithItsObjectives()
        Dim form As MainForm = StartMainForm()
        form.mappe.SelectedItem = "village"
        ' The selected map is stored at index _mappabloccata of the map manager's list.
        Assert.Equal("village", CType(form._mapmanager._maps(_mappabloccata), Map).Plan)
        Assert.Equal(256, form.panel4.Width)
        Dim boxes As Control() = form.panel4.Controls.Cast(Of Control).Where(Function(c) c.Name.StartsWith("obj")).OrderBy(Function(c) c.Name).ToArray()
        Assert.Equal({"obj0", "obj1"}, boxes.Select(Function(b) b.Name).ToArray())
        ' Church at world 800,900 of -500..3500 by -500..2500 on a 256 px minimap, box centred.
        Assert.Equal("78,114", boxes(0).Tag)
        ' Mapping the box centre back: 83/256*4000-500 ≈ 797, inside the tolerance around the
        ' church's 800.
        Assert.InRange(coord_trans_x(boxes(0).Left + 5), 780.0F, 820.0F)
    End Sub

    <Fact>
    Public Sub UnitListsFollowSideCategoryAndDate()
        Dim form As MainForm = NewMission()
        Dim elenco As ListBox = Field(Of ListBox)(form, "elenco")
        Assert.Equal({"RUSSIAN 3", "GERMAN 4"}, Field(Of ComboBox)(form, "fazione").Items.Cast(Of String).ToArray())
        Field(Of RadioButton)(form, "sel_par").Checked = True
        ' Only one paratroop unit is offered, formatted as name, 100 spaces, comma, id.
        Assert.Equal({"Paratroopers" & StrDup(100, " ") & ",paratroop"}, elenco.Items.Cast(Of String).ToArray())
        Field(Of RadioButton)(form, "sel_inf").Checked = True
        Assert.Equal({"Marconist", "Rifle squad", "Sapper squad"}, elenco.Items.Cast(Of String).Select(Function(s) s.Split(","c)(0).TrimEnd()).ToArray())
        Field(Of RadioButton)(form, "sel_armH").Checked = True
        Assert.Empty(elenco.Items) ' the IS-2 enters service in 1944
        Field(Of ComboBox)(form, "fazione").SelectedIndex = 1
        Assert.Equal({"Tiger"}, elenco.Items.Cast(Of String).Select(Function(s) s.Split(","c)(0).TrimEnd()).ToArray())
        elenco.SelectedIndex = 0
        ' Selecting the Tiger shows its crew count of 4 and loads its icon.
        Assert.Equal("4", Field(Of Label)(form, "tot_men").Text)
        Assert.NotNull(Field(Of PictureBox)(form, "icona").Image)
    End Sub

    <Fact>
    Public Sub PlacingAUnitAddsItsRecordAndRosterLine()
        Dim form As MainForm = NewMission()
        Dim name As String = Place(form, 0, "sel_armM", "T-34", 100, 50)
        ' The record's fields are: facing "0-", side, category, display name, id "t34", generated
        ' name, and the click coordinates 100 and 50.
        Assert.Equal("0-;RUSSIAN;Medium armour;T-34;t34;" & name & ";100;50", mezzi_simulati(0).Cast(Of String).Last())
        Assert.Equal("T-34" & StrDup(100, " ") & "," & name, Field(Of ListBox)(form, "roster_h").Items.Cast(Of String).Last())
        ' The unit's icon is placed 9 px left of and 4 px above the right-click point (100,50
        ' becomes 91,46).
        Assert.Equal(New System.Drawing.Point(91, 46), form.panel4.Controls(name).Location)
    End Sub

    ''' <summary>Draws a two-point path by clicks for a placed unit, as the user does with it selected.</summary>
    Private Shared Function DrawPath(ByVal form As MainForm, ByVal name As String) As Microsoft.VisualBasic.PowerPacks.LineShape
        ' A left click on the unit's own control selects it, so the following panel clicks draw
        ' that unit's path.
        form.nuovoMouseDown(form.panel4.Controls(name), Click(MouseButtons.Left, 2, 2))
        ' The first left click on the panel starts a line, and the mouse move then drags its end
        ' to 160,90.
        form.Panel4MouseDown(form.panel4, Click(MouseButtons.Left, 150, 80))
        form.Panel4MouseMove(form.panel4, Click(MouseButtons.None, 160, 90))
        Dim first As Microsoft.VisualBasic.PowerPacks.LineShape = Field(Of Microsoft.VisualBasic.PowerPacks.ShapeContainer)(form, "canvas").Shapes.Last()
        ' Clicking the line fixes the dragged point as the first waypoint. The later right click
        ' fixes the second one and ends the path.
        form.lineaMouseClick(first, Click(MouseButtons.Left, 160, 90))
        form.Panel4MouseMove(form.panel4, Click(MouseButtons.None, 200, 120))
        form.lineaMouseClick(first, Click(MouseButtons.Right, 200, 120))
        Return first
    End Function

    <Fact>
    Public Sub APathByClicksIsStoredInTheUnitsRecord()
        Dim form As MainForm = NewMission()
        Dim name As String = Place(form, 0, "sel_armM", "T-34", 100, 50)
        Dim first As Microsoft.VisualBasic.PowerPacks.LineShape = DrawPath(form, name)
        Dim record As String() = mezzi_simulati(0).Cast(Of String).Last().Split(";"c)
        ' Field 8 holds the path as '#'-separated "name:x:y" points. The unit's start comes first,
        ' then name1 and name2 at the points where the line was clicked (160,90 and 200,120), not
        ' the 150,80 press.
        Assert.Equal("0-:" & name & ":100:50#" & name & "1:160:90#" & name & "2:200:120", record(8))
        ' After a path drawn by clicks, field 9 is expected to hold -1.
        Assert.Equal("-1", record(9))
        Assert.Equal(New System.Drawing.Point(160, 90), first.EndPoint)
    End Sub

    <Fact>
    Public Sub FacingRewritesFieldZeroOfTheSelectedUnitAndKeepsItsPathInItsSidesColour()
        Dim form As MainForm = NewMission()
        Dim name As String = Place(form, 0, "sel_armM", "T-34", 100, 50)
        ' With look_0 cleared, the facing radio rewrites field 0 of the record (to "04" for ne0)
        ' and leaves look0's Tag empty.
        Field(Of CheckBox)(form, "look_0").Checked = False
        form.nuovoMouseDown(form.panel4.Controls(name), Click(MouseButtons.Left, 2, 2))
        Field(Of RadioButton)(form, "ne0").Checked = True
        Assert.StartsWith("04;RUSSIAN;", mezzi_simulati(0).Cast(Of String).Last())
        Assert.Equal("", form.look0.Tag)
        ' A shape named after the unit with "F" appended exists once a facing is set.
        Assert.True(Field(Of Microsoft.VisualBasic.PowerPacks.ShapeContainer)(form, "canvas").Shapes.ContainsKey(name & "F"))
        DrawPath(form, name)
        ' VB Like treats '#' as a single digit, so this selects the segments named name1 and name2
        ' and not the facing shape.
        Dim segments = Field(Of Microsoft.VisualBasic.PowerPacks.ShapeContainer)(form, "canvas").Shapes.OfType(Of Microsoft.VisualBasic.PowerPacks.LineShape).Where(Function(l) l.Name Like name & "#")
        Assert.Equal(2, segments.Count())
        Assert.All(segments, Sub(l) Assert.Equal(System.Drawing.Color.Blue, l.BorderColor))
        Field(Of CheckBox)(form, "look_0").Checked = True
        Field(Of RadioButton)(form, "so0").Checked = True
        ' With look_0 checked again, the facing radio writes its value into look0's Tag ("5" for
        ' so0).
        Assert.Equal("5", form.look0.Tag)
    End Sub

    ''' <summary>A T-34 and a rifle squad against a Tiger; the T-34 is sent to the Crossroads (obj2).</summary>
    Private Shared Function Battle() As MainForm
        Dim form As MainForm = NewMission()
        Dim t34 As String = Place(form, 0, "sel_armM", "T-34", 100, 50)
        Place(form, 0, "sel_inf", "Rifle squad", 60, 60)
        Place(form, 1, "sel_armH", "Tiger", 200, 200)
        ' The T-34 must be selected first, because the objective click assigns the objective to
        ' the selected unit.
        form.nuovoMouseDown(form.panel4.Controls(t34), Click(MouseButtons.Left, 2, 2))
        form.obiettivoMouseDown(form.panel4.Controls("obj2"), Click(MouseButtons.Left, 3, 3))
        Return form
    End Function

    Private Shared Function Rosters(ByVal form As MainForm) As String()
        ' Concatenates both sides' records and both roster lists in a fixed order, so one array
        ' comparison covers all four after a reload.
        Return mezzi_simulati(0).Cast(Of String).Concat(mezzi_simulati(1).Cast(Of String)) _
            .Concat(Field(Of ListBox)(form, "roster_h").Items.Cast(Of String)).Concat(Field(Of ListBox)(form, "roster_c").Items.Cast(Of String)).ToArray()
    End Function

    <Fact>
    Public Sub SavingThenLoadingRestoresTheSimulation()
        Dim form As MainForm = Battle()
        ' A file already saved under the map's name must survive a cancelled save.
        Directory.CreateDirectory(Bin & "simulations")
        IO.File.WriteAllText(Bin & "simulations/steppe", "kept")
        Using New DialogAnswerer(DialogResult.Cancel) ' the save dialog is cancelled
            form.SalvaClick(form, EventArgs.Empty)
        End Using
        Dim kept As Boolean = IO.File.Exists(Bin & "simulations/steppe")
        ' The folder is deleted before the assertion so a failing check does not leave it behind
        ' for other tests.
        Directory.Delete(Bin & "simulations", True)
        Assert.True(kept)
        Field(Of CheckBox)(form, "look_1").Checked = True
        ' With look_1 checked, this stores "3" in look1's Tag, which the reload must restore.
        Field(Of RadioButton)(form, "left1").Checked = True
        Dim before As String() = Rosters(form)
        ' A unique temporary .spc file (GUID in "N" form, 32 hex digits) keeps runs from
        ' colliding.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".spc")
        Field(Of SaveFileDialog)(form, "saveFileDialog1").FileName = file
        ' The dialog is not shown. The FileOk handler reads the preset FileName as if the user had
        ' confirmed it.
        form.SaveFileDialog1FileOk(form, New ComponentModel.CancelEventArgs())

        Dim again As MainForm = StartMainForm()
        Field(Of OpenFileDialog)(again, "openFileDialog1").FileName = file
        ' A fresh form loads the file the same way, through the open dialog's FileOk handler.
        again.OpenFileDialog1FileOk(again, New ComponentModel.CancelEventArgs())
        Assert.Equal(before, Rosters(again))
        Assert.Equal("3", again.look1.Tag)
        Assert.Equal(New Date(1943, 6, 1), again._date)
        Assert.Equal("steppe", again.mappe.SelectedItem)
        Assert.Equal("clear/day", meteo)
        ' The first record of side 0 is the T-34, placed first in Battle, and its generated name
        ' is also the key of its path shape.
        Dim t34 As String = mezzi_simulati(0)(0).Split(";"c)(5)
        Assert.True(Field(Of Microsoft.VisualBasic.PowerPacks.ShapeContainer)(again, "canvas").Shapes.ContainsKey(t34))

        ' A unit with no icon anywhere, after units with one, shows no icon.
        IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace(";tiger;", ";tiger2;"))
        again.OpenFileDialog1FileOk(again, New ComponentModel.CancelEventArgs())
        ' mezzi_simulati(1)(0) is the Tiger, whose id is now tiger2, so its picture box is
        ' expected to have no image.
        Assert.Null(CType(again.panel4.Controls(mezzi_simulati(1)(0).Split(";"c)(5)), PictureBox).Image)
    End Sub

    <Fact>
    Public Sub CreatingTheMissionWritesItIntoTheModAndExportCopiesIt()
        Dim form As MainForm = Battle()
        ' Creating the simulation writes 0.mi and the map into the mod's SPCmission folder and the
        ' mission title into its localization file.
        form.Crea_simClick(form, EventArgs.Empty)
        Dim spc As String = _mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/single/SPC/SPCmission/"
        Dim mission As String = File.ReadAllText(spc & "0.mi")
        Assert.Contains("""t34""", mission)
        Assert.Contains("""tiger""", mission)
        Assert.Contains("{Environment ""spc/clear/day""}", mission)
        Assert.Contains("{position 1000 1000 0}", mission)
        Assert.True(File.Exists(spc & "map"))
        Assert.Contains("{""name_big"" ""Eastern Front - Summer""}", File.ReadAllText(_mowfolder & "/mods/vanilla_mod_for_SPC/localization/mission/single/SPC/SPCmission.lng"))

        ' Export copies the generated mission into Bin/export under the map's name, so the two
        ' files must be identical.
        form.Crea_spClick(form, EventArgs.Empty)
        Assert.Equal(File.ReadAllText(spc & "0.mi"), File.ReadAllText(Bin & "export/steppe/0.mi"))
    End Sub

    Private Shared Function Ids(ByVal mission As String, ByVal pattern As String) As String()
        ' Returns capture group 1 of every match, in the order the matches appear in the mission
        ' text.
        Return Text.RegularExpressions.Regex.Matches(mission, pattern).Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub AWaypointPathAfterAnObjectivePathStartsOnAWaypointTheMissionDefines()
        Dim form As MainForm = Battle()
        ' The Tiger gets a path by clicks while the T-34 already heads for an objective, so both
        ' kinds of path appear in one mission.
        DrawPath(form, mezzi_simulati(1)(0).Split(";"c)(5))
        form.Crea_simClick(form, EventArgs.Empty)
        Dim mission As String = File.ReadAllText(_mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/single/SPC/SPCmission/0.mi")
        Dim named As String() = Ids(mission, "\{waypoint ""(\d+)""\}")
        Assert.NotEmpty(named)
        ' Every waypoint id the mission refers to must be among the ids it declares with a
        ' position block; xUnit's Subset takes the superset first.
        Assert.Subset(Ids(mission, "\{""(\d+)""\s*\{position").ToHashSet(), named.ToHashSet())
    End Sub

    <Fact>
    Public Sub TheMissionReadsDotCoordinatesUnderACommaCultureAndDeclaresTheChosenSupportsEvent()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE uses a comma as its decimal separator, so the dot in a stored coordinate would be
        ' misread by culture-dependent parsing.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim form As MainForm = Battle()
            form.div_supp_art.Checked = True
            form.div_supp_air.Checked = False
            Place(form, 0, "sel_inf", "Marconist", 80, 80) ' only artillery support, for the player's marconist
            ' The T-34's x becomes 100.5 so that the written coordinate has a fractional part.
            mezzi_simulati(0)(0) = mezzi_simulati(0)(0).Replace(";100;50;", ";100.5;50;")
            form.Crea_simClick(form, EventArgs.Empty)
            Dim mission As String = File.ReadAllText(_mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/single/SPC/SPCmission/0.mi")
            ' The T-34's written position must equal the transform of 100.5 formatted by
            ' Local.FloatToString, which shows the dot was read as a decimal point.
            Assert.Equal(Local.FloatToString(coord_trans_x(100.5F)), Ids(mission, "\{Entity ""t34"" 0x\w+\s*\{Position ([^ ]+) ")(0))
            ' Multiline anchors with an optional \r require each event on its own line with
            ' exactly two tabs of indent, under either line ending.
            Assert.Matches("(?m)^\t\t\{event ""artillery""\}\r?$", mission)
            Assert.DoesNotMatch("(?m)^\t\t\{event ""airstrike""\}\r?$", mission)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
            ' The culture and the shared supp_div flag are reset here so later tests do not
            ' inherit them.
            supp_div = False
        End Try
    End Sub

    <Fact>
    Public Sub EachObjectiveFlagstaffHasItsOwnIdNamedByItsTag()
        ' _obj_flag is shared state, so it is cleared in Finally even if an assertion fails.
        _obj_flag = True
        Try
            Dim form As MainForm = Battle()
            form.Crea_simClick(form, EventArgs.Empty)
            Dim mission As String = File.ReadAllText(_mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/single/SPC/SPCmission/0.mi")
            Dim flags As String() = Ids(mission, "\{Entity ""flagstaff"" (0x[0-9a-f]+)")
            Assert.Equal(3, flags.Length) ' the Crossroads, the one objective in use
            Dim entities As String() = Ids(mission, "\{Entity ""[^""]*"" (0x[0-9a-f]+)")
            ' No two entities may share an id, flagstaffs included.
            Assert.Equal(entities.Length, entities.Distinct().Count())
            ' The flagstaff ids are tagged PL0, IA0 and neutral0 in the order the flagstaffs
            ' appear.
            Assert.Contains("{Tags ""PL0"" " & flags(0) & "}", mission)
            Assert.Contains("{Tags ""IA0"" " & flags(1) & "}", mission)
            Assert.Contains("{Tags ""neutral0"" " & flags(2) & "}", mission)
        Finally
            _obj_flag = False
        End Try
    End Sub

    <Fact>
    Public Sub RemovingAUnitTakesItsRecordRosterLineAndPathWithIt()
        Dim form As MainForm = Battle()
        Dim t34 As String = mezzi_simulati(0)(0).Split(";"c)(5)
        Dim canvas As Microsoft.VisualBasic.PowerPacks.ShapeContainer = Field(Of Microsoft.VisualBasic.PowerPacks.ShapeContainer)(form, "canvas")
        Assert.True(canvas.Shapes.ContainsKey(t34))
        Using New DialogAnswerer(DialogResult.Yes)
            ' A right click on a placed unit asks for confirmation, and the answerer replies Yes.
            form.nuovoMouseDown(form.panel4.Controls(t34), Click(MouseButtons.Right, 2, 2))
        End Using
        Assert.False(canvas.Shapes.ContainsKey(t34))
        Assert.Null(form.panel4.Controls(t34))
        ' Records are matched on the name between semicolons, so another unit whose name merely
        ' contains it is not counted.
        Assert.DoesNotContain(mezzi_simulati(0).Cast(Of String), Function(r) r.Contains(";" & t34 & ";"))
        ' Only the rifle squad is left in the player's roster.
        Assert.Equal({"Rifle squad"}, Field(Of ListBox)(form, "roster_h").Items.Cast(Of String).Select(Function(s) s.Split(","c)(0).TrimEnd()).ToArray())
    End Sub

    <Theory>
    <InlineData(2, 3, 1943, 6, 1, 2, 3)>
    <InlineData(2, 3, 1945, 5, 2, 4, 2)>
    <InlineData(0, 3, 1942, 1, 15, 3, 1)>
    <InlineData(1, 3, 1944, 10, 1, 1, 4)>
    Public Sub NewMissionTakesRegionFromNationsAndDateAndSeasonFromMonth(ByVal player As Integer, ByVal computer As Integer, ByVal y As Integer, ByVal m As Integer, ByVal d As Integer, ByVal region As Integer, ByVal season As Integer)
        Dim form As MainForm = Battle()
        form.cboPlayer.SelectedIndex = player
        form.cboComputer.SelectedIndex = computer
        ' The date is set after the nations, whose selection resets the calendar's earliest date.
        Field(Of MonthCalendar)(form, "Calendar").SetDate(New Date(y, m, d))
        ' newMission rebuilds the mission's map from the current combos and calendar. For example,
        ' the row 1943-06-01 with nations 2 and 3 expects region 2 and season 3.
        form.newMission()
        Assert.Equal(region, Field(Of Map)(form.mission, "_map").Region)
        Assert.Equal(season, Field(Of Map)(form.mission, "_map").Season)
    End Sub

    <Fact>
    Public Sub ExitRestoresTheModsOwnFiles()
        Dim game As String = VanillaGame()
        Directory.CreateDirectory(game & "/mods/vanilla_mod_for_SPC/localization")
        ' Written before the form starts so that startup has a mod file to set aside under the
        ' SPC_ prefix.
        File.WriteAllText(game & "/mods/vanilla_mod_for_SPC/localization/#dlg_frontend.lng", "old")
        Dim form As MainForm = StartMainForm()
        Assert.True(File.Exists(game & "/mods/vanilla_mod_for_SPC/localization/SPC_#dlg_frontend.lng"))
        ' Left prepared by a run not cleaned up, then the mod's own file comes back: it is prepared again.
        File.WriteAllText(game & "/mods/vanilla_mod_for_SPC/localization/#dlg_frontend.lng", "own")
        Using New DialogAnswerer(DialogResult.OK)
            form.caricamento_mod()
        End Using
        ' Reloading the mod copies the mod's file again into the SPC_ copy.
        Assert.Equal("own", File.ReadAllText(game & "/mods/vanilla_mod_for_SPC/localization/SPC_#dlg_frontend.lng"))
        ' Closing puts the saved file back under its own name, deletes the copy and removes the
        ' mission and flagstaff folders the program added.
        form.frmMain_FormClosed(form, New FormClosedEventArgs(CloseReason.UserClosing))
        Assert.Equal("own", File.ReadAllText(game & "/mods/vanilla_mod_for_SPC/localization/#dlg_frontend.lng"))
        Assert.False(File.Exists(game & "/mods/vanilla_mod_for_SPC/localization/SPC_#dlg_frontend.lng"))
        Assert.False(Directory.Exists(game & "/mods/vanilla_mod_for_SPC/localization/mission"))
        Assert.False(Directory.Exists(game & "/mods/vanilla_mod_for_SPC/resource/entity/service/flagstaff"))
    End Sub

    <Fact>
    Public Sub TheGameFolderGoesThroughSettingsXmlAndTheModsEnvironmentsAreListed()
        Dim form As MainForm = StartMainForm()
        Dim game As String = _mowfolder
        ' An empty fowfolder entry makes the settings dialog write the game folder again when it
        ' is confirmed.
        Call New FileHandlerXML(Bin & "Settings.xml").WriteXML("settings/fowfolder", "")
        Using New DialogAnswerer(DialogResult.OK)
            form.settingsDialog()
        End Using
        ' Clearing _mowfolder shows that the load handler reads the folder back from Settings.xml.
        _mowfolder = Nothing
        form.MainFormLoad(form, EventArgs.Empty)
        Assert.Equal(game, _mowfolder)
        ' Sorted before comparing, since the order the environments are listed in is not fixed.
        Assert.Equal({"clear/day", "rain/dusk"}, Field(Of ComboBox)(form, "environment").Items.Cast(Of String).OrderBy(Function(s) s).ToArray())
        Assert.True(File.Exists(game & "/mods/vanilla_mod_for_SPC/resource/set/environment/SPC/rain/dusk.env"))
    End Sub

    <Fact>
    Public Sub MissionOptionsFromTheSettingsDialogReachTheMission()
        Dim form As MainForm = Battle()
        ' Runs on the settings dialog when it opens: fog of war off and capture times of 45 and
        ' 90, then Close ends the dialog.
        Dim options As Action(Of Form) = Sub(dialog)
                                             Dim settings As frmSettings = CType(dialog, frmSettings)
                                             settings.chkFogofWar.Checked = False
                                             settings.CaptureTimeUman.Text = "45"
                                             settings.CaptureTimeAI.Text = "90"
                                             settings.Close()
                                         End Sub
        Using New DialogAnswerer(DialogResult.OK, options)
            form.settingsDialog()
        End Using
        ' The Tiger is also given objective obj0, so the computer's side has an objective as well.
        form.nuovoMouseDown(form.panel4.Controls(mezzi_simulati(1)(0).Split(";"c)(5)), Click(MouseButtons.Left, 2, 2))
        form.obiettivoMouseDown(form.panel4.Controls("obj0"), Click(MouseButtons.Left, 3, 3))
        form.Crea_simClick(form, EventArgs.Empty)
        Dim mission As String = File.ReadAllText(_mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/single/SPC/SPCmission/0.mi")
        Assert.Contains("{Fog 0}", mission)
        Assert.Contains("{time 45}", mission)
        Assert.Contains("{time 90}", mission)
    End Sub

    <Fact>
    Public Sub StartingTheGameRunsItsCommandFromTheGameFolder()
        Dim form As MainForm = Battle()
        form.Crea_simClick(form, EventArgs.Empty)
        ' The old log is deleted so that only a log written by this start counts.
        File.Delete(_mowfolder & "/game.log")
        form.Start_forzataClick(form, EventArgs.Empty)
        ' The game runs as a separate process, so the log is polled for up to 5 seconds (50 × 100
        ' ms).
        For i As Integer = 1 To 50
            If File.Exists(_mowfolder & "/game.log") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim length As Long = New FileInfo(_mowfolder & "/mods/vanilla_mod_for_SPC/resource/map/single/SPC/SPCmission/0.mi").Length
        ' The log must name the mod, the mission path relative to the game folder and its exact
        ' size in bytes.
        Assert.Contains("mod vanilla_mod_for_SPC: mission mods/vanilla_mod_for_SPC/resource/map/single/SPC/SPCmission/0.mi, " & length & " bytes", File.ReadAllText(_mowfolder & "/game.log"))
        ' After starting the game, the current directory is expected to be Bin again.
        Assert.Equal(Bin, Environment.CurrentDirectory & "/")
    End Sub

    <Fact>
    Public Sub TheHelpLinkOpensTheReadmeBesideTheProgram()
        Dim form As MainForm = StartMainForm()
        Dim fake As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(fake)
        File.WriteAllText(fake & "/xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" > " & fake & "/opened" & vbLf)
        Process.Start("chmod", "+x " & fake & "/xdg-open").WaitForExit()
        Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The fake folder is put ahead of the old PATH with the Unix ':' separator. The Finally
        ' block restores PATH even if the click throws.
        Environment.SetEnvironmentVariable("PATH", fake & ":" & searchPath)
        Try
            form.LinkLabel1LinkClicked(form, New LinkLabelLinkClickedEventArgs(Nothing))
            For i As Integer = 1 To 50
                If File.Exists(fake & "/opened") Then Exit For
                Threading.Thread.Sleep(100)
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
        ' Trim removes the newline that echo adds.
        Dim opened As String = File.ReadAllText(fake & "/opened").Trim()
        Assert.Equal(Bin & "README.md", opened)
        Assert.True(File.Exists(opened))
    End Sub

    <Fact>
    Public Sub StartingWithoutAModLeadsThroughTheSettingsDialogToAPreparedMod()
        Dim game As String = NewGame()
        ' Removing the mod from Bin and the game folder from the settings makes startup find no
        ' mod.
        If Directory.Exists(Bin & "mods/vanilla_mod_for_SPC") Then Directory.Delete(Bin & "mods/vanilla_mod_for_SPC", True)
        Call New FileHandlerXML(Bin & "Settings.xml").WriteXML("settings/fowfolder", "")
        _mowfolder = Nothing
        _active_mod = Nothing
        ' Setting the default instance to Nothing makes the next access create a new MainForm.
        mow.My.MyProject.Forms.MainForm = Nothing
        Dim form As MainForm = mow.My.MyProject.Forms.MainForm
        Dim user As Action(Of Form) = Sub(dialog)
                                          Dim settings As frmSettings = TryCast(dialog, frmSettings)
                                          ' Any dialog other than the settings form is closed
                                          ' straight away, so startup prompts do not block the
                                          ' test.
                                          If settings Is Nothing Then dialog.Close() : Return
                                          settings.txtFolderFow.Text = game
                                          ' The folder button applies the typed game folder before
                                          ' a mod is chosen from the list.
                                          settings.BtnFolderFowClick(settings, EventArgs.Empty)
                                          Field(Of ComboBox)(settings, "mods_list").SelectedItem = "vanilla_mod_for_SPC"
                                          settings.ChiudiClick(settings, EventArgs.Empty)
                                      End Sub
        Using New DialogAnswerer(DialogResult.Yes, user)
            form.MainFormLoad(form, EventArgs.Empty)
        End Using
        ' After the load, the chosen mod is active, its two maps and two environments are listed,
        ' and its flagstaff definition has been written into the game folder.
        Assert.Equal("vanilla_mod_for_SPC", form.active_mod.Text)
        Assert.Equal({"steppe", "village"}, form.mappe.Items.Cast(Of String).ToArray())
        Assert.Equal(2, Field(Of ComboBox)(form, "environment").Items.Count)
        Assert.True(File.Exists(game & "/mods/vanilla_mod_for_SPC/resource/entity/service/flagstaff/flagstaff.def"))
        Assert.Contains(game, File.ReadAllText(Bin & "Settings.xml"))
        ' pulisce_mod undoes the preparation of the mod in the game folder before the test ends.
        form.pulisce_mod()
        File.Delete(Bin & "mods/vanilla_mod_for_SPC/Squads.xml") ' the other tests' default mod is built anew
    End Sub
End Class
