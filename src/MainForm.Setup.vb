Imports System.Math

Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the three unit lists, reads the game folder from Settings.xml, prepares the active
    ''' mod (the settings dialog when there is none) and lists its maps.
    ''' </summary>
    Sub MainFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        For i As Integer = 0 To 2
            mezzi_simulati(i) = New ArrayList
        Next
        Dim fxmlSettings As New FileHandlerXML(AppDomain.CurrentDomain.BaseDirectory & "Settings.xml")
        If fxmlSettings.ReadXML Then _mowfolder = fxmlSettings.getInnerText("settings/fowfolder")
        ' Zoom factor, kept between 1 and 3 by Panel4MouseDown.
        panel4.Tag = 1
        canvas.Parent = panel4
        caricamento_mod()
        mappe.Items.Clear()
        For t As Integer = 0 To _mapmanager._maps.Count - 1
            mappe.Items.Add(_mapmanager._maps(t).plan)
        Next
        If _mapmanager._maps.Count > 0 Then
            _mappabloccata = 0
            mappe.SelectedIndex = 0
        End If
        active_mod.Text = _active_mod
    End Sub

    Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        pulisce_mod()
    End Sub

    Sub btnSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        settingsDialog()
    End Sub

    Sub cboPlayerSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _playernation = cboPlayer.SelectedIndex + 1
        CheckEntryDates()
    End Sub

    Sub cboComputerSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _computernation = cboComputer.SelectedIndex + 1
        CheckEntryDates()
    End Sub

    ''' <summary>
    ''' The chosen day is the mission date: units are listed by _date, and newMission reads TodayDate.
    ''' </summary>
    Sub calendarDateChanged(ByVal sender As Object, ByVal e As DateRangeEventArgs)
        _date = e.Start
        Calendar.TodayDate = e.Start
    End Sub

    ''' <summary>
    ''' Shows the chosen map's minimap on panel4 at the current zoom, with one box per objective
    ''' named "obj" and its index, whose Tag keeps its unzoomed "x,y".
    ''' </summary>
    Sub MappeSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If mappe.SelectedIndex = -1 Then Exit Sub
        For i As Integer = 0 To _mapmanager._maps.Count - 1
            If _mapmanager._maps(i).Plan = mappe.SelectedItem Then
                _mappabloccata = i
                Exit For
            End If
        Next
        Dim mappa As Map = _mapmanager._maps(_mappabloccata)
        Dim minimap As String = _mowfolder & "\mods\" & _active_mod & "\resource\map\multi\" & mappa.Plan & "\minimap."
        If IO.File.Exists(minimap & "dds") Then minimap &= "dds" Else minimap &= "jpg"
        panel4.BackgroundImage = DevIL.DevIL.LoadBitmap(minimap)
        panel4.Width = panel4.BackgroundImage.Width * panel4.Tag
        panel4.Height = panel4.BackgroundImage.Height * panel4.Tag

        For Each old As Control In panel4.Controls.Cast(Of Control).Where(Function(c) c.Name.StartsWith("obj")).ToArray
            panel4.Controls.Remove(old)
        Next
        ' The inverse of coord_trans_x/y: world x0 and x1 lie at the panel's left and right edges.
        Dim larghezza As Single = panel4.BackgroundImage.Width, altezza As Single = panel4.BackgroundImage.Height
        Dim x0 As Single = coord_trans_x(0), y0 As Single = coord_trans_y(0)
        Dim x1 As Single = coord_trans_x(larghezza), y1 As Single = coord_trans_y(altezza)
        For i As Integer = 0 To mappa.Objectives.Count - 1
            Dim obiettivo As Point3D = mappa.Objectives(i)
            Dim box As New PictureBox
            box.Name = "obj" & i.ToString
            box.Width = 10
            box.Height = 10
            box.BackColor = Color.Yellow
            Dim x As Integer = Round((obiettivo.X - x0) / (x1 - x0) * larghezza - box.Width / 2)
            Dim y As Integer = Round((obiettivo.Y - y0) / (y1 - y0) * altezza - box.Height / 2)
            box.Tag = x & "," & y
            box.Left = x * panel4.Tag
            box.Top = y * panel4.Tag
            AddHandler box.MouseDown, AddressOf obiettivoMouseDown
            panel4.Controls.Add(box)
            box.BringToFront()
        Next
    End Sub

    ''' <summary>
    ''' Opens the placement panel with the player's side (item 0) and the computer's (item 1), each
    ''' the nation's name, a space and its number, e.g. "GERMAN 4".
    ''' </summary>
    Sub btnNewMission_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If cboPlayer.SelectedIndex = -1 Or cboComputer.SelectedIndex = -1 Or mappe.SelectedIndex = -1 Then
            MsgBox("Select both nations and a map first...")
            Exit Sub
        End If
        panel1.Visible = False
        panel5.Visible = True
        panel5.BringToFront()
        Me.ControlBox = False
        fazione.Items.Clear()
        fazione.Items.Add(cboPlayer.SelectedItem & " " & (cboPlayer.SelectedIndex + 1).ToString)
        fazione.Items.Add(cboComputer.SelectedItem & " " & (cboComputer.SelectedIndex + 1).ToString)
        fazione.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Relists the units of the checked category for the newly chosen side; each handler acts
    ''' only for its checked button.
    ''' </summary>
    Sub FazioneSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Sel_artCheckedChanged(sel_art, e)
        Sel_motCheckedChanged(sel_mot, e)
        Sel_mecCheckedChanged(sel_mec, e)
        Sel_armLCheckedChanged(sel_armL, e)
        Sel_armMCheckedChanged(sel_armM, e)
        Sel_armHCheckedChanged(sel_armH, e)
        Sel_aerCheckedChanged(sel_aer, e)
        Sel_infCheckedChanged(sel_inf, e)
        Sel_parCheckedChanged(sel_par, e)
    End Sub

    Sub Sel_infCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then elenca_squadre(False)
    End Sub

    Sub Sel_parCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then elenca_squadre(True)
    End Sub

    ''' <summary>
    ''' As the vehicle categories, over the squads: paratroop squads (category 3) or the others. The
    ''' id is kept from its sixth character, as ElencoSelectedIndexChanged compares it.
    ''' </summary>
    Private Sub elenca_squadre(ByVal paracadutisti As Boolean)
        Dim squadre As New ArrayList
        For Each itype As EntityType In _squadtypes
            If itype.nation = fazione.SelectedItem.Substring(fazione.SelectedItem.Length - 1) And (itype.category = 3) = paracadutisti Then
                If Date.Compare(_date, itype.startdate) >= 0 AndAlso Date.Compare(_date, itype.enddate) <= 0 Then squadre.Add(itype.name + "," + itype.id)
            End If
        Next

        squadre.Sort()
        elenco.Items.Clear()
        icona.Image = Nothing
        tot_men.Text = 0
        supp_divisionale.Visible = False

        For Each item As String In squadre
            Dim tmp() As String = item.Split(",")
            elenco.Items.Add(tmp(0) + StrDup(100, " ") + "," + tmp(1).Substring(5))
        Next
    End Sub

    ''' <summary>
    ''' Opens the file the link names, beside the program. Mono does not open documents through
    ''' Process.Start, so there xdg-open is started with it.
    ''' </summary>
    Sub LinkLabel1LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        Dim documento As String = AppDomain.CurrentDomain.BaseDirectory & linkLabel1.Text
        If System.Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", """" & documento & """")
        Else
            System.Diagnostics.Process.Start(documento)
        End If
    End Sub

End Class
