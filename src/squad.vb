''' <summary>
''' Groups member entities under one name and id, together with the owning player, production, cost,
''' record fields and transport, and renders the squad block of the mission text. Commander is an
''' index into _members that getCommander turns into that member's MID, so at least one member must
''' be added before getDefinition is called.
''' </summary>
Friend Class Squad

    Public _name As String
    Public _id As Integer
    Private _commander As Integer
    Public _player As Player
    Public _members As New ArrayList
    Private _crew As Boolean
    Public _production, _cost As Integer
    ''' <summary>
    ''' Semicolon-split record fields passed in by SquadManager.
    ''' </summary>
    Public _percorso() As String
    Public _waypoint As Integer = -1
    Public _transport As Entity

    Sub New(ByVal Name As String, ByVal Id As Integer, ByVal player As Player, ByVal production As Integer, ByVal cost As Integer, ByVal percorso() As String, ByVal trasporto As Entity)
        _name = Name
        _id = Id
        _player = player
        _production = production
        _cost = cost
        _percorso = percorso
        _transport = trasporto
    End Sub

    ''' <summary>
    ''' Sets the crew flag, which SquadManager.getCountExcludingCrews uses to skip the squad;
    ''' production, cost and transport stay at their defaults.
    ''' </summary>
    Sub New(ByVal Name As String, ByVal Id As Integer, ByVal player As Player, ByVal crew As Boolean, ByVal percorso() As String)
        _name = Name
        _id = Id
        _player = player
        _crew = crew
        _percorso = percorso
    End Sub

    Public Function AddMember(ByVal Member As Entity) As Entity
        _members.Add(Member)
        Return Member
    End Function

    Public Function getMember(ByVal index As Integer) As Entity
        Return CType(_members.Item(index), mow.Entity)
    End Function

    Public Function getCount() As Integer
        Return _members.Count
    End Function

    ''' <summary>
    ''' Each MID is preceded by a space, so MIDs 5 and 7 give " 5 7"; an empty squad returns
    ''' Nothing, which concatenates as an empty string.
    ''' </summary>
    Public Function getMIDs() As String
        Dim out As String
        Dim i As Integer
        Dim actor As Entity
        out = Nothing
        For i = 0 To _members.Count - 1
            actor = CType(_members.Item(i), mow.Entity)
            out = out + " " + Trim(actor.MID)
        Next
        Return out
    End Function

    ''' <summary>
    ''' Lines are indented with two to four tabs inside braces; a name containing paratroop adds a
    ''' Placer block with radius 400 before the Commander entry.
    ''' </summary>
    Public Function getDefinition() As String
        Dim out As String = Nothing

        out = StrDup(2, vbTab) + "{Squad" + vbCrLf
        out = out + StrDup(3, vbTab) + "{Name " + Chr(34) + _name + Chr(34) + "}" + vbCrLf
        out = out + StrDup(3, vbTab) + "{Id " + Trim(_id) + "}" + vbCrLf
        out = out + StrDup(3, vbTab) + "{Actors " + getMIDs() + "}" + vbCrLf
        If _name.Contains("paratroop") Then
            out = out + StrDup(3, vbTab) + "{Placer" + vbCrLf
            out = out + StrDup(4, vbTab) + "{Radius 400}" + vbCrLf
            out = out + StrDup(3, vbTab) + "}" + vbCrLf
        End If
        out = out + StrDup(3, vbTab) + "{Commander " + getCommander.ToString + "}" + vbCrLf
        out = out + StrDup(2, vbTab) + "}"
        Return out

    End Function

    Function getCommander() As Integer
        Dim actor As Entity
        ' _commander defaults to 0, which is the first member added.
        actor = CType(_members.Item(_commander), mow.Entity)
        Return actor.MID
    End Function

    Public Property player() As Player
        Get
            Return _player
        End Get
        Set(ByVal Value As Player)
            _player = Value
        End Set
    End Property

    Public Property Commander() As Integer
        Get
            Return _commander
        End Get
        Set(ByVal Value As Integer)
            _commander = Value
        End Set
    End Property

    Public Property Crew() As Boolean
        Get
            Return _crew
        End Get
        Set(ByVal Value As Boolean)
            _crew = Value
        End Set
    End Property

End Class
