' Handles placing units on the map panel. Selecting an entry in elenco finds its icon, shows it in
' icona and fills descrizione and tot_men. Dragging icona onto panel4 then creates a unit through
' crea_nuovo, and the drop reads descrizione at that moment, so the selection handler must run
' first. Mouse buttons on a placed unit select it and load its route entry into percorsi, drag it
' again, or remove it. Removal also removes its record from mezzi_simulati, its roster line and
' its LineShapes on canvas, and for roster_h it recomputes supp_div.
Imports System.IO
Imports Microsoft.VisualBasic.PowerPacks

Partial Class MainForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs when the unit list selection changes and gets the icon, the description and the crew
    ''' count for the chosen unit. If no icon file is found, icona is cleared and descrizione and
    ''' tot_men are left as they were.
    ''' </summary>
    Sub ElencoSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim descr() As String
        If elenco.SelectedIndex > -1 Then
            ' Items are comma-separated, with the display name first and the type id second; the
            ' id is the key for every icon file and type lookup below. An item with no comma skips
            ' the icon search, so the picture is cleared.
            descr = elenco.SelectedItem.split(",")
            Dim icon As Bitmap = Nothing
            Dim icon_text As String
            If descr.Length > 1 Then
                ' Candidates are tried in a fixed order and the first existing file wins: the
                ' mod's id_01.dds, then id(XXX)_01.dds where XXX is the first three characters of
                ' the faction text, then the same two names as .jpg in the program's icon folder,
                ' then the two .ebm descriptors.
                If System.IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & descr(1) & "_01.dds") Then
                    icon = DevIL.DevIL.LoadBitmap(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & descr(1) & "_01.dds")
                ElseIf System.IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & descr(1) & "(" & fazione.SelectedItem.substring(0, 3) + ")_01.dds") Then
                    icon = DevIL.DevIL.LoadBitmap(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & descr(1) & "(" & fazione.SelectedItem.substring(0, 3) + ")_01.dds")
                ElseIf System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "icon\" & descr(1) & "_01.jpg") Then
                    icon = DevIL.DevIL.LoadBitmap(System.AppDomain.CurrentDomain.BaseDirectory & "icon\" & descr(1) & "_01.jpg")
                ElseIf System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "icon\" & descr(1) & "(" & fazione.SelectedItem.substring(0, 3) + ")_01.jpg") Then
                    icon = DevIL.DevIL.LoadBitmap(System.AppDomain.CurrentDomain.BaseDirectory & "icon\" & descr(1) & "(" & fazione.SelectedItem.substring(0, 3) + ")_01.jpg")
                Else
                    ' With no image file present, a .ebm text file is read to get the image name
                    ' it refers to.
                    If System.IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & descr(1) & ".ebm") Then

                        Dim sr As StreamReader = New StreamReader(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & descr(1) & ".ebm")
                        Dim testo As String = sr.ReadToEnd
                        sr.Close()
                        ' Skipping six characters past the first "{frame" and searching again
                        ' moves to the second "{frame" block, and the next line starts the text
                        ' there.
                        icon_text = testo.Substring((testo.IndexOf("{frame") + 6))
                        icon_text = icon_text.Substring(icon_text.IndexOf("{frame"))
                        ' Cuts the block at its first closing brace, inclusive. If no brace is
                        ' found, IndexOf gives -1 and the result is an empty string.
                        icon_text = icon_text.Substring(0, icon_text.IndexOf("}") + 1)

                        ' In VB, comparing a string to Nothing with = is also true for an empty
                        ' string, so an empty block is skipped here.
                        If (icon_text = Nothing) Then
                        Else
                            icon_text = icon_text.Substring(icon_text.IndexOf(Chr(34)))
                            ' Drops the opening quote and the last five characters, leaving the
                            ' name ending in a dot so that dds or jpg can be appended. For
                            ' example, "unit.dds"} has 10 characters, and Substring(1, 4) gives
                            ' unit.
                            icon_text = icon_text.Substring(1, icon_text.Length - 6)
                            If System.IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & icon_text & "dds") Then
                                icon = DevIL.DevIL.LoadBitmap(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & icon_text & "dds")
                            ElseIf System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "icon\" & icon_text & "jpg") Then
                                icon = DevIL.DevIL.LoadBitmap(System.AppDomain.CurrentDomain.BaseDirectory & "icon\" & icon_text & "jpg")
                            End If
                        End If
                    ElseIf System.IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & descr(1) & "(" & fazione.SelectedItem.substring(0, 3) + ").ebm") Then
                        ' The faction-specific descriptor is read differently: only its third line
                        ' is used, and that line is expected to carry the quoted image name.
                        Dim file As String = _mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & descr(1) & "(" & fazione.SelectedItem.substring(0, 3) + ").ebm"

                        Dim sr As StreamReader = New StreamReader(file)
                        sr.ReadLine()
                        sr.ReadLine()
                        icon_text = sr.ReadLine
                        sr.Close()
                        ' ReadLine returns Nothing when the file has fewer than three lines, and
                        ' that case is skipped here, as is an empty line.
                        If (icon_text = Nothing) Then
                        Else

                            icon_text = icon_text.Substring(icon_text.IndexOf(Chr(34)))
                            icon_text = icon_text.Substring(1, icon_text.Length - 6)
                            If System.IO.File.Exists(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & icon_text & "dds") Then
                                icon = DevIL.DevIL.LoadBitmap(_mowfolder & "\mods\" & _active_mod & "\resource\interface\scene\unit_icon\" & icon_text & "dds")
                            ElseIf System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "icon\" & icon_text & "jpg") Then
                                icon = DevIL.DevIL.LoadBitmap(System.AppDomain.CurrentDomain.BaseDirectory & "icon\" & icon_text & "jpg")
                            End If
                        End If
                    End If
                End If
            End If
            ' descrizione is rebuilt only when an icon was found. Its order is faction, category,
            ' name, id, so the id is item 3 when a category box is checked. Panel4DragDrop relies
            ' on that index.
            If icon IsNot Nothing Then
                Dim tipo As Integer = 0
                icona.Image = icon
                descrizione.Clear()
                ' Takes the faction text up to its first space. The text must contain a space,
                ' because IndexOf returning -1 would make this Substring fail.
                descrizione.Add(fazione.SelectedItem.substring(0, fazione.SelectedItem.indexof(" ")))
                ' tipo 1 marks the two categories looked up in _squadtypes; every other category
                ' keeps tipo 0 and is looked up in vehicletypes.
                If sel_par.Checked Then
                    descrizione.Add(sel_par.Text)
                    tipo = 1
                ElseIf sel_inf.Checked = True Then
                    descrizione.Add(sel_inf.Text)
                    tipo = 1
                ElseIf sel_mot.Checked Then
                    descrizione.Add(sel_mot.Text)
                ElseIf sel_mec.Checked Then
                    descrizione.Add(sel_mec.Text)
                ElseIf sel_armL.Checked Then
                    descrizione.Add(sel_armL.Text)
                ElseIf sel_armM.Checked = True Then
                    descrizione.Add(sel_armM.Text)
                ElseIf sel_armH.Checked Then
                    descrizione.Add(sel_armH.Text)
                ElseIf sel_art.Checked = True Then
                    descrizione.Add(sel_art.Text)
                ElseIf sel_aer.Checked = True Then
                    descrizione.Add(sel_aer.Text)
                End If
                descrizione.Add(descr(0).TrimEnd())
                descrizione.Add(descr(1))
                ' The last character of the faction text is converted implicitly to the nation
                ' number, so a text ending in "2" gives 2, and that character must be a digit.
                Dim nation As Integer = fazione.SelectedItem.substring(fazione.SelectedItem.length - 1)
                Me.tot_men.Text = "0"
                If tipo = 0 Then
                    ' tot_men keeps "0" when no type of this nation has the id. The first match
                    ' wins.
                    For Each ntt As EntityType In Me.vehicletypes
                        If ntt.nation = nation Then
                            If ntt.type = descr(1) Then
                                Me.tot_men.Text = ntt.totmen
                                Exit For
                            End If
                        End If
                    Next
                End If
                If tipo = 1 Then
                    For Each sqt As EntityType In _squadtypes
                        If sqt.nation = nation Then
                            ' Squad ids are compared without their first five characters, so the
                            ' list id must equal the rest of the stored id.
                            If sqt.id.Substring(5) = descr(1) Then
                                Me.tot_men.Text = sqt.totmen
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' The divisional support control is offered only for the marconist id under the
                ' first faction in the list.
                If descr(1) = "marconist" And fazione.SelectedIndex = 0 Then
                    supp_divisionale.Visible = True
                Else
                    supp_divisionale.Visible = False
                End If
            Else
                icona.Image = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts a move drag that carries the icona PictureBox itself. Panel4DragDrop takes it out of
    ''' the data by its PictureBox type.
    ''' </summary>
    Sub IconaMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.icona.DoDragDrop(icona, DragDropEffects.Move)
    End Sub
    ''' <summary>
    ''' Accepts every drag entering the panel as a move. Checks on what may be placed happen only on
    ''' drop.
    ''' </summary>
    Sub Panel4DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        e.Effect = DragDropEffects.Move
    End Sub
    ''' <summary>
    ''' Creates a unit where the drag was released. Both the palette icon and placed units dragged
    ''' with the middle button arrive here.
    ''' </summary>
    Sub Panel4DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim punto As Point
        Dim picb As PictureBox
        ' supp_div is true while a Marconist is in roster_h. A second drop whose id (descrizione
        ' item 3) contains marconist is refused before anything is created.
        If supp_div Then
            If descrizione.Count > 3 Then
                If descrizione.Item(3).contains("marconist") Then
                    MsgBox("You can deploy only one Marconist Squad")
                    Exit Sub
                End If
            End If
        End If


        picb = e.Data.GetData(GetType(PictureBox))
        ' Drag coordinates are in screen space and must be converted to panel4 client coordinates
        ' before crea_nuovo positions the unit.
        punto = Me.panel4.PointToClient(New Point(e.X, e.Y))
        crea_nuovo(picb, punto)
        panel4.Refresh()
    End Sub
    ''' <summary>
    ''' sender is late-bound and is used as a placed unit control. Its Name links it to roster lines
    ''' and to field 5 of mezzi_simulati records.
    ''' </summary>
    Sub nuovoMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Ctrl+left adds a border to this unit without clearing the others, so several units can
        ' be marked. A plain left click clears all borders first.
        If e.Button = MouseButtons.Left And Control.ModifierKeys = Keys.Control Then
            sender.BorderStyle = BorderStyle.FixedSingle
        ElseIf e.Button = MouseButtons.Left Then
            For Each akt As Control In panel4.Controls
                If TypeOf akt Is PictureBox Then
                    Dim pic As PictureBox = CType(akt, PictureBox)
                    pic.BorderStyle = BorderStyle.None
                End If
            Next
            sender.BorderStyle = BorderStyle.FixedSingle
            ' percorsi is emptied and then gets at most one entry, field0:field5:field6:field7 of
            ' the matching record, so it always reflects only this unit.
            Me.percorsi.Clear()
            For num_vett As Integer = 0 To 1
                For idx As Integer = 0 To mezzi_simulati(num_vett).Count - 1
                    ' Records are semicolon-separated. Field 0 holds the side and route state,
                    ' field 5 the control name, fields 6 and 7 the values copied into percorsi,
                    ' and field 8 the names of drawn route lines.
                    Dim fields() As String = mezzi_simulati(num_vett)(idx).Split(";")
                    If sender.name = fields(5) Then
                        Me.percorsi.Add(fields(0) & ":" & fields(5) & ":" & fields(6).ToString & ":" & fields(7).ToString)
                        ' The integer 0 is converted to the string "0". A record whose field 0
                        ' starts with 0 enables the panel2 direction controls, and any other
                        ' record enables panel3, whichever list the record was found in.
                        If fields(0).StartsWith(0) Then
                            panel2.Enabled = True 'Il pannello dei movimenti veicolo pur essendo Disabiltato viene colorato
                            panel3.Enabled = False
                            ' A field 0 ending in "-" means no direction is set, so all eight
                            ' direction boxes of that side are unchecked.
                            If fields(0).EndsWith("-") Then
                                up0.Checked = False
                                ne0.Checked = False
                                right0.Checked = False
                                se0.Checked = False
                                down0.Checked = False
                                so0.Checked = False
                                left0.Checked = False
                                no0.Checked = False
                            End If
                        Else
                            panel2.Enabled = False
                            panel3.Enabled = True
                            If fields(0).EndsWith("-") Then
                                up1.Checked = False
                                ne1.Checked = False
                                right1.Checked = False
                                se1.Checked = False
                                down1.Checked = False
                                so1.Checked = False
                                left1.Checked = False
                                no1.Checked = False
                            End If
                        End If
                        Exit For
                    End If
                Next
                ' The inner Exit For leaves only the inner loop. This check stops the search of
                ' the second list once the unit was found in the first.
                If Me.percorsi.Count > 0 Then Exit For
            Next
        ElseIf e.Button = MouseButtons.Middle Then
            ' A middle-button press drags the unit itself, and Panel4DragDrop handles it like a
            ' new placement.
            sender.DoDragDrop(sender, DragDropEffects.Move)
        ElseIf e.Button = MouseButtons.Right Then

            ' The confirmation shows the Tag text after its first carriage return, so the Tag must
            ' contain one.
            If MsgBox(sender.Tag.substring(sender.Tag.indexof(Chr(13)) + 1) + Chr(13) + "Do you want remove this Unit?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' roster_h lines pair with mezzi_simulati(0), and roster_c lines with
                ' mezzi_simulati(1). Item field 1 must equal the control name.
                For Each istr As String In roster_h.Items
                    Dim elem() As String = istr.Split(",")
                    If elem(1) = sender.name Then
                        roster_h.Items.Remove(istr)
                        panel4.Controls.Remove(sender)
                        ' Each loop that removes an item leaves right after the Remove, so
                        ' enumeration never resumes over the changed collection.
                        For Each riga As String In mezzi_simulati(0)
                            Dim fields() As String = riga.Split(";")
                            If fields(5) = sender.name Then
                                mezzi_simulati(0).Remove(riga)
                                ' Field 8 holds either one LineShape name, or a list joined with
                                ' "#" whose first element is skipped and whose other elements are
                                ' name:data pairs. For example, x#L1:a#L2:b removes shapes L1 and
                                ' L2.
                                If fields.Length > 8 Then
                                    Dim lines() As String = Nothing
                                    If fields(8).Contains("#") Then
                                        lines = fields(8).Split("#")
                                        For m As Integer = 1 To lines.Length - 1
                                            Dim lineparts() As String = lines(m).Split(":")
                                            For Each shape As LineShape In canvas.Shapes
                                                If shape.Name = lineparts(0) Then
                                                    canvas.Shapes.Remove(shape)
                                                    Exit For
                                                End If
                                            Next
                                        Next
                                    Else
                                        For Each shape As LineShape In canvas.Shapes
                                            If shape.Name = fields(8) Then
                                                canvas.Shapes.Remove(shape)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                                ' A shape keyed by the unit name plus "F" is removed as well. This
                                ' is done only on the roster_h side.
                                If canvas.Shapes.ContainsKey(fields(5) & "F") Then
                                    canvas.Shapes.RemoveAt(canvas.Shapes.IndexOfKey(fields(5) & "F"))
                                End If
                                Exit For
                            End If
                        Next
                        ' supp_div is recomputed from the remaining roster_h lines containing
                        ' Marconist, so removing the only Marconist allows a new one to be
                        ' deployed and re-enables supp_divisionale.
                        supp_div = False
                        supp_divisionale.Enabled = True
                        For Each datoh As String In roster_h.Items
                            If datoh.Contains("Marconist") Then
                                supp_div = True
                                supp_divisionale.Enabled = False
                            End If
                        Next
                        ' Leaving here keeps roster_c from being searched once the unit was found
                        ' in roster_h.
                        Exit Sub
                    End If
                Next
                ' Runs only when the unit was not in roster_h. It removes the unit's roster_c
                ' line, control, mezzi_simulati(1) record and route lines, but leaves supp_div
                ' unchanged.
                For Each ista As String In roster_c.Items
                    Dim elem() As String = ista.Split(",")
                    If elem(1) = sender.name Then
                        roster_c.Items.Remove(ista)
                        panel4.Controls.Remove(sender)
                        For Each riga As String In mezzi_simulati(1)
                            Dim fields() As String = riga.Split(";")
                            If fields(5) = sender.name Then
                                mezzi_simulati(1).Remove(riga)
                                If fields.Length > 8 Then
                                    Dim lines() As String = Nothing
                                    If fields(8).Contains("#") Then
                                        lines = fields(8).Split("#")
                                        For v As Integer = 1 To lines.Length - 1
                                            Dim lineparts() As String = lines(v).Split(":")
                                            For Each shape As LineShape In canvas.Shapes
                                                If shape.Name = lineparts(0) Then
                                                    canvas.Shapes.Remove(shape)
                                                    Exit For
                                                End If
                                            Next
                                        Next
                                    Else
                                        For Each shape As LineShape In canvas.Shapes
                                            If shape.Name = fields(8) Then
                                                canvas.Shapes.Remove(shape)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                                Exit For
                            End If
                        Next
                        Exit Sub
                    End If
                Next
            End If
        End If

    End Sub
End Class
