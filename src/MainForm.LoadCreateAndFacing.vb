' Restores a saved simulation into the form and lets the user set unit facings. The loader reads a
' text file in a fixed order: map, two factions, two side facings, each side's unit records, the
' two rosters, optional divisional support, date and environment. From this it builds a PictureBox
' per unit on panel4 and blue or red LineShape paths on canvas, and it keeps the raw records in
' mezzi_simulati. The facing radio handlers either store a side-wide code in look0/look1 Tag or,
' through aggiungi_look, rewrite field 0 of the records behind bordered unit boxes and redraw
' their facing with faccia. Loading or closing disables crea_sp and start_forzata, and only a
' successful Crea_simClick enables them again.
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path


Partial Friend Class MainForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reads the file line by line in strict order, and each block's count decides how many lines
	''' follow, so one missing or extra line shifts every later field. Clearing panel4, canvas,
	''' percorsi and the lists first means a load replaces the current scenario rather than merging
	''' with it.
	''' </summary>
	Public Sub OpenFileDialog1FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs)
		' panel4 stays hidden while the unit boxes are added and is shown again after the unit
		' loop.
		panel4.Visible = False
		panel4.Controls.Clear()
		canvas.Shapes.Clear()
		canvas.Parent = panel4
		' prox ends up as the highest unit number found in the names; after the loop it is
		' incremented to give the next free number.
		prox = 0
		fazione.Items.Clear()
		percorsi.Clear()
		mappe.SelectedIndex = -1
		Dim sr As New StreamReader(openFileDialog1.FileName)
		Dim line As String
		line = sr.ReadLine
		' The first line holds either a map index or a map name.
		If IsNumeric(line) Then
			mappe.SelectedIndex = line
		Else
			mappe.SelectedItem = line
		End If
		fazione.Items.Add(sr.ReadLine)
		' The combo index is the faction line's last character minus one, so a line ending in "2"
		' selects index 1.
		cboPlayer.SelectedIndex = fazione.Items(0).substring(fazione.Items(0).length - 1) - 1
		fazione.Items.Add(sr.ReadLine)
		cboComputer.SelectedIndex = fazione.Items(1).substring(fazione.Items(1).length - 1) - 1
		line = sr.ReadLine
		' The raw code is kept in look0.Tag. Codes 0 to 7 mean up, right, down, left, ne, so, no
		' and se, the same values the CheckedChanged handlers write. An empty line leaves every
		' radio unchanged.
		look0.Tag = line
		If line <> "" Then
			If line = 0 Then up0.Checked = True
			If line = 1 Then right0.Checked = True
			If line = 2 Then down0.Checked = True
			If line = 3 Then left0.Checked = True
			If line = 4 Then ne0.Checked = True
			If line = 5 Then so0.Checked = True
			If line = 6 Then no0.Checked = True
			If line = 7 Then se0.Checked = True
		End If
		line = sr.ReadLine
		look1.Tag = line
		If line <> "" Then
			If line = 0 Then up1.Checked = True
			If line = 1 Then right1.Checked = True
			If line = 2 Then down1.Checked = True
			If line = 3 Then left1.Checked = True
			If line = 4 Then ne1.Checked = True
			If line = 5 Then so1.Checked = True
			If line = 6 Then no1.Checked = True
			If line = 7 Then se1.Checked = True
		End If
		For c = 0 To 1
			mezzi_simulati(c).Clear()
			' Each side's block starts with a record count followed by that many
			' semicolon-separated records.
			For n = 1 To CInt(sr.ReadLine)
				Dim line1 As String = sr.ReadLine
				' A one-character field 0 gets "-" appended so it always has a second character,
				' which aggiungi_look later replaces with a facing code: "0;…" becomes "0-;…" and
				' can later become "03;…".
				If line1.IndexOf(";") = 1 Then
					line1 = line1.Substring(0, 1) & "-" & line1.Substring(1)
				End If
				mezzi_simulati(c).Add(line1)
				Dim a() As String = line1.Split(";"c)
				Dim p As New PictureBox
				p.Name = a(5)
				' Field 5 is the unit name, and its text from the fourth character on is read as a
				' number; a suffix of 12 raises prox to 12 if it was lower.
				If prox <= CDbl(a(5).Substring(3)) Then
					prox = a(5).Substring(3)
				End If
				' The Tag holds fields 0 to 3, separated by carriage returns.
				p.Tag = a(0) & vbCr & a(1) & vbCr & a(2) & vbCr & a(3)
				bmp = Nothing
				' Icon lookup tries in order the mod's .dds, the .dds with the first three
				' characters of field 1 in parentheses, the same two names as .jpg in the
				' application's icon folder, then the two .ebm variants. The first hit wins, and
				' bmp stays Nothing if none exists.
				If File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & a(4) & "_01.dds") Then
					bmp = DevIL.DevIL.LoadBitmap(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & a(4) & "_01.dds")
				ElseIf File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & a(4) & "(" & a(1).Substring(0, 3) & ")" & "_01.dds") Then
					bmp = DevIL.DevIL.LoadBitmap(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & a(4) & "(" & a(1).Substring(0, 3) & ")" & "_01.dds")
				ElseIf File.Exists(AppDomain.CurrentDomain.BaseDirectory & "icon\" & a(4) & "_01" & ".jpg") Then
					bmp = DevIL.DevIL.LoadBitmap(AppDomain.CurrentDomain.BaseDirectory & "icon\" & a(4) & "_01" & ".jpg")
				ElseIf File.Exists(AppDomain.CurrentDomain.BaseDirectory & "icon\" & a(4) & "(" & a(1).Substring(0, 3) & ")" & "_01" & ".jpg") Then
					bmp = DevIL.DevIL.LoadBitmap(AppDomain.CurrentDomain.BaseDirectory & "icon\" & a(4) & "(" & a(1).Substring(0, 3) & ")" & "_01" & ".jpg")
				ElseIf File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & a(4) & ".ebm") Then
					' Only the third line of the .ebm is used. The text from its first double
					' quote, minus that quote and the last five characters, becomes a base name to
					' which "dds" or "jpg" is appended.
					Dim ebm As New StreamReader(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & a(4) & ".ebm")
					Dim line2 As String = ebm.ReadLine
					line2 = ebm.ReadLine
					line2 = ebm.ReadLine
					ebm.Close()
					If line2 <> Nothing Then
						line2 = line2.Substring(line2.IndexOf(""""c))
						line2 = line2.Substring(1, line2.Length - 6)
						If File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & line2 & "dds") Then
							bmp = DevIL.DevIL.LoadBitmap(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & line2 & "dds")
						ElseIf File.Exists(AppDomain.CurrentDomain.BaseDirectory & "icon\" & line2 & "jpg") Then
							bmp = DevIL.DevIL.LoadBitmap(AppDomain.CurrentDomain.BaseDirectory & "icon\" & line2 & "jpg")
						End If
					End If
				ElseIf File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & a(4) & "(" & a(1).Substring(0, 3) & ")" & ".ebm") Then
					Dim ebm As New StreamReader(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & a(4) & "(" & a(1).Substring(0, 3) & ")" & ".ebm")
					Dim line2 As String = ebm.ReadLine
					line2 = ebm.ReadLine
					line2 = ebm.ReadLine
					ebm.Close()
					If line2 <> Nothing Then
						line2 = line2.Substring(line2.IndexOf(""""c))
						line2 = line2.Substring(1, line2.Length - 6)
						If File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & line2 & "dds") Then
							bmp = DevIL.DevIL.LoadBitmap(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & line2 & "dds")
						ElseIf File.Exists(AppDomain.CurrentDomain.BaseDirectory & "icon\" & line2 & "jpg") Then
							bmp = DevIL.DevIL.LoadBitmap(AppDomain.CurrentDomain.BaseDirectory & "icon\" & line2 & "jpg")
						End If
					End If
				End If
				' Only boxes with an image are set to 18 by 8; boxes without one keep the default
				' PictureBox size.
				If bmp IsNot Nothing Then
					p.Width = 18
					p.Height = 8
				End If
				p.SizeMode = PictureBoxSizeMode.StretchImage
				p.Image = bmp
				' Fields 6 and 7 are the unit's centre, so the box is offset by half its size.
				p.Left = a(6) - p.Width / 2
				p.Top = a(7) - p.Height / 2
				AddHandler p.MouseDown, AddressOf Me.nuovoMouseDown
				AddHandler p.MouseEnter, AddressOf Me.nuovoMouseEnter
				panel4.Controls.Add(p)
				' Path data is read only when the record has more than 9 fields. Field 8 holds the
				' points and field 9 is the index of the objective the path leads to (-1 for none).
				If a.Length > 9 Then
					If a(8).Contains("#") Then
						Dim line0() As String = a(8).Split("#"c)
						' Points in field 8 are "#"-separated. Walking backwards draws one segment
						' between each pair of neighbours, named after the later point's first ":"
						' field. The first point has its coordinates one field further on, hence
						' indexes 2 and 3 instead of 1 and 2.
						For line_c = line0.Length - 1 To 1 Step -1
							Dim l As New Microsoft.VisualBasic.PowerPacks.LineShape()
							Dim b() As String = line0(line_c - 1).Split(":"c)
							Dim d() As String = line0(line_c).Split(":"c)
							l.Name = d(0)
							l.Parent = canvas
							l.BorderWidth = 2
							If line_c = 1 Then
								l.StartPoint = New Point(b(2), b(3))
							Else
								l.StartPoint = New Point(b(1), b(2))
							End If
							l.EndPoint = New Point(d(1), d(2))
							' Side 0 paths are blue and side 1 paths are red.
							If c = 0 Then
								l.BorderColor = Color.Blue
							Else
								l.BorderColor = Color.Red
							End If
							AddHandler l.MouseDoubleClick, AddressOf Me.lineaMouseDoubleClick
							AddHandler l.MouseClick, AddressOf Me.lineaMouseClick
						Next line_c
						' If an objective box named "obj" plus field 9 exists, it is raised to the
						' front.
						Dim se() As Control = panel4.Controls.Find("obj" & a(9), True)
						If se.Length > 0 Then
							se(0).BringToFront()
						End If
					ElseIf panel4.Controls.Find("obj" & a(9), True).Length > 0 Then
						Dim l As New Microsoft.VisualBasic.PowerPacks.LineShape()
						l.Name = p.Name
						l.Parent = canvas
						l.BorderWidth = 2
						Dim se() As Control = panel4.Controls.Find("obj" & a(9), True)
						l.StartPoint = New Point(a(6), a(7))
						l.EndPoint = New Point(se(0).Left + se(0).Width / 2, se(0).Top + se(0).Height / 2)
						If c = 0 Then
							l.BorderColor = Color.Blue
						Else
							l.BorderColor = Color.Red
						End If
						AddHandler l.MouseDoubleClick, AddressOf Me.lineaMouseDoubleClick
						AddHandler l.MouseClick, AddressOf Me.lineaMouseClick
						se(0).BringToFront()
					End If
				End If
				' faccia draws the record's facing before the unit box is raised above everything
				' drawn so far.
				faccia(a)
				p.BringToFront()
			Next n
		Next
		prox += 1
		panel4.Visible = True
		roster_h.Items.Clear()
		' In the human roster, any entry containing "Marconist" turns on supp_div, which decides
		' whether the support line below is read.
		For n = 1 To CInt(sr.ReadLine)
			roster_h.Items.Add(sr.ReadLine)
			If roster_h.Items(n - 1).Contains("Marconist") Then supp_div = True
		Next
		roster_c.Items.Clear()
		For n = 1 To CInt(sr.ReadLine)
			roster_c.Items.Add(sr.ReadLine)
		Next
		' The support line holds six comma-separated values: artillery checked, count and time,
		' then air checked, count and time. supp_div is cleared only in ChiudiClick, not at the
		' start of a load.
		If supp_div Then
			Dim a() As String = sr.ReadLine.Split(","c)
			supp_divisionale.Enabled = False
			div_supp_art.Checked = a(0)
			div_supp_art_num.Text = a(1)
			div_supp_art_time.Text = a(2)
			div_supp_air.Checked = a(3)
			div_supp_air_num.Text = a(4)
			div_supp_air_time.Text = a(5)
		End If
		_date = sr.ReadLine
		Calendar.SetDate(_date)
		environment.SelectedItem = sr.ReadLine
		' The simulation name is the part after the last slash or backslash minus its final four
		' characters, so "battle.txt" gives "battle".
		Dim f As String = openFileDialog1.FileName.Substring(openFileDialog1.FileName.LastIndexOfAny("\/") + 1)
		simul.Text = f.Substring(0, f.Length - 4)
		' After a load these buttons stay off until Crea_simClick succeeds.
		crea_sp.Enabled = False
		start_forzata.Enabled = False
		sr.Close()
	End Sub
	Public Sub Crea_spClick(sender As Object, e As EventArgs)
		' Both rosters need entries before newMission(True) runs; "And" evaluates both counts.
		If roster_h.Items.Count > 0 And roster_c.Items.Count > 0 Then
			newMission(True)
		Else
			MsgBox("None Simulation created, loaded or completed...")
		End If
	End Sub
	Public Sub Crea_simClick(sender As Object, e As EventArgs)
		' Each side needs at least one unit record, or no mission is built and the buttons stay as
		' they were.
		If mezzi_simulati(0).Count = 0 Or mezzi_simulati(1).Count = 0 Then
			MsgBox("None Simulation created, loaded or completed...")
		Else
			newMission(False)
			crea_sp.Enabled = True
			start_forzata.Enabled = True
		End If
	End Sub
	''' <summary>
	''' Returns to panel1 and resets the buttons and supp_div, so the next load starts without
	''' divisional support.
	''' </summary>
	Public Sub ChiudiClick(sender As Object, e As EventArgs)
		crea_sp.Enabled = False
		start_forzata.Enabled = False
		panel1.BringToFront()
		panel1.Visible = True
		supp_div = False
		Me.ControlBox = True
	End Sub
	''' <summary>
	''' All the facing radios follow this pattern. Only the newly checked button acts, because
	''' unchecking also raises CheckedChanged. With look_0 checked, the code becomes the side-wide
	''' facing in look0.Tag; otherwise the tag is cleared and the code goes to the bordered unit
	''' boxes through aggiungi_look.
	''' </summary>
	Public Sub Up0CheckedChanged(sender As Object, e As EventArgs)
		If up0.Checked Then
			If look_0.Checked Then
				look0.Tag = "0"
			Else
				look0.Tag = ""
				aggiungi_look("0")
			End If
		End If
	End Sub
	Public Sub Right0CheckedChanged(sender As Object, e As EventArgs)
		If right0.Checked Then
			If look_0.Checked Then
				look0.Tag = "1"
			Else
				look0.Tag = ""
				aggiungi_look("1")
			End If
		End If
	End Sub
	Public Sub Down0CheckedChanged(sender As Object, e As EventArgs)
		If down0.Checked Then
			If look_0.Checked Then
				look0.Tag = "2"
			Else
				look0.Tag = ""
				aggiungi_look("2")
			End If
		End If
	End Sub
	Public Sub Left0CheckedChanged(sender As Object, e As EventArgs)
		If left0.Checked Then
			If look_0.Checked Then
				look0.Tag = "3"
			Else
				look0.Tag = ""
				aggiungi_look("3")
			End If
		End If
	End Sub
	''' <summary>
	''' The side-1 handlers use look_1 and look1.Tag with the same codes.
	''' </summary>
	Public Sub Up1CheckedChanged(sender As Object, e As EventArgs)
		If up1.Checked Then
			If look_1.Checked Then
				look1.Tag = "0"
			Else
				look1.Tag = ""
				aggiungi_look("0")
			End If
		End If
	End Sub
	Public Sub Right1CheckedChanged(sender As Object, e As EventArgs)
		If right1.Checked Then
			If look_1.Checked Then
				look1.Tag = "1"
			Else
				look1.Tag = ""
				aggiungi_look("1")
			End If
		End If
	End Sub
	Public Sub Down1CheckedChanged(sender As Object, e As EventArgs)
		If down1.Checked Then
			If look_1.Checked Then
				look1.Tag = "2"
			Else
				look1.Tag = ""
				aggiungi_look("2")
			End If
		End If
	End Sub
	Public Sub Left1CheckedChanged(sender As Object, e As EventArgs)
		If left1.Checked Then
			If look_1.Checked Then
				look1.Tag = "3"
			Else
				look1.Tag = ""
				aggiungi_look("3")
			End If
		End If
	End Sub
	''' <summary>
	''' Diagonal codes are 4 for ne, 5 for so, 6 for no and 7 for se.
	''' </summary>
	Public Sub Ne0CheckedChanged(sender As Object, e As EventArgs)
		If ne0.Checked Then
			If look_0.Checked Then
				look0.Tag = "4"
			Else
				look0.Tag = ""
				aggiungi_look("4")
			End If
		End If
	End Sub
	Public Sub So0CheckedChanged(sender As Object, e As EventArgs)
		If so0.Checked Then
			If look_0.Checked Then
				look0.Tag = "5"
			Else
				look0.Tag = ""
				aggiungi_look("5")
			End If
		End If
	End Sub
	Public Sub No0CheckedChanged(sender As Object, e As EventArgs)
		If no0.Checked Then
			If look_0.Checked Then
				look0.Tag = "6"
			Else
				look0.Tag = ""
				aggiungi_look("6")
			End If
		End If
	End Sub
	Public Sub Se0CheckedChanged(sender As Object, e As EventArgs)
		If se0.Checked Then
			If look_0.Checked Then
				look0.Tag = "7"
			Else
				look0.Tag = ""
				aggiungi_look("7")
			End If
		End If
	End Sub
	Public Sub Ne1CheckedChanged(sender As Object, e As EventArgs)
		If ne1.Checked Then
			If look_1.Checked Then
				look1.Tag = "4"
			Else
				look1.Tag = ""
				aggiungi_look("4")
			End If
		End If
	End Sub
	Public Sub So1CheckedChanged(sender As Object, e As EventArgs)
		If so1.Checked Then
			If look_1.Checked Then
				look1.Tag = "5"
			Else
				look1.Tag = ""
				aggiungi_look("5")
			End If
		End If
	End Sub
	Public Sub No1CheckedChanged(sender As Object, e As EventArgs)
		If no1.Checked Then
			If look_1.Checked Then
				look1.Tag = "6"
			Else
				look1.Tag = ""
				aggiungi_look("6")
			End If
		End If
	End Sub
	Public Sub Se1CheckedChanged(sender As Object, e As EventArgs)
		If se1.Checked Then
			If look_1.Checked Then
				look1.Tag = "7"
			Else
				look1.Tag = ""
				aggiungi_look("7")
			End If
		End If
	End Sub
	''' <summary>
	''' Acts on every PictureBox whose BorderStyle is not None. For each one, every record on either
	''' side whose field 5 matches the box name is rewritten.
	''' </summary>
	Public Sub aggiungi_look(turn As String)
		For Each cntr As Control In panel4.Controls
			If TypeOf cntr Is PictureBox Then
				Dim a As PictureBox = cntr
				If a.BorderStyle > 0 Then
					For c = 0 To 1
						For nc = 0 To mezzi_simulati(c).Count - 1
							Dim a1() As String = mezzi_simulati(c)(nc).Split(";")
							If a1(5) = a.Name Then
								' Keeps field 0's first character and puts turn after it, so "0-"
								' with turn "3" becomes "03".
								a1(0) = a1(0).Substring(0, 1) & turn
								' The record is rebuilt by joining the fields with ";" and
								' dropping the trailing separator, so the field count is
								' unchanged.
								mezzi_simulati(c)(nc) = ""
								For Each s As String In a1
									mezzi_simulati(c)(nc) += s & ";"
								Next
								mezzi_simulati(c)(nc) = mezzi_simulati(c)(nc).substring(0, mezzi_simulati(c)(nc).length - 1)
								'aggiungo faccia a linee
								If canvas.Shapes.ContainsKey(a1(5) & "F") Then
									canvas.Shapes.RemoveAt(canvas.Shapes.IndexOfKey(a1(5) & "F"))
								End If
								faccia(a1)
							End If
						Next
					Next
				End If
			End If
		Next
	End Sub
End Class
