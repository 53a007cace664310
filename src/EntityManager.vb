''' <summary>
''' Creates every entity and gives each a distinct hex id and MID. It draws them from two counters
''' that prossimo advances right after each new entity is added, so list order matches id order.
''' Entities go into _entities and are later read back by index for definitions, links and
''' inventories. Placement comes from _map: a random point on the player's edge or near a squad,
''' with a heading toward the far edge plus random jitter. AddVehicle also builds a Squad of crew
''' entities through _squadmanager, so setSquadManager must be called before any vehicle is added.
''' </summary>
Friend Class EntityManager
    ''' <summary>
    ''' Ids step by _increment, so successive entities get 0x8000, 0x8002, 0x8004 and so on.
    ''' </summary>
    Private _hex As Integer = &H8000
    Private _increment As Integer = 2
    ''' <summary>
    ''' MIDs start at 1 and step by one, in lockstep with the hex counter.
    ''' </summary>
    Private _mid As Integer = 1

    Public _map As Map

    Public _entities As New ArrayList
    ''' <summary>
    ''' rand.Next is never negative, so each "Mod 15" term falls in 0..14 and the heading jitter
    ''' falls in -14..14.
    ''' </summary>
    Private Const _headingvariation As Integer = 15
    ''' <summary>
    ''' Radius passed to getRandomLocationNear when placing squad humans around their squad
    ''' location.
    ''' </summary>
    Private Const _squadradius As Integer = 200

    Public _squadmanager As SquadManager    'Inserted only to check if the ID of Squad or Vehicle is already being used

    Private _vehicletypes As New ArrayList

    ''' <summary>
    ''' These two fields are passed only by the second AddHuman overload; nothing here assigns them,
    ''' so those humans get category -1 and no parent.
    ''' </summary>
    Private category As Integer = -1
    Private parent As Entity

    Public Sub New(ByVal map As Map, ByVal VehicleTypes As ArrayList)
        _map = map
        _vehicletypes = VehicleTypes
    End Sub

    ''' <summary>
    ''' Only places and stores the entity; it does not call prossimo, so the entity keeps its
    ''' existing hex and MID and the counters stay where they are.
    ''' </summary>
    Public Sub AddEntity(ByVal entity As Entity, ByVal player As Player)
        Dim edge As Integer = player.Edge
        Dim position As PointF = _map.getRandomLocation(edge)
        Dim turn As Single = _map.getFarEdgeDirection(edge, player.Index)
        turn += (_map.rand.Next Mod _headingvariation - _map.rand.Next Mod _headingvariation)
        entity.Position = position
        entity.Turn = turn
        _entities.Add(entity)
    End Sub

    ''' <summary>
    ''' Every Add method calls this right after storing an entity. Starting from the defaults, three
    ''' calls leave the counters at hex 0x8006 and MID 4.
    ''' </summary>
    Public Sub prossimo()
        _hex += _increment
        _mid = _mid + 1
    End Sub

    Public Function AddHuman(ByVal Type As String, ByVal player As Player, ByVal squad As Squad, ByVal SquadLocation As PointF, ByVal sk As String) As Entity
        Dim edge As Integer = player.Edge
        ' If the first route entry does not end with "-", its second character is read as the edge
        ' number, so an entry whose second character is 3 uses edge 3. The edge affects only the
        ' heading, because the position is taken near SquadLocation.
        If squad._percorso(0).EndsWith("-") = False Then
            edge = CInt(squad._percorso(0).Substring(1, 1))
        End If
        Dim position As PointF = _map.getRandomLocationNear(SquadLocation, _squadradius)
        Dim turn As Single = _map.getFarEdgeDirection(edge, player.Index)
        turn += (_map.rand.Next Mod _headingvariation - _map.rand.Next Mod _headingvariation)
        Dim entity As New Entity(True, Type, _hex, position, turn, player, _mid, squad, sk)
        _entities.Add(entity)
        prossimo()
        ' Paratroop squads get an extra non-human "paratrooper_attach" entity at the same spot
        ' with the next id. Its player is Nothing and its MID is 0, which Entity.getDefinition
        ' handles by writing no Player or MID lines.
        If squad._name.Contains("paratroop") Then
            Dim entity2 As New Entity(False, "paratrooper_attach", _hex, position, 0, Nothing, Nothing, Nothing, Nothing)
            _entities.Add(entity2)
            prossimo()
        End If
        Return entity
    End Function

    Public Function AddHuman(ByVal Type As String, ByVal player As Player) As Entity
        Dim edge As Integer = player.Edge
        ' Unlike the squad overload, this places the human anywhere on the player's own edge.
        Dim position As PointF = _map.getRandomLocation(edge)
        Dim turn As Single = _map.getFarEdgeDirection(edge, player.Index)
        turn += (_map.rand.Next Mod _headingvariation - _map.rand.Next Mod _headingvariation)
        Dim entity As New Entity(Nothing, True, Type, _hex, position, turn, player, _mid, category, parent, Nothing, Nothing)
        _entities.Add(entity)
        prossimo()
        Return entity
    End Function

    Public Function AddVehicle(ByVal entitytype As EntityType, ByVal player As Player) As Entity
        Dim edge As Integer = player.Edge
        ' Reference fields are ";"-separated: field 0 may override the edge as in AddHuman, and
        ' fields 6 and 7 hold X and Y for every category except 68.
        Dim posizione() As String = entitytype.riferimenti.Split(New Char() {";"c})
        If posizione(0).EndsWith("-") = False Then edge = CInt(posizione(0).Substring(1, 1))
        Dim position As PointF = _map.getRandomLocation(edge)
        If entitytype.category <> 68 Then
            ' StringToFloat reads a dot or a comma as the decimal separator, whatever the culture.
            position.X = coord_trans_x(StringToFloat(posizione(6)))
            position.Y = coord_trans_y(StringToFloat(posizione(7)))
        End If
        ' A category 8 type whose references mention "Marconist" is pinned to the first two
        ' _map._bounds values, overriding the coordinates above.
        If entitytype.category = 8 And entitytype.riferimenti.Contains("Marconist") Then
            position.X = _map._bounds(0)
            position.Y = _map._bounds(1)
        End If
        Dim turn As Single = _map.getFarEdgeDirection(edge, player.Index)
        Dim nome As String
        turn += (_map.rand.Next Mod _headingvariation - _map.rand.Next Mod _headingvariation)
        ' Category 7 sits 100 units further along both X and Y than its parent, for example
        ' (500,300) becomes (600,400). It takes the parent's turn exactly, because this assignment
        ' comes after the jitter; VB names are case-insensitive, so Turn here is the local turn.
        If entitytype.category = 7 Then
            position.X = entitytype.parent.Position.X + 100
            position.Y = entitytype.parent.Position.Y + 100
            Turn = entitytype.parent.Turn
        End If
        nome = Nothing
        ' This name later makes getLink add the "airstrike" tag.
        If entitytype.category = 8 And entitytype.riferimenti.Contains("Marconist") Then nome = "marconist"
        Dim entity As New Entity(entitytype.id, False, entitytype.type, _hex, position, turn, player, _mid, entitytype.category, entitytype.parent, entitytype.name, nome)

        _entities.Add(entity)
        prossimo()

        Dim parametri() As String = Nothing
        ' parametri refers to the same array as posizione; nothing is copied.
        parametri = posizione

        Dim squad As New Squad(entity._id, _squadmanager.ID, player, True, parametri)
        ' Appending the squad's id keeps the names of vehicle squads distinct.
        squad._name = squad._name & squad._id
        ' Crew are created after the vehicle, in the fixed order listed here, and each takes the
        ' next hex. A type with only a commander and a driver gives vehicle 0x8000, commander
        ' 0x8002 and driver 0x8004. The seat name passed to each is the slot's name, which getLink
        ' writes.
        If Not entitytype.commander Is Nothing Then squad.AddMember(AddCrew(entitytype.commander, player, entity, "commander"))
        If Not entitytype.gunner Is Nothing Then squad.AddMember(AddCrew(entitytype.gunner, player, entity, "gunner"))
        If Not entitytype.driver Is Nothing Then squad.AddMember(AddCrew(entitytype.driver, player, entity, "driver"))
        If Not entitytype.charger Is Nothing Then squad.AddMember(AddCrew(entitytype.charger, player, entity, "charger"))
        If Not entitytype.gunner1 Is Nothing Then squad.AddMember(AddCrew(entitytype.gunner1, player, entity, "gunner1"))
        If Not entitytype.gunner2 Is Nothing Then squad.AddMember(AddCrew(entitytype.gunner2, player, entity, "gunner2"))
        If Not entitytype.gunner3 Is Nothing Then squad.AddMember(AddCrew(entitytype.gunner3, player, entity, "gunner3"))
        If Not entitytype.passenger Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger, player, entity, "passenger"))
        If Not entitytype.passenger1 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger1, player, entity, "passenger1"))
        If Not entitytype.passenger2 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger2, player, entity, "passenger2"))
        If Not entitytype.passenger3 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger3, player, entity, "passenger3"))
        If Not entitytype.passenger4 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger4, player, entity, "passenger4"))
        If Not entitytype.passenger5 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger5, player, entity, "passenger5"))
        If Not entitytype.passenger6 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger6, player, entity, "passenger6"))
        If Not entitytype.passenger7 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger7, player, entity, "passenger7"))
        If Not entitytype.passenger8 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger8, player, entity, "passenger8"))
        If Not entitytype.passenger9 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger9, player, entity, "passenger9"))
        If Not entitytype.passenger10 Is Nothing Then squad.AddMember(AddCrew(entitytype.passenger10, player, entity, "passenger10"))

        If Not entitytype.seat1 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat1, player, entity, "seat1"))
        If Not entitytype.seat2 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat2, player, entity, "seat2"))
        If Not entitytype.seat3 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat3, player, entity, "seat3"))
        If Not entitytype.seat4 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat4, player, entity, "seat4"))
        If Not entitytype.seat5 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat5, player, entity, "seat5"))
        If Not entitytype.seat6 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat6, player, entity, "seat6"))
        If Not entitytype.seat7 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat7, player, entity, "seat7"))
        If Not entitytype.seat8 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat8, player, entity, "seat8"))
        If Not entitytype.seat9 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat9, player, entity, "seat9"))
        If Not entitytype.seat10 Is Nothing Then squad.AddMember(AddCrew(entitytype.seat10, player, entity, "seat10"))

        ' The squad is registered before _squadmanager.prossimo is called, so registration happens
        ' with the manager's current ID.
        _squadmanager.AddSquad(squad, player)
        _squadmanager.prossimo()
        If entitytype.texfile Is Nothing = False AndAlso entitytype.texnumber Is Nothing = False Then
            entity.TexModDir = entitytype.texfile
            ' getTexNumber can return Nothing, in which case no TexMod line is written for this
            ' vehicle.
            entity.TexModNum = entitytype.getTexNumber(_map.rand)
        End If
        Return entity
    End Function

    Public Function AddCrew(ByVal Type As String, ByVal player As Player, ByVal Parent As Entity, ByVal Seat As String) As Entity
        ' Crew carry no position; they are tied to the vehicle only through Parent and Seat.
        Dim entity As New Entity(Type, _hex, player, _mid, Parent, Seat)
        _entities.Add(entity)
        prossimo()
        Return entity
    End Function

    Public Function getCount() As Integer
        Return _entities.Count
    End Function

    ''' <summary>
    ''' Counts every non-human entry, which includes the paratrooper attachments as well as
    ''' vehicles.
    ''' </summary>
    Public Function getVehicleCount() As Integer
        Dim count As Integer = 0
        For index As Integer = 0 To _entities.Count - 1
            Dim entity As Entity = CType(_entities(index), Entity)
            If entity.Human = False Then
                count += 1
            End If
        Next
        Return count
    End Function

    Public Function getEntity(ByVal Index As Integer) As Entity
        Return CType(_entities(Index), Entity)
    End Function

    Public Function getEntityType(ByVal Index As Integer) As EntityType
        Dim ent As Entity = CType(_entities(Index), Entity)
        ' Entities with category -1 return Nothing without searching; otherwise the first vehicle
        ' type whose type string matches is returned.
        If ent.Category <> -1 Then
            For index1 As Integer = 0 To _vehicletypes.Count - 1
                Dim et As EntityType = CType(_vehicletypes(index1), EntityType)
                If ent.Type.Equals(et.type) Then
                    Return et
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Compares against lowercase four-digit text, so "0x800a" matches but "0x800A" or "0x800" does
    ''' not; the first match wins.
    ''' </summary>
    Public Function findEntity(ByVal hex As String) As Entity
        For index As Integer = 0 To _entities.Count - 1
            Dim temp As Entity = CType(_entities(index), Entity)
            Dim hexstring As String = "0x" & String.Format("{0:x4}", temp.Hex)
            If hexstring.Equals(hex) Then
                Return temp
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first entity with this MID, or Nothing when none has it.
    ''' </summary>
    Public Function findEntity(ByVal mid As Integer) As Entity
        For index As Integer = 0 To _entities.Count - 1
            Dim temp As Entity = CType(_entities(index), Entity)
            If temp.MID = mid Then
                Return temp
            End If
        Next
        Return Nothing
    End Function

    Public Function getDefinition(ByVal index As Integer) As String
        Dim entity As Entity = CType(_entities(index), Entity)
        ' Before writing a category 0 entity, it looks for a category 7 entity whose parent has
        ' the same hex and sets that as this entity's Parent. The assignment stays on the entity
        ' after the call.
        If entity.Category = 0 Then
            For index1 As Integer = 0 To _entities.Count - 1
                Dim temp As Entity = CType(_entities(index1), Entity)
                If temp.Parent Is Nothing = False And temp.Category = 7 Then
                    If entity.Hex = temp.Parent.Hex Then
                        entity.Parent = temp
                        Exit For
                    End If
                End If
            Next
        End If
        Return entity.getDefinition
    End Function

    Public Function getLink(ByVal index As Integer) As String
        Dim entity As Entity = CType(_entities(index), Entity)
        ' Category 7 entities are always left out of links, whatever Entity.getLink would return
        ' for them.
        If entity.Category <> 7 Then
            Return entity.getLink
        End If
        Return Nothing
    End Function


    Public Function getInventory(ByVal index As Integer) As String
        Dim entity As Entity = CType(_entities(index), Entity)
        ' Returns Nothing for any entity whose inventory was never set.
        Return entity.Inventory
    End Function
    Public Sub setSquadManager(ByVal squadmanager As SquadManager)
        _squadmanager = squadmanager
    End Sub
#Region "Properties"
    ''' <summary>
    ''' Setting Hex or MID reseeds the counters, so the next entity created takes exactly these
    ''' values.
    ''' </summary>
    Public Property Hex() As Integer
        Get
            Return _hex
        End Get
        Set(ByVal value As Integer)
            _hex = value
        End Set
    End Property
    Public Property MID() As Integer
        Get
            Return _mid
        End Get
        Set(ByVal value As Integer)
            _mid = value
        End Set
    End Property
#End Region
End Class
