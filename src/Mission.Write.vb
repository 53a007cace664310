Partial Friend Class Mission
    Inherits FileHandler
    ''' <summary>
    ''' Fills FileArray with the whole scenario script in a fixed order. First come the environment
    ''' and helpers (events, zones, support, tasks, camera, triggers). Then "block1" holds the
    ''' entities, tags, links, inventories and brains, and "block2" holds the waypoints, players and
    ''' squads, before the file is written. wp_path, ctr2 and the ids handed out by
    ''' _entitymanager.prossimo carry over between sections, so the sections cannot be reordered
    ''' without moving those counters too.
    ''' </summary>
    Public Sub WriteMission()
        ' meteo goes through CStr and sits after "spc/" inside quotes, so whatever the field holds
        ' becomes the environment name. Every later line is appended to FileArray in the order it
        ' is written, and nothing reorders the list afterwards, so the block order of the script
        ' is exactly the order of these Add calls.
        FileArray.Add(vbTab & "{Environment " & Chr(34) & "spc/" & CStr(meteo) & Chr(34) & "}")
        ' Helpers holds the events, zones, reinforcements, tasks, cameras and triggers written
        ' below, up to the "block1" marker line.
        FileArray.Add(vbTab & "{Helpers")
        ' The start trigger sets "ritardo" with a delay of 10. defeat_strat and victoria_strat
        ' both require it, so neither can end the mission before then.
        FileArray.Add(vbTab & vbTab & "{event " & Chr(34) & "ritardo" & Chr(34) & "}")
        ' The artillery and airstrike events are declared only for the checked boxes. The
        ' supp_aer, libero, ordina and supp_art triggers further down depend on supp_div alone,
        ' whichever boxes are checked.
        If supp_div = True Then
            If MainForm.div_supp_art.Checked = True Then FileArray.Add(vbTab & vbTab & "{event " & Chr(34) & "artillery" & Chr(34) & "}")
            If MainForm.div_supp_air.Checked = True Then FileArray.Add(vbTab & vbTab & "{event " & Chr(34) & "airstrike" & Chr(34) & "}")
        End If

        ' Set inside the aircraft loop near the end, to 2 for side-0 entities and 1 for all
        ' others, and read by the enemies entry of the same iteration. Between iterations it keeps
        ' the last entity's value.
        Dim part_dominante As Integer
        ' k indexes the squads in both the zone pass and the block2 waypoint pass; ox walks the
        ' squads when the player-1 out_ zone is written.
        Dim k, ox As Integer
        ' Receives the "#"-separated elements of _percorso(8) for each squad in the zone pass. Its
        ' Length decides how many ids the squad takes.
        Dim nameArr As String()
        ' o serves first the search for player 0's out_ zone and then the task loop; each For
        ' starts it again from 0.
        Dim o As Integer
        ' Reused for every path point written in block2. Only X and Y are filled, each time just
        ' before the position line that prints them.
        Dim punto_meta As New System.Drawing.PointF
        ' Integer locals start at 0, and ctr is not touched before the victoria_tact section,
        ' where it numbers the expression and then the terms.
        Dim ctr As Integer
        ' Per-side counters of aircraft entities, raised in the fighter and bomber branches of the
        ' aircraft loop.
        Dim prev_thc0, prev_thc1 As Integer

        Dim coord_obj As Point3D
        ' Objective i becomes zone "obj"+i. The same index later names task "t"+i, the "pointer"+i
        ' entity, the PL/IA/neutral flag tags and the Objectives/obj triggers, so _objectives has
        ' to keep its order for the whole method.
        For i As Integer = 0 To _objectives.Count - 1
            ' One circle per objective in _objectives order, so zone obj0 belongs to the first
            ' objective, obj1 to the second, and so on.
            FileArray.Add(StrDup(2, vbTab) & "{zone " & Chr(34) & "circle" & Chr(34))
            ' Items of _objectives are read as Point3D here and also expose description, pointer,
            ' x and y elsewhere in this method.
            coord_obj = _objectives.Item(i)
            ' Objective zones keep the objective's Z, while squad zones below write 0. Each
            ' coordinate goes through Local.FloatToString before it is joined into the line.
            FileArray.Add(StrDup(3, vbTab) & "{position " & Local.FloatToString(coord_obj.X).ToString & " " & Local.FloatToString(coord_obj.Y).ToString & " " & Local.FloatToString(coord_obj.Z).ToString & "}")
            FileArray.Add(StrDup(3, vbTab) & "{Name " & Chr(34) & "obj" & i.ToString & Chr(34) & "}")
            ' PL_capt, IA_capt, Objectives/obj and Objectives/objAI all test for humans inside
            ' this 400-unit circle, so changing the radius changes how close a side must come to
            ' take or hold an objective.
            FileArray.Add(StrDup(3, vbTab) & "{Radius 400.0}")
            FileArray.Add(StrDup(2, vbTab) & "}")


        Next
        ' Count and delay go into the script exactly as typed in the form's text boxes.
        If supp_div = True Then
            ' A single reinforcements block, written only when supp_div is set, holding one entry
            ' for each checked support box.
            FileArray.Add(StrDup(2, vbTab) & "{reinforcements")
            FileArray.Add(StrDup(3, vbTab) & "{scoreTotal 0}")
            FileArray.Add(StrDup(3, vbTab) & "{scoreCurrent 0}")
            If MainForm.div_supp_art.Checked = True Then
                ' The quoted names support_artillery and support_airstrike are the names that the
                ' libero trigger hides and the ordina trigger shows, so they must stay spelled the
                ' same in both places.
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "support_artillery" & Chr(34))
                ' Entries start hidden. Only ordina's show action makes them visible, and libero
                ' hides them again when its expression holds.
                FileArray.Add(StrDup(4, vbTab) & "{state hidden}")
                FileArray.Add(StrDup(4, vbTab) & "{text " & Chr(34) & Chr(34) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{image artillery}")
                FileArray.Add(StrDup(4, vbTab) & "{hint " & Chr(34) & Chr(34) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{count " & MainForm.div_supp_art_num.Text.ToString & "}")
                FileArray.Add(StrDup(4, vbTab) & "{score 0}")
                FileArray.Add(StrDup(4, vbTab) & "{delay " & MainForm.div_supp_art_time.Text.ToString & "}")
                ' eventStart names the same event that term 2 of supp_art waits for; supp_art
                ' resets the event after it fires, so each call from the entry drives one barrage.
                FileArray.Add(StrDup(4, vbTab) & "{eventStart " & Chr(34) & "artillery" & Chr(34) & "}")
                ' Both support entries point at waypoint "1000". The waypoint block writes it at
                ' the map origin only when supp_div is set.
                FileArray.Add(StrDup(4, vbTab) & "{waypoint " & Chr(34) & "1000" & Chr(34) & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
            End If
            If MainForm.div_supp_air.Checked = True Then
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "support_airstrike" & Chr(34))
                FileArray.Add(StrDup(4, vbTab) & "{state hidden}")
                FileArray.Add(StrDup(4, vbTab) & "{text " & Chr(34) & Chr(34) & "}")
                ' The airstrike entry uses image air_bomb where the artillery entry uses
                ' artillery; the other fields follow the same pattern, read from the air text
                ' boxes.
                FileArray.Add(StrDup(4, vbTab) & "{image air_bomb}")
                FileArray.Add(StrDup(4, vbTab) & "{hint " & Chr(34) & Chr(34) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{count " & MainForm.div_supp_air_num.Text.ToString & "}")
                FileArray.Add(StrDup(4, vbTab) & "{score 0}")
                FileArray.Add(StrDup(4, vbTab) & "{delay " & MainForm.div_supp_air_time.Text.ToString & "}")
                ' Ties this entry to the airstrike event, which term 2 of supp_aer tests and which
                ' that trigger resets once the attack loop has run.
                FileArray.Add(StrDup(4, vbTab) & "{eventStart " & Chr(34) & "airstrike" & Chr(34) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{waypoint " & Chr(34) & "1000" & Chr(34) & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
            End If
            ' Closes reinforcements. If neither box is checked, a reinforcements block holding
            ' only the two zero scores is still written.
            FileArray.Add(StrDup(2, vbTab) & "}")
        End If
        ' Squad ids start after the ids taken by both players' own waypoints, so 3 + 2 waypoints
        ' make the first squad id 5. The waypoint pass sets the same base again. Each squad has to
        ' advance wp_path the same way in both passes for zone "obj"+N and waypoint N to name the
        ' same place.
        wp_path = (_waypoints(0).Count) + (_waypoints(1).Count)
        ' Squads without _percorso take no id in this pass.
        For k = 0 To _squadmanager.getCount() - 1
            ' The squad is read through getSquad(k), while its _waypoint is stored through
            ' _squadmanager._squads(k) with the same index.
            Dim squads As Squad
            squads = _squadmanager.getSquad(k)
            ' A squad whose _percorso is Nothing neither writes a zone nor moves wp_path, and
            ' block2 skips it under the same test, so both passes stay in step over such squads.
            If squads._percorso IsNot Nothing Then

                ' The second character of the squad name is a type digit. Comparing that
                ' one-character string with 6 converts it to a number at run time, so a non-digit
                ' there throws InvalidCastException. Type-6 squads get no zone here; they only
                ' reserve two ids, the path point and the exit point written in the waypoint pass.
                If squads._name.Substring(1, 1) = 6 Then
                    ' The first reserved id becomes the squad's _waypoint. Block2 writes the path
                    ' point under this id and the exit point under the next one.
                    _squadmanager._squads(k)._waypoint = wp_path
                    ' With wp_path at 5 the squad takes ids 5 and 6 and the next squad starts at
                    ' 7, which matches the two separate increments block2 makes for this type.
                    wp_path = wp_path + 2
                    Continue For

                ElseIf squads._percorso.Length > 9 Then

                    't7(paracadutisti):names(t7):960154.17:-2163418.87#156424.68:-2227931.14:274.19#251058.38:-2225788.08:0#175111.14:-2111718.61:0#199081.33:-1936864.73:0


                    nameArr = squads._percorso(8).Split("#")
                    ' Only paratroop and type-7 squads get a zone here; the other long paths just
                    ' reserve ids.
                    If (squads._name.Contains("paratroop") = False) And (squads._name.Substring(1, 1) <> 7) Then
                        ' In VB True is -1, so -(nameArr.Length = 1) is 1 for a one-element path
                        ' and 0 otherwise, and "1 And" keeps just that bit. The step is Length - 1
                        ' but never below 1: a 4-element path steps 3 and a 1-element path steps
                        ' 1.
                        wp_path = wp_path + (nameArr.Length - 1 + (1 And -(nameArr.Length = 1)))

                    Else

                        ' _percorso holds strings, and comparing with -1 converts field 9 to a
                        ' number. -1 marks a path not tied to an objective pointer. Any other
                        ' value is matched against objective pointers in the drop triggers and the
                        ' placement code.
                        If squads._percorso(9) = -1 And (nameArr.Length > 1) Then
                            ' posA receives the ":"-separated fields of the one path element
                            ' chosen on the next lines.
                            Dim posA As String()

                            ' The same True-is-minus-one trick picks the element. Names containing
                            ' "paratroop" use 1 - 1 = element 0 and the rest use element 1. Type-7
                            ' squads are then moved to the last element on the next line.
                            posA = nameArr(1 - (1 And -(squads._name.Contains("paratroop")))).Split(":")
                            If squads._name.Substring(1, 1) = 7 Then posA = nameArr(nameArr.Length - 1).Split(":")

                            ' The zone is named after the id the squad takes, which is the name
                            ' the drop trigger builds from "obj" plus _waypoint.
                            FileArray.Add(StrDup(2, vbTab) & "{zone " & Chr(34) & "circle" & Chr(34))
                            ' The field offsets follow the element picked above. Paratroop names
                            ' read fields 2 and 3, the others fields 1 and 2, and both go through
                            ' coord_trans_x/coord_trans_y. CSng throws InvalidCastException on a
                            ' field that is not a number.
                            FileArray.Add(StrDup(3, vbTab) & "{position " & Local.FloatToString(coord_trans_x(StringToFloat(posA(1 + (1 And -(squads._name.Contains("paratroop"))))))).ToString & " " & Local.FloatToString(coord_trans_y(StringToFloat(posA(2 + (1 And -(squads._name.Contains("paratroop"))))))).ToString & " 0}")
                            ' wp_path is read here before it is advanced, so the zone carries the
                            ' squad's first id and _waypoint below gets the same number.
                            FileArray.Add(StrDup(3, vbTab) & "{Name " & Chr(34) & "obj" & wp_path.ToString & Chr(34) & "}")
                            ' Type-7 squads get a 20-unit zone, all others 400.
                            If squads._name.Substring(1, 1) = 7 Then
                                FileArray.Add(StrDup(3, vbTab) & "{Radius 20.0}")
                            Else
                                FileArray.Add(StrDup(3, vbTab) & "{Radius 400.0}")
                            End If
                            FileArray.Add(StrDup(2, vbTab) & "}")
                            ' _waypoint keeps the squad's first id. The drop triggers use it for
                            ' the drop zone and the squad's start waypoint, and _waypoint - 2 for
                            ' the transport.
                            _squadmanager._squads(k)._waypoint = wp_path
                            ' Advances by one id for each element after the first, the number of
                            ' chained waypoints block2 writes for such a path. Four elements
                            ' starting at 5 use 5, 6 and 7, and the next squad starts at 8.
                            wp_path = wp_path + (nameArr.Length - 1)

                        ElseIf (squads._percorso(9) <> -1 And (nameArr.Length > 1)) Then
                            ' This branch writes the same zone, radius and _waypoint as the branch
                            ' above; only the test on _percorso(9) differs, so both branches
                            ' produce identical output and the same id advance.
                            Dim posA As String()
                            posA = nameArr(1 - (1 And -(squads._name.Contains("paratroop")))).Split(":")
                            If squads._name.Substring(1, 1) = 7 Then posA = nameArr(nameArr.Length - 1).Split(":")

                            FileArray.Add(StrDup(2, vbTab) & "{zone " & Chr(34) & "circle" & Chr(34))
                            FileArray.Add(StrDup(3, vbTab) & "{position " & Local.FloatToString(coord_trans_x(StringToFloat(posA(1 + (1 And -(squads._name.Contains("paratroop"))))))).ToString & " " & Local.FloatToString(coord_trans_y(StringToFloat(posA(2 + (1 And -(squads._name.Contains("paratroop"))))))).ToString & " 0}")
                            FileArray.Add(StrDup(3, vbTab) & "{Name " & Chr(34) & "obj" & wp_path.ToString & Chr(34) & "}")
                            If squads._name.Substring(1, 1) = 7 Then
                                FileArray.Add(StrDup(3, vbTab) & "{Radius 20.0}")
                            Else
                                FileArray.Add(StrDup(3, vbTab) & "{Radius 400.0}")
                            End If
                            FileArray.Add(StrDup(2, vbTab) & "}")
                            ' Stored for the drop triggers and the transport start in the same way
                            ' as in the pointer-less branch.
                            _squadmanager._squads(k)._waypoint = wp_path
                            ' The same advance of Length - 1 ids as in the pointer-less branch, so
                            ' block2 can write the same number of waypoints for either kind.
                            wp_path = wp_path + (nameArr.Length - 1)

                        Else
                            ' Single-element paths use fields 6 and 7 of _percorso as the point
                            ' and reserve two ids.
                            FileArray.Add(StrDup(2, vbTab) & "{zone " & Chr(34) & "circle" & Chr(34))
                            ' StringToFloat converts each of the two fields before coord_trans_x
                            ' and coord_trans_y are applied; a field that is not a number stops
                            ' the method here.
                            FileArray.Add(StrDup(3, vbTab) & "{position " & Local.FloatToString(coord_trans_x(StringToFloat(squads._percorso(6)))).ToString & " " & Local.FloatToString(coord_trans_y(StringToFloat(squads._percorso(7)))).ToString & " 0}")
                            FileArray.Add(StrDup(3, vbTab) & "{Name " & Chr(34) & "obj" & wp_path.ToString & Chr(34) & "}")
                            ' A single-element path always gets the 400-unit radius, type-7 squads
                            ' included, since the 20-unit case exists only in the multi-element
                            ' branches.
                            FileArray.Add(StrDup(3, vbTab) & "{Radius 400.0}")
                            FileArray.Add(StrDup(2, vbTab) & "}")
                            ' Only this branch reserves ids for a one-element path. A squad
                            ' starting at 5 keeps 5 as its _waypoint and leaves the next squad at
                            ' 7.
                            _squadmanager._squads(k)._waypoint = wp_path
                            wp_path = wp_path + 2
                        End If

                    End If

                End If

            End If

        Next
        ' Writes one "out_" zone per side at height 100, at the transport's position moved one map
        ' width across. The "out" triggers switch a transport off near its side's zone. For player
        ' 0 only the first paratroop squad is used.
        If para Then
            ' Squads are searched in list order, so the first player-0 paratroop squad in the list
            ' decides where out_0 goes.
            For o = 0 To _squadmanager._squads.Count - 1
                ' VB's And evaluates both sides, so _player.index is read for every squad in the
                ' list, not only for paratroop ones; each squad needs a _player here.
                If _squadmanager._squads(o)._name.contains("paratroop") And _squadmanager._squads(o)._player.index = 0 Then
                    Dim orig_X, orig_Y As Single
                    ' A matching squad must have a _transport; its X and Y are the starting point
                    ' for the shift computed below.
                    orig_X = _squadmanager._squads(o)._transport.Position.X
                    orig_Y = _squadmanager._squads(o)._transport.Position.Y
                    Dim mappa_X, mappa_Y As Single
                    Dim coord_X, coord_Y As Single
                    ' The width is the sum of the absolute bounds, so -2000 and 2000 give 4000.
                    mappa_X = Math.Abs(_map._bounds(0)) + Math.Abs(_map._bounds(2))
                    ' The same sum for the Y bounds, which are indexes 1 and 3 of _map._bounds.
                    mappa_Y = Math.Abs(_map._bounds(1)) + Math.Abs(_map._bounds(3))
                    FileArray.Add(StrDup(2, vbTab) & "{zone " & Chr(34) & "circle" & Chr(34))
                    ' VB does Single And Boolean on whole numbers, with True as all bits set, so
                    ' each term is either the rounded map width or 0. The point moves one map
                    ' width toward the other sign. With bounds -2000 and 2000 the width is 4000,
                    ' so x = -1500 becomes 2500 and x = 1500 becomes -2500. The next line does the
                    ' same for Y.
                    coord_X = orig_X + (mappa_X And (orig_X < 0)) + (-mappa_X And (orig_X >= 0))
                    coord_Y = orig_Y + (mappa_Y And (orig_Y < 0)) + (-mappa_Y And (orig_Y >= 0))
                    ' Z is fixed at 100 rather than taken from the transport's own position.
                    FileArray.Add(StrDup(3, vbTab) & "{position " & Local.FloatToString(coord_X).ToString & " " & Local.FloatToString(coord_Y).ToString & " 100}")
                    ' The out trigger of each transport looks for "out_" plus its side index, so
                    ' this name has to match index 0.
                    FileArray.Add(StrDup(3, vbTab) & "{Name " & Chr(34) & "out_0" & Chr(34) & "}")
                    FileArray.Add(StrDup(3, vbTab) & "{Radius 100.0}")
                    FileArray.Add(StrDup(2, vbTab) & "}")
                    ' Stops after the first match, so a side with several paratroop squads still
                    ' gets a single out_0 zone.
                    Exit For
                End If
            Next

            ' This loop has no Exit For, so every player-1 paratroop squad writes its own zone,
            ' each named out_1 and placed from its own transport.
            For ox = 0 To _squadmanager._squads.Count - 1
                If _squadmanager._squads(ox)._name.contains("paratroop") And _squadmanager._squads(ox)._player.index = 1 Then
                    Dim orig_X, orig_Y As Single
                    orig_X = _squadmanager._squads(ox)._transport.Position.X
                    orig_Y = _squadmanager._squads(ox)._transport.Position.Y
                    Dim mappa_X, mappa_Y As Single
                    Dim coord_X, coord_Y As Single
                    mappa_X = Math.Abs(_map._bounds(0)) + Math.Abs(_map._bounds(2))
                    mappa_Y = Math.Abs(_map._bounds(1)) + Math.Abs(_map._bounds(3))
                    FileArray.Add(StrDup(2, vbTab) & "{zone " & Chr(34) & "circle" & Chr(34))
                    coord_X = orig_X + (mappa_X And (orig_X < 0)) + (-mappa_X And (orig_X >= 0))
                    coord_Y = orig_Y + (mappa_Y And (orig_Y < 0)) + (-mappa_Y And (orig_Y >= 0))
                    FileArray.Add(StrDup(3, vbTab) & "{position " & Local.FloatToString(coord_X).ToString & " " & Local.FloatToString(coord_Y).ToString & " 100}")
                    FileArray.Add(StrDup(3, vbTab) & "{Name " & Chr(34) & "out_1" & Chr(34) & "}")
                    FileArray.Add(StrDup(3, vbTab) & "{Radius 100.0}")
                    FileArray.Add(StrDup(2, vbTab) & "}")
                End If
            Next

        End If


        ' Writes one task per objective, worded after the first player's Tactics value of 0 to 4.
        ' Any other value writes no task for that objective.
        FileArray.Add(StrDup(2, vbTab) & "{tasks")

        ' One task per objective, named t plus the objective index, which lets the capture,
        ' defeat_tact and victoria_tact triggers refer to t0, t1 and so on without a lookup.
        For o = 0 To _objectives.Count - 1
            ' ctr2 numbers every text added to descrizioni. It is raised before use and keeps
            ' counting through gettrucks and the win and loss messages, so each text gets its own
            ' number.
            ctr2 = ctr2 + 1
            ' ctr2 has already been raised before this test, so an objective whose Tactics matches
            ' none of the five still uses up a number. getFirstPlayer is read again in each
            ' ElseIf.
            If getFirstPlayer.Tactics = Defend Then
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "t" & o.ToString & Chr(34))

                ' The description is printed between quotes as it stands, and the same text is
                ' added to descrizioni under the current ctr2 number.
                FileArray.Add(StrDup(4, vbTab) & "{desc " & Chr(34) & "Defend " & _objectives.Item(o).description & Chr(34) & "}")
                descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "Defend " & _objectives.Item(o).description & Chr(34) & "}")
                ' Every written task is marked primary, whatever the Tactics value.
                FileArray.Add(StrDup(4, vbTab) & "{primary}")
                ' Refers to the "pointer"+o entity written in the mission block.
                FileArray.Add(StrDup(4, vbTab) & "{point pointer" & o.ToString & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
            ElseIf getFirstPlayer.Tactics = Probe Then
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "t" & o.ToString & Chr(34))

                FileArray.Add(StrDup(4, vbTab) & "{desc " & Chr(34) & "Move " & _objectives.Item(o).description & Chr(34) & "}")
                descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "Move " & _objectives.Item(o).description & Chr(34) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{primary}")
                FileArray.Add(StrDup(4, vbTab) & "{point pointer" & o.ToString & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
            ElseIf getFirstPlayer.Tactics = Flank Then
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "t" & o.ToString & Chr(34))

                FileArray.Add(StrDup(3, vbTab) & "{desc " & Chr(34) & "Around " & _objectives.Item(o).description & Chr(34) & "}")
                descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "Around " & _objectives.Item(o).description & Chr(34) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{primary}")
                FileArray.Add(StrDup(4, vbTab) & "{point pointer" & o.ToString & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
            ElseIf getFirstPlayer.Tactics = Attack Then
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "t" & o.ToString & Chr(34))

                FileArray.Add(StrDup(4, vbTab) & "{desc " & Chr(34) & "Attack " & _objectives.Item(o).description & Chr(34) & "}")
                descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "Attack " & _objectives.Item(o).description & Chr(34) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{primary}")
                FileArray.Add(StrDup(4, vbTab) & "{point pointer" & o.ToString & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
            ElseIf getFirstPlayer.Tactics = Assault Then
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "t" & o.ToString & Chr(34))

                FileArray.Add(StrDup(4, vbTab) & "{desc " & Chr(34) & "Assault " & _objectives.Item(o).description & Chr(34) & "}")
                descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "Assault " & _objectives.Item(o).description & Chr(34) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{primary}")
                FileArray.Add(StrDup(4, vbTab) & "{point pointer" & o.ToString & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
            End If

        Next

        ' Closes tasks. With no objectives an empty tasks block is still written.
        FileArray.Add(StrDup(2, vbTab) & "}")
        ' The opening camera sits 300 above the first member of player 0's first squad and looks
        ' at the first member of player 1's first squad.
        FileArray.Add(StrDup(2, vbTab) & "{cameras")
        ' The start trigger's camera action refers to this camera by the name "begin".
        FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "begin" & Chr(34))
        ' A single key, key000, carries both the position and the look-at point, so the camera has
        ' no movement between keys.
        FileArray.Add(StrDup(4, vbTab) & "{" & Chr(34) & "key000" & Chr(34))
        ' point_cam is reused for both sides and filled from a member's position just before each
        ' line is written.
        Dim point_cam As New System.Drawing.PointF
        ' Squads are taken in list order, so the first squad of side 0 in the list sets the camera
        ' position, whatever its type.
        For prova = 0 To _entitymanager._squadmanager._squads.Count - 1
            ' Both loops stop at the side's first squad even when it has no members, and then that
            ' camera line is not written.
            If _entitymanager._squadmanager._squads(prova)._player.index = 0 Then
                ' Only member 0's X and Y are read; the Exit For after the line makes the inner
                ' For work as a guard against an empty member list.
                For prova1 = 0 To _entitymanager._squadmanager._squads(prova)._members.count - 1
                    point_cam.X = _entitymanager._squadmanager._squads(prova)._members(prova1).position.x
                    point_cam.Y = _entitymanager._squadmanager._squads(prova)._members(prova1).position.y
                    FileArray.Add(StrDup(5, vbTab) & "{position " & Local.FloatToString(point_cam.X).ToString & " " & Local.FloatToString(point_cam.Y).ToString & " 300}")

                    Exit For
                Next
                Exit For
            End If

        Next
        ' The same search for side 1, whose first squad supplies the look-at point at height 0.
        For prova = 0 To _entitymanager._squadmanager._squads.Count - 1
            If _entitymanager._squadmanager._squads(prova)._player.index = 1 Then
                For prova1 = 0 To _entitymanager._squadmanager._squads(prova)._members.count - 1
                    point_cam.X = _entitymanager._squadmanager._squads(prova)._members(prova1).position.x
                    point_cam.Y = _entitymanager._squadmanager._squads(prova)._members(prova1).position.y
                    FileArray.Add(StrDup(5, vbTab) & "{look at " & Local.FloatToString(point_cam.X).ToString & " " & Local.FloatToString(point_cam.Y).ToString & " 0}")
                    Exit For
                Next
                Exit For


            End If

        Next
        ' Closes key000, then the begin camera, then the cameras block.
        FileArray.Add(StrDup(4, vbTab) & "}")
        FileArray.Add(StrDup(3, vbTab) & "}")
        FileArray.Add(StrDup(2, vbTab) & "}")

        ' Every trigger from here to victoria_strat sits in this one block, which is closed just
        ' before the "block1" line.
        FileArray.Add(StrDup(2, vbTab) & "{triggers")
        ' The start trigger has no condition block, only actions: the camera, the getActions text,
        ' the ritardo event and a trigger action.
        FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "start" & Chr(34))
        FileArray.Add(StrDup(4, vbTab) & "{actions")
        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "scenario" & Chr(34))
        FileArray.Add(StrDup(6, vbTab) & "{camera")
        FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "begin" & Chr(34) & "}")
        FileArray.Add(StrDup(7, vbTab) & "{smooth_begin 0}")
        FileArray.Add(StrDup(6, vbTab) & "}")
        FileArray.Add(StrDup(6, vbTab) & "{do_not_restore_camera}")
        FileArray.Add(StrDup(6, vbTab) & "{force_auto_complete}")
        FileArray.Add(StrDup(5, vbTab) & "}")

        ' getActions output goes between the camera and the ritardo event of the start trigger.
        FileArray.Add(getActions())
        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "event" & Chr(34))
        FileArray.Add(StrDup(6, vbTab) & "{event " & Chr(34) & "ritardo" & Chr(34) & "}")
        FileArray.Add(StrDup(6, vbTab) & "{mode set}")
        FileArray.Add(StrDup(6, vbTab) & "{delay 10}")
        FileArray.Add(StrDup(5, vbTab) & "}")


        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
        FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "vista1" & Chr(34) & "}")
        FileArray.Add(StrDup(6, vbTab) & "{on}")
        FileArray.Add(StrDup(5, vbTab) & "}")

        ' Closes the actions and then the start trigger.
        FileArray.Add(StrDup(4, vbTab) & "}")
        FileArray.Add(StrDup(3, vbTab) & "}")
        Dim vind As String = 1
        If vind = 0 Then
            For do_vist1 = 0 To _entitymanager._squadmanager._squads.Count - 1
                If _entitymanager._squadmanager._squads(do_vist1)._player.index = 0 And _entitymanager._squadmanager._squads(do_vist1)._name.substring(1, 1) <> 6 And _entitymanager._squadmanager._squads(do_vist1).Crew = False Then
                    Dim hexid As String = _squadmanager._squads(do_vist1)._members(0).hex
                    Dim mids As String = _squadmanager._squads(do_vist1)._members(0).mid
                    FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "vista" & vind & Chr(34))
                    FileArray.Add(StrDup(4, vbTab) & "{condition")
                    FileArray.Add(StrDup(5, vbTab) & "{terms")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.trigger" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{mode off}")
                    FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "vista" & vind & Chr(34) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(5, vbTab) & "}")
                    FileArray.Add(StrDup(4, vbTab) & "}")
                    FileArray.Add(StrDup(4, vbTab) & "{actions")
                    FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "if" & Chr(34))
                    FileArray.Add(StrDup(6, vbTab) & "{condition")
                    FileArray.Add(StrDup(7, vbTab) & "{type entities}")
                    FileArray.Add(StrDup(7, vbTab) & "{selector")
                    FileArray.Add(StrDup(8, vbTab) & "{mids " & mids & "}")

                    FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
                    FileArray.Add(StrDup(7, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")

                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "camera_follow_bone" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{entity " & hexid & "}")
                    FileArray.Add(StrDup(7, vbTab) & "{bone foresight2rot}")
                    FileArray.Add(StrDup(7, vbTab) & "{fov 0}")

                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "timer" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{time 15}")
                    FileArray.Add(StrDup(7, vbTab) & "{title " & Chr(34) & "Sq." & vind & "-" & _squadmanager._squads(do_vist1)._percorso(3) & Chr(34) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{time 15}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "vista" & vind & Chr(34) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "vista" & CStr(CInt(vind) + 1).ToString & Chr(34) & "}")
                    FileArray.Add(StrDup(7, vbTab) & "{on}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(5, vbTab) & "}")

                    FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "if" & Chr(34))
                    FileArray.Add(StrDup(6, vbTab) & "{condition")
                    FileArray.Add(StrDup(7, vbTab) & "{type entities}")
                    FileArray.Add(StrDup(7, vbTab) & "{selector")
                    FileArray.Add(StrDup(8, vbTab) & "{mids " & mids & "}")

                    FileArray.Add(StrDup(8, vbTab) & "{state dead}")
                    FileArray.Add(StrDup(7, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")


                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "camera_follow_bone" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{entity " & hexid & "}")
                    FileArray.Add(StrDup(7, vbTab) & "{bone foresight2rot}")
                    FileArray.Add(StrDup(7, vbTab) & "{fov 0}")

                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "timer" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{time 3}")
                    FileArray.Add(StrDup(7, vbTab) & "{title " & Chr(34) & "DEAD->" & vind & "-" & _squadmanager._squads(do_vist1)._percorso(3) & Chr(34) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{time 3}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "vista" & vind & Chr(34) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "vista" & CStr(CInt(vind) + 1).ToString & Chr(34) & "}")
                    FileArray.Add(StrDup(7, vbTab) & "{on}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(5, vbTab) & "}")
                    FileArray.Add(StrDup(4, vbTab) & "}")
                    FileArray.Add(StrDup(3, vbTab) & "}")
                    vind = CInt(vind) + 1

                End If
            Next
            FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "vista" & vind & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.trigger" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{mode off}")
            FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "vista" & vind & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")

            FileArray.Add(StrDup(4, vbTab) & "{actions")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "vista1" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{on}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "vista" & vind & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")

            FileArray.Add(StrDup(3, vbTab) & "}")
        End If


        ' Four triggers follow, supp_aer, libero, ordina and supp_art, all written when supp_div
        ' is set regardless of which support boxes are checked.
        If supp_div = True Then

            ' Air support fires when the marconist carries a radio_station, the "airstrike" event
            ' is set and an officer stands within 1 of the marconist.
            FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "supp_aer" & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            ' Term 1 checks that something tagged marconist carries radio_station; block1 puts
            ' that tag on member 1 of each Marconist squad that has a transport.
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.inventory" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{tag marconist}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{item " & Chr(34) & "radio_station" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.event" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{id " & Chr(34) & "airstrike" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "3.near" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{units")
            FileArray.Add(StrDup(8, vbTab) & "{tag officer}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{near_to")
            FileArray.Add(StrDup(8, vbTab) & "{tag marconist}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            ' Distance 1 between officer and marconist is used in all four support triggers.
            FileArray.Add(StrDup(7, vbTab) & "{distance 1}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "{actions")

            ' Random.Next excludes its upper bound, so this gives 1 to 3 cloned air attacks on
            ' waypoint "1000", 5 s apart.
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "loop" & Chr(34) & " " & _map.rand.Next(1, 4).ToString)

            ' The air_attack action selects entities tagged airstrike and targets waypoint "1000",
            ' which block2 writes at the origin under the same supp_div test.
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "air_attack" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{tag airstrike}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{clone}")
            FileArray.Add(StrDup(7, vbTab) & "{waypoint_to_attack " & Chr(34) & "1000" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{attack_altitude 16}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{time 5}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            ' This brace closes the loop block. Its tab depth differs from the lines around it,
            ' but nesting follows the braces, so the event reset and the trigger action run once
            ' after all the passes.
            FileArray.Add(StrDup(4, vbTab) & "}")
            ' Resetting "airstrike" clears the term that fired this trigger. support_airstrike
            ' names the same event as its eventStart.
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "event" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{event " & Chr(34) & "airstrike" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{mode reset}")
            FileArray.Add(StrDup(6, vbTab) & "{delay 0}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            ' The trigger action names supp_aer itself. supp_art, libero, ordina and each lancio
            ' trigger end the same way, naming themselves.
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "supp_aer" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")

            ' Hides both support entries when the officer is not near the marconist or no living
            ' human marconist holds a radio_station ("!1 | !2").
            FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "libero" & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & "!1 | !2" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.near" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{units")
            FileArray.Add(StrDup(8, vbTab) & "{tag officer}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{near_to")
            FileArray.Add(StrDup(8, vbTab) & "{tag marconist}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{distance 1}")

            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.inventory" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{tag marconist}")
            ' Term 2 of libero restricts the marconist to a living human, a limit that the
            ' inventory terms of supp_aer and supp_art do not add.
            FileArray.Add(StrDup(8, vbTab) & "{type human}")
            FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{item " & Chr(34) & "radio_station" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "{actions")
            ' Both entries are named here whichever support boxes were checked.
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "reinforcement" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{operation hide}")
            FileArray.Add(StrDup(6, vbTab) & "{name support_artillery}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "reinforcement" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{operation hide}")
            FileArray.Add(StrDup(6, vbTab) & "{name support_airstrike}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "libero" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")


            ' Shows both support entries when a living officer is within 1 of a living marconist,
            ' the marconist holds a radio_station and a player-"1" officer sees player-"2" units
            ' nearer than 100.
            FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "ordina" & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.near" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{units")
            FileArray.Add(StrDup(8, vbTab) & "{tag officer}")
            ' Unlike the supp_ triggers, both sides of this near test require living humans.
            FileArray.Add(StrDup(8, vbTab) & "{type human}")
            FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{near_to")
            FileArray.Add(StrDup(8, vbTab) & "{tag marconist}")
            FileArray.Add(StrDup(8, vbTab) & "{type human}")
            FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")

            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{distance 1}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.inventory" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{tag marconist}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{item " & Chr(34) & "radio_station" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "3.see_actors" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{tag officer}")
            ' Script player numbers are _player.Index plus 1, as part_dominante below also shows:
            ' side 0 is "1" and side 1 is "2".
            FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{enemy")
            FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{distance")
            ' Enemies of player "2" must be nearer than 100 meters to an officer of player "1".
            FileArray.Add(StrDup(8, vbTab) & "{mode near_than}")
            FileArray.Add(StrDup(8, vbTab) & "{meters 100}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "{actions")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "reinforcement" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{operation show}")
            FileArray.Add(StrDup(6, vbTab) & "{name support_artillery}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "reinforcement" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{operation show}")
            FileArray.Add(StrDup(6, vbTab) & "{name support_airstrike}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "ordina" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")


            ' Artillery uses the same terms as supp_aer, with the "artillery" event.
            FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "supp_art" & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.inventory" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{tag marconist}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{item " & Chr(34) & "radio_station" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.event" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{id " & Chr(34) & "artillery" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "3.near" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{units")
            FileArray.Add(StrDup(8, vbTab) & "{tag officer}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{near_to")
            FileArray.Add(StrDup(8, vbTab) & "{tag marconist}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{distance 1}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "{actions")
            ' Spawns 1 to 5 artillery_explosion entities at waypoint "1000", since the upper bound
            ' is excluded.
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "loop" & Chr(34) & " " & _map.rand.Next(1, 6).ToString)

            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "spawn" & Chr(34))
            ' Each pass of the loop spawns one artillery_explosion at waypoint "1000", which
            ' block2 writes under the same supp_div test as this trigger.
            FileArray.Add(StrDup(7, vbTab) & "{entity " & Chr(34) & "artillery_explosion" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{waypoint " & Chr(34) & "1000" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "event" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{event " & Chr(34) & "artillery" & Chr(34) & "}")
            ' Resetting artillery clears term 2, so supp_art waits until the support entry raises
            ' the event again.
            FileArray.Add(StrDup(6, vbTab) & "{mode reset}")
            FileArray.Add(StrDup(6, vbTab) & "{delay 0}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "supp_art" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")

        End If

        ' Per objective, PL_capt and IA_capt work on the three flags tagged PL, IA and neutral
        ' plus the index, which are written in the mission block.
        If _obj_flag Then

            ' zzz runs over the objectives in order, so PL_capt0 and IA_capt0 refer to flags PL0,
            ' IA0 and neutral0 and to zone obj0.
            For zzz = 0 To _objectives.Count - 1
                Dim hex_value As Integer = _entitymanager.Hex
                Dim mid_value As Integer = _entitymanager.MID
                ' prossimo is called once per objective in this loop as well, so the Hex values
                ' read later by the flag and pointer entities in block1 come after the ids taken
                ' here.
                _entitymanager.prossimo()


                ' One PL_capt trigger per objective, named with the objective index.
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "PL_capt" & zzz.ToString & Chr(34))
                ' autoreset lets PL_capt fire more than once. Term 2 stops it while player-1 units
                ' are near the flag already tagged presa_PL<n>.
                FileArray.Add(StrDup(4, vbTab) & "{autoreset}")
                FileArray.Add(StrDup(4, vbTab) & "{condition")
                ' Fires when player "1" is within 20 of flag PL<n> and not within 20 of a flag
                ' tagged presa_PL<n>, and no living player-"2" human is in zone obj<n>.
                FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & "1 & !2 & !3" & Chr(34) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{terms")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.near" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{units")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{near_to")
                FileArray.Add(StrDup(8, vbTab) & "{tag PL" & zzz.ToString & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                ' Both near terms use distance 20 around flags, and all three flags of an
                ' objective stand at its X and Y.
                FileArray.Add(StrDup(7, vbTab) & "{distance 20}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.near" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{units")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{near_to")
                FileArray.Add(StrDup(8, vbTab) & "{tag presa_PL" & zzz.ToString & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{distance 20}")
                FileArray.Add(StrDup(6, vbTab) & "}")

                ' Term 3 looks at the whole 400-unit zone obj<n>, not only the area around the
                ' flag.
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "3.entities" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & zzz.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{type human}")
                FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")

                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{actions")
                ' A neutral flag still present is lowered and retagged presa_PL. It then no longer
                ' matches "neutral", and term 2 stops the trigger from repeating while player 1
                ' stays there.
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "if" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{condition")
                FileArray.Add(StrDup(7, vbTab) & "{type entities}")
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                ' The if only tests that an entity tagged neutral<n> exists; its actions then work
                ' on the same tag.
                FileArray.Add(StrDup(8, vbTab) & "{tag neutral" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "animate" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag neutral" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{animation down}")
                FileArray.Add(StrDup(7, vbTab) & "{speed 1}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag neutral" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                ' tag_add and tag_remove sit in one entity_state, so the flag changes tag in a
                ' single action.
                FileArray.Add(StrDup(7, vbTab) & "{tag_add presa_PL" & zzz.ToString & "}")
                FileArray.Add(StrDup(7, vbTab) & "{tag_remove neutral" & zzz.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                ' Each if branch waits 11 s before the discovered change that follows it.
                FileArray.Add(StrDup(7, vbTab) & "{time 11}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag presa_PL" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                ' The selector now uses presa_PL<n>, the tag added two actions earlier, so
                ' discovered off applies to the flag just retagged.
                FileArray.Add(StrDup(7, vbTab) & "{discovered off}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                ' A flag tagged presa_IA<n> has its IA flag lowered and the tag changed to
                ' presa_PL<n>.
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "if" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{condition")
                FileArray.Add(StrDup(7, vbTab) & "{type entities}")
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                ' Runs when side 2 held the objective: the flag carrying presa_IA<n> is retagged
                ' presa_PL<n>, while the animation goes to the IA<n> flag.
                FileArray.Add(StrDup(8, vbTab) & "{tag presa_IA" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "animate" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag IA" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{animation down}")
                FileArray.Add(StrDup(7, vbTab) & "{speed 1}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag presa_IA" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{tag_add presa_PL" & zzz.ToString & "}")
                FileArray.Add(StrDup(7, vbTab) & "{tag_remove presa_IA" & zzz.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{time 11}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                ' IA<n> is set undiscovered, so after the steps below PL<n> is the discovered
                ' flag.
                FileArray.Add(StrDup(8, vbTab) & "{tag IA" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{discovered off}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                ' Player 1's flag is then lowered, made discovered and raised, with an 11 s delay
                ' like the other steps.
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "animate" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{tag PL" & zzz.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{animation down}")
                FileArray.Add(StrDup(6, vbTab) & "{speed 1}")
                ' resume appears only on the final animate actions of PL_capt and IA_capt.
                FileArray.Add(StrDup(6, vbTab) & "{resume}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{tag PL" & zzz.ToString & "}")

                FileArray.Add(StrDup(6, vbTab) & "}")
                ' discovered on for PL<n> is the visible result of the capture; IA_capt sets it
                ' off again when side 2 retakes the point.
                FileArray.Add(StrDup(6, vbTab) & "{discovered on}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "animate" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{tag PL" & zzz.ToString & "}")

                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{animation up}")
                FileArray.Add(StrDup(6, vbTab) & "{speed 1}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                ' The trigger ends with another 11 s delay.
                FileArray.Add(StrDup(6, vbTab) & "{time 11}")
                FileArray.Add(StrDup(5, vbTab) & "}")

                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")

                ' Mirror of PL_capt for player "2", using the IA, presa_IA and player-"1" zone
                ' terms.
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "IA_capt" & zzz.ToString & Chr(34))
                FileArray.Add(StrDup(4, vbTab) & "{autoreset}")
                FileArray.Add(StrDup(4, vbTab) & "{condition")
                ' The same "1 & !2 & !3" expression as PL_capt, with the players swapped in every
                ' term.
                FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & "1 & !2 & !3" & Chr(34) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{terms")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.near" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{units")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{near_to")
                FileArray.Add(StrDup(8, vbTab) & "{tag IA" & zzz.ToString & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{distance 20}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.near" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{units")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{near_to")
                FileArray.Add(StrDup(8, vbTab) & "{tag presa_IA" & zzz.ToString & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{distance 20}")
                FileArray.Add(StrDup(6, vbTab) & "}")

                ' Term 3 here requires that no living player-1 human is in obj<n>.
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "3.entities" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & zzz.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{type human}")
                FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")

                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{actions")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "if" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{condition")
                FileArray.Add(StrDup(7, vbTab) & "{type entities}")
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag neutral" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "animate" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag neutral" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{animation down}")
                FileArray.Add(StrDup(7, vbTab) & "{speed 1}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag neutral" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                ' The neutral flag becomes presa_IA<n>, the tag that term 2 of IA_capt watches.
                FileArray.Add(StrDup(7, vbTab) & "{tag_add presa_IA" & zzz.ToString & "}")
                FileArray.Add(StrDup(7, vbTab) & "{tag_remove neutral" & zzz.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{time 11}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag presa_IA" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{discovered off}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                ' The reverse of PL_capt's second if: the presa_PL<n> flag is retagged
                ' presa_IA<n>, and PL<n> is lowered and set undiscovered.
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "if" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{condition")
                FileArray.Add(StrDup(7, vbTab) & "{type entities}")
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag presa_PL" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "animate" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag PL" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{animation down}")
                FileArray.Add(StrDup(7, vbTab) & "{speed 1}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag presa_PL" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{tag_add presa_IA" & zzz.ToString & "}")
                FileArray.Add(StrDup(7, vbTab) & "{tag_remove presa_PL" & zzz.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{time 11}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{tag PL" & zzz.ToString & "}")

                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{discovered off}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "animate" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{tag IA" & zzz.ToString & "}")

                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{animation down}")
                FileArray.Add(StrDup(6, vbTab) & "{speed 1}")
                FileArray.Add(StrDup(6, vbTab) & "{resume}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{tag IA" & zzz.ToString & "}")

                FileArray.Add(StrDup(6, vbTab) & "}")
                ' IA<n> becomes the discovered flag after side 2's capture.
                FileArray.Add(StrDup(6, vbTab) & "{discovered on}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "animate" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{tag IA" & zzz.ToString & "}")

                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{animation up}")
                FileArray.Add(StrDup(6, vbTab) & "{speed 1}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{time 11}")
                FileArray.Add(StrDup(5, vbTab) & "}")

                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")

            Next

        End If

        ' ctr2 is passed on so the truck texts continue its numbering.
        FileArray.Add(gettrucks(ctr2))


        ' Paratroop triggers are written only when para is True; block1 tags and repositions
        ' paratroopers under the same flag.
        If para = True Then
            ' The first transport delay is 1 to 9 s, since the upper bound is excluded.
            Dim randomizer As Integer = _map.rand.Next(1, 10)
            ' fix_delay records that the first player-1 paratroop squad has been handled, so the
            ' fresh draw happens only once.
            Dim fix_delay As Boolean = False
            ' Squads are handled in getSquad order, which fixes both the delay chain and the order
            ' of the triggers in the file.
            For a = 0 To _squadmanager.getCount() - 1
                Dim sq As Squad
                sq = _squadmanager.getSquad(a)
                ' A squad counts as paratroop by its name. Such a squad must have a _transport and
                ' a _percorso with at least ten fields, since fields 8 and 9 are read below.
                If sq._name.Contains("paratroop") Then

                    ' Links the transport back to its squad before its triggers are written.
                    sq._transport.squad = sq

                    ' The trigger name is the transport type followed by its MID, one per
                    ' transport.
                    FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & sq._transport.Type & sq._transport.MID.ToString & Chr(34))
                    ' An empty condition block; the actions start with the randomizer delay.
                    FileArray.Add(StrDup(4, vbTab) & "{condition}")
                    FileArray.Add(StrDup(4, vbTab) & "{actions")
                    FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                    ' randomizer is read here before the update further down, so the first
                    ' paratroop squad uses the first draw unchanged.
                    FileArray.Add(StrDup(6, vbTab) & "{time " & randomizer.ToString & "}")
                    FileArray.Add(StrDup(5, vbTab) & "}")
                    ' air_state sets the altitude of the transport, selected by its MID.
                    FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "air_state" & Chr(34))
                    FileArray.Add(StrDup(6, vbTab) & "{selector")
                    FileArray.Add(StrDup(7, vbTab) & "{mids " & sq._transport.MID.ToString & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    ' Sets the altitude to 38 to 42.
                    FileArray.Add(StrDup(6, vbTab) & "{altitude " & _map.rand.Next(38, 43).ToString & "}")
                    FileArray.Add(StrDup(5, vbTab) & "}")
                    FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                    FileArray.Add(StrDup(6, vbTab) & "{selector")
                    FileArray.Add(StrDup(7, vbTab) & "{mids " & sq._transport.MID.ToString & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    ' The transport becomes discovered when it starts, and the out trigger sets
                    ' discovered off again.
                    FileArray.Add(StrDup(6, vbTab) & "{discovered on}")
                    FileArray.Add(StrDup(5, vbTab) & "}")
                    ' Starts the transport alone on its path, selected as an actor by its MID.
                    FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "waypoint" & Chr(34))
                    FileArray.Add(StrDup(6, vbTab) & "{who")
                    FileArray.Add(StrDup(7, vbTab) & "{type actor}")
                    FileArray.Add(StrDup(7, vbTab) & "{actors")
                    FileArray.Add(StrDup(8, vbTab) & "{mids " & sq._transport.MID.ToString & "}")
                    FileArray.Add(StrDup(7, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "{action")
                    FileArray.Add(StrDup(7, vbTab) & "{type start}")

                    ' The transport starts at the id two below the squad's first id.
                    FileArray.Add(StrDup(7, vbTab) & "{waypoint " & Chr(34) & CStr(sq._waypoint - 2).ToString & Chr(34) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(5, vbTab) & "}")
                    FileArray.Add(StrDup(4, vbTab) & "}")
                    FileArray.Add(StrDup(3, vbTab) & "}")
                    ' Fires when the transport is near its side's "out_" zone and makes it
                    ' inactive and undiscovered.
                    FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "out" & sq._transport.MID.ToString & Chr(34))
                    ' autoreset lets the out trigger fire each time the transport comes near the
                    ' zone.
                    FileArray.Add(StrDup(4, vbTab) & "{autoreset}")
                    FileArray.Add(StrDup(4, vbTab) & "{condition")
                    FileArray.Add(StrDup(5, vbTab) & "{terms")
                    FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.near" & Chr(34))
                    FileArray.Add(StrDup(7, vbTab) & "{units")
                    FileArray.Add(StrDup(8, vbTab) & "{mids " & sq._transport.MID.ToString & "}")
                    FileArray.Add(StrDup(7, vbTab) & "}")
                    FileArray.Add(StrDup(7, vbTab) & "{near_to")
                    ' out_0 or out_1 by the squad's side. Since this squad is itself a paratroop
                    ' squad of that side, the zone section has written the matching zone.
                    FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "out_" & sq._player.Index.ToString & Chr(34) & "}")
                    FileArray.Add(StrDup(7, vbTab) & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    FileArray.Add(StrDup(5, vbTab) & "}")
                    FileArray.Add(StrDup(4, vbTab) & "}")
                    FileArray.Add(StrDup(4, vbTab) & "{actions")
                    FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                    FileArray.Add(StrDup(6, vbTab) & "{selector")
                    FileArray.Add(StrDup(7, vbTab) & "{mids " & sq._transport.MID.ToString & "}")
                    FileArray.Add(StrDup(6, vbTab) & "}")
                    ' inactive on together with discovered off takes the transport out of play
                    ' once it reaches the zone.
                    FileArray.Add(StrDup(6, vbTab) & "{inactive on}")
                    FileArray.Add(StrDup(6, vbTab) & "{discovered off}")
                    FileArray.Add(StrDup(5, vbTab) & "}")
                    FileArray.Add(StrDup(4, vbTab) & "}")
                    FileArray.Add(StrDup(3, vbTab) & "}")
                    'delay per il lancio
                    If sq._player.Index = 0 Then
                        ' The delay written above belongs to this squad; this update only affects
                        ' the next paratroop squad. Player-0 squads therefore start 5 s apart, so
                        ' a first value of 4 gives 4, 9, 14.
                        randomizer = randomizer + 5
                    ElseIf sq._player.Index = 1 And fix_delay = False Then
                        ' The first player-1 squad still uses the value left by player 0's squads.
                        ' The fresh 1 to 9 draw applies from the second player-1 squad on, and
                        ' each later one comes 5 s after the one before.
                        fix_delay = True
                        randomizer = _map.rand.Next(1, 10)
                    ElseIf sq._player.Index = 1 And fix_delay = True Then
                        randomizer = randomizer + 5

                    End If
                    ' One trigger per member in _members order. For squad id 7 with three members,
                    ' lancio7/0 fires near the drop zone and switches on lancio7/1, lancio7/1
                    ' switches on lancio7/2, and lancio7/2 waits 4 s and starts the squad. A squad
                    ' with no members writes no trigger, so no squad start either.
                    For j = 0 To sq._members.Count - 1
                        ' Writes one trigger per member, named "lancio<id>/<j>"; members jump in
                        ' list order.
                        FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "lancio" & sq._id.ToString & "/" & j.ToString & Chr(34))
                        ' Only the first trigger of the chain has autoreset and a drop-zone term.
                        ' Each later one is switched on by the one before it.
                        If j = 0 Then
                            ' Only the first trigger in the chain has autoreset.
                            FileArray.Add(StrDup(4, vbTab) & "{autoreset}")
                        End If
                        FileArray.Add(StrDup(4, vbTab) & "{condition")
                        FileArray.Add(StrDup(5, vbTab) & "{terms")

                        If j = 0 Then
                            ' The term tests the transport's MID against the drop zone, not the
                            ' paratroopers themselves.
                            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.near" & Chr(34))
                            FileArray.Add(StrDup(7, vbTab) & "{units")
                            FileArray.Add(StrDup(8, vbTab) & "{mids " & sq._transport.MID.ToString & "}")

                            FileArray.Add(StrDup(7, vbTab) & "}")
                            FileArray.Add(StrDup(7, vbTab) & "{near_to")
                            Dim nomeA As String()
                            ' nomeA holds the path elements; only its length is used here.
                            nomeA = sq._percorso(8).Split("#")
                            ' This is the drop zone for the first jumper. An objective zone is
                            ' used only when the side has its own waypoints, _percorso(9) is set
                            ' and the path has one element; it is the zone of the objective whose
                            ' pointer equals _percorso(9). Otherwise the first iteration writes
                            ' "obj"+_waypoint and leaves the loop.
                            For fix_karkov = 0 To _objectives.Count - 1
                                ' VB's And evaluates all three tests on every pass, so
                                ' _percorso(9) is converted to a number even when the side has no
                                ' waypoints.
                                If _waypoints(sq._player.Index).Count > 0 And sq._percorso(9) <> -1 And nomeA.Length < 2 Then
                                    ' pointer is compared with the string in _percorso(9),
                                    ' converted at run time.
                                    If _objectives.Item(fix_karkov).pointer = sq._percorso(9) Then
                                        ' Writes the zone of the matching objective index, for
                                        ' example obj2 when the third objective's pointer matches.
                                        FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & fix_karkov.ToString & Chr(34) & "}")

                                        Exit For
                                    End If

                                Else
                                    ' For a squad whose _waypoint is 5 this writes zone obj5, the
                                    ' zone the zone pass named after that squad's first id.
                                    FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & sq._waypoint.ToString & Chr(34) & "}")
                                    Exit For
                                End If

                            Next
                            ' With no objectives the loop above writes nothing, so the squad's own
                            ' zone is added here, but only when the side has no waypoints. In the
                            ' other cases, and when no objective pointer matches, near_to is
                            ' written with no zone in it.
                            If _objectives.Count = 0 Then
                                If _waypoints(sq._player.Index).Count = 0 Then
                                    FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & sq._waypoint.ToString & Chr(34) & "}")
                                End If

                            End If

                            FileArray.Add(StrDup(7, vbTab) & "}")
                            ' The transport must come within 2 of the drop zone.
                            FileArray.Add(StrDup(7, vbTab) & "{distance 2}")
                        Else
                            ' Later triggers test their own name, which the previous trigger
                            ' switches on.
                            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.trigger" & Chr(34))
                            ' mode off with the trigger's own name; the previous member's trigger
                            ' switches it on by that name.
                            FileArray.Add(StrDup(7, vbTab) & "{mode off}")
                            FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "lancio" & sq._id.ToString & "/" & j.ToString & Chr(34) & "}")
                        End If

                        FileArray.Add(StrDup(6, vbTab) & "}")
                        FileArray.Add(StrDup(5, vbTab) & "}")
                        FileArray.Add(StrDup(4, vbTab) & "}")
                        FileArray.Add(StrDup(4, vbTab) & "{actions")
                        If j = 0 Then
                            ' Waits half a second before the first jump.
                            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                            FileArray.Add(StrDup(6, vbTab) & "{time 0.5}")
                            FileArray.Add(StrDup(5, vbTab) & "}")
                        End If

                        ' Activates the member's paratrooper_air entity, starts its effect and
                        ' swaps its tag to "calotta"+MID so the selector no longer finds it.
                        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                        FileArray.Add(StrDup(6, vbTab) & "{selector")
                        ' Selects the attach entity that block1 tags paratrooper_air plus this
                        ' member's MID.
                        FileArray.Add(StrDup(7, vbTab) & "{tag paratrooper_air" & sq._members(j).MID.ToString & "}")
                        FileArray.Add(StrDup(6, vbTab) & "}")
                        FileArray.Add(StrDup(6, vbTab) & "{inactive off}")
                        FileArray.Add(StrDup(5, vbTab) & "}")
                        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "effect" & Chr(34))
                        FileArray.Add(StrDup(6, vbTab) & "{selector")
                        FileArray.Add(StrDup(7, vbTab) & "{tag paratrooper_air" & sq._members(j).MID.ToString & "}")
                        FileArray.Add(StrDup(6, vbTab) & "}")
                        ' effect start acts on the same entity that was just made active.
                        FileArray.Add(StrDup(6, vbTab) & "{effect start}")
                        FileArray.Add(StrDup(5, vbTab) & "}")
                        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                        FileArray.Add(StrDup(6, vbTab) & "{selector")
                        FileArray.Add(StrDup(7, vbTab) & "{tag paratrooper_air" & sq._members(j).MID.ToString & "}")
                        FileArray.Add(StrDup(6, vbTab) & "}")
                        FileArray.Add(StrDup(6, vbTab) & "{tag_add calotta" & sq._members(j).MID.ToString & "}")
                        FileArray.Add(StrDup(6, vbTab) & "{tag_remove paratrooper_air" & sq._members(j).MID.ToString & "}")
                        FileArray.Add(StrDup(5, vbTab) & "}")
                        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                        ' Waits 4 s after the last jump and 0.5 s after the others.
                        If j = sq._members.Count - 1 Then
                            FileArray.Add(StrDup(6, vbTab) & "{time 4}")
                        Else
                            FileArray.Add(StrDup(6, vbTab) & "{time 0.5}")
                        End If
                        FileArray.Add(StrDup(5, vbTab) & "}")

                        ' Every member but the last switches on the next trigger and then waits 3
                        ' s.
                        If j < sq._members.Count - 1 Then
                            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
                            ' Names member j + 1's trigger; CStr(1 + j) for j = 2 gives "3", so
                            ' lancio7/2 turns on lancio7/3.
                            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "lancio" & sq._id.ToString & "/" & CStr(1 + j).ToString & Chr(34) & "}")
                            FileArray.Add(StrDup(6, vbTab) & "{on}")
                            FileArray.Add(StrDup(5, vbTab) & "}")
                            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                            FileArray.Add(StrDup(6, vbTab) & "{time 3}")
                            FileArray.Add(StrDup(5, vbTab) & "}")
                        End If
                        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
                        ' Each trigger names itself at the end of its own actions, as the support
                        ' triggers do.
                        FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "lancio" & sq._id.ToString & "/" & j.ToString & Chr(34) & "}")
                        FileArray.Add(StrDup(5, vbTab) & "}")
                        ' After the last jump the whole squad, selected by name, starts its path
                        ' at _waypoint.
                        If j = sq._members.Count - 1 Then
                            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "waypoint" & Chr(34))
                            FileArray.Add(StrDup(6, vbTab) & "{who")
                            FileArray.Add(StrDup(7, vbTab) & "{type squad}")
                            FileArray.Add(StrDup(7, vbTab) & "{squad " & Chr(34) & sq._name & Chr(34) & "}")
                            FileArray.Add(StrDup(6, vbTab) & "}")
                            FileArray.Add(StrDup(6, vbTab) & "{action")
                            FileArray.Add(StrDup(7, vbTab) & "{type start}")
                            ' _waypoint is the first id reserved in the zone pass, the same id
                            ' that names this squad's drop zone.
                            FileArray.Add(StrDup(7, vbTab) & "{waypoint " & Chr(34) & sq._waypoint.ToString & Chr(34) & "}")

                            FileArray.Add(StrDup(6, vbTab) & "}")
                            FileArray.Add(StrDup(5, vbTab) & "}")
                        End If

                        FileArray.Add(StrDup(4, vbTab) & "}")
                        FileArray.Add(StrDup(3, vbTab) & "}")
                    Next

                End If
            Next

        End If
        ' Reused below for the defeat_tact and victoria_tact expressions; for defeat_strat it is
        ' the fixed "1 & 2".
        Dim buff_condition_defeat As String = Nothing
        ' cc numbers the defeat_tact expression; it starts at 1 and is reset before the terms are
        ' written.
        Dim cc As Integer = 1
        ' Loss when no living player-"1" human is left, once ritardo is set.
        FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "defeat_strat" & Chr(34))
        FileArray.Add(StrDup(4, vbTab) & "{condition")
        buff_condition_defeat = "1 & 2"
        FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & buff_condition_defeat & Chr(34) & "}")
        FileArray.Add(StrDup(5, vbTab) & "{terms")
        ' Term 1 counts living player-1 humans and matches when the count is zero.
        FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.entities" & Chr(34))
        FileArray.Add(StrDup(7, vbTab) & "{selector")
        FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
        FileArray.Add(StrDup(8, vbTab) & "{type human}")
        FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
        FileArray.Add(StrDup(7, vbTab) & "}")
        FileArray.Add(StrDup(7, vbTab) & "{count")
        FileArray.Add(StrDup(8, vbTab) & "{op " & Chr(34) & "==" & Chr(34) & "}")
        FileArray.Add(StrDup(8, vbTab) & "{value 0}")
        FileArray.Add(StrDup(7, vbTab) & "}")
        FileArray.Add(StrDup(6, vbTab) & "}")
        FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.event" & Chr(34))
        FileArray.Add(StrDup(7, vbTab) & "{id " & Chr(34) & "ritardo" & Chr(34) & "}")
        FileArray.Add(StrDup(6, vbTab) & "}")

        FileArray.Add(StrDup(5, vbTab) & "}")
        FileArray.Add(StrDup(4, vbTab) & "}")
        FileArray.Add(StrDup(4, vbTab) & "{actions")
        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
        ' defeat_strat names defeat_tact in its actions, and defeat_tact in turn names
        ' defeat_strat.
        FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "defeat_tact" & Chr(34) & "}")
        FileArray.Add(StrDup(5, vbTab) & "}")
        ' A delay of 2 before gameover, with the time written on the same line.
        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34) & " {time 2}}")
        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "gameover" & Chr(34))
        ' The result keyword is written as loose.
        FileArray.Add(StrDup(6, vbTab) & "{result loose}")
        ' Each message added to descrizioni takes the next ctr2 number.
        ctr2 = ctr2 + 1
        descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "We were annihilated!" & Chr(34) & "}")
        FileArray.Add(StrDup(6, vbTab) & "{message " & Chr(34) & "We were annihilated!" & Chr(34) & "}")
        FileArray.Add(StrDup(5, vbTab) & "}")
        FileArray.Add(StrDup(4, vbTab) & "}")
        FileArray.Add(StrDup(3, vbTab) & "}")

        If _objectives.Count > 0 Then
            ' defeat_tact is written only when there are objectives.
            FileArray.Add(StrDup(3, vbTab) & "{" & "##" & " " & Chr(34) & "defeat_tact" & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            ' scelti is shared with the objAI loop further down, which clears it again. Each loop
            ' needs it empty to spot repeats.
            scelti.Clear()
            ' Cleared here because the variable still holds the "1 & 2" of defeat_strat.
            buff_condition_defeat = ""
            ' wpenemy is read as pairs and only the second item of each pair is used. Item(ind +
            ' 1) is read for the last pair, so Count must be even. Repeats are kept once: [a, 3,
            ' b, 5, c, 3] gives scelti [3, 5] and the expression "1 & 2".
            For ind = 0 To wpenemy.Count - 1 Step +2

                ' Only the second item of each pair is tested against scelti, which holds the
                ' values already taken.
                If scelti.Contains(wpenemy.Item(ind + 1)) = False Then
                    buff_condition_defeat = buff_condition_defeat & cc.ToString & " & "
                    cc = cc + 1
                    scelti.Add(wpenemy.Item(ind + 1))
                End If
            Next
            If (buff_condition_defeat <> "") Then
                ' Drops the trailing " & " of three characters. With an empty wpenemy the
                ' expression stays empty.
                buff_condition_defeat = buff_condition_defeat.Remove(buff_condition_defeat.Length - 3, 3)
            End If

            FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & buff_condition_defeat & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            ' Term numbers restart at 1 so they match the numbers in the expression just written.
            cc = 1
            ' One term per distinct value in scelti, in first-seen order, so the term numbers
            ' match the expression built above.
            For ind = 0 To scelti.Count - 1
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & cc.ToString & ".task" & Chr(34))
                ' n is the wpenemy value itself. Tasks exist only as t0 to t(objectives - 1), so
                ' the term names a real task only when n is an objective index.
                FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "t" & scelti.Item(ind).ToString & Chr(34) & "}")
                ' Each term waits for task t<n> to be failed, which the Objectives/objAI<n>_capt
                ' trigger does further down.
                FileArray.Add(StrDup(7, vbTab) & "{state failed}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                cc = cc + 1
            Next
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "{actions")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "defeat_strat" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34) & " {time 2}}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "gameover" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{result loose}")
            ' Raised only when defeat_tact is written, so with no objectives every later message
            ' number is one lower.
            ctr2 = ctr2 + 1
            descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "The Battle is lost!" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{message " & Chr(34) & "The Battle is lost!" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")
        End If


        ' Capture check for objective i: player-"1" humans in the zone and none of player "2".
        ' After Capturetimeuman seconds, if that still holds, obj<i>_capt is switched on and
        ' completes task t<i>.
        For ind = 0 To _objectives.Count - 1
            ' One Objectives/obj<i> pair per objective in _objectives order, using the same index
            ' as zone obj<i> and task t<i>.
            FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "Objectives/obj" & ind.ToString & Chr(34))
            ' With autoreset the trigger can fire more than once.
            FileArray.Add(StrDup(4, vbTab) & "{autoreset}")
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & "1 & !2" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.entities" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & ind.ToString & Chr(34) & "}")
            FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
            FileArray.Add(StrDup(8, vbTab) & "{type human}")
            FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.entities" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & ind.ToString & Chr(34) & "}")
            FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
            FileArray.Add(StrDup(8, vbTab) & "{type human}")
            FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "{actions")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "timer" & Chr(34))
            ' The timer and the delay share one value, so the check runs when the shown timer
            ' ends.
            FileArray.Add(StrDup(6, vbTab) & "{time " & Capturetimeuman.ToString & "}")
            ctr2 = ctr2 + 1
            ' Each objective adds its own "TIMER(Uman): " text to descrizioni under a new ctr2
            ' number, although the text is the same each time.
            descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "TIMER(Uman): " & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{title " & Chr(34) & "TIMER(Uman): " & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{time " & Capturetimeuman.ToString & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")

            ' After the delay the outer if checks that player 1 still has living humans in the
            ' zone, and the inner one that player 2 has none.
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "if" & Chr(34))
            FileArray.Add(StrDup(6, vbTab) & "{condition")
            FileArray.Add(StrDup(7, vbTab) & "{type entities}")
            FileArray.Add(StrDup(7, vbTab) & "{selector")
            FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & ind.ToString & Chr(34) & "}")
            FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
            FileArray.Add(StrDup(8, vbTab) & "{type human}")
            FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "if" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{condition")
            FileArray.Add(StrDup(8, vbTab) & "{type entities}")
            FileArray.Add(StrDup(8, vbTab) & "{selector")
            FileArray.Add(StrDup(9, vbTab) & "{zone " & Chr(34) & "obj" & ind.ToString & Chr(34) & "}")
            FileArray.Add(StrDup(9, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
            FileArray.Add(StrDup(9, vbTab) & "{type human}")
            FileArray.Add(StrDup(9, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
            FileArray.Add(StrDup(8, vbTab) & "}")
            FileArray.Add(StrDup(8, vbTab) & "{count")
            FileArray.Add(StrDup(9, vbTab) & "{op " & Chr(34) & "==" & Chr(34) & "}")
            FileArray.Add(StrDup(9, vbTab) & "{value 0}")
            FileArray.Add(StrDup(8, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "}")
            FileArray.Add(StrDup(7, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            ' This is the full name of the trigger written just below.
            FileArray.Add(StrDup(8, vbTab) & "{name " & Chr(34) & "Objectives/obj" & ind.ToString & "_capt" & Chr(34) & "}")
            FileArray.Add(StrDup(8, vbTab) & "{on}")
            FileArray.Add(StrDup(7, vbTab) & "}")

            FileArray.Add(StrDup(6, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")

            ' Switched on by the check above; its only action completes task t<i>.
            FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "Objectives/obj" & ind.ToString & "_capt" & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.trigger" & Chr(34))
            FileArray.Add(StrDup(7, vbTab) & "{mode off}")
            FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "obj" & ind.ToString & "_capt" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "}")

            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "{actions")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "task" & Chr(34))
            ' Completing t<i> is what victoria_tact's term for this objective waits for.
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "t" & ind.ToString & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{state complete}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")
        Next

        scelti.Clear()
        ' The same walk over pairs as in defeat_tact, where only the second item of each pair is
        ' used.
        For ind = 0 To wpenemy.Count - 1 Step +2
            Dim nome_squad_wp As Integer
            ' The item is converted to Integer on assignment, so an item that is not numeric
            ' throws InvalidCastException.
            nome_squad_wp = (wpenemy.Item(ind + 1))
            ' Writes one objAI trigger pair per distinct wpenemy value, the same set defeat_tact
            ' tests.
            If (scelti.Contains(nome_squad_wp) = False) Then

                ' objAI<n> mirrors Objectives/obj<n> with the sides swapped: player 2 present and
                ' player 1 absent.
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "Objectives/objAI" & nome_squad_wp.ToString & Chr(34))
                FileArray.Add(StrDup(4, vbTab) & "{autoreset}")
                FileArray.Add(StrDup(4, vbTab) & "{condition")
                FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & "1 & !2" & Chr(34) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{terms")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.entities" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                ' The wpenemy value names both zone "obj"+n and task "t"+n.
                FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & nome_squad_wp.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{type human}")
                FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.entities" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & nome_squad_wp.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{type human}")
                FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{actions")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "timer" & Chr(34))
                ' Capturetimeai drives both the timer and the delay, as Capturetimeuman does for
                ' player 1.
                FileArray.Add(StrDup(6, vbTab) & "{time " & Capturetimeai.ToString & "}")
                ctr2 = ctr2 + 1
                descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "TIMER(AI): " & Chr(34) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{title " & Chr(34) & "TIMER(AI): " & Chr(34) & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{time " & Capturetimeai.ToString & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")

                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "if" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{condition")
                FileArray.Add(StrDup(7, vbTab) & "{type entities}")
                FileArray.Add(StrDup(7, vbTab) & "{selector")
                FileArray.Add(StrDup(8, vbTab) & "{zone " & Chr(34) & "obj" & nome_squad_wp.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{type human}")
                FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "if" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{condition")
                FileArray.Add(StrDup(8, vbTab) & "{type entities}")
                FileArray.Add(StrDup(8, vbTab) & "{selector")
                FileArray.Add(StrDup(9, vbTab) & "{zone " & Chr(34) & "obj" & nome_squad_wp.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(9, vbTab) & "{player " & Chr(34) & "1" & Chr(34) & "}")
                FileArray.Add(StrDup(9, vbTab) & "{type human}")
                FileArray.Add(StrDup(9, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{count")
                FileArray.Add(StrDup(9, vbTab) & "{op " & Chr(34) & "==" & Chr(34) & "}")
                FileArray.Add(StrDup(9, vbTab) & "{value 0}")
                FileArray.Add(StrDup(8, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "}")
                FileArray.Add(StrDup(7, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
                ' Switches on Objectives/objAI<n>_capt, whose action fails task t<n>.
                FileArray.Add(StrDup(8, vbTab) & "{name " & Chr(34) & "Objectives/objAI" & nome_squad_wp.ToString & "_capt" & Chr(34) & "}")
                FileArray.Add(StrDup(8, vbTab) & "{on}")
                FileArray.Add(StrDup(7, vbTab) & "}")

                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")

                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "Objectives/objAI" & nome_squad_wp.ToString & "_capt" & Chr(34))
                FileArray.Add(StrDup(4, vbTab) & "{condition")
                FileArray.Add(StrDup(5, vbTab) & "{terms")
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.trigger" & Chr(34))
                FileArray.Add(StrDup(7, vbTab) & "{mode off}")
                FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "objAI" & nome_squad_wp.ToString & "_capt" & Chr(34) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")

                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{actions")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "task" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "t" & nome_squad_wp.ToString & Chr(34) & "}")
                ' Failing task t<n> is what the terms of defeat_tact wait for.
                FileArray.Add(StrDup(6, vbTab) & "{state fail}")

                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
                ' Recording the value means a repeated wpenemy value gives one trigger pair only.
                scelti.Add(nome_squad_wp)
            End If
        Next
        ' Walks every entity in _entities; only categories 8 and 88 write a trigger here.
        For l = 0 To _entitymanager._entities.Count - 1

            ' Category 8 entities other than the marconist become fighter triggers; category 88
            ' entities become bombers.
            If (_entitymanager._entities.Item(l).Category = 8) And (_entitymanager._entities.Item(l).NameId <> "marconist") Then


                If _entitymanager._entities.Item(l).Player.Index = 0 Then
                    ' part_dominante is the script number of the enemy side: side 0 attacks "2"
                    ' and side 1 attacks "1".
                    part_dominante = 2
                    ' Side 0's aircraft count; side 1's is raised in the Else.
                    prev_thc0 = prev_thc0 + 1
                Else
                    part_dominante = 1
                    prev_thc1 = prev_thc1 + 1
                End If
                ' Fighter triggers are named "aereo_" plus the entity's MID.
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "aereo_" & _entitymanager._entities.Item(l).MID.ToString & Chr(34))
                ' An empty condition; the actions start with a random delay.
                FileArray.Add(StrDup(4, vbTab) & "{condition")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{actions")

                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                ' The upper bounds are excluded, so this gives 15 to 29 s before it appears,
                ' altitude 45 to 64 and 3 to 5 attack passes.
                FileArray.Add(StrDup(6, vbTab) & "{time " & _map.rand.Next(15, 30).ToString & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")

                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "air_state" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{mids " & _entitymanager._entities.Item(l).MID.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                ' Altitude is drawn separately for each entity.
                FileArray.Add(StrDup(6, vbTab) & "{altitude " & _map.rand.Next(45, 65).ToString & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{mids " & _entitymanager._entities.Item(l).MID.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{discovered on}")
                FileArray.Add(StrDup(5, vbTab) & "}")

                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "air_attack" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{mids " & _entitymanager._entities.Item(l).MID.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{enemies")
                FileArray.Add(StrDup(7, vbTab) & "{player " & Chr(34) & part_dominante.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{count " & _map.rand.Next(3, 6).ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "{force_placement}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")

            ElseIf (_entitymanager._entities.Item(l).Category = 88) Then
                ' The same side mapping as in the fighter branch.
                If _entitymanager._entities.Item(l).Player.Index() = 0 Then
                    part_dominante = 2
                    prev_thc0 = prev_thc0 + 1
                Else
                    part_dominante = 1
                    prev_thc1 = prev_thc1 + 1
                End If
                ' Bombers are named "bomb" plus MID, with no underscore.
                FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "bomb" & _entitymanager._entities.Item(l).MID.ToString & Chr(34))
                FileArray.Add(StrDup(4, vbTab) & "{condition")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "{actions")

                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34))
                ' Bombers get 10 to 19 s, altitude 65 to 84 and one pass.
                FileArray.Add(StrDup(6, vbTab) & "{time " & _map.rand.Next(10, 20).ToString & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")

                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "air_state" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{mids " & _entitymanager._entities.Item(l).MID.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{altitude " & _map.rand.Next(65, 85).ToString & "}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "entity_state" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{mids " & _entitymanager._entities.Item(l).MID.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{discovered on}")
                FileArray.Add(StrDup(5, vbTab) & "}")

                FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "air_attack" & Chr(34))
                FileArray.Add(StrDup(6, vbTab) & "{selector")
                FileArray.Add(StrDup(7, vbTab) & "{mids " & _entitymanager._entities.Item(l).MID.ToString & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{enemies")
                ' part_dominante was set to 2 or 1 just above, so exactly one branch writes the
                ' enemy player, with the same result as the single line in the fighter trigger.
                If part_dominante = 2 Then
                    FileArray.Add(StrDup(7, vbTab) & "{player " & Chr(34) & part_dominante.ToString & Chr(34) & "}")
                ElseIf part_dominante = 1 Then
                    FileArray.Add(StrDup(7, vbTab) & "{player " & Chr(34) & part_dominante.ToString & Chr(34) & "}")
                End If


                FileArray.Add(StrDup(6, vbTab) & "}")
                FileArray.Add(StrDup(6, vbTab) & "{count 1}")
                FileArray.Add(StrDup(6, vbTab) & "{force_placement}")
                ' random_weapon 0 appears only on bombers.
                FileArray.Add(StrDup(6, vbTab) & "{random_weapon 0}")
                FileArray.Add(StrDup(5, vbTab) & "}")
                FileArray.Add(StrDup(4, vbTab) & "}")
                FileArray.Add(StrDup(3, vbTab) & "}")
            End If

        Next
        ' victoria_tact, like defeat_tact, exists only when there is at least one objective.
        If _objectives.Count > 0 Then
            ' Written only with objectives: every task t0 to t(n-1) must hold.
            FileArray.Add(StrDup(3, vbTab) & "{" & "##" & " " & Chr(34) & "victoria_tact" & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{condition")
            buff_condition_defeat = ""
            ' ctr is 0 here, and each objective adds one number, so three objectives give "1 & 2 &
            ' 3".
            For q = 0 To _objectives.Count - 1
                ctr = ctr + 1
                buff_condition_defeat = buff_condition_defeat & ctr.ToString & " & "
            Next
            If (buff_condition_defeat <> "") Then
                ' Drops the trailing " & ", as in defeat_tact.
                buff_condition_defeat = buff_condition_defeat.Remove(buff_condition_defeat.Length - 3, 3)
            End If
            FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & buff_condition_defeat & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{terms")
            ' Term k names task t(k-1), because tasks count from 0 and terms from 1.
            ctr = 0
            For w = 0 To _objectives.Count - 1
                ctr = ctr + 1
                FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & ctr.ToString & ".task" & Chr(34))
                ' The terms name only a task, with no state line.
                FileArray.Add(StrDup(7, vbTab) & "{name " & Chr(34) & "t" & w.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(6, vbTab) & "}")
            Next
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "{actions")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
            ' victoria_tact names victoria_strat in its actions, and victoria_strat names
            ' victoria_tact.
            FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "victoria_strat" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34) & " {time 2}}")
            FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "gameover" & Chr(34))
            ' result win, after a 2 s delay.
            FileArray.Add(StrDup(6, vbTab) & "{result win}")
            ctr2 = ctr2 + 1
            ' The win message takes the next ctr2 number.
            descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "All the objectives have been caught up!" & Chr(34) & "}")
            FileArray.Add(StrDup(6, vbTab) & "{message " & Chr(34) & "All the objectives have been caught up!" & Chr(34) & "}")
            FileArray.Add(StrDup(5, vbTab) & "}")
            FileArray.Add(StrDup(4, vbTab) & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")
        End If

        ' Win when no living player-"2" human is left, once ritardo is set.
        FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "victoria_strat" & Chr(34))
        FileArray.Add(StrDup(4, vbTab) & "{condition")
        buff_condition_defeat = "1 & 2"
        FileArray.Add(StrDup(5, vbTab) & "{expression " & Chr(34) & buff_condition_defeat & Chr(34) & "}")
        FileArray.Add(StrDup(5, vbTab) & "{terms")
        FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "1.entities" & Chr(34))
        FileArray.Add(StrDup(7, vbTab) & "{selector")
        FileArray.Add(StrDup(8, vbTab) & "{player " & Chr(34) & "2" & Chr(34) & "}")
        FileArray.Add(StrDup(8, vbTab) & "{type human}")
        FileArray.Add(StrDup(8, vbTab) & "{state " & Chr(34) & "not dead" & Chr(34) & "}")
        FileArray.Add(StrDup(7, vbTab) & "}")
        FileArray.Add(StrDup(7, vbTab) & "{count")
        FileArray.Add(StrDup(8, vbTab) & "{op " & Chr(34) & "==" & Chr(34) & "}")
        FileArray.Add(StrDup(8, vbTab) & "{value 0}")
        FileArray.Add(StrDup(7, vbTab) & "}")
        FileArray.Add(StrDup(6, vbTab) & "}")
        FileArray.Add(StrDup(6, vbTab) & "{" & Chr(34) & "2.event" & Chr(34))
        FileArray.Add(StrDup(7, vbTab) & "{id " & Chr(34) & "ritardo" & Chr(34) & "}")
        FileArray.Add(StrDup(6, vbTab) & "}")

        FileArray.Add(StrDup(5, vbTab) & "}")
        FileArray.Add(StrDup(4, vbTab) & "}")
        FileArray.Add(StrDup(4, vbTab) & "{actions")
        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "trigger" & Chr(34))
        FileArray.Add(StrDup(6, vbTab) & "{name " & Chr(34) & "victoria_tact" & Chr(34) & "}")
        FileArray.Add(StrDup(5, vbTab) & "}")
        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "delay" & Chr(34) & " {time 2}}")
        FileArray.Add(StrDup(5, vbTab) & "{" & Chr(34) & "gameover" & Chr(34))
        FileArray.Add(StrDup(6, vbTab) & "{result win}")
        ' The last number ctr2 reaches in this method, after the task texts, gettrucks, the loss
        ' messages and the timer titles.
        ctr2 = ctr2 + 1
        descrizioni.Add(vbTab & "{" & Chr(34) & ctr2.ToString & Chr(34) & " " & Chr(34) & "All enemies have been eliminated!" & Chr(34) & "}")
        FileArray.Add(StrDup(6, vbTab) & "{message " & Chr(34) & "All enemies have been eliminated!" & Chr(34) & "}")
        FileArray.Add(StrDup(5, vbTab) & "}")
        FileArray.Add(StrDup(4, vbTab) & "}")
        FileArray.Add(StrDup(3, vbTab) & "}")


        ' Closes the triggers block; the lines after it start the mission block.
        FileArray.Add(StrDup(2, vbTab) & "}")
        ' A bare marker line with no tabs; block1 follows here and block2 further down.
        FileArray.Add("block1")
        ' The mission block holds the entity definitions, flags, pointers, tags, links,
        ' inventories and brains, up to the block2 marker.
        FileArray.Add("{mission")
        ' Chr(13) is added as an entry of its own.
        FileArray.Add(Chr(13))
        ' Fog is written only to turn it off; with fog of war on, the line is left out.
        If _fogofwar = False Then
            FileArray.Add(vbTab & "{Fog 0}")
        End If
        ' Loops over _entitymanager's entities by index; getEntityType, getEntity and
        ' getDefinition all take the same i.
        For i As Integer = 0 To _entitymanager.getCount() - 1

            ' getEntityType can give Nothing, which sends the entity to the Category -1 branch or
            ' straight to its definition.
            Dim ent_type As EntityType = _entitymanager.getEntityType(i)


            If (ent_type IsNot Nothing) Then

                Dim ent As Entity = _entitymanager.getEntity(i)

                If (ent_type IsNot Nothing) Then
                    ' Picks the texture before the definition is written at the end of the loop.
                    ' It uses "d" on region 3 and "1" on season 1 when the type has them, and a
                    ' random one from the type when "1" is carried into another season.
                    If (_map.Region = 3 AndAlso ent_type.hasTexNumber("d")) Then

                        ent.TexModNum = "d"
                    ElseIf (_map.Season = 1 AndAlso ent_type.hasTexNumber("1")) Then
                        ent.TexModNum = "1"
                    ElseIf (_map.Season <> 1 AndAlso ent.TexModNum IsNot Nothing AndAlso ent.TexModNum.Equals("1")) Then
                        ent.TexModNum = ent_type.getTexNumber(_map.rand)
                    End If

                Else
                    Dim mod_array As String()
                    mod_array = ent.TexModNum.Split(",")
                    If (_map.Region = 3 AndAlso mod_array(0) <> "") Then

                        ent.TexModNum = mod_array(0)
                    ElseIf (_map.Season = 1 AndAlso mod_array(1) <> "") Then
                        ent.TexModNum = mod_array(1)
                    Else
                        ent.TexModNum = Nothing
                    End If
                End If
            ElseIf _entitymanager._entities(i).Category = -1 Then

                ' Typeless entities of Category -1 carry a comma list in TexModNum. Field 1 is
                ' used on region 3, field 2 on season 1, and otherwise field 0 when it is not
                ' empty. A list shorter than the field read throws IndexOutOfRangeException.
                If _entitymanager._entities(i).texmodnum IsNot Nothing Then
                    Dim ent As Entity = _entitymanager.getEntity(i)
                    Dim mod_array As String()
                    mod_array = ent.TexModNum.Split(",")
                    If (_map.Region = 3 AndAlso mod_array(1) <> "") Then

                        ent.TexModNum = mod_array(1)
                    ElseIf (_map.Season = 1 AndAlso mod_array(2) <> "") Then
                        ent.TexModNum = mod_array(2)
                    ElseIf (mod_array(0) <> "") Then
                        ent.TexModNum = mod_array(0)
                    End If
                End If
                ' Paratroopers are moved to a random point within 400 of their drop point before
                ' their definition is written, so the file holds the new position.
                If para Then
                    ' Only entities that reach this branch, with no EntityType and Category -1,
                    ' are checked here; entities with a type keep the position they had.
                    If Not _entitymanager._entities(i).squad Is Nothing Then
                        If _entitymanager._entities(i).squad._name.Contains("paratroop") Then
                            ' Holds _percorso(9) converted to Integer, the pointer looked for
                            ' among the objectives.
                            Dim cas_fix_partenza As Integer = 0
                            Dim fatto As Integer = 0

                            ' Chooses by whether the entity's side has its own waypoints, the same
                            ' test the drop trigger makes.
                            If _waypoints(_entitymanager._entities(i).player.index).Count > 0 Then
                                ' -1 uses the path's own point in fields 6 and 7.
                                If _entitymanager._entities(i).squad._percorso(9) = -1 Then
                                    Dim fix_puntox As Single
                                    Dim fix_puntoy As Single
                                    ' coord_trans_x and coord_trans_y turn fields 6 and 7 into the
                                    ' point the paratrooper lands near.
                                    fix_puntox = coord_trans_x(_entitymanager._entities(i).squad._percorso(6))
                                    fix_puntoy = coord_trans_y(_entitymanager._entities(i).squad._percorso(7))
                                    Dim fix_punto As New System.Drawing.PointF(fix_puntox, fix_puntoy)

                                    ' getRandomLocationNear with radius 400 is called for each
                                    ' paratrooper separately, so the members spread around the
                                    ' same drop point.
                                    _entitymanager._entities(i).position = _map.getRandomLocationNear(fix_punto, 400)
                                Else

                                    Dim nomeA As String()
                                    nomeA = _entitymanager._entities(i).squad._percorso(8).Split("#")
                                    ' Multi-element paths with a pointer keep their position.
                                    If nomeA.Length > 1 Then

                                    Else
                                        ' Single-element paths land near the objective whose
                                        ' pointer matches _percorso(9). With no match the position
                                        ' stays.
                                        cas_fix_partenza = _entitymanager._entities(i).squad._percorso(9)
                                        ' Finds the first objective whose pointer equals the
                                        ' value; at most one objective is used.
                                        For fix_obj = 0 To _objectives.Count - 1
                                            If _objectives.Item(fix_obj).pointer = cas_fix_partenza Then
                                                ' The objective's x and y give the centre of the
                                                ' 400-unit spread.
                                                Dim fix_punto As New System.Drawing.PointF(_objectives.Item(fix_obj).x, _objectives.Item(fix_obj).y)
                                                _entitymanager._entities(i).position = _map.getRandomLocationNear(fix_punto, 400)
                                                Exit For
                                            End If
                                        Next
                                    End If


                                End If
                            Else
                                ' A side without its own waypoints always uses fields 6 and 7.
                                Dim fix_puntox As Single
                                Dim fix_puntoy As Single
                                fix_puntox = coord_trans_x(_entitymanager._entities(i).squad._percorso(6))
                                fix_puntoy = coord_trans_y(_entitymanager._entities(i).squad._percorso(7))
                                Dim fix_punto As New System.Drawing.PointF(fix_puntox, fix_puntoy)

                                _entitymanager._entities(i).position = _map.getRandomLocationNear(fix_punto, 400)
                            End If

                        End If

                    End If
                End If
            End If
            ' Written after all the changes above, so texture and position reach the file.
            FileArray.Add(_entitymanager.getDefinition(i))

        Next
        If _obj_flag = True Then

            For zzz = 0 To _objectives.Count - 1
                ' Each objective takes three ids in a row, one per flagstaff.
                Dim hex_value As Integer = _entitymanager.Hex
                Dim mid_value As Integer = _entitymanager.MID
                _entitymanager.prossimo()
                ' Writes three flagstaffs per objective at its position. PL<n> is in player 0's
                ' nation, IA<n> in player 1's, and neutral<n> has no TexMod. The tags must match
                ' the selectors in PL_capt and IA_capt.
                FileArray.Add(vbTab & "{Entity " & Chr(34) & "flagstaff" & Chr(34) & " 0x" & String.Format("{0:x4}", hex_value))
                Dim coord_flag As Point3D
                coord_flag = _objectives.Item(zzz)

                ' Flag positions give only X and Y, so all three flags stand at the objective's
                ' point.
                FileArray.Add(StrDup(2, vbTab) & "{position " & Local.FloatToString(coord_flag.X).ToString & " " & Local.FloatToString(coord_flag.Y).ToString & "}")
                ' PL<n> uses player 0's Nation as TexMod and IA<n> player 1's, so _players needs
                ' both items.
                FileArray.Add(StrDup(2, vbTab) & "{TexMod " & Chr(34) & _players.Item(0).Nation.ToString & Chr(34) & "}")
                ' PL and IA start undiscovered, and a capture makes the taker's flag discovered.
                FileArray.Add(StrDup(2, vbTab) & "{Discovered 0}")
                FileArray.Add(vbTab & "}")
                ' {0:x4} writes the id in lowercase hex padded to four digits: 255 gives 00ff, and
                ' a value above 65535 gives more digits.
                FileArray.Add(vbTab & "{Tags " & Chr(34) & "PL" & zzz.ToString & Chr(34) & " 0x" & String.Format("{0:x4}", hex_value) & "}")
                ' Reads the next id before calling prossimo again, the same read-then-advance
                ' order as for the first flag.
                hex_value = _entitymanager.Hex
                _entitymanager.prossimo()
                FileArray.Add(vbTab & "{Entity " & Chr(34) & "flagstaff" & Chr(34) & " 0x" & String.Format("{0:x4}", hex_value))
                coord_flag = _objectives.Item(zzz)
                FileArray.Add(StrDup(2, vbTab) & "{position " & Local.FloatToString(coord_flag.X).ToString & " " & Local.FloatToString(coord_flag.Y).ToString & "}")
                FileArray.Add(StrDup(2, vbTab) & "{TexMod " & Chr(34) & _players.Item(1).Nation.ToString & Chr(34) & "}")
                FileArray.Add(StrDup(2, vbTab) & "{Discovered 0}")
                FileArray.Add(vbTab & "}")
                FileArray.Add(vbTab & "{Tags " & Chr(34) & "IA" & zzz.ToString & Chr(34) & " 0x" & String.Format("{0:x4}", hex_value) & "}")
                hex_value = _entitymanager.Hex
                _entitymanager.prossimo()
                FileArray.Add(vbTab & "{Entity " & Chr(34) & "flagstaff" & Chr(34) & " 0x" & String.Format("{0:x4}", hex_value))
                coord_flag = _objectives.Item(zzz)
                FileArray.Add(StrDup(2, vbTab) & "{position " & Local.FloatToString(coord_flag.X).ToString & " " & Local.FloatToString(coord_flag.Y).ToString & "}")
                ' The neutral flag gets no TexMod and no Discovered line.
                FileArray.Add(vbTab & "}")
                FileArray.Add(vbTab & "{Tags " & Chr(34) & "neutral" & zzz.ToString & Chr(34) & " 0x" & String.Format("{0:x4}", hex_value) & "}")
            Next
        End If

        For i = 0 To _objectives.Count - 1
            ' Pointer entities take one id each, after the flags.
            Dim hex_value As Integer = _entitymanager.Hex
            _entitymanager.prossimo()
            ' Writes one pointer entity per objective, tagged "pointer" and "pointer"+i for the
            ' task's point entry.
            FileArray.Add(vbTab & "{Entity " & Chr(34) & "pointer" & Chr(34) & " 0x" & String.Format("{0:x4}", hex_value))
            Dim coord_pointer As Point3D
            coord_pointer = _objectives.Item(i)

            FileArray.Add(StrDup(2, vbTab) & "{position " & Local.FloatToString(coord_pointer.X).ToString & " " & Local.FloatToString(coord_pointer.Y).ToString & "}")
            FileArray.Add(vbTab & "}")
            ' Each pointer gets two tags, the shared "pointer" and its own pointer<i>.
            FileArray.Add(vbTab & "{Tags " & Chr(34) & "pointer" & Chr(34) & " " & Chr(34) & "pointer" & i.ToString & Chr(34) & " 0x" & String.Format("{0:x4}", hex_value) & "}")

        Next
        ' Written when either para or supp_div is set; the paratroop tags and the Marconist tags
        ' share this loop.
        If para Or supp_div Then

            For i2 = 0 To _squadmanager.getCount() - 1
                Dim cur_sq As Squad
                cur_sq = _squadmanager.getSquad(i2)
                If cur_sq._name.Contains("paratroop") Then
                    ' Each member's hex is formatted in the same way as the entity ids above.
                    For i3 = 0 To cur_sq._members.Count - 1
                        ' Every paratrooper starts tagged "hidden".
                        FileArray.Add(vbTab & "{Tags " & Chr(34) & "para" & Chr(34) & " " & Chr(34) & "hidden" & Chr(34) & " 0x" & String.Format("{0:x4}", cur_sq._members.Item(i3).hex) & "}")
                    Next
                End If
                ' A squad with a _percorso needs at least four fields there. In a
                ' Marconist squad with a transport, member 0 is tagged officer and member 1
                ' marconist, which is what the support triggers select, so it needs two members.
                If cur_sq._percorso IsNot Nothing AndAlso cur_sq._percorso(3) = "Marconist" And (cur_sq._transport IsNot Nothing) Then
                    FileArray.Add(vbTab & "{Tags " & Chr(34) & "officer" & Chr(34) & " 0x" & String.Format("{0:x4}", cur_sq._members.Item(0).hex) & "}")
                    FileArray.Add(vbTab & "{Tags " & Chr(34) & "marconist" & Chr(34) & " 0x" & String.Format("{0:x4}", cur_sq._members.Item(1).hex) & "}")

                End If

            Next

        End If

        ' getLink is asked twice per entity; an entity with no link gives Nothing and writes
        ' nothing.
        For i = 0 To _entitymanager.getCount() - 1
            If _entitymanager.getLink(i) IsNot Nothing Then
                FileArray.Add(_entitymanager.getLink(i))
            End If
        Next
        If para Then
            For i = 0 To _entitymanager.getCount() - 1
                Dim curr As Entity
                curr = _entitymanager.getEntity(i)
                ' Compares Type with "paratrooper_attach" exactly.
                If curr.Type = "paratrooper_attach" Then
                    Dim prev As Entity
                    ' Relies on each paratrooper_attach entity coming directly after the entity it
                    ' attaches to. An attach entity at index 0 would ask for index -1.
                    prev = _entitymanager.getEntity(i - 1)

                    ' Links the preceding entity to the attach entity, both as four-digit hex, so
                    ' ids 0x00a1 and 0x00a2 give {Link 0x00a1 {0x00a2 "attach"}}.
                    FileArray.Add(vbTab & "{Link 0x" & String.Format("{0:x4}", prev.Hex) & " {0x" & String.Format("{0:x4}", curr.Hex) & " " & Chr(34) & "attach" & Chr(34) & "}}")
                    ' The tag carries the paratrooper's MID but is put on the attach entity. The
                    ' lancio triggers select "paratrooper_air"+member MID, so this is the entity
                    ' they activate and retag as "calotta".
                    FileArray.Add(vbTab & "{Tags " & Chr(34) & "paratrooper_air" & prev.MID.ToString & Chr(34) & " " & Chr(34) & "hidden" & Chr(34) & " 0x" & String.Format("{0:x4}", curr.Hex) & "}")
                End If
            Next
        End If
        For i = 0 To _entitymanager.getCount - 1
            ' Inventories that are Nothing or empty are left out.
            If _entitymanager.getInventory(i) IsNot Nothing Then
                If _entitymanager.getInventory(i) <> "" Then
                    FileArray.Add(_entitymanager.getInventory(i))
                End If
            End If

        Next

        ' Every entity except the attach ones gets a Brain with the same fixed properties.
        For i = 0 To _entitymanager.getCount - 1
            Dim cur_ent As Entity
            cur_ent = _entitymanager.getEntity(i)
            ' Attach entities get no Brain.
            If cur_ent.Type <> "paratrooper_attach" Then
                ' getHexString supplies the id after "{Brain ".
                FileArray.Add(vbTab & "{Brain " & cur_ent.getHexString())
                FileArray.Add(StrDup(2, vbTab) & "{Properties")
                ' With AI off, every entity except categories 8, 68 and 88 goes under user
                ' control, so aircraft stay driven by their triggers.
                If AI_attivata = False And cur_ent.Category <> 8 And cur_ent.Category <> 68 And cur_ent.Category <> 88 Then
                    FileArray.Add(StrDup(3, vbTab) & "{control user}")
                End If
                ' fire_mode open, move_mode free, move_radius 3000 and ai_move enable are the same
                ' for every entity; only the control line depends on AI_attivata and the category.
                FileArray.Add(StrDup(3, vbTab) & "{fire_mode open}")
                FileArray.Add(StrDup(3, vbTab) & "{move_mode free}")
                FileArray.Add(StrDup(3, vbTab) & "{move_radius 3000}")
                FileArray.Add(StrDup(3, vbTab) & "{ai_move")
                FileArray.Add(StrDup(4, vbTab) & "{mode enable}")
                FileArray.Add(StrDup(3, vbTab) & "}")

                FileArray.Add(StrDup(2, vbTab) & "}")
                FileArray.Add(vbTab & "}")
            End If


        Next
        ' Marker for the second block: waypoints, players and squads.
        FileArray.Add("block2")
        FileArray.Add(StrDup(2, vbTab) & "{waypoints")

        'in caso sia attivo il supp collegamento in specifico
        If supp_div = True Then
            ' Waypoint "1000" at the origin, with a radius of 200 to 599, is the target of both
            ' support kinds.
            FileArray.Add(StrDup(3, vbTab) & "{" & Chr(34) & "1000" & Chr(34))
            FileArray.Add(StrDup(4, vbTab) & "{position 0 0 0}")
            FileArray.Add(StrDup(4, vbTab) & "{radius " & _map.rand.Next(200, 600).ToString & "}")
            FileArray.Add(StrDup(3, vbTab) & "}")
        End If
        ' Restarts from the same base as the zone pass, so the per-squad steps below have to stay
        ' in line with that pass.
        wp_path = (_waypoints(0).Count) + (_waypoints(1).Count)
        ' vec records the waypoint ids already written in this pass, so a shared waypoint appears
        ' only once.
        Dim vec As New ArrayList

        For k = 0 To _squadmanager.getCount() - 1
            Dim squads As Squad
            squads = _squadmanager.getSquad(k)

            If squads._percorso IsNot Nothing Then

                ' Type-6 squads take the same two ids here that the zone pass reserved for them.
                If squads._name.Substring(1, 1) = 6 Then
                    Dim buff_wp As String = Nothing
                    ' For type-6 squads the path point comes first, with a transition to the next
                    ' id.
                    buff_wp = buff_wp & StrDup(3, vbTab) & "{" & Chr(34) & wp_path.ToString & Chr(34) & vbCrLf
                    ' The path point is taken from fields 6 and 7 of _percorso.
                    punto_meta.X = coord_trans_x(squads._percorso(6))
                    punto_meta.Y = coord_trans_y(squads._percorso(7))
                    buff_wp = buff_wp & StrDup(4, vbTab) & "{position " & Local.FloatToString(punto_meta.X).ToString & " " & Local.FloatToString(punto_meta.Y).ToString & " 0}" & vbCrLf

                    wp_path = wp_path + 1
                    ' The transition names the next id, the exit point written just below.
                    buff_wp = buff_wp & StrDup(4, vbTab) & "{transition" & Chr(34) & wp_path.ToString & Chr(34) & "}" & vbCrLf
                    buff_wp = buff_wp & StrDup(3, vbTab) & "}" & vbCrLf
                    Dim xs, xp As Single
                    Dim ys, yp As Single
                    ' The starting point comes from member 0's Parent, so the squad needs at least
                    ' one member with a Parent.
                    xp = squads._members(0).Parent.Position.X
                    yp = squads._members(0).Parent.Position.Y
                    Dim mappa_x, mappa_y As Single
                    mappa_x = Math.Abs(_map._bounds(0)) + Math.Abs(_map._bounds(2))
                    mappa_y = Math.Abs(_map._bounds(1)) + Math.Abs(_map._bounds(3))
                    ' The exit point is the vehicle's position moved one map width across, as for
                    ' the "out_" zones.
                    xs = xp + (mappa_x And (xp < 0)) + (-mappa_x And (xp >= 0))
                    ys = yp + (mappa_y And (yp < 0)) + (-mappa_y And (yp >= 0))
                    ' The exit point has radius 50 and height 0, unlike the height 100 of the out_
                    ' zones.
                    buff_wp = buff_wp & StrDup(3, vbTab) & "{" & Chr(34) & wp_path.ToString & Chr(34) & vbCrLf
                    buff_wp = buff_wp & StrDup(4, vbTab) & "{position " & Local.FloatToString(xs).ToString & " " & Local.FloatToString(ys).ToString & " 0}" & vbCrLf
                    buff_wp = buff_wp & StrDup(4, vbTab) & "{radius 50}" & vbCrLf
                    buff_wp = buff_wp & StrDup(3, vbTab) & "}" & vbCrLf
                    FileArray.Add(buff_wp)
                    ' The second increment; with the one above, the squad has used two ids.
                    wp_path = wp_path + 1

                ElseIf squads._percorso.Length > 9 Then
                    Dim nomeA As String()
                    ' Split again here, since this pass does not reuse the zone pass's nameArr.
                    nomeA = squads._percorso(8).Split("#")

                    ' A path without a pointer gets one waypoint per element after the first, each
                    ' chained to the next, and the last has radius 50. Four elements from id 5
                    ' give 5 → 6 → 7.
                    If (squads._percorso(9) = -1) Then
                        Dim zk As Integer

                        ' Element 0 is skipped; elements 1 to Length - 1 become waypoints in
                        ' order.
                        For zk = 1 To nomeA.Length - 1
                            Dim posA As String()
                            ' Fields 1 and 2 of each element are the X and Y passed to
                            ' coord_trans_x and coord_trans_y.
                            posA = nomeA(zk).Split(":")
                            Dim buff_wp As String = Nothing
                            buff_wp = buff_wp & StrDup(3, vbTab) & "{" & Chr(34) & wp_path.ToString & Chr(34) & vbCrLf
                            punto_meta.X = coord_trans_x(posA(1))
                            punto_meta.Y = coord_trans_y(posA(2))
                            buff_wp = buff_wp & StrDup(4, vbTab) & "{position " & Local.FloatToString(punto_meta.X).ToString & " " & Local.FloatToString(punto_meta.Y).ToString & " 0}" & vbCrLf
                            ' Every waypoint but the last gets a transition; the last gets radius
                            ' 50 instead.
                            If zk < nomeA.Length - 1 Then

                                ' String + Integer adds numerically in VB, so "5" + 1 gives 6 and
                                ' the transition names the next id. With & it would have been
                                ' "51".
                                buff_wp = buff_wp & StrDup(4, vbTab) & "{transition" & Chr(34) & wp_path.ToString + 1 & Chr(34) & "}" & vbCrLf
                            Else
                                buff_wp = buff_wp & StrDup(4, vbTab) & "{radius 50}" & vbCrLf
                            End If

                            buff_wp = buff_wp & StrDup(3, vbTab) & "}" & vbCrLf
                            FileArray.Add(buff_wp)
                            ' One id per written waypoint.
                            wp_path = wp_path + 1
                        Next

                    Else
                        Dim buff_wp As String = Nothing
                        Dim posA As String()
                        ' Pointer-tied paths: paratroop squads write their own elements, and other
                        ' squads reuse a side waypoint.
                        If squads._name.Contains("paratroop") Then
                            nomeA = squads._percorso(8).Split("#")
                            ' A multi-element paratroop path is written in the same way as the
                            ' pointer-less case above.
                            If nomeA.Length > 1 Then

                                Dim zk As Integer

                                For zk = 1 To nomeA.Length - 1
                                    posA = nomeA(zk).Split(":")
                                    ' buff_wp is assigned here, not appended to, so each element
                                    ' starts a new string.
                                    buff_wp = StrDup(3, vbTab) & "{" & Chr(34) & wp_path.ToString & Chr(34) & vbCrLf
                                    punto_meta.X = coord_trans_x(posA(1))
                                    punto_meta.Y = coord_trans_y(posA(2))
                                    buff_wp = buff_wp & StrDup(4, vbTab) & "{position " & Local.FloatToString(punto_meta.X).ToString & " " & Local.FloatToString(punto_meta.Y).ToString & " 0}" & vbCrLf
                                    If zk < nomeA.Length - 1 Then

                                        buff_wp = buff_wp & StrDup(4, vbTab) & "{transition" & Chr(34) & wp_path.ToString + 1 & Chr(34) & "}" & vbCrLf
                                    Else
                                        buff_wp = buff_wp & StrDup(4, vbTab) & "{radius 50}" & vbCrLf
                                    End If

                                    buff_wp = buff_wp & StrDup(3, vbTab) & "}" & vbCrLf
                                    FileArray.Add(buff_wp)
                                    wp_path = wp_path + 1
                                Next
                            Else

                                ' Single-element paratroop paths share one waypoint per side at
                                ' getWaypointOffset plus the side index, and vec keeps it from
                                ' being written twice.
                                Dim tempor As Integer
                                ' waypoints1 is the squad's side's own waypoint list.
                                Dim waypoints1 As ArrayList
                                waypoints1 = _waypoints(squads._player.Index())
                                ' The shared id is getWaypointOffset for the squad's player plus
                                ' the side index.
                                tempor = getWaypointOffset(squads._player) + squads._player.Index
                                If (vec.Contains(tempor) = False) Then
                                    buff_wp = StrDup(3, vbTab) & "{" & Chr(34) & tempor.ToString & Chr(34) & vbCrLf
                                    Dim punto_temp As Point3D
                                    ' The side's list is read at the side index, so side 0 uses
                                    ' its first waypoint and side 1 its second, which needs at
                                    ' least two entries in side 1's list.
                                    punto_temp = waypoints1.Item(squads._player.Index())
                                    buff_wp = buff_wp & StrDup(4, vbTab) & "{position " & Local.FloatToString(punto_temp.X).ToString & " " & Local.FloatToString(punto_temp.Y).ToString & " 0}" & vbCrLf
                                    buff_wp = buff_wp & StrDup(4, vbTab) & "{radius 50}" & vbCrLf
                                    buff_wp = buff_wp & StrDup(3, vbTab) & "}" & vbCrLf
                                    FileArray.Add(buff_wp)
                                    ' Recording tempor in vec makes later single-element paratroop
                                    ' squads of that side skip the write.
                                    vec.Add(tempor)
                                    wp_path = wp_path + 2
                                End If

                            End If
                        Else
                            ' Other squads reuse their side's waypoint at _waypoint, written once
                            ' per id; ids below 0 are skipped. Each still advances wp_path as the
                            ' zone pass does.
                            wp_path = wp_path + (nomeA.Length - 1 + (1 And -(nomeA.Length = 1)))
                            If vec.Contains(squads._waypoint) = False And squads._waypoint > -1 Then
                                buff_wp = StrDup(3, vbTab) & "{" & Chr(34) & squads._waypoint.ToString & Chr(34) & vbCrLf
                                ' _waypoint is both the waypoint's name and the index into the
                                ' side's own list, so it must be below that list's Count.
                                punto_meta.X = _waypoints(squads._player.index())(squads._waypoint).X
                                punto_meta.Y = _waypoints(squads._player.index())(squads._waypoint).Y
                                buff_wp = buff_wp & StrDup(4, vbTab) & "{position " & Local.FloatToString(punto_meta.X).ToString & " " & Local.FloatToString(punto_meta.Y).ToString & " 0}" & vbCrLf
                                buff_wp = buff_wp & StrDup(4, vbTab) & "{radius 50}" & vbCrLf
                                buff_wp = buff_wp & StrDup(3, vbTab) & "}" & vbCrLf
                                FileArray.Add(buff_wp)
                                vec.Add(squads._waypoint)
                            End If
                        End If

                    End If

                End If

            End If

        Next

        FileArray.Add(StrDup(2, vbTab) & "}")
        FileArray.Add(vbTab & "}")
        FileArray.Add(vbTab & "{Players")
        ' The Players block holds only the user 1 line.
        FileArray.Add(StrDup(2, vbTab) & "{user 1}")
        FileArray.Add(vbTab & "}")

        FileArray.Add(vbTab & "{Squads")
        ' Squad definitions come from getDefinition in getSquad order.
        For i As Integer = 0 To _squadmanager.getCount() - 1
            FileArray.Add(_squadmanager.getDefinition(i))
        Next
        FileArray.Add(vbTab & "}")

        ' The final brace added to FileArray.
        FileArray.Add("}")
        ' Everything above only fills FileArray; nothing reaches disk until WriteFile.
        Me.WriteFile()
    End Sub
End Class
