' Points the settings form at the game folder, builds the default mod vanilla_mod_for_SPC inside
' it, clones mods and imports maps into a mod. BtnFolderFowClick accepts a folder only if it holds
' resource\game.pak, stores it in _mowfolder, builds the default mod with crea_vanilla when it is
' missing or on request, and then fills mods_list. crea_vanilla, Clone_modClick and
' Import_mapClick all build their paths from _mowfolder, so they need it set first. Each mod lives
' in two places, the game's mods folder and a mods folder under the application base directory,
' and creating or cloning a mod touches both.
Imports System.xml
Partial Friend Class frmSettings
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' One dialog serves both the game folder picker and the map import, so a path chosen in one is
	''' the starting SelectedPath of the next.
	''' </summary>
	Private folderBrowser As System.Windows.Forms.FolderBrowserDialog
	
	Sub CaptureTimeAITextChanged(ByVal sender As Object, ByVal e As EventArgs)
        _capturetimeai = sender.Text
	End Sub
	
	
	Sub BtnFolderFowClick(ByVal sender As Object, ByVal e As EventArgs)
		
		' An empty box opens the dialog at the default install path; otherwise it reopens at the
		' folder typed or chosen before.
		If txtFolderFow.Text = "" Then
			folderBrowser.SelectedPath = "C:\Program Files\505games\1C\Men of War"
			
		Else
			folderBrowser.SelectedPath = txtFolderFow.Text
			
		End If
		
		folderBrowser.Description = "Default: C:\Program Files\505games\1C\Men of War"
		folderBrowser.ShowNewFolderButton = False
		
		folderBrowser.ShowDialog()
		
		' A cancelled dialog keeps its preset SelectedPath, so that path is checked as well. The
		' folder is not stored unless resource\game.pak exists there, which keeps _mowfolder
		' pointing at a real install.
		If System.IO.File.Exists(folderBrowser.SelectedPath & "\resource\game.pak") = False Then
			MessageBox.Show("Game not found!")
			Exit Sub
		End If
		
		txtFolderFow.Text = folderBrowser.SelectedPath
		_mowfolder = folderBrowser.SelectedPath
		
		
		' If the default mod is missing, it is built without asking. If it exists, the user may
		' rebuild it from scratch.
		If System.IO.Directory.Exists(_mowfolder & "\mods\vanilla_mod_for_SPC") = False Then
			MsgBox("SP Creator will create the Default Mod now (vanilla_mod_for_SPC)")
			Me.Cursor = Cursors.WaitCursor
			crea_vanilla()
		ElseIf System.IO.Directory.Exists(_mowfolder & "\mods\vanilla_mod_for_SPC") = True Then
			If MsgBox("Do you want to recreate the Default Mod Vanilla_mod_for_SPC now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
				Me.Cursor = Cursors.WaitCursor
				' Both copies of the default mod are removed before crea_vanilla runs, so the
				' rebuild starts from empty folders in the game and beside the application.
				System.IO.Directory.Delete(_mowfolder & "\mods\vanilla_mod_for_SPC", True)
				If System.IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods\vanilla_mod_for_SPC") Then System.IO.Directory.Delete(AppDomain.CurrentDomain.BaseDirectory & "mods\vanilla_mod_for_SPC", True)
				crea_vanilla()
			End If
		End If
		
		
		' Each folder under the application's mods folder counts as a mod. The list only grows
		' here, so entries for folders deleted since the last fill stay in the list.
		If System.IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods") = True Then
			Dim DirInfo As New System.IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory & "mods")
			Dim Dirs() As System.IO.DirectoryInfo
			Dirs = DirInfo.GetDirectories
			
			Dim Dir As System.IO.DirectoryInfo
			For Each Dir In Dirs
				
				' FindStringExact matches a whole item, ignoring case, so a folder is skipped only
				' when it is listed under its own name.
				If mods_list.FindStringExact(Dir.Name) = -1 Then
					mods_list.Items.Add(Dir.Name)
				End If
			Next
		End If
		mod_panel.Visible = True
		Text = "Single Player Creator - Settings & MODS"
		Me.Cursor = Cursors.Arrow
		
	End Sub
	
	''' <summary>
	''' Builds the default mod by copying bundled assets from the application folder and then
	''' extracting maps, unit sets, breeds, localization and vehicle definitions from the game
	''' archives. Each stage sets the title and calls DoEvents so the form repaints during the long
	''' copy.
	''' </summary>
	Public Sub crea_vanilla()
		
		Text = "Single Player Creator - Structure creation..."
		
		'creazione directory
		System.IO.Directory.CreateDirectory(_mowfolder & "\mods\vanilla_mod_for_SPC\localization\mission\single\SPC")
		' CreateDirectory on the line above builds the full folder chain, so this copy has an
		' existing target.
		System.IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\campaign.lng", _mowfolder & "\mods\vanilla_mod_for_SPC\localization\mission\single\SPC\campaign.lng", True)
		System.IO.Directory.CreateDirectory(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\map\single\SPC\SPCmission")
		System.IO.Directory.CreateDirectory(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\entity\-vehicle\airborne\yak-6")
		My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory & "-vehicle\airborne\yak-6", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\entity\-vehicle\airborne\yak-6", True)
		System.IO.Directory.CreateDirectory(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\entity\service\flagstaff")
		My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory & "service\flagstaff", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\entity\service\flagstaff", True)
		My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory & "environment\SPC", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\environment\SPC", True)
		System.IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\mod.info", _mowfolder & "\mods\vanilla_mod_for_SPC\mod.info", True)
		
		Text = "Single Player Creator - Maps extraction..."
		System.Windows.Forms.Application.DoEvents()
		
		'estrazione mappe per il runtime
		AddZipNewMap.ExtractMaps(_mowfolder & "\resource\game.pak", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\")
		
		'estrazione file extra per editor
		System.IO.Directory.CreateDirectory(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\multiplayer\units")
		AddZipNewMap.ExtractUnitSets(_mowfolder & "\resource\game.pak", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\")
		
		'estrazione file extra per editor
		System.IO.Directory.CreateDirectory(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp")
		AddZipNewMap.ExtractBreeds(_mowfolder & "\resource\game.pak", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\")
		
		'Estrazione file critici runtime
		AddZipNewMap.ExtractDescription(_mowfolder & "\localization.pak", _mowfolder & "\mods\vanilla_mod_for_SPC\localization\")
		
		Text = "Single Player Creator - Entities extraction..."
		System.Windows.Forms.Application.DoEvents()
		
		'Estrazione file critici runtime
		AddZipNewMap.ExtractVehicleDefinitions(_mowfolder & "\resource\entity\e1.pak", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\entity\")
		
		Text = "Single Player Creator - Patches addition..."
		System.Windows.Forms.Application.DoEvents()
		
		'patches
		Dim dirs2() As IO.DirectoryInfo
		Dim Dir2 As IO.DirectoryInfo
		Dim retVal As IO.FileInfo()
		Dim sFile As IO.FileInfo
		Dim dir As New IO.DirectoryInfo(_mowfolder)
		
		' Only *.pat files directly in the game folder are scanned. Each one goes through the same
		' four extractions into the same resource folder, after the base archives have been
		' extracted.
		retVal = dir.GetFiles("*.pat")
		For Each sFile In retVal
			
			AddZipNewMap.ExtractMaps(sFile.DirectoryName & "\" & sFile.Name, _mowfolder & "\mods\vanilla_mod_for_SPC\resource\")
			AddZipNewMap.ExtractUnitSets(sFile.DirectoryName & "\" & sFile.Name, _mowfolder & "\mods\vanilla_mod_for_SPC\resource\")
			AddZipNewMap.ExtractBreeds(sFile.DirectoryName & "\" & sFile.Name, _mowfolder & "\mods\vanilla_mod_for_SPC\resource\")
			AddZipNewMap.ExtractVehicleDefinitions(sFile.DirectoryName & "\" & sFile.Name, _mowfolder & "\mods\vanilla_mod_for_SPC\resource\")
			
		Next
		
		' File.Copy does not create folders, so breed\mp\eng, usa, rus and ger must already exist
		' from the ExtractBreeds runs above.
		System.IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\eng_marconist.set", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp\eng\eng_marconist.set", True)
		System.IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\usa_marconist.set", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp\usa\usa_marconist.set", True)
		System.IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\rus_marconist.set", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp\rus\rus_marconist.set", True)
		System.IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "special\ger_marconist.set", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp\ger\ger_marconist.set", True)
		
		If System.IO.Directory.Exists(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\vision") = False Then
			System.IO.Directory.CreateDirectory(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\vision")
		End If
		' The vision folder is created if needed before the bundled vision files are copied in
		' with overwrite on.
		My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory & "special\vision", _mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\vision", True)
		Dim subDir As IO.DirectoryInfo
		' Every map folder under map\multi that has no file named minimap.* is deleted. For
		' example, a folder holding only map and map.net is removed.
		Dir2 = New IO.DirectoryInfo(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\map\multi")
		dirs2 = Dir2.GetDirectories
		
		For Each subDir In dirs2
			
			retVal = subDir.GetFiles("minimap.*")
			If retVal.Length = 0 Then System.IO.Directory.Delete(subDir.FullName, True)
			
		Next
		
		
		' The mod folder beside the application is created only after all extraction is done;
		' BtnFolderFowClick then finds it when it lists mods.
		System.IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "mods\vanilla_mod_for_SPC")
		MODS = "vanilla_mod_for_SPC"
		' _active_mod is empty while crea_xml runs and is set to the default mod only after it
		' returns.
		_active_mod = Nothing
		Text = "Single Player Creator - XML files creation..."
		System.Windows.Forms.Application.DoEvents()
		
		crea_xml()
        _active_mod = "vanilla_mod_for_SPC"
	End Sub
    ''' <summary>
    ''' Copies the selected mod to a folder with the same name plus _clone, in both the game and the
    ''' application mods folders, replacing any earlier clone. For example, vanilla_mod_for_SPC
    ''' becomes vanilla_mod_for_SPC_clone.
    ''' </summary>
    Public Sub Clone_modClick(ByVal sender As System.Object, ByVal e As System.EventArgs)


        If MsgBox("Do you confirm the cloning of this Mod?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            If System.IO.Directory.Exists(_mowfolder & "\mods\" & mods_list.SelectedItem & "_clone") = True Then System.IO.Directory.Delete(_mowfolder & "\mods\" & mods_list.SelectedItem & "_clone", True)
            System.IO.Directory.CreateDirectory(_mowfolder & "\mods\" & mods_list.SelectedItem & "_clone")
            My.Computer.FileSystem.CopyDirectory(_mowfolder & "\mods\" & mods_list.SelectedItem, _mowfolder & "\mods\" & mods_list.SelectedItem & "_clone", True)

            Dim percorso As String
            percorso = _mowfolder & "\mods\" & mods_list.SelectedItem & "_clone\mod.info"
            ' mod.info is rewritten after the copy, so the clone gets its own name (the source
            ' name plus _clone) and a description (the source name plus " clone"). It does not
            ' keep the source's mod.info.
            Dim fileout As New System.IO.StreamWriter(percorso)
            fileout.WriteLine("{mod")
            fileout.WriteLine("" + ControlChars.Tab + "{name " & Chr(34) & mods_list.SelectedItem & "_clone" & Chr(34) & "}")
            fileout.WriteLine("" + ControlChars.Tab + "{desc " & Chr(34) & mods_list.SelectedItem & " clone" & Chr(34) & "}")
            fileout.WriteLine("}")
            fileout.Close()

            If System.IO.Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "_clone") = True Then System.IO.Directory.Delete(AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "_clone", True)
            System.IO.Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "_clone")
            ' No overwrite flag is passed, which works because the target was recreated empty just
            ' before.
            My.Computer.FileSystem.CopyDirectory(AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem, AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "_clone")
            If mods_list.FindStringExact(mods_list.SelectedItem & "_clone") = -1 Then mods_list.Items.Add(mods_list.SelectedItem & "_clone")
            Me.Cursor = Cursors.Arrow
            MsgBox("Cloning completed!")
        End If
    End Sub
    ''' <summary>
    ''' Imports a map folder into the selected mod. The folder must hold the files map, map.net and
    ''' map.ply, plus one of minimap.dds, minimap.jpg, minimap.jpg.dds or minimap.jpg.jpg. The
    ''' checks run in that order and the first one that fails reports its file and exits.
    ''' </summary>
    Public Sub Import_mapClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        folderBrowser.ShowNewFolderButton = False
        folderBrowser.ShowDialog()

        If System.IO.File.Exists(folderBrowser.SelectedPath & "\map") = True Then
            If System.IO.File.Exists(folderBrowser.SelectedPath & "\map.net") = True Then
                If System.IO.File.Exists(folderBrowser.SelectedPath & "\map.ply") = True Then
                    If System.IO.File.Exists(folderBrowser.SelectedPath & "\minimap.dds") = True Or System.IO.File.Exists(folderBrowser.SelectedPath & "\minimap.jpg") = True Or System.IO.File.Exists(folderBrowser.SelectedPath & "\minimap.jpg.dds") = True Or System.IO.File.Exists(folderBrowser.SelectedPath & "\minimap.jpg.jpg") = True Then
                        ' Substring starting at the last separator keeps the separator, so the
                        ' folder name is appended under map\multi. For D:\maps\desert, the
                        ' appended part is \desert.
                        My.Computer.FileSystem.CopyDirectory(folderBrowser.SelectedPath, _mowfolder & "\mods\" & mods_list.SelectedItem & "\resource\map\multi\" & folderBrowser.SelectedPath.Substring(folderBrowser.SelectedPath.LastIndexOfAny("\/")), True)
                        ' mappa_add is True only while the Mapper confirmation runs.
                        mappa_add = True
                        Dim mapdialog As New Mapper
                        mapdialog.Tag = mods_list.SelectedItem
                        mapdialog.mappe.Tag = folderBrowser.SelectedPath
                        ' Starting one past the last separator gives the bare name, for example
                        ' desert from D:\maps\desert. That name is both added and selected so that
                        ' ConfermaClick acts on this one map.
                        mapdialog.mappe.Items.Add(folderBrowser.SelectedPath.Substring(folderBrowser.SelectedPath.LastIndexOfAny("\/") + 1))
                        mapdialog.mappe.SelectedItem = folderBrowser.SelectedPath.Substring(folderBrowser.SelectedPath.LastIndexOfAny("\/") + 1)
                        mapdialog.ConfermaClick(Nothing, Nothing)
                        ' The main form's map manager is replaced and reloaded so the new map can
                        ' be found. The name is added to the main map list only if it is not
                        ' already there.
                        MainForm._mapmanager = New MapManager(Nothing, _missionfolder & "\map", _mowfolder, "\resource\game.pak")
                        MainForm._mapmanager.LoadMaps()
                        If MainForm.mappe.Items.Contains(folderBrowser.SelectedPath.Substring(folderBrowser.SelectedPath.LastIndexOfAny("\/") + 1)) = False Then MainForm.mappe.Items.Add(folderBrowser.SelectedPath.Substring(folderBrowser.SelectedPath.LastIndexOfAny("\/") + 1))
                        mappa_add = False
                        MsgBox("New Map added!")
                    Else
                        MsgBox("File Minimap not found!")
                        Exit Sub
                    End If
                Else
                    MsgBox("File Map.ply not found!") : Exit Sub
                End If
            Else
                MsgBox("File Map.net not found!") : Exit Sub
            End If
        Else
            MsgBox("File Map not found!")
            Exit Sub
        End If


    End Sub
End Class
