' Prepares the active mod inside the game folder for a generated mission, undoes those changes,
' edits the settings and builds the mission itself. caricamento_mod reads Vehicles.xml and
' Squads.xml from the program's own mods folder into vehicletypes and _squadtypes. It then renames
' some of the mod's files with an SPC_ prefix, copies the program's entities, vision and
' environment sets into the mod, fills the environment list and builds _mapmanager. pulisce_mod
' renames the SPC_ files back and deletes the copied folders, so it must run for the same
' _active_mod. settingsDialog is the fallback whenever a file or the mod choice is missing.
' newMission depends on the map manager and type lists from caricamento_mod, and writes into the
' SPCmission folder that method creates.
Imports System.Xml
Imports System.io
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each required file is tried once, then the settings dialog is shown and the file is tried
    ''' once more; a second failure ends the program with End. The whole preparation sits in one
    ''' Try, and the map manager is built after it whatever path was taken.
    ''' </summary>
    Public Sub caricamento_mod()

        Try
            If _active_mod Is Nothing = False Then

                ' Definition files are read from the program's directory (BaseDirectory), while
                ' everything the game uses is written under _mowfolder; the two roots are never
                ' mixed.
                Dim cercavehicles As New FileHandlerXML(AppDomain.CurrentDomain.BaseDirectory & "mods\" & _active_mod & "\Vehicles.xml")
                If cercavehicles.ReadXML Then
                Else
                    MsgBox("VEHICLES.XML not found for " & _active_mod & "." & vbCr & "Clic 'Scan\Edit Mods' button.")
                    settingsDialog()
                    ' A fresh handler re-reads the same path, so a file created from the settings
                    ' dialog is picked up without restarting.
                    cercavehicles = New FileHandlerXML(AppDomain.CurrentDomain.BaseDirectory & "mods\" & _active_mod & "\Vehicles.xml")
                    If cercavehicles.ReadXML Then
                    Else
                        MsgBox("VEHICLES.XML not created. Impossible to simulate!")
                        End
                    End If
                End If

                ' Clear empties the old list object before the field is pointed at the new one, so
                ' any other holder of the old reference sees an empty list.
                vehicletypes.Clear()
                vehicletypes = cercavehicles.getEntityTypes("/vehicles/vehicle")


                Dim cercarmi As New FileHandlerXML(AppDomain.CurrentDomain.BaseDirectory & "mods\" & _active_mod & "\Squads.xml")
                If cercarmi.ReadXML Then
                Else
                    MsgBox("SQUADS.XML not found for " & _active_mod & "." & vbCr & "Clic 'Scan\Edit Mods' button.")
                    settingsDialog()
                    cercarmi = New FileHandlerXML(AppDomain.CurrentDomain.BaseDirectory & "mods\" & _active_mod & "\Squads.xml")
                    If cercarmi.ReadXML Then
                    Else
                        MsgBox("SQUADS.XML not created. Impossible to simulate!")
                        End
                    End If
                End If

                _squadtypes.Clear()
                _squadtypes = cercarmi.getEntityTypes("/squads/squad")

                ' Maps.xml is only checked for existence here, not read.
                If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods\" & _active_mod & "\Maps.xml") Then
                Else
                    MsgBox("MAPS.XML not found for " & _active_mod & "." & vbCr & "Clic 'Scan\Edit Mods' button.")
                    settingsDialog()
                    If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods\" & _active_mod & "\Maps.xml") Then
                    Else
                        MsgBox("MAPS.XML not created. Impossible to simulate!")
                        End
                    End If
                End If

                ' CreateDirectory also makes any missing parent folders along the path.
                If Not IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\localization\mission\single\SPC") Then
                    IO.Directory.CreateDirectory(_mowfolder & "\mods\" & _active_mod & "\localization\mission\single\SPC")
                End If

                ' The copy overwrites, so each load puts the program's campaign.lng back in place.
                IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\campaign.lng", _
                    _mowfolder & "\mods\" & _active_mod & "\localization\mission\single\SPC\campaign.lng", True)


                ' newMission writes 0.mi into this folder; pulisce_mod later deletes the whole
                ' map\single folder above it.
                If Not IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\map\single\SPC\SPCmission") Then
                    IO.Directory.CreateDirectory(_mowfolder & "\mods\" & _active_mod & "\resource\map\single\SPC\SPCmission")
                End If

                ' Only the first location found is renamed. An SPC_ file left there by a run that
                ' was not cleaned up is replaced by the mod's own file.
                If IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\localization\#dlg_frontend.lng") = True Then
                    My.Computer.FileSystem.MoveFile(_mowfolder & "\mods\" & _active_mod & "\localization\#dlg_frontend.lng", _
                                 _mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_frontend.lng", True)
                ElseIf IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_frontend.lng") = True Then
                    My.Computer.FileSystem.MoveFile(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_frontend.lng", _
                                 _mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_frontend.lng", True)
                End If

                ' Same pattern as for #dlg_frontend.lng; pulisce_mod checks the two locations in
                ' the same order when renaming back.
                If IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\localization\#dlg_ingame.lng") = True Then
                    My.Computer.FileSystem.MoveFile(_mowfolder & "\mods\" & _active_mod & "\localization\#dlg_ingame.lng", _
                                 _mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_ingame.lng", True)
                ElseIf IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_ingame.lng") = True Then
                    My.Computer.FileSystem.MoveFile(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_ingame.lng", _
                                 _mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_ingame.lng", True)
                End If

                If IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\localization\#dlg_mp.lng") = True Then
                    My.Computer.FileSystem.MoveFile(_mowfolder & "\mods\" & _active_mod & "\localization\#dlg_mp.lng", _
                                 _mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_mp.lng", True)
                ElseIf IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_mp.lng") = True Then
                    My.Computer.FileSystem.MoveFile(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_mp.lng", _
                                 _mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_mp.lng", True)
                End If

                ' The mod's logo is moved aside to SPC_logo.tga; pulisce_mod restores it under the
                ' old name.
                If IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\pages\main\logo.tga") Then
                    My.Computer.FileSystem.MoveFile(_mowfolder & "\mods\" & _active_mod & "\resource\interface\pages\main\logo.tga", _
                                 _mowfolder & "\mods\" & _active_mod & "\resource\interface\pages\main\SPC_logo.tga", True)
                End If


                ' The yak-6 and flagstaff entity folders are copied from the program directory
                ' with overwrite. pulisce_mod deletes them and removes the parent folder when no
                ' other subfolder is left.
                If Not IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\airborne\yak-6") Then
                    IO.Directory.CreateDirectory(_mowfolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\airborne\yak-6")
                End If
                My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory & "-vehicle\airborne\yak-6", _
                    _mowfolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\airborne\yak-6", True)

                If Not IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\entity\service\flagstaff") Then
                    IO.Directory.CreateDirectory(_mowfolder & "\mods\" & _active_mod & "\resource\entity\service\flagstaff")
                End If
                My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory & "service\flagstaff", _
                    _mowfolder & "\mods\" & _active_mod & "\resource\entity\service\flagstaff", True)

                ' A mod with this exact name skips the vision swap and keeps its own vision folder
                ' untouched.
                If _active_mod = "vanilla_mod_for_SPC" Then
                Else
                    ' The SPC_vision check makes the swap happen only once. On a later load the
                    ' existing SPC_vision still holds the mod's original, and the vision folder
                    ' only has its two include files refreshed.
                    If Not IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\set\SPC_vision") Then
                        If IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\set\vision") Then
                            IO.Directory.Move(_mowfolder & "\mods\" & _active_mod & "\resource\set\vision", _
                                _mowfolder & "\mods\" & _active_mod & "\resource\set\SPC_vision")
                        Else
                            ' An empty SPC_vision tells pulisce_mod that the mod had no vision set.
                            IO.Directory.CreateDirectory(_mowfolder & "\mods\" & _active_mod & "\resource\set\SPC_vision")
                        End If
                        ' A new, empty vision folder receives the program's single.inc and
                        ' generic.inc below.
                        IO.Directory.CreateDirectory(_mowfolder & "\mods\" & _active_mod & "\resource\set\vision")
                    End If
                    IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\single.inc", _
                        _mowfolder & "\mods\" & _active_mod & "\resource\set\vision\single.inc", True)
                    IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\generic.inc", _
                        _mowfolder & "\mods\" & _active_mod & "\resource\set\vision\generic.inc", True)
                End If

                ' pulisce_mod removes this environment\SPC copy again, inside its Try.
                My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory & "environment\SPC", _
                    _mowfolder & "\mods\" & _active_mod & "\resource\set\environment\SPC", True)

                ' The list is built from the program's copy, not the mod's. Each entry is
                ' "subfolder/filename without its last four characters", e.g. folder "a" with file
                ' "b.xml" gives "a/b". A file name shorter than four characters makes Substring
                ' throw and lands in the Catch.
                environment.Items.Clear()
                Dim dir1 As New System.IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory & "environment\SPC")
                Dim directories() As System.IO.DirectoryInfo
                directories = dir1.GetDirectories
                Dim directory As System.IO.DirectoryInfo
                Dim fis() As System.IO.FileInfo
                Dim fi As System.IO.FileInfo
                For Each directory In directories
                    ' For each of these directories, get a list of files.
                    fis = directory.GetFiles
                    For Each fi In fis
                        environment.Items.Add(directory.Name & "/" & fi.Name.Substring(0, fi.Name.Length - 4))
                    Next fi
                Next directory

                ' With no files found, setting index 0 throws and the Catch opens the settings
                ' dialog; otherwise meteo starts as the first entry.
                environment.SelectedIndex = 0
                meteo = environment.SelectedItem
            Else
                ' No mod is chosen yet, so the user is sent to the settings dialog to pick or
                ' create one.
                MessageBox.Show("No MOD selected!" & vbCr & "Select one from 'Added Mods' list or clic 'Scan\Edit Mods' button...")
                settingsDialog()
                ' The mod chosen or created in the dialog is prepared as any active mod, unless
                ' choosing it in the dialog has prepared it already.
                If _active_mod IsNot Nothing And active_mod.Text <> _active_mod Then caricamento_mod() : Exit Sub
            End If
        Catch
            ' Any exception here, such as a missing source folder, only opens the settings dialog;
            ' renames and copies done before the failure stay in place.
            settingsDialog()
        End Try

        ' Runs after every path through the Try except the recursive call, which exits early. A
        ' map count of zero shows a message but the manager is kept.
        If _active_mod Is Nothing = False Then
            _mapmanager = New MapManager(rand, _missionfolder & "\map", _mowfolder, "\resource\game.pak")
            _mapmanager.LoadMaps()
            If (_mapmanager._maps.Count = 0) Then
                MsgBox("MAPS.XML not found for " & _active_mod)
            End If
        Else
            settingsDialog()
        End If

    End Sub

    ''' <summary>
    ''' Deletes the whole localization\mission and resource\map\single folders, including anything
    ''' the mod itself kept there. IO.File.Move throws if the target name already exists, and these
    ''' moves are outside any Try, so such an error leaves the method at that point.
    ''' </summary>
    Public Sub pulisce_mod()
        If IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\localization\mission") = True Then IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\localization\mission", True)
        If IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\map\single") = True Then IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\resource\map\single", True)
        If IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_frontend.lng") = True Then
            IO.File.Move(_mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_frontend.lng", _
                        _mowfolder & "\mods\" & _active_mod & "\localization\#dlg_frontend.lng")
        ElseIf IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_frontend.lng") = True Then
            IO.File.Move(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_frontend.lng", _
                        _mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_frontend.lng")
        End If

        If IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_ingame.lng") = True Then
            IO.File.Move(_mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_ingame.lng", _
                        _mowfolder & "\mods\" & _active_mod & "\localization\#dlg_ingame.lng")
        ElseIf IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_ingame.lng") = True Then
            IO.File.Move(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_ingame.lng", _
                        _mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_ingame.lng")
        End If

        If IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_mp.lng") = True Then
            IO.File.Move(_mowfolder & "\mods\" & _active_mod & "\localization\SPC_#dlg_mp.lng", _
                        _mowfolder & "\mods\" & _active_mod & "\localization\#dlg_mp.lng")
        ElseIf IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_mp.lng") = True Then
            IO.File.Move(_mowfolder & "\mods\" & _active_mod & "\resource\interface\text\SPC_#dlg_mp.lng", _
                        _mowfolder & "\mods\" & _active_mod & "\resource\interface\text\#dlg_mp.lng")
        End If

        If IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\pages\main\SPC_logo.tga") Then
            IO.File.Move(_mowfolder & "\mods\" & _active_mod & "\resource\interface\pages\main\SPC_logo.tga", _
                        _mowfolder & "\mods\" & _active_mod & "\resource\interface\pages\main\logo.tga")
        End If

        ' The parent is removed only when it has no subfolders left; GetDirectories ignores loose
        ' files, and the recursive Delete takes them with it.
        If IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\airborne\yak-6") = True Then
            IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\airborne\yak-6", True)
            Dim directories() As String
            directories = System.IO.Directory.GetDirectories(_mowfolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\airborne")
            If directories.Length = 0 Then IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\airborne", True)
        End If
        If IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\entity\service\flagstaff") = True Then
            IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\resource\entity\service\flagstaff", True)
            Dim directories() As String
            directories = System.IO.Directory.GetDirectories(_mowfolder & "\mods\" & _active_mod & "\resource\entity\service")
            If directories.Length = 0 Then IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\resource\entity\service", True)
        End If

        ' Errors here are swallowed. If vision is missing, its Delete throws and both the swap
        ' back and the environment removal are skipped. For vanilla_mod_for_SPC, SPC_vision never
        ' exists, so only the environment folder is removed.
        Try
            If IO.Directory.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\set\SPC_vision") Then
                IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\resource\set\vision", True)
                IO.Directory.Move(_mowfolder & "\mods\" & _active_mod & "\resource\set\SPC_vision", _
                    _mowfolder & "\mods\" & _active_mod & "\resource\set\vision")
                ' An empty one stood for a mod without a vision set.
                If IO.Directory.GetFileSystemEntries(_mowfolder & "\mods\" & _active_mod & "\resource\set\vision").Length = 0 Then IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\resource\set\vision")
            End If
            ' Removes the environment set copied in by caricamento_mod.
            IO.Directory.Delete(_mowfolder & "\mods\" & _active_mod & "\resource\set\environment\SPC", True)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Copies the current settings into the modal dialog, shows it, then reads every value back.
    ''' The dialog result is not checked, so closing it still applies its contents. Only the game
    ''' folder is written to Settings.xml here, and a folder that does not exist ends the program.
    ''' </summary>
    Public Sub settingsDialog()
        Dim dlgSettings As New mow.frmSettings
        dlgSettings.txtFolderFow.Text = _mowfolder
        dlgSettings.chkFogofWar.Checked = _fogofwar
        dlgSettings.CaptureTimeUman.Text = _capturetimeuman
        dlgSettings.CaptureTimeAI.Text = _capturetimeai
        dlgSettings.obj_flag.Checked = _obj_flag
        dlgSettings.checkBox1.Checked = AI_attivata

        ' Arrow cursor while the dialog is open. Wait cursor while the values are read back, then
        ' arrow again.
        Cursor = Cursors.Arrow
        dlgSettings.ShowDialog(Me)
        ' Lets the form repaint after the modal dialog closes and before the values are read.
        Application.DoEvents()
        Cursor = Cursors.WaitCursor

        Dim fxmlSettings As New FileHandlerXML(AppDomain.CurrentDomain.BaseDirectory & "Settings.xml")
        If System.IO.Directory.Exists(dlgSettings.txtFolderFow.Text) Then
            _mowfolder = dlgSettings.txtFolderFow.Text
            fxmlSettings.WriteXML("settings/fowfolder", _mowfolder)
        Else
            MessageBox.Show("Game directory not found!", "Program terminated")
            End
        End If
        _fogofwar = dlgSettings.chkFogofWar.Checked
        _capturetimeuman = dlgSettings.CaptureTimeUman.Text
        _capturetimeai = dlgSettings.CaptureTimeAI.Text
        _obj_flag = dlgSettings.obj_flag.Checked
        AI_attivata = dlgSettings.checkBox1.Checked
        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Builds a mission without copying it to the export folder.
    ''' </summary>
    Public Sub newMission()
        newMission(False)
    End Sub

    ''' <summary>
    ''' Needs _mapmanager from caricamento_mod. The region comes from the nations and the date, the
    ''' season from the month, and then a random map and a mission file are built for it.
    ''' </summary>
    Public Sub newMission(ByVal export As Boolean)
        Cursor = Cursors.WaitCursor
        _date = Calendar.TodayDate
        'setup region, season

        _playernation = cboPlayer.SelectedIndex + 1
        _computernation = cboComputer.SelectedIndex + 1

        ' If either side is nation 3, a date after 24 Apr 1945 gives region 4, e.g. 1 May 1945.
        ' That date or earlier gives region 2.
        If _playernation = 3 Or _computernation = 3 Then
            Dim datafine As Date = New Date(1945, 4, 24)
            If _date > datafine Then
                _mapmanager.Region = 4
            Else
                _mapmanager.Region = 2
            End If
        Else
            ' Otherwise region 3 covers the inclusive range 25 Jun 1940 to 10 Jul 1943, e.g. 1 Jan
            ' 1942 gives 3; any other date gives 1.
            Dim datainizio As Date = New Date(1940, 6, 25)
            Dim datafine As Date = New Date(1943, 7, 10)
            If (_date >= datainizio And _date <= datafine) Then
                _mapmanager.Region = 3
            Else
                _mapmanager.Region = 1
            End If
        End If


        ' Dec, Jan and Feb give season 1; Mar–May give 2; Jun–Aug give 3; Sep–Nov give 4, e.g.
        ' October falls to the final Else and gives 4.
        If (_date.Month < 3 OrElse _date.Month > 11) Then
            _mapmanager.Season = 1
        ElseIf (_date.Month > 2 And _date.Month < 6) Then
            _mapmanager.Season = 2
        ElseIf (_date.Month > 5 And _date.Month < 9) Then
            _mapmanager.Season = 3
        Else
            _mapmanager.Season = 4
        End If 'end setup region, season

        ' Region, Season and Mappabloccata are all set on the manager before getRandomMap is
        ' called, and the chosen map is given the same region and season.
        _mapmanager.Mappabloccata = _mappabloccata
        map = _mapmanager.getRandomMap()
        map.Region = _mapmanager.Region
        map.Season = _mapmanager.Season

        ' The mission file goes into the SPCmission folder created by caricamento_mod and removed
        ' by pulisce_mod.
        mission = New Mission(_mowfolder & "\mods\" & _active_mod & "\resource\map\single\SPC\SPCmission\0.mi", map, _date, vehicletypes)
        mission.FogOfWar = _fogofwar
        mission.Capturetimeuman = _capturetimeuman
        mission.Capturetimeai = _capturetimeai
        Dim player As Player = _
         mission.AddPlayer(1, _playernation)
        player.AddTypes(vehicletypes, _squadtypes, _date, _gruppo_tattico)
        Dim computer As Player = Nothing
        ' With genera_odb set, only player 1 is added and no tactics are drawn, so computer stays
        ' Nothing.
        If genera_odb = False Then
            computer = _
                mission.AddPlayer(2, _computernation)
            computer.AddTypes(vehicletypes, _squadtypes, _date, _gruppo_tattico)

            ' Tactics are drawn from 0–4, and the computer's value is redrawn until it differs
            ' from the player's, so the two sides never share one.
            player.Tactics = map.rand.Next(5)
            computer.Tactics = map.rand.Next(5)
            Do While player.Tactics = computer.Tactics
                computer.Tactics = map.rand.Next(5)
            Loop
        End If
        ' Units are added only after both players and their tactics exist.
        mission.AddNewUnits(_gruppo_tattico)

        ' umanobj takes the objective count as it stands after the units are added.
        umanobj = mission._objectives.Count


        Dim missfile As String = _mowfolder & "\mods\" & _active_mod & "\localization\mission\single\SPC\SPCmission.lng"
        ' The briefing file name is set before WriteMission and WriteLocalizedBriefing, which both
        ' run on the same mission object.
        mission.LocalizedBriefingFilename = missfile
        mission.WriteMission()
        ' With genera_odb there is no computer player, so no briefing for the two sides.
        If computer IsNot Nothing Then mission.WriteLocalizedBriefing(player.Tactics, computer.Tactics)
        mappe.Text = map.Plan
        Cursor = Cursors.Arrow
        If export = True Then
            If Not IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "export") Then
                IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "export")
            End If
            ' The export subfolder is named after the selected item in mappe, and the copy
            ' overwrites any earlier export of the same name.
            My.Computer.FileSystem.CopyDirectory(_mowfolder & "\mods\" & _active_mod & "\resource\map\single\SPC\SPCmission", AppDomain.CurrentDomain.BaseDirectory & "export\" + mappe.SelectedItem, True)
        End If
    End Sub

    ''' <summary>
    ''' Sets the calendar's earliest date from the nations, testing 1 through 6 in order on either
    ''' side; the first match wins. For example, player 3 against computer 1 gives 10 May 1940,
    ''' since nation 1 is checked first. Any other nation leaves MinDate as it was.
    ''' </summary>
    Private Sub CheckEntryDates()
        Dim datascelta As Date = Calendar.SelectionRange.Start

        Dim datapres, datamin, datascelta2 As Date

        Dim datainizio1, datainizio2, datainizio3, datainizio4, datainizio5 As Date
        datainizio1 = New Date(1939, 9, 1)
        datapres = New Date(1939, 9, 1)
        datainizio2 = New Date(1940, 5, 10)
        datamin = New Date(1940, 5, 10)
        datainizio3 = New Date(1941, 4, 10)
        datascelta2 = New Date(1941, 4, 10)
        datainizio4 = New Date(1941, 6, 21)
        datainizio5 = New Date(1941, 12, 7)
        If _playernation = 1 OrElse _computernation = 1 Then
            Calendar.MinDate = datamin
        ElseIf _playernation = 2 OrElse _computernation = 2 Then
            Calendar.MinDate = datainizio5
        ElseIf _playernation = 3 OrElse _computernation = 3 Then
            Calendar.MinDate = datainizio4
        ElseIf _playernation = 4 OrElse _computernation = 4 Then
            Calendar.MinDate = datainizio1
        ElseIf _playernation = 5 OrElse _computernation = 5 Then
            Calendar.MinDate = datainizio1
        ElseIf _playernation = 6 OrElse _computernation = 6 Then
            Calendar.MinDate = datainizio1
        End If
        Calendar.Refresh()
    End Sub

    Public Sub mostraRinforzi()

    End Sub

    ''' <summary>
    ''' Turns the timer off before showing the message, so the lost-campaign notice is shown once
    ''' per end of campaign.
    ''' </summary>
    Public Sub timer1_Tick(ByVal sender As Object, ByVal e As EventArgs)
        If finecampagna = True Then
            timer1.Enabled = False
            System.Windows.Forms.MessageBox.Show("The last Campaign has been lost!" & vbCr & "You will need to start another.")
        Else
        End If
    End Sub

End Class
