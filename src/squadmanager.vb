''' <summary>
''' Creates and keeps the squads of a mission, numbering them through _id. The EntityType overload
''' builds a squad from its record, creates a matching transport from the player's vehicle types,
''' and places the commander and members at the position given by record fields 6 and 7. The Squad
''' overload places an already built squad at a random location on the player's edge, and
''' getDefinition returns the text of a stored squad.
''' </summary>
Friend Class SquadManager

    Private _entitymanager As mow.EntityManager
    Private _map As mow.Map
    Public _name As String
    ''' <summary>
    ''' Id given to the next squad built from an EntityType; only that overload advances it, through
    ''' prossimo.
    ''' </summary>
    Public _id As Integer = 0
    Public _squads As New ArrayList

    ''' <summary>
    ''' Copied into each squad that the EntityType overload creates, with whatever values they hold
    ''' at that time.
    ''' </summary>
    Public _production, _cost As Integer
    Public _percorso() As String
    Public _trasporto As Entity

    Sub New(ByVal entitymanager As mow.EntityManager, ByVal map As mow.Map)
        _entitymanager = entitymanager
        _map = map
    End Sub

    Public Sub AddSquad(ByVal squad As Squad, ByVal player As Player)

        Dim randomEdge, memberCount As Integer
        Dim location As PointF
        Dim member As Entity

        randomEdge = player.Edge

        'Create new random location as base for the squad
        _squads.Add(squad)
        ' One location is drawn for the whole squad, so every member starts at the same point.
        location = _map.getRandomLocation(randomEdge)

        'Set all squad members to the random location
        For memberCount = 0 To squad.getCount() - 1
            member = squad.getMember(memberCount)
            member.Position = location

        Next memberCount

    End Sub

    Sub prossimo()
        _id += 1
    End Sub

    Public Sub AddSquad(ByVal entitytype As EntityType, ByVal player As Player)

        Dim randomEdge As Integer
        Dim location As PointF
        Dim member As Entity
        Dim armaequip As String
        Dim squad As Squad
        Dim h As Integer

        Dim tipo_membro As String

        randomEdge = player.Edge

        Dim splitter() As Char = {";"c}
        Dim pc() As String
        pc = entitytype.riferimenti.Split(splitter)

        Dim membro As Integer

        Dim percorso() As String = Nothing

        percorso = pc

        'create squad with name and ID based on the typename
        _name = entitytype.id & _id
        _trasporto = Nothing
        ' The transport is the first player vehicle type whose type equals the squad's truck and
        ' whose record equals the squad's; if there is none, the squad gets Nothing as its
        ' transport.
        For h = 0 To player.tipoveicoli.Count - 1
            If (player.tipoveicoli(h).type = entitytype.truck And player.tipoveicoli(h).riferimenti = entitytype.riferimenti) Then
                Dim tip As EntityType
                tip = CType(player.tipoveicoli(h), EntityType)
                _trasporto = _entitymanager.AddVehicle(tip, player)
                Exit For
            End If

        Next
        squad = New Squad(_name, _id, player, _production, _cost, percorso, _trasporto)
        prossimo()
        _squads.Add(squad)
        location = New PointF
        ' Record fields 6 and 7 are panel coordinates converted to world coordinates, so the
        ' record needs at least eight fields.
        location.X = coord_trans_x(StringToFloat(pc(6)))
        location.Y = coord_trans_y(StringToFloat(pc(7)))

        'add commander to squad
        armaequip = entitytype.sk_commander
        member = squad.AddMember(_entitymanager.AddHuman(entitytype.commander, player, squad, location, armaequip))

        ' The commander was added first, so index 0 points at it.
        squad.Commander = 0

        'add members
        For membro = 0 To entitytype.members.Count - 1
            tipo_membro = (entitytype.members(membro)).ToString
            ' sk_members is read in step with members, so when it is not empty it needs at least
            ' as many entries as members.
            If entitytype.sk_members.Count > 0 Then
                armaequip = (entitytype.sk_members(membro)).ToString
            Else
                armaequip = Nothing
            End If
            squad.AddMember(_entitymanager.AddHuman(tipo_membro, player, squad, location, armaequip))
        Next membro

    End Sub

    Function getCount() As Integer
        Return _squads.Count
    End Function

    Function getCountExcludingCrews() As Integer
        Dim count As Integer
        Dim i As Integer
        Dim squad As Squad
        count = 0
        For i = 0 To _squads.Count - 1
            squad = CType(_squads.Item(i), mow.Squad)
            If squad.Crew = False Then count += 1
        Next
        Return count
    End Function

    Function getSquad(ByVal Index As Integer) As Squad
        Return CType(_squads.Item(Index), mow.Squad)
    End Function

    Function getDefinition(ByVal index As Integer) As String
        Dim squad As Squad
        squad = CType(_squads.Item(index), mow.Squad)
        Return squad.getDefinition()

    End Function

    Public Property ID() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

End Class
