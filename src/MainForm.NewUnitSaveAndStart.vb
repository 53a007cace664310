' Places unit icons on the map panel, moves them, saves the simulation to a text file and starts
' the external program. Each unit is one semicolon-joined record in mezzi_simulati(0) or (1),
' holding a faction prefix, four description fields, the icon name and X and Y divided by the
' panel4.Tag scale. A new unit's icon name also ends its line in roster_h or roster_c. The save
' handler writes these lists in a fixed order.
Imports System.IO
Imports System.Media
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Linq


Partial Class MainForm
	Inherits System.Windows.Forms.Form
	Public sub crea_nuovo(icona as Object,coord as Point)
		Dim ne As Integer, el() As String
		' A source named "icona" makes a new unit; any other control is an existing icon that has
		' been dragged, whose record is updated.
		If icona.name="icona" Then
			Dim nuovoIcona As New PictureBox
				' prox only counts up, so each new icon gets its own "ico" name.
				nuovoIcona.Name="ico" & Trim(prox)
				prox=prox+1
				nuovoIcona.Width = 18
				nuovoIcona.Height = 9
				nuovoIcona.SizeMode = PictureBoxSizeMode.StretchImage
				nuovoIcona.Image = icona.Image
				' Centres the 18x9 icon on the drop point: a drop at X=100 gives Left=91.
				nuovoIcona.Left = (coord.X-nuovoIcona.Width/2)
				nuovoIcona.Top = (coord.Y-nuovoIcona.Height/2)
				AddHandler nuovoIcona.MouseDown, AddressOf Me.nuovoMouseDown
				AddHandler nuovoIcona.MouseEnter, AddressOf Me.nuovoMouseEnter
			panel4.Controls.Add(nuovoIcona)
			nuovoIcona.BringToFront()
			If fazione.SelectedIndex=0 Then
				roster_h.Items.Add(descrizione(2) + StrDup(100," ") + "," + nuovoIcona.Name)
				Dim stringa As String
					' supp_div ends True and supp_divisionale disabled only when some roster_h
					' line contains "Marconist", since Exit For keeps the Else from resetting
					' them.
					For Each stringa in roster_h.Items
						If stringa.Contains("Marconist") Then
							supp_div=True
							supp_divisionale.Enabled = False
							Exit For
						Else
							supp_div=False
							supp_divisionale.Enabled = True
						End If
					Next
			Else
				roster_c.Items.Add(descrizione(2) + StrDup(100," ") + "," + nuovoIcona.Name)
			End If
			' Stored coordinates are scaled down by panel4.Tag: with Tag 2, a drop at X=200 is
			' saved as 100.
			coord.X=coord.X/panel4.Tag
			coord.Y=coord.Y/panel4.Tag
			' The tooltip shows only the text after the first vbCr, so the faction prefix stays
			' hidden.
			nuovoIcona.Tag=fazione.SelectedIndex.ToString + "-" + vbCr + descrizione(0)+Chr(13)+descrizione(1)+Chr(13)+descrizione(2)
			mezzi_simulati(fazione.SelectedIndex).Add(fazione.SelectedIndex.ToString + "-" + ";" + descrizione(0)+";"+descrizione(1)+";"+descrizione(2)+";"+descrizione(3)+";"+nuovoIcona.Name+";"+coord.X.ToString+";"+coord.Y.ToString)
			' Clears all sixteen direction boxes, eight for each faction, after a unit is placed.
			up0.Checked=false
			ne0.Checked=false
			right0.Checked=false
			se0.Checked=false
			down0.Checked=false
			so0.Checked=false
			left0.Checked=false
			no0.Checked=false
			up1.Checked=false
			ne1.Checked=false
			right1.Checked=false
			se1.Checked=false
			down1.Checked=false
			so1.Checked=false
			left1.Checked=false
			no1.Checked=false
		Else
			icona.Left=coord.X-icona.Width/2
			icona.Top=coord.Y-icona.Height/2
			coord.X=coord.X/panel4.Tag
			coord.Y=coord.Y/panel4.Tag
			' Searches both factions for the record whose field 5 names this icon and rewrites its
			' X and Y.
			For fac As Integer = 0 To 1
				For ne = 0 To mezzi_simulati(fac).Count-1
					el=mezzi_simulati(fac)(ne).Split(";")
					If el(5)=icona.Name Then
						el(6)=coord.X
						el(7)=coord.Y
						If el.length > 8 then
							'abbiamo un gurppo!!
							Dim gruppo As String=Nothing,g() as String, sub_el as microsoft.visualbasic.powerpacks.lineshape
							' With "#", g(1) up to ":" is the group name and the first part is
							' rebuilt from this unit. For "0-:ico2:10:20#L1:x" the group is "L1"
							' and the field becomes "0-:ico2:<newX>:<newY>#L1:x".
							If el(8).Contains("#") then
								
								g=el(8).Split("#")
								gruppo = g(1).substring(0,g(1).indexof(":"))
								el(8)=el(0)+":"+el(5)+":"+el(6)+":"+el(7)
								
								for e as integer=1 to g.length-1
									el(8)+="#"+g(e)
								Next
							Else
								gruppo=el(8)
							End If
								For		Each sub_el in canvas.shapes
									If sub_el.name=gruppo Then
										' The line shape uses panel pixels, so the scaled
										' coordinate is multiplied back by panel4.Tag.
										coord.X=coord.X*panel4.Tag
										coord.Y=coord.Y*panel4.Tag
										sub_el.startpoint=new point(coord.X,coord.Y)
										exit For
									end if
								Next
							
						End If
						faccia(el)
						' Joins the fields again with ";" so the record keeps the layout that the
						' other code splits.
						mezzi_simulati(fac)(ne)=el(0)
						For e As Integer=1 To el.Length-1
							mezzi_simulati(fac)(ne)+=";" & el(e)
						Next
						exit For
					End If
				Next
			Next
		End If
	end sub
	Public sub nuovoMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
		toolTip1.SetToolTip(sender, sender.Tag.substring(sender.Tag.indexof(ControlChars.Cr)+1))
	End Sub
	Public Sub Start_forzataClick(ByVal sender As Object, ByVal e As System.EventArgs)
	
		Dim cmd As String=nothing
		' Both factions need at least one unit on their roster before the program is started.
		If roster_h.items.count >0 and roster_c.items.count>0 Then
			If File.Exists(AppDomain.CurrentDomain.BaseDirectory + "conf.ini") = true Then
				Dim sr As StreamReader = New StreamReader(AppDomain.CurrentDomain.BaseDirectory + "conf.ini" )
				' The first line of conf.ini replaces the default command.
				cmd=sr.ReadLine()
				sr.Close()
			Else
				cmd="mow.exe"
			End If
			' The program starts with _mowfolder as the working directory; Finally puts the base
			' directory back even if the start throws.
			System.IO.Directory.SetCurrentDirectory(_mowfolder)
			Try
				System.Diagnostics.Process.Start(cmd)
			Finally
				System.IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
			End Try
		Else
			MsgBox("None Simulation created, loaded or completed...")
		End If
	End Sub
	Public sub SalvaClick(ByVal sender As Object, e As System.EventArgs)
		If  Not Directory.Exists(AppDomain.CurrentDomain.BaseDirectory+"mods\"+_active_mod+"\simulations") then
				Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory+"mods\"+_active_mod+"\simulations")
		End If
		saveFileDialog1.InitialDirectory=AppDomain.CurrentDomain.BaseDirectory+"mods\"+_active_mod+"\simulations"
		' The suggested file name is the current simulation name, or the map name if that is
		' blank.
		If simul.text<>"" Then
			saveFileDialog1.FileName=simul.text
		Else
			saveFileDialog1.FileName = mappe.SelectedItem
		End If
		' A saved simulation replaces its copy of the same name in the top-level simulations folder
		' that CaricaClick still offers, unless it was saved there.
		If saveFileDialog1.ShowDialog = DialogResult.OK Then
			Dim legacy As String = appdomain.CurrentDomain.BaseDirectory+"simulations\"+saveFileDialog1.FileName.Substring(saveFileDialog1.FileName.LastIndexOfAny("\/")+1)
			If File.exists(legacy) And Not saveFileDialog1.FileName.StartsWith(appdomain.CurrentDomain.BaseDirectory+"simulations") Then File.delete(legacy)
		End If
	End Sub
	Public Sub SaveFileDialog1FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
		' Line order: map, both faction names, both look tags, then each faction's count and
		' records, then each roster's count and lines.
		Dim sw As New StreamWriter(saveFileDialog1.FileName)
		sw.Writeline(mappe.SelectedItem)
		sw.WriteLine(fazione.items(0))
		sw.WriteLine(fazione.items(1))
		sw.WriteLine(look0.Tag)
		sw.WriteLine(look1.Tag)
		For fac As Integer=0 To 1
			sw.WriteLine(mezzi_simulati(fac).Count)
			For Each value As String In mezzi_simulati(fac)
				sw.WriteLine(value)
			Next
		Next
		sw.WriteLine(roster_h.Items.Count)
		For Each value As String In roster_h.Items
				sw.WriteLine(value)
		Next
		sw.WriteLine(roster_c.Items.Count)
		For Each value As String In roster_c.Items
				sw.WriteLine(value)
		Next
		' The support settings line is written only when supp_div is set, and no count or marker
		' shows whether it is there.
		If supp_div Then
			sw.writeline(string.concat(div_supp_art.Checked.tostring,",",div_supp_art_num.text.tostring,",",div_supp_art_time.text.tostring,",",div_supp_air.checked.tostring,",",div_supp_air_num.text.tostring,",",div_supp_air_time.text.tostring))
		End If
		sw.writeline(_date.tostring)
		sw.writeline(environment.SelectedItem)
		sw.Close
		Dim shortfilename As String=saveFileDialog1.FileName.Substring(saveFileDialog1.FileName.LastIndexOfAny("\/")+1)
		' Drops the last four characters, so "alpha.sim" becomes "alpha".
		simul.Text=shortfilename.Substring(0,shortfilename.Length-4)
		crea_sp.Enabled=False
		start_forzata.Enabled=False
	End Sub
	Public Sub CaricaClick(ByVal sender As Object, e As System.EventArgs)
		If Directory.Exists(AppDomain.CurrentDomain.BaseDirectory+"simulations") Then
			' A top-level simulations folder is used only if it holds files; an empty one is
			' deleted and the mod's folder is used instead.
			If Directory.GetFiles(appdomain.CurrentDomain.BaseDirectory+"simulations").Length >0 Then
				openFileDialog1.InitialDirectory=AppDomain.CurrentDomain.BaseDirectory+"simulations"
			Else
				Directory.Delete(AppDomain.CurrentDomain.BaseDirectory+"simulations")
				If Directory.Exists(AppDomain.CurrentDomain.BaseDirectory+"mods\"+_active_mod+"\simulations") then
					openFileDialog1.InitialDirectory=AppDomain.CurrentDomain.BaseDirectory+"mods\"+_active_mod+"\simulations"
				Else
					MsgBox("No Simulations have been saved for this Mod...")
					Exit Sub
				End If
			End If
		Else
			If Directory.Exists(AppDomain.CurrentDomain.BaseDirectory+"mods\"+_active_mod+"\simulations") Then
				openFileDialog1.InitialDirectory=AppDomain.CurrentDomain.BaseDirectory+"mods\"+_active_mod+"\simulations"
			Else
				MsgBox("No Simulations have been saved for this Mod...")
				Exit Sub
			End If
		End If
		' Clearing FileName keeps the dialog from offering the last chosen file.
		openFileDialog1.FileName = Nothing
		openFileDialog1.ShowDialog
	End Sub
End Class
