' Builds the per-mod Squads.xml and the vanilla Infantry.xml catalogues from the game's text
' definition files, and drives the settings form's mod list. crea_squadre reads squads.set twice:
' the first pass collects distinct squad names as a category list, the second writes one squad
' element per kept line; paratroopers.xml squads are then merged in and the gathered categories
' written. Selecting a mod and closing the form both require Maps.xml, Vehicles.xml and Squads.xml
' in the application's mods folder. A selection that differs from the main window's active mod
' makes the main window unload the old mod and load the new one, with _active_mod carrying the mod
' name between them.
Imports System.Xml
Partial Friend Class frmSettings
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Shown and enabled only while vanilla_mod_for_SPC is selected, like the squads and vehicles
	''' controls.
	''' </summary>
	Private soldiers As System.Windows.Forms.Button
	Private mod_panel As System.Windows.Forms.Panel
	''' <summary>
	''' Fallback picker used by crea_squadre when the mod has no squads.set.
	''' </summary>
	Private openFileDialog As System.Windows.Forms.OpenFileDialog
	''' <summary>
	''' FrmSettingsShown tests its text as a folder path before showing the mod controls.
	''' </summary>
	Public txtFolderFow As System.Windows.Forms.TextBox
	Private groupBox1 As System.Windows.Forms.GroupBox
	
	''' <summary>
	''' Writes Squads.xml into the application's mods\&lt;MODS&gt; folder from the game mod's
	''' squads.set, then reloads that file to merge paratroopers.xml and fill the categories
	''' element.
	''' </summary>
	Public Sub crea_squadre()
		Dim filename As String = _mowfolder & "\mods\" & MODS & "\resource\set\multiplayer\units\squads.set"
		If System.IO.File.Exists(filename) = False Then
			
			openFileDialog.InitialDirectory = _mowfolder & "\mods\" & MODS & "\resource\set\multiplayer\units"
			' Cancelling the dialog exits before any file is written.
			If openFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
				filename = openFileDialog.FileName
			Else
				MsgBox("Squads.xml was not created!")
				Exit Sub
			End If
			
		End If

		' Category list: a name's position becomes its two-digit category number inside squad ids.
		Dim obj_array As New ArrayList
		
		' If squads.set is missing the user picks another file, which is read where it is.
		Dim sr As System.IO.StreamReader = New System.IO.StreamReader(filename)
		Do While sr.EndOfStream = False
			Dim line As String = sr.ReadLine
			' Commented lines and lines carrying a name starting with % are not collected.
			If line.Contains(" name(") And Not line.Contains(" name(%") And Not line.StartsWith(";") Then
				Dim strs_line As String() = line.Split(ControlChars.Tab, " "c)
				For Each cola As String In strs_line
					If cola.StartsWith("name(") Then
						' Exit For runs only after an add, so if a line's first name is already
						' known, later name tokens on that line are still tried.
						If obj_array.Contains(cola.Substring(5, cola.IndexOf(")") - 5)) = False Then
							' Position 3 is reserved for "paratroop", inserted just before the
							' fourth distinct name; with fewer than four names it never appears.
							If obj_array.Count = 3 Then
								obj_array.Add("paratroop")
							End If
							obj_array.Add(cola.Substring(5, cola.IndexOf(")") - 5))
							Exit For
						End If
					End If
				Next
			End If
		Loop
		sr.Close()

		Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
		settings.Indent = True
		settings.NewLineOnAttributes = False
		
		
		' The categories element is left empty here and filled once the file is reloaded as a
		' document below.
		Using writer As XmlWriter = XmlWriter.Create(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Squads.xml", settings)
			writer.WriteStartElement("squads")
			writer.WriteStartElement("categories")
			writer.WriteEndElement()

			
			sr = New System.IO.StreamReader(filename)
			'cerca unità nel file 		
			
			Do While sr.EndOfStream = False
				Dim line As String = sr.ReadLine
				Dim file_desc As String = Nothing
				
				' Unlike the first pass, lines with % names are not skipped here; they are dropped
				' later because their id never grows past one character.
				If line.Contains(" name(") And Not line.StartsWith(";") Then
					
					Dim strs_line As String() = line.Split(ControlChars.Tab, " "c)

					Dim nation As String = Nothing
					Dim id_side As String = Nothing
					Dim side As String = Nothing
					
					Dim keep_squad As Boolean = False
					' The first side token decides and ends the scan; a line with only name tokens
					' is still kept, and its side is assigned later.
					For Each str As String In strs_line
						
						'cerca campo relativo al tipo di acopertatura della squadra 
						If str.StartsWith("side(") Then
							If str.Substring(5, 3) = "eng" Then
								nation = "1"
								id_side = 1
								side = "eng"
							ElseIf str.Substring(5, 3) = "usa" Then
								nation = "2"
								id_side = 2
								side = "usa"
							ElseIf str.Substring(5, 3) = "rus" Then
								nation = "3"
								id_side = 3
								side = "rus"
							ElseIf str.Substring(5, 3) = "ger" Then
								nation = "4"
								id_side = 4
								side = "ger"
							End If
							keep_squad = True
							' Japanese, French, Italian and Romanian squads are left out of the
							' output.
							If str.StartsWith("side(jap") Or str.StartsWith("side(fr") Or str.StartsWith("side(ita") Or str.StartsWith("side(rom") Then 
								keep_squad = False
							End If
							Exit For
						ElseIf str.StartsWith("name(") Then
							keep_squad = True
						End If
					Next
					'cerca nome multilingue e setta l'id category
					If keep_squad Then
						Dim name_squad As String = Nothing
						Dim OK_name As Boolean = False
						For Each str As String In strs_line
							' Only the first real name token is used, thanks to the Exit For at
							' the end of this branch.
							If str.StartsWith("name(") And Not str.StartsWith("name(%") Then 'cerca il testo dell'informazione

								Dim ind_cat As String
								' A name the first pass did not collect gets "--" in place of a
								' category number.
								If obj_array.IndexOf(str.Substring(5, str.IndexOf(")") - 5)) > -1 Then
									ind_cat = Format(obj_array.IndexOf(str.Substring(5, str.IndexOf(")") - 5)), "00")
								Else
									ind_cat = "--"
								End If
								' Example: side(eng) with name rifle at position 5 gives "1" &
								' "05" & "39" & "rifle" = "10539rifle".
								nation = nation & ind_cat & "39" & str.Substring(5, str.IndexOf(")") - 5)
								
								Dim lng_file As System.IO.StreamReader
								
								' Pass 0 looks for the side-qualified key, as in {"rifle(eng)";
								' pass 1 falls back to the bare key {"rifle".
								For t As Integer = 0 To 1
									lng_file = Nothing
																
	
									' resource\interface\text\desc.lng is preferred; with neither
									' file present the loop is skipped and the name stays empty.
									If System.IO.File.Exists(_mowfolder & "\mods\" & MODS & "\resource\interface\text\desc.lng") Then
										lng_file = New System.IO.StreamReader(_mowfolder & "\mods\" & MODS & "\resource\interface\text\desc.lng")
									ElseIf System.IO.File.Exists(_mowfolder & "\mods\" & MODS & "\localization\desc.lng") Then
										lng_file = New System.IO.StreamReader(_mowfolder & "\mods\" & MODS & "\localization\desc.lng")
									End If

									While lng_file IsNot Nothing AndAlso lng_file.EndOfStream = False
										file_desc = lng_file.ReadLine
										Dim cerca_desc As String = Nothing
										If t = 0 Then
											cerca_desc = "{""" & str.Substring(5, str.IndexOf(")") - 5) & "(" & side & ")"
										Else
											cerca_desc = "{""" & str.Substring(5, str.IndexOf(")") - 5)
										End If
											
										If file_desc.Contains(cerca_desc) Then
											' For a line shaped {"key" "text"}, splitting on
											' quotes yields {, key, a space, text, }, so index 3
											' is the display text.
											Dim strs_desc As String() = file_desc.Split(ControlChars.Quote)
											name_squad = strs_desc(3)
											' Commas in the display text become dots.
											If name_squad.Contains(",") Then
												name_squad = Replace(name_squad, ",", ".")
											End If
											OK_name = True
											Exit While

										End If
									End While
									If lng_file IsNot Nothing Then lng_file.Close()
									If OK_name Then
										Exit For
									End If
								Next
								Exit For
							End If
						Next


						' Only lines that produced an id containing a name get here; a line whose
						' only name starts with % keeps an id of one character or less.
						If Len(nation) > 2 Then

							' With a side token the range is 0 To 0, giving one squad. Without one
							' it is 1 To 4, writing the same squad once each for eng, usa, rus and
							' ger.
							For s As Integer = 0 + IIf(line.Contains("side(") = False, 1, 0) To 0 + IIf(line.Contains("side(") = False, 4, 0)
								If s > 0 Then
									If s = 1 Then
										nation = "1" & nation
										id_side = 1
										side = "eng"
									ElseIf s = 2 Then
										' Substring(1) swaps the previous nation digit: "10239mg"
										' becomes "20239mg".
										nation = "2" & nation.Substring(1)
										id_side = 2
										side = "usa"
									ElseIf s = 3 Then
										nation = "3" & nation.Substring(1)
										id_side = 3
										side = "rus"
									ElseIf s = 4 Then
										nation = "4" & nation.Substring(1)
										id_side = 4
										side = "ger"
									End If
								End If
								writer.WriteStartElement("squad")
								writer.WriteAttributeString("id", nation)
								' Category is always "0" and the service dates are fixed for every
								' squad.
								writer.WriteElementString("category", "0")
								writer.WriteElementString("nation", id_side)

								writer.WriteElementString("name", name_squad)

								writer.WriteStartElement("startdate")
								writer.WriteElementString("year", "1939")
								writer.WriteElementString("month", "8")
								writer.WriteEndElement()
								writer.WriteStartElement("enddate")
								writer.WriteElementString("year", "1945")
								writer.WriteElementString("month", "6")
								writer.WriteEndElement()

								Dim member_sup As Boolean = False
								Dim N_units As Integer

								' Unit slots c1 to c8 are read in order; a token such as
								' c1(officer:2) splits at the colon into the unit officer and the
								' count 2, after dropping the "c1(" prefix and the closing
								' bracket.
								For z As Integer = 1 To 8
									For Each str As String In strs_line
										If str.StartsWith("c" & z.ToString & "(") Then
											If z = 1 Then
												Dim strs_unit As String() = str.Split(":"c)
												N_units = CInt(strs_unit(1).Substring(0, strs_unit(1).Length - 1))
												For t As Integer = 1 To N_units
													If t = 1 Then
														' The first unit of slot c1 is the commander; any
														' further ones open the members element.
														writer.WriteElementString("commander", "mp/" & side & "/" & strs_unit(0).Substring(3, strs_unit(0).Length - 3))
													Else
														If t = 2 Then
															writer.WriteStartElement("members")
															member_sup = True
															writer.WriteElementString("member", "mp/" & side & "/" & strs_unit(0).Substring(3, strs_unit(0).Length - 3))
														Else
															writer.WriteElementString("member", "mp/" & side & "/" & strs_unit(0).Substring(3, strs_unit(0).Length - 3))
														End If
													End If
												Next
											Else
												' When c1 held only the commander, members is opened
												' here at slot c2. N_units still holds c1's count at
												' this point because it is reassigned only below.
												If z = 2 And N_units = 1 Then
													writer.WriteStartElement("members")
													member_sup = True
												End If
												Dim strs_unit As String() = str.Split(":"c)
												N_units = CInt(strs_unit(1).Substring(0, strs_unit(1).Length - 1))
												
												For t As Integer = 1 To N_units
													writer.WriteElementString("member", "mp/" & side & "/" & strs_unit(0).Substring(3, strs_unit(0).Length - 3))
												Next
											End If
											Exit For
										End If
									Next
								Next
								' Closes members only if it was opened, keeping squad and members
								' end tags balanced.
								If member_sup Then
									writer.WriteEndElement()
								End If
								writer.WriteEndElement()
							Next
						End If
					End If
				End If
			Loop
			sr.Close()
		End Using

		Dim squad_doc As XmlDocument = New XmlDocument()
		' With no resolver, loading does not fetch external DTDs or entities.
		squad_doc.XmlResolver = Nothing
		squad_doc.Load(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Squads.xml")


		Dim para_doc As XmlDocument = New XmlDocument()
		para_doc.XmlResolver = Nothing
		para_doc.Load(System.AppDomain.CurrentDomain.BaseDirectory & "paratroopers.xml")
		Dim nodes As XmlNodeList = para_doc.SelectNodes("//squad")

	
		For Each node As XmlNode In nodes
			Dim squad_obj As XmlNode = squad_doc.ImportNode(node, True)
			' Ids have the form nation digit, two-digit category, "39", name, so Substring(1, 2)
			' is the category and Substring(5) the name. For example, with 6 categories and id
			' "40739abc", 7 > 5 adds "abc".
			If CDbl(squad_obj.Attributes.Item(0).InnerText.Substring(1, 2)) > obj_array.Count - 1 Then
				If obj_array.Contains(squad_obj.Attributes.Item(0).InnerText.Substring(5)) = False Then
					obj_array.Add(squad_obj.Attributes.Item(0).InnerText.Substring(5))
				End If
			End If
			' Imported squads go after the generated ones under the squads root.
			squad_doc.DocumentElement.AppendChild(squad_obj)
		Next

		Dim node_categories As XmlNode = squad_doc.SelectSingleNode("//categories")
		Dim node_category As XmlNode = squad_doc.CreateNode(XmlNodeType.Element, "category", "")
		
		Dim atr As XmlAttribute

		' Each category gets an id equal to its list position, written as "00", "01" and so on.
		For i As Integer = 0 To obj_array.Count - 1
						
			atr = squad_doc.CreateAttribute("id")
			atr.Value = Format(i, "00")

			node_category.Attributes.Append(atr)
			
			node_category.InnerText = obj_array(i)
			node_categories.AppendChild(node_category)
			' A fresh node is needed because appending the same node again would only move it.
			node_category = squad_doc.CreateNode(XmlNodeType.Element, "category", "")
		Next
		squad_doc.Save(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Squads.xml")
		' The vanilla mod gets no message.
		If MODS <> "vanilla_mod_for_SPC" Then
			MsgBox("SQUADS.XML create!!")
		End If
		
	End Sub
	''' <summary>
	''' Writes Infantry.xml for vanilla_mod_for_SPC with one soldier per breed file under the game
	''' mod's breed\mp nation folders, listing its item and portrait lines.
	''' </summary>
	Public Sub crea_fanteria()
		
		Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
		settings.Indent = True
		settings.NewLineOnAttributes = False
		Dim infantrydir As String
		
		Using writer As XmlWriter = XmlWriter.Create(System.AppDomain.CurrentDomain.BaseDirectory & "mods\vanilla_mod_for_SPC\Infantry.xml", settings)
			writer.WriteStartElement("soldiers")
		
			For Each infantrydir In System.IO.Directory.GetDirectories(_mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp") ' seleziona file per cartella 
					
				Dim unita_file As String
				Dim unita_dir As String
				Dim nation As String = Nothing
				Dim portrait As String = Nothing
				For Each unita_file In System.IO.Directory.GetFiles(infantrydir)
					portrait = Nothing
					' Example: ...\breed\mp\ger\rifleman.set becomes "mp/ger/rifleman" after
					' trimming the four-character extension and turning backslashes into slashes.
					unita_dir = unita_file.Substring(unita_file.IndexOf("\mp") + 1)
					unita_dir = unita_dir.Substring(0, unita_dir.Length - 4)
					unita_dir = Replace(unita_dir, "\", "/")
					' Characters 3 to 5 of that id are the nation folder name.
					If unita_dir.Substring(3, 3) = "eng" Then
						nation = 1
					End If
					If unita_dir.Substring(3, 3) = "usa" Then
						nation = 2
					End If
					If unita_dir.Substring(3, 3) = "rus" Then
						nation = 3
					End If
					If unita_dir.Substring(3, 3) = "ger" Then
						nation = 4
					End If
					
					If nation > 0 Then
						writer.WriteStartElement("soldier")
						writer.WriteAttributeString("id", unita_dir)
						writer.WriteElementString("nation", nation)
						writer.WriteElementString("member", unita_dir.Substring(unita_dir.LastIndexOfAny("/") + 1))

						writer.WriteStartElement("inventory")
						Dim datum As System.IO.StreamReader = New System.IO.StreamReader(unita_file)
						While datum.EndOfStream = False
							Dim line As String = datum.ReadLine
							
							If line.Contains("{portrait ") Then
								' Fixed character offsets strip the line's prefix and suffix, so
								' the lines must keep that exact layout; the last portrait line
								' seen wins.
								portrait = line.Substring(12, line.Length - 14)
							End If
							If line.Contains("{item ") Then
								writer.WriteElementString("item", line.Substring(8, line.Length - 9))
							End If
						End While
						datum.Close()
						writer.WriteEndElement()
						writer.WriteElementString("portrait", portrait)
						writer.WriteEndElement()
					Else
						' A folder that is not one of the four nations is left at its first file.
						Exit For
					End If
					' Reset so the next file is classified from scratch.
					nation = 0
						
				Next
			Next
			writer.WriteEndElement()
		End Using
	End Sub
	''' <summary>
	''' Checks that the chosen mod's three catalogues exist before switching to it; any missing file
	''' clears _active_mod.
	''' </summary>
	Public Sub Mods_listSelectedIndexChanged(sender As Object, e As EventArgs)
		' a cambiare mod ricarica le tre modalità dell'editor.
		
		If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "\Maps.xml") = False Then
			MsgBox("MAPS.XML not found for " & mods_list.SelectedItem & "." & Chr(13) & "Clic 'Scan\Edit Mods' button.")
			_active_mod = Nothing
		ElseIf System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "\Vehicles.xml") = False Then
			MsgBox("VEHICLES.XML not found for " & mods_list.SelectedItem & "." & Chr(13) & "Clic 'Scan\Edit Mods' button.")
			_active_mod = Nothing
		ElseIf System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "\Squads.xml") = False Then
			MsgBox("SQUADS.XML not found for " & mods_list.SelectedItem & "." & Chr(13) & "Clic 'Scan\Edit Mods' button.")
			_active_mod = Nothing
		Else
		
			' The mod reloads whenever it is not the one the main window has prepared, which its
			' active mod box shows; reselecting that one skips the reload.
			If sender.SelectedItem <> MainForm.active_mod.Text Then
				Me.Cursor = Cursors.WaitCursor
				' The prepared mod is cleared before _active_mod changes and the new one is loaded.
				_active_mod = MainForm.active_mod.Text
				MainForm.pulisce_mod()
				_active_mod = sender.SelectedItem
				MainForm.caricamento_mod()
				' The map list is rebuilt from the newly loaded mod's maps, and the first map is
				' selected when there are any.
				MainForm.mappe.Items.Clear()

				For t As Integer = 0 To MainForm._mapmanager._maps.Count - 1
					MainForm.mappe.Items.Add(MainForm._mapmanager._maps(t).plan)
				Next
				If MainForm._mapmanager._maps.Count > 0 Then
					_mappabloccata = 0
					MainForm.mappe.SelectedIndex = 0
				End If
			
				MainForm.active_mod.Text = _active_mod
				Me.Cursor = Cursors.Arrow
			End If
			' Set even when no reload happened, so it matches the list selection afterwards.
			_active_mod = sender.SelectedItem
			
			' Only the vanilla mod exposes the catalogue-building controls.
			If sender.SelectedItem = "vanilla_mod_for_SPC" Then
				soldiers.Visible = True
				squads.Visible = True
				vehicles.Visible = True
				soldiers.Enabled = True
				squads.Enabled = True
				vehicles.Enabled = True
			Else
				soldiers.Visible = False
				squads.Visible = False
				vehicles.Visible = False
				soldiers.Enabled = False
				squads.Enabled = False
				vehicles.Enabled = False
			End If
		End If
	End Sub
	''' <summary>
	''' Removes the selected mod's folder from the application's mods directory after confirmation;
	''' for vanilla_mod_for_SPC the game's copy is deleted too.
	''' </summary>
	Public Sub Del_modClick(sender As Object, e As EventArgs)

		If mods_list.SelectedIndex > -1 Then
			Dim mess As String = "Do you want delete this Mod from SPC?"
			If mods_list.SelectedItem <> "vanilla_mod_for_SPC" Then
				mess = mess & Chr(13) & "(will not delete the mod in Men of War)"
			End If
			If MsgBox(mess, vbYesNo, mods_list.SelectedItem) = vbYes Then
				' Deleting the active mod also clears it in the main window.
				Try
					If _active_mod = mods_list.SelectedItem Then
						_active_mod = Nothing
						MainForm.active_mod.Text = ""
					End If
				Catch
				End Try
				Try
				' Failures while deleting are ignored, and the list entry is still removed.
				System.IO.Directory.Delete(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem, True)
				Catch
				End Try
				If mods_list.SelectedItem = "vanilla_mod_for_SPC" AndAlso System.IO.Directory.Exists(_mowfolder & "\mods\" & "vanilla_mod_for_SPC") Then
					System.IO.Directory.Delete(_mowfolder & "\mods\" & "vanilla_mod_for_SPC", True)
				End If
				mods_list.Items.Remove(mods_list.SelectedItem)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Closes the form only when a mod is selected and all three of its catalogues exist; otherwise
	''' it prompts instead.
	''' </summary>
	Public Sub ChiudiClick(sender As Object, e As EventArgs)


		If mods_list.Items.Count > 0 Then
			If mods_list.SelectedIndex = -1 Then
				' Cancel ends the whole application at once.
				If MsgBox("Select a Mod first to continue or Exit!", vbRetryCancel) = vbCancel Then
					End
				End If
			
			Else
			
			

				If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "\Maps.xml") = False Then
					MsgBox("MAPS.XML not found for " & mods_list.SelectedItem & "." & Chr(13) & "Clic 'Scan\Edit Mods' button.")
					_active_mod = Nothing
				ElseIf System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "\Vehicles.xml") = False Then
					MsgBox("VEHICLES.XML not found for " & mods_list.SelectedItem & "." & Chr(13) & "Clic 'Scan\Edit Mods' button.")
					_active_mod = Nothing
				ElseIf System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & mods_list.SelectedItem & "\Squads.xml") = False Then
					MsgBox("SQUADS.XML not found for " & mods_list.SelectedItem & "." & Chr(13) & "Clic 'Scan\Edit Mods' button.")
					_active_mod = Nothing
				Else
					Me.Close()
				End If
			End If
		Else
			MsgBox("Clic 'Scan\Edit Mods' button...")
		End If
	End Sub
	
	''' <summary>
	''' Shows the mod controls only when the game folder exists, then adds each application mods
	''' subfolder to the list and reselects the active mod.
	''' </summary>
	Public Sub FrmSettingsShown(sender As Object, e As EventArgs)
		groupBox1.Visible = False
		mod_panel.Visible = False
		If System.IO.Directory.Exists(txtFolderFow.Text) Then
			groupBox1.Visible = True
			mod_panel.Visible = True
			If System.IO.Directory.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods") Then
				Dim mainDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(System.AppDomain.CurrentDomain.BaseDirectory & "mods\")
				Dim subDir() As System.IO.DirectoryInfo = mainDir.GetDirectories()
				Dim tmpDir As System.IO.DirectoryInfo
				For Each tmpDir In subDir
					' FindStringExact skips names already listed, so repeated showings add no
					' duplicates.
					If mods_list.FindStringExact(tmpDir.Name) = -1 Then
						mods_list.Items.Add(tmpDir.Name)
					End If
				Next
				If mods_list.Items.Count > 0 And _active_mod <> "" Then
					mods_list.SelectedItem = _active_mod
				End If
			End If
		End If
	End Sub

	
	''' <summary>
	''' Confirming ends the whole application, not just this form.
	''' </summary>
	Public Sub EsciClick(sender As Object, e As EventArgs) 
		If MsgBox("Do you confirm the ABORT of Single Player Creator?", vbYesNo) = vbYes Then
			End
		End If
	End Sub
	
	Public Sub CheckBox1CheckedChanged(sender As Object, e As EventArgs)
		' Reads the checkbox state through late binding on sender.
		AI_attivata = sender.checked
	End Sub
	
	Public Sub CaptureTimeUmanTextChanged(sender As Object, e As EventArgs)
		' The text is stored as typed, with no validation.
		_capturetimeuman = sender.Text
	End Sub
End Class
