' Writes the mission's localized text files, builds per-player waypoint lists and emits the action
' and truck script text for a generated mission. The generate methods append points to the
' per-player lists in _waypoints, and generateObjective appends to _objectives. getWaypoint,
' getAction and gettruck then read those lists and return brace-delimited script blocks as
' strings. Waypoints are numbered globally by joining the player lists in player index order, and
' path waypoints are numbered after all of them. getAction and gettruck leave their chosen id in
' the shared waypoint and wp_truck fields and may append pairs to wpenemy; getActions reads
' waypoint or wp_truck right after each getAction call to fill a squad's _waypoint.
Imports mow.Globals
Imports System.Drawing.Drawing2D

Partial Class Mission
    Inherits mow.FileHandler

    'Number	Tactic
    '0  	Defense
    '1  	Probe
    '2	Flank
    '3	Attack
    '4	Assault



    Public Sub WriteLocalizedBriefing(ByVal tattica0 As Integer, ByVal tattica1 As Integer)

        ' Nothing is written at all, neither this file nor campaign.lng, when no localized
        ' briefing filename is set.
        If _localizedBriefingFilename IsNot Nothing Then
            Dim nfile2 As New FileHandler(_localizedBriefingFilename)
            ' The file is one "{tags" block, closed by the "}" added after the descriptions; each
            ' line in between is a tab-indented {"key" "value"} pair.
            nfile2.FileArray.Add("{tags")


            Dim tacdut, tacced


            tacdut = ""
            tacced = ""
            If tattica0 = Defend Then
                tacdut = " Defend condition"
            ElseIf tattica0 = Probe Then
                tacdut = " Probe condition"
            ElseIf tattica0 = Flank Then
                tacdut = " Flank condition"
            ElseIf tattica0 = Attack Then
                tacdut = " Attack condition"
            ElseIf tattica0 = Assault Then
                tacdut = " Assault condition"
            End If
            If tattica1 = Defend Then
                tacced = " Defend condition"
            ElseIf tattica1 = Probe Then
                tacced = " Probe condition"
            ElseIf tattica1 = Flank Then
                tacced = " Flank condition"
            ElseIf tattica1 = Attack Then
                tacced = " Attack condition"
            ElseIf tattica1 = Assault Then
                tacced = " Assault condition"
            End If
            Dim briefing As String = ""

            briefing = ""

            Dim _title As String = Nothing
            ' A region other than 1, 2 or 3 leaves _title as Nothing; + on String operands treats
            ' Nothing as empty, so name_big then holds only the season.
            If _map.Region = 1 Then
                _title = "Western Front - "
            ElseIf _map.Region = 2 Then
                _title = "Eastern Front - "
            ElseIf _map.Region = 3 Then
                _title = "African Front - "
            End If

            Dim stagione As String = Nothing
            ' Seasons 1 to 3 map to Winter, Spring and Summer; any other value, including 0 or 4,
            ' falls to Autumn.
            If _map.Season = 1 Then
                stagione = "Winter"
            ElseIf _map.Season = 2 Then
                stagione = "Spring"
            ElseIf _map.Season = 3 Then
                stagione = "Summer"
            Else
                stagione = "Autumn"
            End If
            nfile2.FileArray.Add("	{""name"" ""Single Player Creator""}")
            nfile2.FileArray.Add("	{""name_big"" """ + _title + stagione + """}")
            ' place pairs the first two entries of nazione as "first vs second".
            nfile2.FileArray.Add("	"c & "{""place"" """ + nazione(0) + " vs " + nazione(1) + """"c + "}")
            ' The briefing value written here is always the empty string set above.
            nfile2.FileArray.Add("	{""briefing"" """ + briefing + """}")
            ' ToShortDateString follows the current culture's short date pattern, so the written
            ' text depends on the machine's culture settings.
            nfile2.FileArray.Add("	{""date"" """ + _date.ToShortDateString + """}")
            nfile2.FileArray.Add("	{""desc"" ""This is a mission for Single Player created with SP Creator""}")
            nfile2.FileArray.Add("	{""outro_completed"" ""Preparing for the next battle.""}")
            nfile2.FileArray.Add("	{""outro_failed"" ""God has not fought with us!""}")

            Dim i2 As Integer
            ' descrizioni lines are copied verbatim after the fixed entries and before the closing
            ' brace, so each must already be a tags entry for the block to stay well formed.
            For i2 = 0 To descrizioni.Count - 1
                nfile2.FileArray.Add(descrizioni(i2))
            Next i2

            nfile2.FileArray.Add("}")
            nfile2.WriteFile()

            ' A second file is built at a path made from _mowfolder and _active_mod, and its title
            ' names the active mod.
            nfile2 = New FileHandler(_mowfolder + "\mods\" + _active_mod + "\localization\mission\single\SPC\campaign.lng")
            nfile2.FileArray.Add("{tags")
            nfile2.FileArray.Add("	{""title"" ""On Mod " + _active_mod + """}")
            nfile2.FileArray.Add("	{""name"" ""Single Player Creator""}")
            nfile2.FileArray.Add("}")
            nfile2.WriteFile()
        End If
    End Sub
    ''' <summary>
    ''' Appends one objective point; Distance is passed to getRandomLocation together with the first
    ''' player's edge, so every objective is drawn relative to that edge.
    ''' </summary>
    Private Sub generateObjective(ByVal Distance As Single)
        Dim obj_ok As Boolean
        Dim obj As PointF
        Dim i As Integer
        Dim p As PointF
        Dim usedEdge As Integer = getFirstPlayer().Edge
        obj_ok = False
        obj = New PointF()
        ' A candidate is accepted once it lies more than 500 from every existing objective. The
        ' first objective is always accepted. If no candidate ever qualifies, the loop keeps
        ' running.
        While obj_ok = False
            obj = _map.getRandomLocation(usedEdge, 0.1, 0.1, Distance)
            obj_ok = True
            For i = 0 To _objectives.Count - 1
                p = CType(_objectives(i), PointF)
                ' A distance of exactly 500 also rejects the candidate.
                If _map.getDistance(obj, p) <= 500 Then
                    obj_ok = False
                    Exit For
                End If
            Next i
        End While
        _objectives.Add(obj)

    End Sub

    ''' <summary>
    ''' Returns the global id of a player's first waypoint: the total number of waypoints held by
    ''' all players with a lower index. If player 0 holds 3 waypoints, player 1's offset is 3, so
    ''' its local waypoint 2 becomes global id 5. Player 0 always gets 0.
    ''' </summary>
    Private Function getWaypointOffset(ByVal player As Player) As Integer
        Dim ctr As Integer = 0
        Dim i As Integer
        For i = 0 To player.Index - 1
            ctr += _waypoints(i).Count
        Next i
        Return ctr

    End Function

    ''' <summary>
    ''' rand.Next(1, 5) excludes its upper bound, so 1 to 4 waypoints are added around Location,
    ''' using the 400 passed to getRandomLocationNear.
    ''' </summary>
    Private Sub generateWaypointNear(ByVal Location As Point3D, ByVal player As Player)

        Dim location2D As New PointF(Location.X, Location.Y)
        Dim i As Integer
        Dim ra As ArrayList = _waypoints(player.Index)
        Dim nwp As Integer = _map.rand.Next(1, 5)
        For i = 0 To nwp - 1
            Dim wp As PointF = _map.getRandomLocationNear(location2D, 400)
            ' Each copy keeps the source's Description and Pointer and sets z to 0; getAction and
            ' gettruck later match waypoints to a target by Pointer, and getWaypoint casts list
            ' entries to Point3D.
            Dim newlocation As Point3D = New Point3D(wp.X, wp.Y, 0, Location.Description, Location.Pointer)
            ra.Add(newlocation)
        Next i

    End Sub

    ''' <summary>
    ''' Works like the Point3D overload but passes 500 and adds plain PointF entries, which have no
    ''' Pointer member.
    ''' </summary>
    Private Sub generateWaypointNear(ByVal Location As PointF, ByVal player As Player)

        Dim i As Integer
        Dim ra As ArrayList = _waypoints(player.Index)
        Dim nwp As Integer = _map.rand.Next(1, 5)
        For i = 0 To nwp - 1
            Dim wp As PointF = _map.getRandomLocationNear(Location, 500)
            ra.Add(wp)
        Next i

    End Sub
    ''' <summary>
    ''' Adds 1 to 4 zone locations. The edge is player.Edge + 2 as wrapped by _map.rollover, except
    ''' for a Defend player, who uses its own edge.
    ''' </summary>
    Private Sub generateZoneWaypoint(ByVal player As Player)

        Dim edgeIndex As Integer = _map.rollover(player.Edge + 2)
        If player.Tactics = Defend Then edgeIndex = player.Edge
        Dim i As Integer
        Dim ra As ArrayList = _waypoints(player.Index)
        Dim nwp As Integer = _map.rand.Next(1, 5)
        For i = 0 To nwp - 1
            Dim wp As PointF = _map.getRandomZoneLocation(edgeIndex)

            ra.Add(wp)
        Next i

    End Sub

    ''' <summary>
    ''' Adds exactly one waypoint whose placement arguments depend on the tactic. The last
    ''' getRandomLocation argument grows with the tactic: 0.2 for Defend, 0.5 for Probe and 0.9 for
    ''' Flank, Attack and Assault.
    ''' </summary>
    Private Sub generateWaypoint(ByVal player As Player)

        Dim ra As ArrayList = _waypoints(player.Index)
        Dim edgeIndex As Integer = player.Edge
        ' Default draw; a Tactics value outside the five cases keeps this point, which uses the
        ' same arguments as Defend.
        Dim waypoint_p As PointF = _map.getRandomLocation(edgeIndex, 0.1, 0.1, 0.2)
        Dim j As Integer

        Select Case player.Tactics
            Case Defend
                waypoint_p = _map.getRandomLocation(edgeIndex, 0.1, 0.1, 0.2)
            Case Probe
                waypoint_p = _map.getRandomLocation(edgeIndex, 0.1, 0.1, 0.5)
            Case Flank
                ' rand.Next(2) returns 0 or 1, so each Flank variant is picked about half the
                ' time: 1 puts 0.6 in the first fraction argument, 0 puts it in the second.
                j = _map.rand.Next(2)
                If j > 0 Then
                    waypoint_p = _map.getRandomLocation(edgeIndex, 0.6, 0.1, 0.9)
                Else
                    waypoint_p = _map.getRandomLocation(edgeIndex, 0.1, 0.6, 0.9)
                End If
            Case Attack
                waypoint_p = _map.getRandomLocation(edgeIndex, 0.1, 0.1, 0.9)
            Case Assault
                waypoint_p = _map.getRandomLocation(edgeIndex, 0.1, 0.1, 0.9)
        End Select



        ra.Add(waypoint_p)
    End Sub
    ''' <summary>
    ''' Builds the script text for one waypoint. Index is local to the player's list, and the
    ''' emitted name is the getWaypointOffset result plus Index. The entry is cast to Point3D and
    ''' written with its X, Y and a z of 0.
    ''' </summary>
    Private Function getWaypoint(ByVal Index As Integer, ByVal player As Player) As String
        Dim found As Boolean
        Dim newwaypoint As String
        Dim r As ArrayList = _waypoints(player.Index)
        Dim off As Integer = getWaypointOffset(player)
        Dim wpindex As Integer = off + Index
        ' Opens the block at three tabs with the id in quotes, so local index 2 of player 1 after
        ' 3 player-0 waypoints is written as "5".
        newwaypoint = StrDup(3, vbTab) + "{""" + wpindex.ToString + """" + vbCrLf
        Dim p As Point3D
        p = CType(r(Index), Point3D)
        newwaypoint += StrDup(4, vbTab) + "{position " + Local.FloatToString(p.X).ToString + " " + Local.FloatToString(p.Y).ToString + " 0}" + vbCrLf

        found = False
        ' Only the first paratroop squad whose _waypoint equals this id is used; getActions sets
        ' that value, so squads not yet assigned are never matched.
        For i As Integer = 0 To _squadmanager.getCount - 1
            Dim ds As Squad = CType(_squadmanager._squads(i), Squad)
            If ds._name.Contains("paratroop") And ds._waypoint = wpindex Then
                ' The paired drop-off waypoint is named id + 100, e.g. "105" for waypoint 5, and
                ' the first block links to it through transition instead of a radius.
                Dim waypointTransport As Integer = wpindex + 100
                newwaypoint += StrDup(4, vbTab) + "{transition""" + waypointTransport.ToString + """}" + vbCrLf
                newwaypoint += StrDup(3, vbTab) + "}" + vbCrLf
                Dim xbase As Single = ds._transport.Position.X
                Dim ybase As Single = ds._transport.Position.Y
                Dim xsize As Single = Math.Abs(_map._bounds(0)) + Math.Abs(_map._bounds(2))
                Dim ysize As Single = Math.Abs(_map._bounds(1)) + Math.Abs(_map._bounds(3))
                ' True converts to -1 (all bits set) and False to 0, so And either keeps the size
                ' or clears it. The point moves one full map span toward the other side: with X
                ' bounds spanning 2000, x = -300 gives 1700 and x = 300 gives -1700. And also
                ' turns the Single size into a whole number.
                Dim nx As Single = xbase + ((xsize) And (xbase < 0)) + (((-xsize) And (xbase >= 0)))
                Dim ny As Single = ybase + ((ysize) And (ybase < 0)) + (((-ysize) And (ybase >= 0)))


                newwaypoint += StrDup(3, vbTab) + "{""" + waypointTransport.ToString + """" + vbCrLf
                newwaypoint += StrDup(4, vbTab) + "{position " + Local.FloatToString(nx).ToString + " " + Local.FloatToString(ny).ToString + " 0" + "}" + vbCrLf
                newwaypoint += StrDup(4, vbTab) + "{radius 50}" + vbCrLf
                newwaypoint += StrDup(3, vbTab) + "}"
                found = True
                Exit For
            End If
        Next i
        ' Without a paratroop match, the single block is closed with radius 50. In both paths the
        ' returned text ends with a closing brace and no line break.
        If Not found Then
            newwaypoint += StrDup(4, vbTab) + "{radius 50}" + vbCrLf
            newwaypoint += StrDup(3, vbTab) + "}"
        End If

        Return newwaypoint
    End Function

    ''' <summary>
    ''' Concatenates the action text of every squad in squad manager order; that order also fixes
    ''' the path waypoint ids that getAction computes.
    ''' </summary>
    Private Function getActions() As String
        Dim actions As String = ""
        Dim i As Integer
        For i = 0 To _squadmanager.getCount - 1
            Dim squad As Squad = _squadmanager.getSquad(i)
            Dim done As Boolean = False
            ' A negative Commander is reset to 0 on the squad itself, so the first member is used
            ' as commander from then on.
            If squad.Commander < 0 Then
                squad.Commander = 0
            End If

            Dim d1 As Entity = CType(squad._members(squad.Commander), Entity)

            ' A commander inside a parent entity acts through the parent's MID unless the parent's
            ' Category is 88, 68, 8 or 0. In those cases the squad gets no action and its
            ' _waypoint is left alone.
            If d1.Parent IsNot Nothing Then
                If d1.Parent.Category <> 88 And d1.Parent.Category <> 68 And d1.Parent.Category <> 8 And d1.Parent.Category <> 0 Then
                    ' The category passed on is the second character of the squad name read as a
                    ' number; the name must have a numeric second character or the conversion
                    ' throws.
                    actions += getAction(squad._name, CType(d1.Parent.MID, String), squad.player, CType(squad._name.Substring(1, 1), Integer), Nothing, squad.player.Tactics, squad._percorso)
                    done = True
                End If
            Else
                ' A squad whose commander has no parent always gets an action, with category 0.
                actions += getAction(squad._name, squad.getCommander.ToString, squad.player, 0, Nothing, squad.player.Tactics, squad._percorso)
                done = True
            End If
            ' This runs after getAction, so waypoint and wp_truck hold what that call left. When
            ' getAction wrote nothing for this squad, because its percorso was short, they still
            ' hold values from an earlier call. Only a _waypoint of -1 is replaced.
            If done Then
                If squad.player.Index = 0 Then
                    If squad._waypoint = -1 Then squad._waypoint = waypoint
                Else
                    If squad._waypoint = -1 Then squad._waypoint = wp_truck
                End If
            End If

        Next i
        Return actions
    End Function

    ''' <summary>
    ''' Returns Nothing when percorso is Nothing or has 8 or fewer entries. With more than 7 entries
    ''' it writes a squad_state block setting normal movement. With more than 9 it also picks a
    ''' target waypoint, either from percorso(9) or from the path numbering, and for squads that are
    ''' neither category 7 nor paratroop wraps it in a waypoint action naming MIDs.
    ''' </summary>
    Private Function getAction(ByVal nomesq As String, ByVal MIDs As String, ByVal player As Player, ByVal category As Integer, ByVal parent As Entity, ByVal Tactics As Integer, ByVal percorso() As String) As String
        Dim action As String = Nothing
        If percorso IsNot Nothing Then
            If percorso.Length > 7 Then
                action += StrDup(5, vbTab) + "{""squad_state""" + vbCrLf
                action += StrDup(6, vbTab) + "{squad """ + nomesq + """}" + vbCrLf
                action += StrDup(6, vbTab) + "{movement" + vbCrLf
                Dim mode As String = "normal"

                action += StrDup(7, vbTab) + "{mode " + mode + "}" + vbCrLf
                action += StrDup(7, vbTab) + "{type normal}" + vbCrLf
                action += StrDup(6, vbTab) + "}" + vbCrLf

                action += StrDup(5, vbTab) + "}" + vbCrLf
                If percorso.Length > 9 Then
                    If category <> 7 And Not nomesq.Contains("paratroop") Then
                        action += StrDup(5, vbTab) + "{""waypoint""" + vbCrLf
                        action += StrDup(6, vbTab) + "{""who""" + vbCrLf
                        action += StrDup(7, vbTab) + "{type actor}" + vbCrLf
                        action += StrDup(7, vbTab) + "{actors" + vbCrLf
                        action += StrDup(8, vbTab) + "{mids " + MIDs + "}" + vbCrLf
                        action += StrDup(7, vbTab) + "}" + vbCrLf
                        action += StrDup(6, vbTab) + "}" + vbCrLf
                        action += StrDup(6, vbTab) + "{action" + vbCrLf
                        action += StrDup(7, vbTab) + "{type start}" + vbCrLf
                    End If
                    'local percorso
                    Dim waypointstring As String() = percorso(8).Split("#"c)


                    ' percorso holds strings, which the loose typing compares numerically with -1;
                    ' any other value is treated as a Pointer to match.
                    If percorso(9) <> -1 Then

                        'scelta a random del waypoint per indirizzare i giochi
                        Do
                            ' Random indices are drawn until one has a Pointer equal to
                            ' percorso(9), so the loop ends only if such an entry exists in this
                            ' player's list. The result is a local index into that list.
                            waypoint = _map.rand.Next(0, _waypoints(player.Index).Count)
                        Loop Until _waypoints(player.Index)(waypoint).Pointer = percorso(9)

                    Else


                        ' Path waypoints are numbered after all waypoints of players 0 and 1. The
                        ' loop then adds the count used by each squad ahead of this one in manager
                        ' order. A category 6 squad adds 2. Squads with more than 9 path entries
                        ' add one fewer than the number of '#'-separated parts of percorso(8): at
                        ' least 1 for ordinary squads, that count for category 7 or paratroop
                        ' squads with percorso(9) = -1 and more than one part, else 2. Squads with
                        ' shorter paths add nothing.
                        wp_path = _waypoints(0).Count + _waypoints(1).Count


                        Dim ds As Squad
                        For i3 As Integer = 0 To _squadmanager.getCount - 1
                            ds = _squadmanager.getSquad(i3)


                            ' Example: with 4 and 3 generated waypoints the count starts at 7. An
                            ' earlier category 6 squad makes it 9, and an earlier ordinary squad
                            ' whose percorso(8) is "a#b#c" adds 2, so this squad gets 11. If no
                            ' squad has this name, waypoint keeps its previous value.
                            If ds._name = nomesq Then
                                waypoint = wp_path

                                Exit For
                            Else
                                If ds._name.Substring(1, 1) = 6 Then
                                    wp_path += 2
                                Else
                                    If ds._percorso.Length > 9 Then
                                        Dim waypointstring3 As String() = ds._percorso(8).Split("#"c)


                                        If Not ds._name.Contains("paratroop") And Not ds._name.Substring(1, 1) = 7 Then
                                            ' 1 And True is 1 and 1 And False is 0, so a single
                                            ' part still counts as one waypoint.
                                            wp_path += waypointstring3.Length - 1 + ((1 And (waypointstring3.Length = 1)))

                                        ElseIf ds._percorso(9) = -1 And waypointstring3.Length > 1 Then

                                            wp_path += waypointstring3.Length - 1

                                        Else

                                            wp_path += 2
                                        End If

                                    End If
                                End If
                            End If


                        Next i3


                    End If

                    ' wp_truck mirrors the chosen id, so getActions can read it for players other
                    ' than index 0.
                    wp_truck = waypoint


                    ' For player 1 with a Pointer target, wpenemy gains two entries: the local
                    ' waypoint index, then the index of the objective with the same pointer. If
                    ' none matches, the For loop leaves obj at _objectives.Count; if player 1 has
                    ' no waypoints, obj stays 0.
                    If player.Index = 1 Then
                        If percorso(9) <> -1 Then
                            wpenemy.Add(waypoint)
                            Dim temp As Integer
                            Dim obj As Integer
                            If _waypoints(1).Count > 0 Then
                                temp = _waypoints(1)(wp_truck).pointer
                                For obj = 0 To _objectives.Count - 1
                                    If _objectives(obj).pointer = temp Then
                                        Exit For
                                    End If
                                Next obj
                            End If
                            wpenemy.Add(obj)
                        End If

                    End If
                    'end of local percorso

                    If nomesq.Contains("paratroop") And percorso(8).Contains("#") Then
                        'nothing
                    Else
                        ' Closes the waypoint action under the same category and paratroop test
                        ' that opened it, so the braces balance; Trim turns the integer id into
                        ' its text.
                        If category <> 7 And Not nomesq.Contains("paratroop") Then

                            action += StrDup(7, vbTab) + "{waypoint """ + Trim(waypoint) + """}" + vbCrLf
                            action += StrDup(6, vbTab) + "}" + vbCrLf
                            action += StrDup(5, vbTab) + "}" + vbCrLf
                        End If
                    End If


                End If
            End If


        End If
        Return action
    End Function

    ''' <summary>
    ''' Concatenates gettruck output for each squad whose name has 7 as its second character, in
    ''' manager order. Each such squad's first member must have a parent entity, whose MID becomes
    ''' MIDs; that parent's own parent is the entity the blocks attach and later unlink.
    ''' </summary>
    Private Function gettrucks(ByVal ctr2 As Integer) As String
        Dim mytruck As String = ""
        Dim j As Integer

        For j = 0 To _squadmanager.getCount - 1
            Dim squad As Squad = _squadmanager.getSquad(j)

            If squad._name.Substring(1, 1) = 7 Then
                mytruck += gettruck(squad._name, CType(squad._members(0).Parent.MID, String), squad._player, squad._members(0).Parent.Parent, squad._percorso)
            End If
        Next

        Return mytruck
    End Function

    ''' <summary>
    ''' Returns an empty string unless percorso has more than 9 entries. Otherwise it writes two
    ''' blocks keyed by MIDs. The first waits, attaches MIDs to parent, waits again and sends MIDs
    ''' to the chosen waypoint. The second unlinks parent once parent is in the zone "obj" plus
    ''' wp_id2 and no MIDs entity is inhabited.
    ''' </summary>
    Private Function gettruck(ByVal nomesq As String, ByVal MIDs As String, ByVal player As Player, ByVal parent As Entity, ByVal percorso() As String) As String
        Dim truckcond As String = ""
        If percorso IsNot Nothing Then


            If percorso.Length > 9 Then


                truckcond = StrDup(3, vbTab) + "{""Gun truck/traina_" + MIDs + """" + vbCrLf
                truckcond += StrDup(4, vbTab) + "{actions" + vbCrLf
                truckcond += StrDup(5, vbTab) + "{""delay""" + vbCrLf
                ' rand.Next(10, 20) excludes 20, so the first delay is 10 to 19.
                truckcond += StrDup(6, vbTab) + "{time " + (_map.rand.Next(10, 20)).ToString + "}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "{""action""" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{selector" + vbCrLf
                truckcond += StrDup(7, vbTab) + "{mids " + MIDs + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{action attach}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{target" + vbCrLf
                truckcond += StrDup(7, vbTab) + "{mids " + parent.MID.ToString + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "{""delay""" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{time 2}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "{""actor_to_waypoint""" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{selector" + vbCrLf
                truckcond += StrDup(7, vbTab) + "{mids " + MIDs + "}" + vbCrLf
                'local percorso
                Dim waypointstring As String() = percorso(8).Split("#"c)
                ' wp_id2 names the zone in the second block. It holds the squad's own _waypoint in
                ' the path case, the matching objective index for player 1 with a Pointer target,
                ' and the Integer default 0 otherwise.
                Dim wp_id2 As Integer
                If percorso(9) <> -1 Then

                    'check in the waypoints the target truck is referring to 
                    Do
                        ' Uses the same Pointer search as getAction; it ends only when a matching
                        ' entry exists.
                        waypoint = _map.rand.Next(0, _waypoints(player.Index).Count)
                    Loop Until _waypoints(player.Index)(waypoint).Pointer = percorso(9)

                Else


                    ' Path numbering repeats getAction's rules step for step; changing one without
                    ' the other gives a squad different ids in the two outputs.
                    wp_path = _waypoints(0).Count + _waypoints(1).Count


                    Dim ds As Squad
                    For i3 As Integer = 0 To _squadmanager.getCount - 1
                        ds = _squadmanager.getSquad(i3)


                        If ds._name = nomesq Then
                            waypoint = wp_path
                            wp_id2 = ds._waypoint
                            Exit For
                        Else
                            If ds._name.Substring(1, 1) = 6 Then
                                wp_path += 2
                            Else
                                If ds._percorso.Length > 9 Then
                                    Dim waypointstring3 As String() = ds._percorso(8).Split("#"c)


                                    If Not ds._name.Contains("paratroop") And Not ds._name.Substring(1, 1) = 7 Then
                                        wp_path += waypointstring3.Length - 1 + ((1 And (waypointstring3.Length = 1)))

                                    ElseIf ds._percorso(9) = -1 And waypointstring3.Length > 1 Then

                                        wp_path += waypointstring3.Length - 1

                                    Else

                                        wp_path += 2
                                    End If

                                End If
                            End If
                        End If


                    Next i3


                End If

                wp_truck = waypoint


                If player.Index = 1 Then
                    If percorso(9) <> -1 Then
                        wpenemy.Add(waypoint)
                        Dim temp As Integer
                        If _waypoints(1).Count > 0 Then
                            temp = _waypoints(1)(wp_truck).pointer
                            ' The loop variable is wp_id2 itself, so on a match it keeps the
                            ' objective index used for the zone name; with no match it ends at
                            ' _objectives.Count.
                            For wp_id2 = 0 To _objectives.Count - 1
                                If _objectives(wp_id2).pointer = temp Then
                                    Exit For
                                End If
                            Next wp_id2
                        End If
                        wpenemy.Add(wp_id2)
                    End If

                End If


                ' Closes the actor_to_waypoint selector opened above, before the waypoint line.
                truckcond += StrDup(6, vbTab) + "}" + vbCrLf

                truckcond += StrDup(6, vbTab) + "{waypoint """ + Trim(waypoint) + """}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "}" + vbCrLf
                truckcond += StrDup(4, vbTab) + "}" + vbCrLf
                truckcond += StrDup(3, vbTab) + "}" + vbCrLf

                truckcond += StrDup(3, vbTab) + "{""Gun truck/sgancia_" + MIDs + """" + vbCrLf
                truckcond += StrDup(4, vbTab) + "{condition" + vbCrLf
                truckcond += StrDup(5, vbTab) + "{type 1}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "{terms" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{""1.entities""" + vbCrLf
                truckcond += StrDup(7, vbTab) + "{selector" + vbCrLf
                truckcond += StrDup(8, vbTab) + "{mids " + parent.MID.ToString + "}" + vbCrLf
                ' The zone name is "obj" followed by wp_id2, e.g. obj2 for objective index 2.
                truckcond += StrDup(8, vbTab) + "{zone ""obj" + wp_id2.ToString + """}" + vbCrLf

                truckcond += StrDup(7, vbTab) + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{""2.entities""" + vbCrLf
                truckcond += StrDup(7, vbTab) + "{selector" + vbCrLf
                truckcond += StrDup(8, vbTab) + "{mids " + MIDs + "}" + vbCrLf
                truckcond += StrDup(8, vbTab) + "{state inhabited}" + vbCrLf
                truckcond += StrDup(7, vbTab) + "}" + vbCrLf
                truckcond += StrDup(7, vbTab) + "{count" + vbCrLf
                truckcond += StrDup(8, vbTab) + "{op ""==""}" + vbCrLf
                truckcond += StrDup(8, vbTab) + "{value 0}" + vbCrLf
                truckcond += StrDup(7, vbTab) + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "}" + vbCrLf

                truckcond += StrDup(5, vbTab) + "}" + vbCrLf
                truckcond += StrDup(4, vbTab) + "}" + vbCrLf
                truckcond += StrDup(4, vbTab) + "{actions" + vbCrLf
                truckcond += StrDup(5, vbTab) + "{""linker""" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{selector" + vbCrLf
                truckcond += StrDup(7, vbTab) + "{mids " + MIDs + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{action unlink}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "{entities" + vbCrLf
                truckcond += StrDup(7, vbTab) + "{mids " + parent.MID.ToString + "}" + vbCrLf
                truckcond += StrDup(6, vbTab) + "}" + vbCrLf
                truckcond += StrDup(5, vbTab) + "}" + vbCrLf
                truckcond += StrDup(4, vbTab) + "}" + vbCrLf
                truckcond += StrDup(3, vbTab) + "}" + vbCrLf
            End If
        End If

        Return truckcond

    End Function

    ''' <summary>
    ''' Builds an Italian description phrase. The opening depends on whether p.Number is 1, and the
    ''' rest on Tactics 0 to 4 in the order of the table at the top of the class. Any other Tactics
    ''' value leaves only the opening; desc starts as Nothing, which += treats as empty.
    ''' </summary>
    Private Function getMissionDesc(ByVal p As Player) As String
        Dim desc As String = Nothing
        If p.Number = 1 Then
            desc += "Stiamo "
        Else
            desc += "Il nemico sta "
        End If
        Select Case p.Tactics
            Case 0
                desc += "in difesa. "
            Case 1
                desc += "lanciando un attacco esplorativo. "
            Case 2
                desc += "lanciando un attacco sul fianco. "
            Case 3
                desc += "lanciando un attacco. "
            Case 4
                desc += "effettuando un assalto frontale. "


        End Select
        Return desc

    End Function
End Class
