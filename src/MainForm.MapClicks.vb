' Handles mouse-down on the map panel and double-clicks on path lines. Left-clicks draw waypoint
' segments for the selected unit, right-clicks place a new unit, and the middle button with Shift
' or Ctrl changes the zoom. Unit records are ";"-separated strings in the two mezzi_simulati
' lists: field 5 is the control name, fields 6 and 7 are unscaled map coordinates, and field 8 is
' an optional "#"-separated path. Field 0 of each path entry after the first names a LineShape on
' canvas. Every position is multiplied by panel4.Tag, the zoom factor from 1 to 3, so stored
' coordinates stay unscaled.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports DevIL
Imports Microsoft.VisualBasic.PowerPacks

Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub Panel4MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' ModifierKeys must equal Shift exactly, so this branch only swallows a plain Shift+left
        ' click and keeps it out of the path-drawing branch below.
        If e.Button = MouseButtons.Left And Control.ModifierKeys = Keys.Shift Then
            ' nop
        ElseIf e.Button = MouseButtons.Left And percorsi.Count > 0 Then ' creazione percorso waypoint ******************** 

            ' trovo allievo attivo
            For Each c As Control In panel4.Controls
                If TypeOf c Is PictureBox Then
                    Dim pic As PictureBox = CType(c, PictureBox)

                    ' A raised border marks the selected unit, and only the first such PictureBox
                    ' gets a segment because of the Exit For.
                    If pic.BorderStyle > 0 Then
                        ' controll sullo spostamento waypoint del mezzo
                        For index = 0 To 1
                            For i As Integer = 0 To mezzi_simulati(index).Count - 1
                                Dim mezzo() As String = mezzi_simulati(index).Item(i).Split(";")
                                ' A record with more than nine fields already carries a waypoint
                                ' path. A second path is refused until the double-click handler
                                ' strips it back to eight fields.
                                If mezzo.Length > 9 Then
                                    If mezzo(5) = pic.Name Then
                                        MsgBox("Delete first the waypoint path...")
                                        pic.BorderStyle = BorderStyle.None
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Next

                        ' aggiunta percorso
                        Dim linea As New LineShape
                        Dim inizio() As String = percorsi(0).split(":")
                        ' The segment is named after field 1 of the first percorsi entry plus the
                        ' current entry count. This gives each segment of one path a different key
                        ' for canvas.Shapes.IndexOfKey.
                        linea.Name = inizio(1) & percorsi.Count.ToString
                        linea.Parent = canvas
                        linea.BorderWidth = 2
                        Dim posizione() As String = percorsi.Item(percorsi.Count - 1).split(":")
                        ' With only one entry, its coordinates sit one field later, at 2 and 3
                        ' instead of 1 and 2. For example, at Tag 2 a stored x of 50 becomes a
                        ' start x of 100. The end point is the raw click position, which is
                        ' already in zoomed panel pixels.
                        linea.StartPoint = New Point(posizione(1 + IIf(percorsi.Count = 1, 1, 0)) * panel4.Tag, posizione(2 + IIf(percorsi.Count = 1, 1, 0)) * panel4.Tag)
                        linea.EndPoint = New Point(e.X, e.Y)

                        ' The first character of percorsi(0) picks the colour: "0" gives blue,
                        ' anything else gives red.
                        If percorsi(0).substring(0, 1) = 0 Then ' percorso esclusivo sto+san in un waypoint
                            linea.BorderColor = Color.Blue
                        Else ' percorso manovra
                            linea.BorderColor = Color.Red
                        End If

                        AddHandler linea.MouseDoubleClick, AddressOf lineaMouseDoubleClick
                        AddHandler linea.MouseClick, AddressOf lineaMouseClick

                        pic.BringToFront()
                        ' The unit and the panel are brought to the front after the line is made,
                        ' so the new segment does not cover the unit's icon.
                        sender.BringToFront()

                        traccio = True
                        Exit For
                    End If
                End If
            Next

            ' inserimento truppe qua ************
        ElseIf e.Button = MouseButtons.Right Then
            If icona.Image IsNot Nothing Then
                If supp_div Then
                    ' The Marconist limit applies only when supp_div is set and descrizione has a
                    ' fourth entry. Any text containing "marconist" there blocks the placement.
                    If descrizione.Count > 3 Then
                        If descrizione(3).contains("marconist") Then
                            MsgBox("You can deploy only one Marconist Squad")
                            Exit Sub
                        End If
                    End If
                End If
                Dim p As Point
                ' The click point is passed to crea_nuovo unscaled, in current zoomed panel
                ' pixels.
                p = (New Point(e.X, e.Y))
                crea_nuovo(icona, p)
            End If
        ElseIf e.Button = MouseButtons.Middle And Control.ModifierKeys = Keys.Shift Then ' aumento zoom **************
            ' The zoom is capped at 3. The panel is hidden and DoEvents runs so the resize and the
            ' repositioning of every child are not drawn step by step.
            If panel4.Tag < 3 Then
                panel4.Tag += 1
                panel4.Visible = False
                Application.DoEvents()
                panel4.Width = panel4.BackgroundImage.Width * panel4.Tag
                panel4.Height = panel4.BackgroundImage.Height * panel4.Tag

                Dim ctrl As PictureBox = Nothing
                ' mezzi
                For index = 0 To 1
                    For i As Integer = 0 To mezzi_simulati(index).Count - 1
                        Dim mezzo() As String = mezzi_simulati(index).Item(i).Split(";")
                        Dim c() As Control = panel4.Controls.Find(mezzo(5), True)
                        If c.Length > 0 Then
                            ctrl = CType(c(0), PictureBox)
                            ' Each icon is centred on its scaled map position. For example, at Tag
                            ' 2 with field 6 at 100 and a width of 32, Left becomes 200 - 16 =
                            ' 184.
                            ctrl.Left = (mezzo(6) * panel4.Tag) - (ctrl.Width / 2)
                            ctrl.Top = (mezzo(7) * panel4.Tag) - (ctrl.Height / 2)
                            faccia(mezzo)

                            ' ricampiono i waypoint
                            If mezzo.Length > 9 Then
                                If mezzo(8).Contains("#") Then
                                    Dim waypoints() As String = mezzo(8).Split("#")
                                    ' Segment j runs from waypoint j-1 to waypoint j. The first
                                    ' waypoint has the extra leading field, so its coordinates are
                                    ' read one index later.
                                    For j As Integer = 1 To waypoints.Length - 1
                                        Dim posizione_prec() As String = waypoints(j - 1).Split(":")
                                        Dim posizione() As String = waypoints(j).Split(":")
                                        ' The line is looked up by key. If field 0 of a waypoint
                                        ' names no shape, IndexOfKey returns -1 and the indexer
                                        ' fails.
                                        Dim l As LineShape = CType(canvas.Shapes(canvas.Shapes.IndexOfKey(posizione(0))), LineShape)
                                        l.StartPoint = New Point(posizione_prec(1 + IIf(j = 1, 1, 0)) * panel4.Tag, posizione_prec(2 + IIf(j = 1, 1, 0)) * panel4.Tag)
                                        l.EndPoint = New Point(posizione(1) * panel4.Tag, posizione(2) * panel4.Tag)
                                    Next
                                End If
                            End If
                        End If
                    Next
                Next

                ' ricampiono gli obiettivi
                For i As Integer = 0 To _mapmanager._maps(_mappabloccata).objectives.count - 1
                    ' Objective markers are expected to be named obj0 to objN-1. Each one keeps
                    ' its unscaled "x,y" position in Tag, parsed around the first comma.
                    Dim c2() As Control = panel4.Controls.Find("obj" & i.ToString, True)
                    ctrl = CType(c2(0), PictureBox)
                    ' CInt rounds the scaled value. Because the stored coordinate is used,
                    ' repeated zooming does not build up error.
                    ctrl.Left = CInt(ctrl.Tag.substring(0, ctrl.Tag.indexof(",")) * panel4.Tag)
                    ctrl.Top = CInt(ctrl.Tag.substring(ctrl.Tag.indexof(",") + 1) * panel4.Tag)
                Next

                panel4.Visible = True
            End If
        ElseIf e.Button = MouseButtons.Middle And Control.ModifierKeys = Keys.Control Then
            ' The zoom-out floor is 1. Apart from the decrement, this branch repeats the zoom-in
            ' repositioning exactly, so any change to one branch must also be made in the other.
            If panel4.Tag > 1 Then
                panel4.Tag -= 1
                panel4.Visible = False
                Application.DoEvents()
                panel4.Width = panel4.BackgroundImage.Width * panel4.Tag
                panel4.Height = panel4.BackgroundImage.Height * panel4.Tag
                Dim ctrl As PictureBox = Nothing
                ' mezzi
                For index = 0 To 1
                    For i As Integer = 0 To mezzi_simulati(index).Count - 1
                        Dim mezzo() As String = mezzi_simulati(index).Item(i).Split(";")
                        Dim c() As Control = panel4.Controls.Find(mezzo(5), True)
                        If c.Length > 0 Then
                            ctrl = CType(c(0), PictureBox)
                            ctrl.Left = (mezzo(6) * panel4.Tag) - (ctrl.Width / 2)
                            ctrl.Top = (mezzo(7) * panel4.Tag) - (ctrl.Height / 2)
                            faccia(mezzo)

                            ' ricampiono i waypoint
                            If mezzo.Length > 9 Then
                                If mezzo(8).Contains("#") Then
                                    Dim waypoints() As String = mezzo(8).Split("#")
                                    For j As Integer = 1 To waypoints.Length - 1
                                        Dim posizione_prec() As String = waypoints(j - 1).Split(":")
                                        Dim posizione() As String = waypoints(j).Split(":")
                                        Dim l As LineShape = CType(canvas.Shapes(canvas.Shapes.IndexOfKey(posizione(0))), LineShape)
                                        l.StartPoint = New Point(posizione_prec(1 + IIf(j = 1, 1, 0)) * panel4.Tag, posizione_prec(2 + IIf(j = 1, 1, 0)) * panel4.Tag)
                                        l.EndPoint = New Point(posizione(1) * panel4.Tag, posizione(2) * panel4.Tag)
                                    Next
                                End If
                            End If
                        End If
                    Next
                Next
                For i As Integer = 0 To _mapmanager._maps(_mappabloccata).objectives.count - 1
                    Dim c2() As Control = panel4.Controls.Find("obj" & i.ToString, True)
                    ctrl = CType(c2(0), PictureBox)
                    ctrl.Left = CInt(ctrl.Tag.substring(0, ctrl.Tag.indexof(",")) * panel4.Tag)
                    ctrl.Top = CInt(ctrl.Tag.substring(ctrl.Tag.indexof(",") + 1) * panel4.Tag)
                Next
                panel4.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The clicked line's Name is matched by substring against each record's path field. The first
    ''' record that contains it is changed, and the handler then exits.
    ''' </summary>
    Public Sub lineaMouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        For index = 0 To 1
            For i As Integer = 0 To mezzi_simulati(index).Count - 1
                Dim mezzo() As String = mezzi_simulati(index).Item(i).Split(";")
                If mezzo.Length > 9 Then
                    If mezzo(8).Contains(sender.Name) Then
                        If mezzo(8).Contains("#") Then
                            ' A path made of several waypoints can only be removed whole, and only
                            ' after Yes is chosen. Choosing No leaves the record and the lines
                            ' untouched.
                            If MsgBox("ALL path is deleted.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                Dim waypoints() As String = mezzo(8).Split("#")
                                For j As Integer = 1 To waypoints.Length - 1
                                    Dim posizione() As String = waypoints(j).Split(":")
                                    ' Lines are removed from waypoint 1 onward, because waypoint 0
                                    ' is the start and has no segment.
                                    canvas.Shapes.RemoveAt(canvas.Shapes.IndexOfKey(posizione(0)))
                                Next
                            Else
                                Exit Sub
                            End If
                        End If
                        ' The record is rebuilt from fields 0 to 7 only. This drops the path, and
                        ' the eight-field result lets the left-click branch accept a new path.
                        mezzi_simulati(index).Item(i) = Nothing
                        For j As Integer = 0 To 6
                            mezzi_simulati(index).Item(i) += mezzo(j) & ";"
                        Next
                        mezzi_simulati(index).Item(i) += mezzo(7)
                        ' Removing the clicked shape also covers a path with no "#", where only
                        ' this single segment exists.
                        canvas.Shapes.Remove(CType(sender, Microsoft.VisualBasic.PowerPacks.Shape))
                        Exit Sub
                    End If
                End If
            Next
        Next
    End Sub

    End Class
