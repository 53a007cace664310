''' <summary>
''' Represents one side of the battle, holding its index, number, nation, tactics and edge, and
''' builds the vehicle and squad types it may field. AddTypes reads the semicolon-separated records
''' in mezzi_simulati(_index) and matches each against the supplied vehicle and squad catalogs. It
''' stores copies of the matched EntityType, built with the record string, in _tipoveicoli and
''' _squadtypes. SquadManager later reads Edge and tipoveicoli when it places squads and looks for
''' their transport.
''' </summary>
Friend Class Player

    ''' <summary>
    ''' Nation codes; AddTypes pairs 1 to 4 with the record prefixes ENG, USA, RUS and GER.
    ''' </summary>
    Public Const Civilian As Integer = 0
    Public Const UK As Integer = 1
    Public Const USA As Integer = 2
    Public Const USSR As Integer = 3
    Public Const Germany As Integer = 4

    ''' <summary>
    ''' Selects which mezzi_simulati list AddTypes reads.
    ''' </summary>
    Private _index As Integer
    Private _number As Integer
    Private _nation As Integer
    Private _tactics As Integer
    Private _edge As Integer
    Public _tipoveicoli As New ArrayList
    Public _squadtypes As New ArrayList

    Sub New(ByVal Index As Integer, ByVal Number As Integer, ByVal Nation As Integer)
        _index = Index
        _number = Number
        _nation = Nation
    End Sub

    Public Sub AddTypes(ByVal vehicletypes As ArrayList, ByVal squadtypes As ArrayList, ByVal datetime As Date, ByVal _gruppo_tattico As ArrayList)

        Dim s As String
        Dim riferimenti() As String
        Dim tipoveicolo As EntityType
        Dim i As Integer
        Dim quale As EntityType
        Dim a As Integer
        Dim tipo_squadra As String
        Dim sc() As String
        Dim tt As EntityType
        Dim it As Integer

        ' Field 4 of a record is the type to look for, and the first three characters of field 1
        ' give its nation, so field 1 needs at least three characters; a record that matches no
        ' catalog entry adds nothing.
        For Each s In mezzi_simulati(_index)
            Dim Splitter As Char() = {";"c}
            riferimenti = s.Split(Splitter)
            For i = 0 To vehicletypes.Count - 1
                tipoveicolo = CType(vehicletypes.Item(i), mow.EntityType)
                ' The first catalog entry whose type equals field 4 is copied with the record
                ' string; if it names a truck, the first catalog entry of that truck type is added
                ' too, built from the same record.
                If tipoveicolo.type = riferimenti(4) Then
                    tipoveicolo = New EntityType(tipoveicolo, s)
                    _tipoveicoli.Add(tipoveicolo)
                    If Not tipoveicolo.truck Is Nothing Then
                        For a = 0 To vehicletypes.Count - 1
                            quale = CType(vehicletypes.Item(a), mow.EntityType)
                            If quale.type = tipoveicolo.truck Then
                                quale = New EntityType(quale, s)
                                _tipoveicoli.Add(quale)
                                Exit For
                            End If
                        Next a
                    End If
                    Exit For
                Else
                    'Visto che i mezzi speciali paracadutisti ed marconisti non vengono simulati, non li considero neanche in fase
                    'di creazione manuale dei mezzi. In questo modo il computer può usare al massimo gli uomini per liberarli
                    If ((riferimenti(4) = "paratroop" And tipoveicolo.category = 68) Or (riferimenti(4) = "marconist" And tipoveicolo.category = 8)) And ((riferimenti(1).Substring(0, 3) = "ENG" And tipoveicolo.nation = 1) Or (riferimenti(1).Substring(0, 3) = "USA" And tipoveicolo.nation = 2) Or (riferimenti(1).Substring(0, 3) = "RUS" And tipoveicolo.nation = 3) Or (riferimenti(1).Substring(0, 3) = "GER" And tipoveicolo.nation = 4)) Then
                        ' Entries are tested in catalog order, so the first entry that either
                        ' matches the type or passes the paratroop/marconist category and nation
                        ' test wins; for a GER record naming paratroop, a nation 4 entry of
                        ' category 68 is taken unless it is bf109g.
                        If tipoveicolo.type <> "bf109g" Then
                            'devo rimettere l'esatta stringa e non quella modificata
                            tipoveicolo = New EntityType(tipoveicolo, s)
                            _tipoveicoli.Add(tipoveicolo)
                            Exit For
                        End If
                    End If
                End If

            Next i
        Next s

        For Each tipo_squadra In mezzi_simulati(_index)
            Dim Splitter As Char() = {";"c}
            sc = tipo_squadra.Split(Splitter)
            For it = 0 To squadtypes.Count - 1
                tt = CType(squadtypes.Item(it), mow.EntityType)
                ' Squad ids are compared with their first five characters dropped, so an id of
                ' 12345rifle matches a field 4 value of rifle, and the squad type's nation must
                ' agree with the record prefix.
                If tt.id.Substring(5) = sc(4) And ((sc(1).Substring(0, 3) = "ENG" And tt.nation = 1) Or (sc(1).Substring(0, 3) = "USA" And tt.nation = 2) Or (sc(1).Substring(0, 3) = "RUS" And tt.nation = 3) Or (sc(1).Substring(0, 3) = "GER" And tt.nation = 4)) Then
                    tt = New EntityType(tt, tipo_squadra)
                    _squadtypes.Add(tt)
                    Exit For
                End If
            Next it
        Next tipo_squadra

    End Sub

    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal Value As Integer)
            _index = Value
        End Set
    End Property

    Public Property Number() As Integer
        Get
            Return _number
        End Get
        Set(ByVal Value As Integer)
            _number = Value
        End Set
    End Property

    Public Property Nation() As Integer
        Get
            Return _nation
        End Get
        Set(ByVal Value As Integer)
            _nation = Value
        End Set
    End Property

    Public Property Tactics() As Integer
        Get
            Return _tactics
        End Get
        Set(ByVal Value As Integer)
            _tactics = Value
        End Set
    End Property

    Public Property Edge() As Integer
        Get
            Return _edge
        End Get
        Set(ByVal Value As Integer)
            _edge = Value
        End Set
    End Property

    Public Property tipoveicoli() As ArrayList
        Get
            Return _tipoveicoli
        End Get
        Set(ByVal Value As ArrayList)
            _tipoveicoli = Value
        End Set
    End Property

    Public Property SquadTypes() As ArrayList
        Get
            Return _squadtypes
        End Get
        Set(ByVal Value As ArrayList)
            _squadtypes = Value
        End Set
    End Property

End Class
