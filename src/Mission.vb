Imports System.Collections
Imports System.Xml

Partial Class Mission
    Inherits FileHandler

    ''' <summary>
    ''' Attack posture codes 0 to 4, from Defend up to Assault.
    ''' </summary>
    Public Const Defend As Integer = 0
    Public Const Probe As Integer = 1
    Public Const Flank As Integer = 2
    Public Const Attack As Integer = 3
    Public Const Assault As Integer = 4

    Public _entitymanager As EntityManager
    Private _squadmanager As SquadManager
    Private _map As Map
    Private _date As Date
    Public _players As ArrayList = New ArrayList
    Public _objectives As ArrayList = New ArrayList
    Private scelti As ArrayList = New ArrayList
    Public _waypoints(2) As ArrayList     'mappe occorrenze waypoint
    Private waypoint As Integer
    Private wp_truck As Integer
    Private wpenemy As ArrayList = New ArrayList
    Private _edge(2) As Integer
    Private _fogofwar As Boolean = True
    Private _localizedBriefingFilename As String = Nothing

    Dim para As Boolean = False

    Private nazione As ArrayList = New ArrayList

    Public forze As ArrayList = New ArrayList

    Private anteprima As Boolean

    Private _capturetimeuman As Integer
    Private _capturetimeai As Integer

    Public descrizioni As ArrayList = New ArrayList

    Private ctr2 As Integer

    Public superst As Integer

    Dim nodo As XmlNode
    Dim wp_path As Integer


    Public Sub New(ByVal nulla1 As String, ByVal nulla2 As String)
        MyBase.New(Nothing)
    End Sub

    Public Sub New(ByVal missionfile As String, ByVal map As Map, ByVal Data As Date, ByVal VehicleTypes As ArrayList)
        MyBase.New(missionfile)
        Me._map = map
        Me._date = Data
        ' Only indexes 0 and 1 get a list here, so _waypoints(2) stays Nothing.
        For i As Integer = 0 To 1
            Me._waypoints(i) = New ArrayList
        Next

        Me._entitymanager = New EntityManager(Me._map, VehicleTypes)
        Me._squadmanager = New SquadManager(Me._entitymanager, Me._map)
        Me._entitymanager.setSquadManager(Me._squadmanager)
        Dim E2 As Integer

        ' E2 is 0 or 1. The second player's edge is derived from it, so the two players get
        ' related edges.
        E2 = _map.rand.Next(2)
        Me._edge(0) = E2
        Me._edge(1) = _map.rollover(E2 + 1)

    End Sub

    Public Function AddPlayer(ByVal Number As Integer, ByVal Nation As Integer) As Player
        ' The new player's index is the player count before the add, so it is also its slot in
        ' _edge.
        Dim nuovo As New Player(Me._players.Count, Number, Nation)
        nuovo.Edge = Me._edge(Me._players.Count)
        ' Both tags must be non-empty for either to apply. If so, they replace the random edges
        ' for players 0 and 1.
        If My.Forms.MainForm.look0.Tag <> "" And My.Forms.MainForm.look1.Tag <> "" Then
            If nuovo.Index = 0 Then
                nuovo.Edge = My.Forms.MainForm.look0.Tag
            Else : nuovo.Edge = My.Forms.MainForm.look1.Tag
            End If
        End If
        Me._players.Add(nuovo)
        Return nuovo
    End Function

    Public Function getFirstPlayer() As Player
        Return CType(Me._players(0), Player)
    End Function

    Public Property FogOfWar() As Boolean
        Get
            Return _fogofwar
        End Get
        Set(ByVal Value As Boolean)
            _fogofwar = Value
        End Set
    End Property
    Public Property Capturetimeuman() As Integer
        Get
            Return _capturetimeuman
        End Get
        Set(ByVal Value As Integer)
            _capturetimeuman = Value
        End Set
    End Property
    Public Property Capturetimeai() As Integer
        Get
            Return _capturetimeai
        End Get
        Set(ByVal Value As Integer)
            _capturetimeai = Value
        End Set
    End Property
    Public Property LocalizedBriefingFilename() As String
        Get
            Return _localizedBriefingFilename
        End Get
        Set(ByVal Value As String)
            _localizedBriefingFilename = Value
        End Set
    End Property

    Public Sub AddNewUnits(ByVal _gruppo_tattico As ArrayList) 'crea unita non previste dall'utente (logistica di supporto)

        'Se mi sono arrivati dei mezzi: sono gia stati computati dalla GT quindi non vanno reinseriti, ma devo recuperare gli obbiettivi di ognuno.
        'Questi mezzi o passano un waypoint in cui inizialmente non c'erano e quindi recuperano l'obiettivo, oppure hanno gia un'obiettivo.
        'capita, ad esempio, che un camion di cui io ho l'obiettivo introdotto dall'utente si fermi prima e metta giu le truppe.
        'quindi nel Briefing posso trovare Camion con un obiettivo mentre il mio e' a terra necessitante un camion per poter proseguire.

        Dim i As Integer = 0
        Dim s As String
        Dim temp() As String
        Dim c As Point3D
        ' This runs over the two simulated vehicle lists, at indexes 0 and 1.
        Do
            For Each s In Globals.mezzi_simulati(i)
                temp = s.Split(";")
                ' Field 9 of each record holds an objective index, and -1 means the vehicle has
                ' none.
                If temp.Length > 9 Then
                    ' scelti makes sure each objective is added to _objectives only once, even
                    ' when several vehicles hold it.
                    If Not scelti.Contains(temp(9)) And temp(9) <> -1 Then
                        scelti.Add(temp(9))
                        c = _map.Objectives(temp(9))
                        ' This keeps the objective's index on the point, since the point taken
                        ' from the map does not carry it.
                        c.Pointer = temp(9)
                        _objectives.Add(c)
                    End If
                End If

            Next

            i = i + 1
        Loop While i < 2

        Dim i1, i2, i3, i4, i5, i6 As Integer


        For i = 0 To Me._players.Count - 1

            Dim pl As Player = Me._players(i)
            ' Nation codes 1 to 6 map to names here. Any other code adds no entry, so nazione can
            ' fall out of step with the player index.
            If pl.Nation = 1 Then
                nazione.Add("ENGLISH")
            ElseIf pl.Nation = 2 Then
                nazione.Add("AMERICAN")
            ElseIf pl.Nation = 3 Then
                nazione.Add("SOVIET")
            ElseIf pl.Nation = 4 Then
                nazione.Add("GERMAN")
            ElseIf pl.Nation = 5 Then
                nazione.Add("ALLIED")
            ElseIf pl.Nation = 6 Then
                nazione.Add("AXIS")
            End If

            ' Waypoints are built near every gathered objective, for each player.
            For j As Integer = 0 To Me._objectives.Count - 1
                Dim r As Point3D = Me._objectives(j)
                Me.generateWaypointNear(r, pl)
            Next


            i1 = 0
            i2 = 0
            i3 = 0
            i4 = 0
            i5 = 0
            i6 = 0
            Dim i7, i8 As Integer
            Dim indexx As Integer = 0
            Dim idx As Integer

            i7 = pl.SquadTypes.Count
            i8 = pl.tipoveicoli.Count

            i2 = pl.tipoveicoli.Count
            i3 = pl.tipoveicoli.Count

            'prima i veicoli
            For a As Integer = 0 To i8 - 1

                Dim t As EntityType = pl.tipoveicoli(a)
                ' In the first pass only vehicle categories 1 to 6 are created. Categories 0, 8
                ' and 88 come in later passes.
                If t.category > 0 And t.category < 7 Then
                    Dim v As Entity = Me._entitymanager.AddVehicle(t, pl)
                End If
            Next

            'poi le squad

            For x As Integer = 0 To i7 - 1

                Dim t As EntityType = pl.SquadTypes(x)

                ' A squad of category 3 sets para for the whole mission, not just for this player.
                If t.category = 3 Then
                    Me.para = True
                End If

                Me._squadmanager.AddSquad(t, pl)

            Next

            'poi gli autisti
            'aggiungo autisti per mezzi (trucks)

            For k As Integer = 1 To i2

                idx = 0
                idx = k - 1

                ' Category 0 units are made here, with their transport truck when the type names
                ' one.
                If pl.tipoveicoli(idx).category = 0 Then

                    Dim tipo As EntityType = pl.tipoveicoli(idx)
                    Dim v As Entity = Me._entitymanager.AddVehicle(tipo, pl)

                    If tipo.truck IsNot Nothing Then

                        ' devo creare un unita con camion e stivarcela a
                        ' bordo....

                        Dim truck As String = tipo.truck  ' cos' cosi' e'
                        ' piu' facile da leggere... :(

                        ' cerco la prima entita' che abbia come type
                        ' il valore "truck" salvato precedentemente
                        ' (e che abbia come riferimenti quelli di tipo,
                        ' cosi' che non hai due camion uguali che vedi
                        ' 2 tipi di mezzo solo nell'oggetto non + nella
                        ' TypeStripe, con riferimenti diversi e non si
                        ' sa in base a cosa crealo, ad esempio nel caso
                        ' HKm CStore.

                        For mm As Integer = 0 To pl.tipoveicoli.Count - 1
                            ' The truck type must match both the name and riferimenti. The first
                            ' match wins, so only one truck is made per unit.
                            If pl.tipoveicoli(mm).Type = truck And pl.tipoveicoli(mm).riferimenti = tipo.riferimenti Then
                                tipo = pl.tipoveicoli(mm)
                                ' The unit just created becomes the truck's parent, so it starts
                                ' aboard the truck.
                                tipo.parent = v
                                v = Me._entitymanager.AddVehicle(tipo, pl)
                                Exit For
                            End If
                        Next

                    End If

                End If
            Next

            For ss As Integer = 1 To i3

                Dim air_idx As Integer = 0
                air_idx = ss - 1

                ' Category 8 and 88 types get a radio operator, unless riferimenti already names a
                ' Marconist.
                If (pl.tipoveicoli(air_idx).category = 8 Or pl.tipoveicoli(air_idx).category = 88) _
                    And Not pl.tipoveicoli(air_idx).riferimenti.Contains("Marconist") Then

                    Dim tipo As EntityType = pl.tipoveicoli(air_idx)
                    Dim v2 As Entity = Nothing

                    'creo il radiomarconista 
                    v2 = Me._entitymanager.AddVehicle(tipo, pl)

                End If


            Next

        Next


        ' This is added once, after every player has been built.
        FileArray.Add("block0")


    End Sub

End Class
