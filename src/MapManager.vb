' A Map reads one map file through its FileHandler base and keeps the four camera bounds, indexed
' by edge. It turns them, or an optional per-edge Zone, into random points near an edge where
' troops can enter. CopyMap copies the chosen multiplayer map's files into the active mod's
' single-player mission folder. MapManager holds a list of Map objects, fills it from the mod's
' Maps.xml and hands out the map at index Mappabloccata. LoadMap must run before any bound is
' read.
Imports System.IO

Class Map
    Inherits FileHandler

    Public rand As New System.Random
    ''' <summary>
    ''' The edge indices index _bounds and _zones and are the values that rollover returns.
    ''' </summary>
    Public Const Left As Integer = 0
    Public Const Top As Integer = 1
    Public Const Right As Integer = 2
    Public Const Bottom As Integer = 3

    ''' <summary>
    ''' There are eight slots, but ReadMapData fills only 0 to 3 and setBound accepts only 0 to 3.
    ''' </summary>
    Public _bounds(7) As Single

    Private _mapfilename As String
    Private _sourcefilename1 As String
    Private _sourcefilename2 As String
    Private _sourcefilename3 As String
    Private _sourcefilename4 As String
    Private _outputfolder As String
    Private _mowfolder As String
    Private _category As Integer
    Private _season As Integer
    Private _region As Integer
    ''' <summary>
    ''' Holds one zone slot per edge. The Zones property can replace the whole array or set it to
    ''' Nothing.
    ''' </summary>
    Private _zones(3) As Zone
    Private _objectives As New ArrayList

    Public _plan As String
    ''' <summary>
    ''' A non-Nothing Rand replaces this map's own generator, so maps built from one manager share a
    ''' single random sequence. Substring throws if mapfile contains no backslash, because
    ''' LastIndexOf then returns -1.
    ''' </summary>
    Public Sub New(ByVal Rand As System.Random, ByVal mapfile As String, ByVal fowfolder As String, ByVal sourcefile As String)
        MyBase.New(mapfile)
        If Rand IsNot Nothing Then Me.rand = Rand
        _sourcefilename1 = sourcefile
        _outputfolder = mapfile.Substring(0, mapfile.LastIndexOf("\"))
        _mowfolder = fowfolder
    End Sub
    Public Sub CopyRandomMap()


    End Sub
    ''' <summary>
    ''' Copies from multi\&lt;Plan&gt; into single\SPC\SPCmission under the active mod. The map,
    ''' map.net and map.ply files are overwritten. For grs, minimap, preview and background, the
    ''' existing .dds target is deleted first, because those copies pass no overwrite flag and would
    ''' throw on an existing file. Each image prefers .dds over .jpg, and background falls back to
    ''' the application's icon\background.dds.
    ''' </summary>
    Public Sub CopyMap()
        File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\map", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\map", True)
        If File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\map.grs") Then File.Delete(_mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\map.grs")
        If File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\map.grs") Then File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\map.grs", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\map.grs")
        File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\map.net", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\map.net", True)
        File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\map.ply", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\map.ply", True)

        If File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\minimap.dds") Then File.Delete(_mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\minimap.dds")
        If File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\minimap.dds") Then
            File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\minimap.dds", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\minimap.dds")
        ElseIf File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\minimap.jpg") Then
            File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\minimap.jpg", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\minimap.jpg", True)
        End If

        If File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\preview.dds") Then File.Delete(_mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\preview.dds")
        If File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\preview.dds") Then
            File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\preview.dds", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\preview.dds")
        ElseIf File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\preview.jpg") Then
            File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\preview.jpg", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\preview.jpg", True)
        End If

        If File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\background.dds") Then File.Delete(_mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\background.dds")
        If File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\background.dds") Then
            File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\background.dds", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\background.dds")
        ElseIf File.Exists(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\background.jpg") Then
            File.Copy(_mowfolder + "\mods\" + _active_mod + "\resource\map\multi\" + Plan + "\background.jpg", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\background.jpg", True)
        Else
            File.Copy(AppDomain.CurrentDomain.BaseDirectory + "icon\background.dds", _mowfolder + "\mods\" + _active_mod + "\resource\map\single\SPC\SPCmission\background.dds")
        End If
    End Sub
    ''' <summary>
    ''' ReadFile runs before ReadMapData, which searches the read data with FindData.
    ''' </summary>
    Public Sub LoadMap()
        ReadFile()
        ReadMapData()
    End Sub
    '' Legge dati(coordinate) specifiche della mappa
    Private Sub ReadMapData()
        Dim ss() As String
        Dim s As String = FindData("camera")
        If s Is Nothing Then s = FindData("CameraBound")

        ss = s.Split(" ")
        _bounds(0) = Single.Parse(StringToFloat(ss(0).Trim()))
        _bounds(1) = Single.Parse(StringToFloat(ss(1).Trim()))
        _bounds(2) = Single.Parse(StringToFloat(ss(2).Trim()))
        _bounds(3) = Single.Parse(StringToFloat(ss(3).Trim()))

    End Sub
    ''' <summary>
    ''' Unlike setBound, there is no range check here. Sides 4 to 7 return slots that ReadMapData
    ''' never fills.
    ''' </summary>
    Public Function getBound(ByVal Side As Integer) As Single
        Return _bounds(Side)

    End Function
    Public Function getZone(ByVal Side As Integer) As Zone
        ' The Try swallows an out-of-range index, so an edge with no zone slot returns Nothing and
        ' callers fall back to line sampling. The array has a slot for each of the four edges.
        If Zones IsNot Nothing Then
            Try
                Return _zones(Side)
            Catch
            End Try
        End If
        ' Reached when Zones is Nothing or the index falls outside the array; a slot that holds
        ' Nothing is returned from the Try.
        Return Nothing
    End Function
    ''' <summary>
    ''' Sides outside 0 to 3 are ignored silently.
    ''' </summary>
    Public Sub setBound(ByVal Side As Integer, ByVal Bound As Single)
        If Side > -1 AndAlso Side < 4 Then
            _bounds(Side) = Bound
        End If
    End Sub
    ''' <summary>
    ''' Folds any index into one of the four edges 0 to 3: 4 -&gt; 0, 5 -&gt; 1, -1 -&gt; 3, -2 -&gt; 2.
    ''' </summary>
    Public Function rollover(ByVal i As Integer) As Integer
        If i >= 0 AndAlso i <= 3 Then
            Return i
        ElseIf i > 3 Then
            Return i Mod 4
        ElseIf i < -1 Then
            ' (0 - i) Mod 4 is 0 for multiples of four, and the outer Mod turns the resulting 4
            ' into 0. For example, -4 gives 0 and -6 gives (4 - 2) Mod 4 = 2.
            Return (4 - (0 - i) Mod 4) Mod 4
        Else
            Return 4 + i
        End If
    End Function
    Public Function getDistance(ByVal one As System.Drawing.PointF, ByVal two As System.Drawing.PointF) As Double
        Return Math.Sqrt(Math.Pow(two.X - one.X, 2) + Math.Pow(two.Y - one.Y, 2))
    End Function
    ''' <summary>
    ''' gets a direction for troops entering from edge
    ''' </summary>
    ''' <param name="edge"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getFarEdgeDirection(ByVal edge As Integer, ByVal faz As Integer) As Single
        Dim Direction As Single = 0.0F
        If edge = 0 Then  'left
            Direction = 270.0F
        ElseIf edge = 1 Then  'top
            Direction = 0.0F

        ElseIf edge = 2 Then  'right
            Direction = 90.0F
        ElseIf edge = 3 Then  'bottom
            Direction = 180.0F

        ElseIf edge = 4 Then
            Direction = 315.0F
        ElseIf edge = 5 Then
            Direction = 135.0F
        ElseIf edge = 6 Then
            Direction = 225.0F
        ElseIf edge = 7 Then
            Direction = 45.0F
        End If
        Return Direction

    End Function
    Public Function getRandomLocation(ByVal edge As Integer) As System.Drawing.PointF
        ' The default leaves a 10 percent buffer on the left, right and near sides.
        Return getRandomLocation(edge, 0.1)
    End Function
    Public Function getRandomLocation(ByVal edge As Integer, ByVal buffer As Double) As System.Drawing.PointF
        Return getRandomLocation(edge, buffer, buffer, buffer)
    End Function
    ''' <summary>
    ''' A zone for the edge takes precedence, and the three buffers are then ignored.
    ''' </summary>
    Public Function getRandomLocation(ByVal edge As Integer, ByVal leftbuffer As Double, ByVal rightbuffer As Double, ByVal nearbuffer As Double) As System.Drawing.PointF
        Dim Location As New System.Drawing.PointF
        If Not getZone(edge) Is Nothing Then
            Location = getRandomZoneLocation(edge)
        Else
            Location = getRandomLineLocation(edge, leftbuffer, rightbuffer, nearbuffer)
        End If
        Return Location
    End Function
    Public Function getRandomLineLocation(ByVal edge As Integer, ByVal leftbuffer As Double, ByVal rightbuffer As Double, ByVal nearbuffer As Double) As System.Drawing.PointF
        Dim fL, fR As Single
        Dim fNear As Single
        Dim fFar As Single
        Dim f_inizio As Single
        Dim f_fine As Single
        Dim fX, fY As Single
        Dim newpoint As System.Drawing.PointF

        ' For edge 2, fL reads _bounds(3), fR reads _bounds(1), fNear reads _bounds(2) and fFar
        ' reads _bounds(0).
        fL = _bounds(rollover(edge + 1))
        fR = _bounds(rollover(edge - 1))
        fNear = _bounds(edge)
        fFar = _bounds(rollover(edge + 2))

        ' Sample left to right coordinate.
        If fL < fR Then
            ' fR is narrowed first, and fL is then moved by a fraction of the already narrowed
            ' span. With fL 0, fR 1000 and both buffers 0.1, fR becomes 900 and fL becomes 90.
            ' f_inizio is then 90 + rand.Next(810), which is 90 to 899. rand.Next takes an
            ' Integer, so the Single span is converted.
            fR = fR - ((fR - fL) * rightbuffer)
            fL = fL + ((fR - fL) * leftbuffer)
            f_inizio = fL + rand.Next((fR - fL))
        Else
            ' This is the mirror case for edges whose left bound is numerically larger than their
            ' right bound.
            fL = fL - ((fL - fR) * leftbuffer)
            fR = fR + ((fL - fR) * rightbuffer)
            f_inizio = fR + rand.Next((fL - fR))
        End If

        ' Sample near to far coordinate.
        If fNear < fFar Then
            fNear = fNear + ((fFar - fNear) * nearbuffer)
        Else
            fNear = fNear - ((fNear - fFar) * nearbuffer)
        End If
        ' Each rand.Next(50, 250) returns 50 to 249, so the jitter runs from -199 to 199 around
        ' the buffered near line, and the result can fall on either side of it.
        f_fine = fNear + (rand.Next(50, 250) - rand.Next(50, 250))

        ' On the left and right edges, the near-to-far axis is X and the sampled span is Y; on the
        ' top and bottom edges they swap.
        If edge = 0 OrElse edge = 2 Then   ' left/right sides (road travels north or south)
            fX = f_fine
            fY = f_inizio
        Else  ' top/bottom sides (road travels east or west)
            fX = f_inizio
            fY = f_fine
        End If

        newpoint = New System.Drawing.PointF(fX, fY)
        Return newpoint

    End Function
    ''' <summary>
    ''' Unlike getZone, this indexes Zones directly, so an index outside the array throws. An empty
    ''' slot gives the point (0, 0).
    ''' </summary>
    Public Function getRandomZoneLocation(ByVal edge As Integer) As System.Drawing.PointF
        If Not Zones(edge) Is Nothing Then
            Return getRandomZoneLocation(Zones(edge))
        Else
            Return New System.Drawing.PointF
        End If
    End Function
    ''' <summary>
    ''' zone.X0 is used as scratch for each span and is overwritten on the zone passed in. For
    ''' example, X1 100 and X2 300 give X0 200 and X = 100 + rand.Next(200), which is 100 to 299.
    ''' The lower coordinate is always the base, whichever order the corners come in.
    ''' </summary>
    Public Function getRandomZoneLocation(ByVal zone As Zone) As System.Drawing.PointF
        ' Sample left to right coordinate.
        Dim X As Single
        Dim Y As Single
        If zone.X1 > zone.X2 Then
            zone.X0 = zone.X1 - zone.X2
            X = zone.X2 + rand.Next(zone.X0)
        Else
            zone.X0 = zone.X2 - zone.X1
            X = zone.X1 + rand.Next(zone.X0)
        End If
        ' Sample near to far coordinate.
        If zone.Y1 > zone.Y2 Then
            zone.X0 = zone.Y1 - zone.Y2
            Y = zone.Y2 + rand.Next(zone.X0)
        Else
            zone.X0 = zone.Y2 - zone.Y1
            Y = zone.Y1 + rand.Next(zone.X0)
        End If
        Return New System.Drawing.PointF(X, Y)
    End Function
    Public Function getRandomLocationNear(ByVal Location As System.Drawing.PointF, ByVal Radius As Integer) As System.Drawing.PointF
        ' Each offset is the difference of two values from 0 to Radius - 1, so it runs from
        ' -(Radius - 1) to Radius - 1. A Radius of 0 makes the integer Mod throw a
        ' DivideByZeroException.
        Dim X As Single = Location.X + (rand.Next() Mod Radius - rand.Next() Mod Radius)
        Dim Y As Single = Location.Y + (rand.Next() Mod Radius - rand.Next() Mod Radius)
        Return New System.Drawing.PointF(X, Y)
    End Function
    ''' <summary>
    ''' Works from zones rather than bounds. The zones at edge + 1, edge - 1 and edge + 2 must
    ''' exist, or reading their corners throws. A missing zone for the edge itself is caught below
    ''' and leaves fNear at 0.
    ''' </summary>
    Public Function getCenter(ByVal edge As Integer, ByVal offset As Integer) As System.Drawing.PointF
        Dim fL, fR As Single
        Dim fNear As Single
        Dim fFar As Single
        Dim fMid As Single

        Dim fX, fY As Single

        fL = _zones(rollover(edge + 1)).X1
        fR = _zones(rollover(edge - 1)).X2
        Try
            fNear = _zones(edge).Y1
        Catch
        End Try
        fFar = _zones(rollover(edge + 2)).Y2

        ' Middle of the left to right span.
        If fL < fR Then
            fMid = fL + ((fR - fL) / 2.0F)
        Else
            fMid = fR + ((fL - fR) / 2.0F)
        End If

        ' Shift the near coordinate towards or away from the far side.
        If fNear < fFar Then
            fNear = fNear + CSng(offset)
        Else
            fNear = fNear - CSng(offset)
        End If

        If edge = 0 OrElse edge = 2 Then   ' left/right sides (road travels north or south)
            fX = fNear
            fY = fMid
        Else  ' top/bottom sides (road travels east or west)
            fX = fMid
            fY = fNear
        End If

        Return New System.Drawing.PointF(fX, fY)

    End Function
    Public Property SourceFilename1() As String
        Get
            Return _sourcefilename1
        End Get
        Set(ByVal Value As String)
            _sourcefilename1 = Value
        End Set
    End Property
    Public Property Sourcefilename2() As String
        Get
            Return _sourcefilename2
        End Get
        Set(ByVal Value As String)
            _sourcefilename2 = Value
        End Set
    End Property
    Public Property Sourcefilename3() As String
        Get
            Return _sourcefilename3
        End Get
        Set(ByVal Value As String)
            _sourcefilename3 = Value
        End Set
    End Property
    Public Property Sourcefilename4() As String
        Get
            Return _sourcefilename4
        End Get
        Set(ByVal Value As String)
            _sourcefilename4 = Value
        End Set
    End Property
    Public Property MapFilename() As String
        Get
            Return _mapfilename
        End Get
        Set(ByVal Value As String)
            _mapfilename = Value
        End Set
    End Property
    Public Property Category() As Integer
        Get
            Return _category
        End Get
        Set(ByVal Value As Integer)
            _category = Value
        End Set
    End Property
    Public Property Season() As Integer
        Get
            Return _season
        End Get
        Set(ByVal Value As Integer)
            _season = Value
        End Set
    End Property
    Public Property Region() As Integer
        Get
            Return _region
        End Get
        Set(ByVal Value As Integer)
            _region = Value
        End Set
    End Property
    ''' <summary>
    ''' The Set replaces the list object itself, so the getter returns whatever list was last
    ''' assigned.
    ''' </summary>
    Public Property Objectives() As ArrayList
        Get
            Return _objectives
        End Get
        Set(ByVal Value As ArrayList)
            _objectives = Value
        End Set
    End Property
    Public Property Zones() As Zone()
        Get
            Return _zones
        End Get
        Set(ByVal Value As Zone())
            _zones = Value
        End Set
    End Property

    Public Property Plan As String
        Get
            Return _plan
        End Get
        Set(value As String)
            _plan = value
        End Set
    End Property

End Class
Class MapManager
    ''' <summary>
    ''' This generator is handed to every Map that NewMap builds, so all of them draw from one
    ''' sequence.
    ''' </summary>
    Public rand As New System.Random
    Public _maps As New ArrayList
    Private _mapfile As String
    Private _sourcefile As String
    Private _mowfolder As String
    ''' <summary>
    ''' The region and season codes run from 1 to 4 and are stored through the Region and Season
    ''' properties.
    ''' </summary>
    Public Const WesternEurope As Integer = 1
    Public Const EasternEurope As Integer = 2
    Public Const NorthAfrica As Integer = 3
    Public Const Berlin As Integer = 4
    Private _region As Integer
    Public Const Winter As Integer = 1
    Public Const Spring As Integer = 2
    Public Const Summer As Integer = 3
    Public Const Autumn As Integer = 4
    Private _season As Integer
    Private _bloccamappa As Boolean
    Private _mappabloccata As Integer

    Public Sub New(ByVal Rand As System.Random, ByVal mapfile As String, ByVal fowfolder As String, ByVal sourcefile As String)
        If Rand IsNot Nothing Then Me.rand = Rand
        _mapfile = mapfile
        _sourcefile = sourcefile
        _mowfolder = fowfolder
    End Sub
    Public Sub AddMap(ByVal map As Map)
        _maps.Add(map)
    End Sub
    ''' <summary>
    ''' Unlike AddMap, NewMap builds the map from the manager's own paths and generator before
    ''' adding it.
    ''' </summary>
    Public Function NewMap() As Map
        Dim map As New Map(rand, _mapfile, _mowfolder, _sourcefile)
        _maps.Add(map)
        Return map
    End Function
    ''' <summary>
    ''' The file is the application folder's mods\&lt;active mod&gt;\Maps.xml. If it is absent, the
    ''' list is left unchanged; otherwise the manager passes itself to ReadMaps.
    ''' </summary>
    Public Sub LoadMaps()
        Dim path As String = AppDomain.CurrentDomain.BaseDirectory & "mods\" + _active_mod
        ' maps
        path = path & "\Maps.xml"
        If File.Exists(path) Then
            Dim load As New FileHandlerXML(path)
            load.ReadXML()
            load.ReadMaps(Me)
        End If
    End Sub
    Public Function getRandomMap() As Map
        ' Random.Next with equal minimum and maximum returns that value, so the map at index
        ' Mappabloccata is always the one chosen. An index past the end of _maps throws.
        Dim i As Integer = rand.Next(_mappabloccata, _mappabloccata)
        Dim map As Map = CType(_maps(i), Map)
        ' Unless genera_odb is set, choosing a map also copies its files into the single-player
        ' mission folder through CopyMap.
        If genera_odb = False Then
            map.CopyMap()
        End If
        Return map
    End Function

    Public Property Region() As Integer
        Get
            Return _region
        End Get
        Set(ByVal Value As Integer)
            _region = Value
        End Set
    End Property
    Public Property Season() As Integer
        Get
            Return _season
        End Get
        Set(ByVal Value As Integer)
            _season = Value
        End Set
    End Property
    Public Property Bloccamappa() As Boolean
        Get
            Return _bloccamappa
        End Get
        Set(ByVal Value As Boolean)
            _bloccamappa = Value
        End Set
    End Property
    Public Property Mappabloccata() As Integer
        Get
            Return _mappabloccata
        End Get
        Set(ByVal Value As Integer)
            _mappabloccata = Value
        End Set
    End Property
End Class
