''' <summary>
''' Turns one placed object into a braced text block for the map output, plus one optional link or
''' tag line. Each of the four constructors fills a different subset of fields: free humans,
''' vehicles, seated crew, or humans with a category. getDefinition assembles the block from small
''' helper formatters. Which optional sections it writes depends on _human, _category, the -1
''' sentinels of _fuelbag and _enumerator, and the _type "paratrooper_attach". getLink uses _parent,
''' _seat and _category to choose between a seat link, a hidden tag line, or Nothing. UpdateId keeps
''' the first id inside _inventory in step with _hex.
''' </summary>
Friend Class Entity
    Public _id As String
    Private _human As Boolean
    ''' <summary>
    ''' -1 means no category; getDefinition writes a Skin line only in that case, and
    ''' EntityManager.getEntityType skips the type search for it.
    ''' </summary>
    Private _category As Integer = -1
    Private _type As String
    ''' <summary>
    ''' Written out as "0x" plus at least four lowercase hex digits, so the default prints as
    ''' 0x8000.
    ''' </summary>
    Private _hex As Integer = &H8000
    Private _position As PointF
    Private _turn As Single = 0
    Private _player As Player
    Private _mid As Integer
    ''' <summary>
    ''' -1 is the sentinel for no FuelBag section in getDefinition.
    ''' </summary>
    Private _fuelbag As Single = -1
    Private _nameid As String
    Private _squad As Squad
    Private _parent As Entity 'Used only for the AAA gun
    Private _seat As String  'Used for the AAA gun and the truck
    Private _inventory As String = Nothing
    Private _skeleton As String = Nothing
    Private _texmoddir As String
    Private _texmodnum As String = Nothing
    ''' <summary>
    ''' -1 is the sentinel for no Extender section.
    ''' </summary>
    Private _enumerator As Integer = -1
    Public _map As Map
    Private _production As Integer
    Private _cost As Integer
    Private _desc As String

    ''' <summary>
    ''' Used for squad humans and for the paratrooper attachment; sk goes into _texmodnum and
    ''' _category stays -1, so getDefinition can emit it as a Skin line.
    ''' </summary>
    Sub New(ByVal human As Boolean, ByVal Type As String, ByVal Hex As Integer, ByVal Position As PointF, ByVal Turn As Single, ByVal player As Player, ByVal Mid As Integer, ByVal squad As Squad, ByVal sk As String)
        _human = human
        _type = Type
        _hex = Hex
        _position = Position
        _turn = Turn
        _player = player
        _mid = Mid
        _squad = squad
        _texmodnum = sk
    End Sub
    ''' <summary>
    ''' Vehicle constructor; marconista is kept as _nameid, which getLink checks for the "marconist"
    ''' value.
    ''' </summary>
    Sub New(ByVal id As String, ByVal human As Boolean, ByVal Type As String, ByVal Hex As Integer, ByVal Position As PointF, ByVal Turn As Single, ByVal player As Player, ByVal Mid As Integer, ByVal category As Integer, ByVal parent As Entity, ByVal desc As String, ByVal marconista As String)
        _id = id
        _human = human
        _type = Type
        _hex = Hex
        _position = Position
        _turn = Turn
        _player = player
        _mid = Mid
        _category = category
        _parent = parent
        _desc = desc
        _nameid = marconista
    End Sub
    ''' <summary>
    ''' Crew constructor: always human, no position or turn, so those keep their defaults of (0,0)
    ''' and 0; Parent and Seat feed getLink's Link line.
    ''' </summary>
    Sub New(ByVal Type As String, ByVal Hex As Integer, ByVal player As Player, ByVal Mid As Integer, ByVal Parent As Entity, ByVal Seat As String)
        _human = True
        _type = Type
        _hex = Hex
        _player = player
        _mid = Mid
        _parent = Parent
        _seat = Seat
    End Sub

    Sub New(ByVal human As Boolean, ByVal Type As String, ByVal Hex As Integer, ByVal player As Player, ByVal Mid As Integer, ByVal Category As Integer, ByVal Parent As Entity)
        _human = human
        _type = Type
        _hex = Hex
        _player = player
        _mid = Mid
        _category = Category
        _parent = Parent
    End Sub

    ''' <summary>
    ''' The "x4" format pads to four lowercase digits but never truncates: 255 gives "0x00ff", 32768
    ''' gives "0x8000", 65536 gives "0x10000".
    ''' </summary>
    Public Function getHex(ByVal hex As Integer) As String
        Return "0x" & String.Format("{0:x4}", hex)
    End Function

    Public Function getHexString() As String
        Return "0x" & String.Format("{0:x4}", _hex)
    End Function

    Private Function getPosition() As String
        ' Single.ToString uses the current culture, and its result is then passed through
        ' Local.FloatToString before being written.
        Return "{Position " & Local.FloatToString(_position.X.ToString) & " " & Local.FloatToString(_position.Y.ToString) & "}"
    End Function

    Private Function getTurn() As String
        Return "{xform zl " & Local.FloatToString(_turn.ToString) & "}"
    End Function

    Private Function getTexMod() As String
        ' A TexMod line is written only when both the directory and the number are set; this line
        ' carries its own indentation and newline.
        If _texmoddir Is Nothing = False AndAlso _texmodnum Is Nothing = False Then
            Return "		{TexMod {""" & _texmoddir & """ """ & _texmodnum & """}}" & vbNewLine
        End If
        Return ""
    End Function

    Private Function getExtender() As String
        If _enumerator <> -1 Then
            ' Trim on the Integer converts it to text, so an enumerator of 5 writes "{number 5}".
            Return StrDup(2, Constants.vbTab) & "{Extender ""enumerator""" & vbNewLine & StrDup(3, Constants.vbTab) & "{number " & Trim(_enumerator) & "}" & vbNewLine & StrDup(2, Constants.vbTab) & "}"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Sections are always written in this order: header, Position, xform, TexMod, Skeleton,
    ''' Extender, airborne chassis, FuelBag, NameId, then Player/MID/Skin or a fixed TexMod. The
    ''' final brace has no trailing newline, so callers supply it.
    ''' </summary>
    Public Function getDefinition() As String
        Dim definition As String = Nothing
        If _human = True Then
            definition = vbTab & "{Human """ & _type & """ " & getHex(_hex) & vbNewLine
        Else
            definition = vbTab & "{Entity """ & _type & """ " & getHex(_hex) & vbNewLine
        End If
        definition &= StrDup(2, vbTab) & getPosition() & vbNewLine
        definition &= StrDup(2, vbTab) & getTurn() & vbNewLine
        definition &= getTexMod()
        ' A Skeleton of Nothing or "" writes no section; any other value is inserted verbatim on
        ' its own line.
        If Not _skeleton Is Nothing Then
            If _skeleton.Equals("") = False Then
                definition &= StrDup(2, vbTab) & "{Skeleton" & vbNewLine
                definition &= StrDup(3, vbTab) & _skeleton & vbNewLine
                definition &= StrDup(2, vbTab) & "}" & vbNewLine
            End If
        End If
        definition &= getExtender()
        ' Categories 8, 88 and 68 are written as airborne, non-selectable and spawned in fog, with
        ' altitudes of 30, 70 and 40 respectively.
        If _category = 8 Or _category = 88 Or _category = 68 Then
            definition &= StrDup(2, vbTab) & "{Able ""-select""}" & vbNewLine
            definition &= StrDup(2, vbTab) & "{SpawnedInFog}" & vbNewLine
            definition &= StrDup(2, vbTab) & "{DisableObstacles}" & vbNewLine
            definition &= StrDup(2, vbTab) & "{Chassis ""airborne""" & vbNewLine
            definition &= StrDup(3, vbTab) & "{AirborneMode 1}" & vbNewLine
            If _category = 8 Then
                definition &= StrDup(3, vbTab) & "{Altitude 30}" & vbNewLine
            ElseIf _category = 88 Then
                definition &= StrDup(3, vbTab) & "{Altitude 70}" & vbNewLine
            Else
                definition &= StrDup(3, vbTab) & "{Altitude 40}" & vbNewLine
            End If
            definition &= StrDup(2, vbTab) & "}" & vbNewLine
            definition &= StrDup(2, vbTab) & "{ChassisManager" & vbNewLine
            definition &= StrDup(3, vbTab) & "{Current ""airborne""}" & vbNewLine
            definition &= StrDup(2, vbTab) & "}" & vbNewLine
        End If
        If _fuelbag <> -1 Then
            definition &= StrDup(2, vbTab) & "{Chassis" & vbNewLine
            definition &= StrDup(3, vbTab) & "{FuelBag" & vbNewLine
            ' Trim turns the Single into text before FloatToString; for example, a FuelBag of 0.5
            ' is written through that conversion into a Remain line.
            definition &= StrDup(4, vbTab) & "{Remain " & Local.FloatToString(Trim(_fuelbag)) & "}" & vbNewLine
            definition &= StrDup(3, vbTab) & "}" & vbNewLine
            definition &= StrDup(2, vbTab) & "}" & vbNewLine
        End If
        ' Only humans get a NameId line, so a vehicle whose _nameid is "marconist" never writes
        ' one; that value is used only by getLink.
        If _nameid Is Nothing = False And _human = True Then
            definition &= StrDup(2, Constants.vbTab) & "{NameId " & _nameid & "}" & vbNewLine
        End If
        ' The paratrooper attachment is built with a Nothing player, so it must skip the Player
        ' and MID lines, which would dereference _player; it writes a fixed TexMod "3" instead.
        If _type <> "paratrooper_attach" Then
            definition &= StrDup(2, Constants.vbTab) & "{Player " & Trim(_player.Number) & "}" & vbNewLine
            definition &= StrDup(2, Constants.vbTab) & "{MID " & Trim(_mid) & "}" & vbNewLine
            ' In VB a Nothing string compares equal to "", so a null _texmodnum also writes no
            ' Skin line.
            If _category = -1 And _texmodnum <> "" Then
                definition &= StrDup(2, Constants.vbTab) & "{Skin """ & _texmodnum & """}" & vbNewLine
            End If
        Else
            definition &= StrDup(2, Constants.vbTab) & "{TexMod ""3""}" & vbNewLine
        End If
        definition &= vbTab & "}"
        Return definition
    End Function

    Public Function getLink() As String
        ' Seated crew take this branch. For example, crew 0x8002 in parent 0x8000, seat "driver",
        ' gives {Link 0x8002 {0x8000 "driver"}}.
        If _parent Is Nothing = False And _category <> 7 And _seat Is Nothing = False Then
            Return vbTab & "{Link " & getHex(_hex) & " {" & getHex(_parent.Hex) & " """ & _seat & """}}"
        Else
            ' A category 0 entity that has a parent deliberately falls through and returns
            ' Nothing.
            If _parent Is Nothing = False And _category = 0 Then
            ElseIf _category = 8 Or _category = 88 Or _category = 68 Then
                ' An airborne category 8 entity named "marconist" gets an extra "airstrike" tag;
                ' every other airborne entity gets only "hidden".
                If _category = 8 And _nameid = "marconist" Then
                    Return vbTab & "{Tags ""hidden"" ""airstrike"" " & getHex(_hex) & "}"
                End If
                Return vbTab & "{Tags ""hidden"" " & getHex(_hex) & "}"
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Call this after changing Hex so that the id text inside the inventory follows the new value;
    ''' a Nothing inventory is left as it is.
    ''' </summary>
    Public Sub UpdateId()
        If _inventory Is Nothing = False Then _inventory = replaceHex(_inventory, _hex)
    End Sub

    ''' <summary>
    ''' Takes the six characters starting at the first "0x" and replaces every occurrence of them.
    ''' For example, "{Item 0x8000}" with hex 32784 becomes "{Item 0x8010}". The data must contain
    ''' "0x" followed by four more characters, or Substring throws.
    ''' </summary>
    Private Function replaceHex(ByVal data As String, ByVal hex As Integer) As String
        Dim index As Integer = data.IndexOf("0x")
        Dim current, nuovo As String
        current = data.Substring(index, 6)
        nuovo = "0x" & String.Format("{0:x4}", hex)
        Return data.Replace(current, nuovo)
    End Function

    Public Property Inventory() As String
        Get
            Return _inventory
        End Get
        Set(ByVal value As String)
            _inventory = value
        End Set
    End Property

    Public Property Skeleton() As String
        Get
            Return _skeleton
        End Get
        Set(ByVal value As String)
            _skeleton = value
        End Set
    End Property

    Public Property Human() As Boolean
        Get
            Return _human
        End Get
        Set(ByVal value As Boolean)
            _human = value
        End Set
    End Property
    Public Property Type() As String
        Get
            Return _type
        End Get
        Set(ByVal Value As String)
            _type = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting Hex does not touch the inventory text; UpdateId does that.
    ''' </summary>
    Public Property Hex() As Integer
        Get
            Return _hex
        End Get
        Set(ByVal Value As Integer)
            _hex = Value
        End Set
    End Property
    Public Property Position() As PointF
        Get
            Return _position
        End Get
        Set(ByVal Value As PointF)
            _position = Value
        End Set
    End Property
    Public Property Turn() As Single
        Get
            Return _turn
        End Get
        Set(ByVal Value As Single)
            _turn = Value
        End Set
    End Property
    Public Property player() As Player
        Get
            Return _player
        End Get
        Set(ByVal Value As Player)
            _player = Value
        End Set
    End Property
    Public Property MID() As Integer
        Get
            Return _mid
        End Get
        Set(ByVal Value As Integer)
            _mid = Value
        End Set
    End Property
    ''' <summary>
    ''' Leave this at -1 to omit the FuelBag section.
    ''' </summary>
    Public Property FuelBag() As Single
        Get
            Return _fuelbag
        End Get
        Set(ByVal Value As Single)
            _fuelbag = Value
        End Set
    End Property

    Public Property NameId() As String
        Get
            Return _nameid
        End Get
        Set(ByVal value As String)
            _nameid = value
        End Set
    End Property

    Public Property squad() As Squad
        Get
            Return _squad
        End Get
        Set(ByVal value As Squad)
            _squad = value
        End Set
    End Property
    Public Property Parent() As Entity
        Get
            Return _parent
        End Get
        Set(ByVal value As Entity)
            _parent = value
        End Set
    End Property
    Public Property Seat() As String
        Get
            Return _seat
        End Get
        Set(ByVal value As String)
            _seat = value
        End Set
    End Property

    Public Property TexModDir() As String
        Get
            Return _texmoddir
        End Get
        Set(ByVal value As String)
            _texmoddir = value
        End Set
    End Property

    ''' <summary>
    ''' This value serves both as the TexMod number and, for entities with category -1, as the Skin
    ''' value.
    ''' </summary>
    Public Property TexModNum() As String
        Get
            Return _texmodnum
        End Get
        Set(ByVal value As String)
            _texmodnum = value
        End Set
    End Property

    ''' <summary>
    ''' Leave this at -1 to omit the Extender section.
    ''' </summary>
    Public Property Enumerator() As Integer
        Get
            Return _enumerator
        End Get
        Set(ByVal value As Integer)
            _enumerator = value
        End Set
    End Property

    Public Property Category() As Integer
        Get
            Return _category
        End Get
        Set(ByVal value As Integer)
            _category = value
        End Set
    End Property

    ''' <summary>
    ''' Production, Cost and Desc are stored only; getDefinition and getLink never read them.
    ''' </summary>
    Public Property Production() As Integer
        Get
            Return _production
        End Get
        Set(ByVal value As Integer)
            _production = value
        End Set
    End Property

    Public Property Cost() As Integer
        Get
            Return _cost
        End Get
        Set(ByVal value As Integer)
            _cost = value
        End Set
    End Property

    Public Property Desc() As String
        Get
            Return _desc
        End Get
        Set(ByVal value As String)
            _desc = value
        End Set
    End Property

End Class
