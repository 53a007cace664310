' Wraps one XmlDocument tied to a file path: it loads and saves that file, reads single values by
' XPath, builds EntityType records from matching nodes, and writes and reads map records. ReadXML
' or WriteRoot must fill the document before queries, WriteMap or ReadMaps have anything to work
' on. WriteRoot and WriteMap only change the document in memory, so WriteXML() must follow to
' store them, while WriteXML(path, text) reloads the file first and saves at once, discarding
' unsaved changes.
Option Strict On
Option Explicit On



Imports System.Xml
Imports System.IO


Friend Class FileHandlerXML

    ''' <summary>
    ''' Shared by every method; ReadXML and WriteXML(path, text) load into it, and Load replaces its
    ''' whole content.
    ''' </summary>
    Protected _xmldoc As New XmlDocument
    Private _filename As String


    Public Sub New(ByVal filename As String)

        _filename = filename

    End Sub


    ''' <summary>
    ''' Returns False and leaves the document as it was when the file does not exist.
    ''' </summary>
    Public Function ReadXML() As Boolean

        If File.Exists(_filename) Then
            _xmldoc.Load(_filename)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Updates the first node matching path, or adds an element named after the last step of path
    ''' (the text after the last /, or the whole path when there is none) directly under the root
    ''' element, not under the path's parent. A missing /config/video/width becomes a width child of
    ''' the root. Returns False without writing when the file does not exist.
    ''' </summary>
    Public Function WriteXML(ByVal path As String, ByVal text As String) As Boolean

        If File.Exists(_filename) Then

            _xmldoc.Load(_filename)

            If _xmldoc.SelectSingleNode(path) IsNot Nothing Then
                _xmldoc.SelectSingleNode(path).InnerText = text
            Else
                Dim element As XmlNode = _xmldoc.CreateElement(path.Substring(path.LastIndexOf("/") + 1))
                element.InnerText = text
                ' The loaded file must have a root element for this append.
                _xmldoc.DocumentElement.AppendChild(element)
            End If

            _xmldoc.Save(_filename)

            Return True

        End If

        Return False

    End Function

    Public Sub WriteXML()

        _xmldoc.Save(_filename)

    End Sub


    '*****************************************
    '       QUERIES
    '*****************************************

    Public Function getInnerText(ByVal path As String) As String

        ' Returns the text of the first node matching path, or Nothing when none matches.
        Dim n As XmlNode = _xmldoc.SelectSingleNode(path)
        If n IsNot Nothing Then
            Return _xmldoc.SelectSingleNode(path).InnerText
        End If

        Return Nothing

    End Function

    Private Function getDateTime(ByVal node As XmlNode) As Date

        ' Missing year, month or day elements default to 1. Non-numeric text or an out-of-range
        ' month or day throws.
        Dim year As Integer = 1, month As Integer = 1, day As Integer = 1

        If node.SelectSingleNode("year") IsNot Nothing Then
            year = Convert.ToInt32(node.SelectSingleNode("year").InnerText)
        End If
        If node.SelectSingleNode("month") IsNot Nothing Then
            month = Convert.ToInt32(node.SelectSingleNode("month").InnerText)
        End If
        If node.SelectSingleNode("day") IsNot Nothing Then
            day = Convert.ToInt32(node.SelectSingleNode("day").InnerText)
        End If

        Dim d As New Date(year, month, day)

        Return d

    End Function

    ''' <summary>
    ''' Builds one EntityType per node matching path, in document order. id comes from the node's
    ''' first attribute, whatever its name; category and nation are parsed as integers and throw on
    ''' non-numeric text; absent children leave their field at the EntityType default. totmen counts
    ''' crew and passenger elements present plus all member nodes, so gunner, driver and commander
    ''' with three members give 6; truck and textures do not count.
    ''' </summary>
    Public Function getEntityTypes(ByVal path As String) As ArrayList

        Dim entdefs As New ArrayList
        Dim n As XmlNodeList = _xmldoc.SelectNodes(path)
        Dim c, c1 As Integer

        For c = 0 To n.Count - 1
            Dim ed As New EntityType
            Dim totmen As Integer = 0
            If n.Item(c).Attributes IsNot Nothing Then
                ed.id = n.Item(c).Attributes.Item(0).InnerText
            End If
            If n.Item(c).SelectSingleNode("category") IsNot Nothing Then
                ed.category = Convert.ToInt32(n.Item(c).SelectSingleNode("category").InnerText)
            End If
            If n.Item(c).SelectSingleNode("type") IsNot Nothing Then
                ed.type = n.Item(c).SelectSingleNode("type").InnerText
            End If
            If n.Item(c).SelectSingleNode("name") IsNot Nothing Then
                ed.name = n.Item(c).SelectSingleNode("name").InnerText
            End If
            If n.Item(c).SelectSingleNode("nation") IsNot Nothing Then
                ed.nation = Convert.ToInt32(n.Item(c).SelectSingleNode("nation").InnerText)
            End If
            If n.Item(c).SelectSingleNode("startdate") IsNot Nothing Then
                ed.startdate = getDateTime(n.Item(c).SelectSingleNode("startdate"))
            End If
            If n.Item(c).SelectSingleNode("enddate") IsNot Nothing Then
                ed.enddate = getDateTime(n.Item(c).SelectSingleNode("enddate"))
            End If
            If n.Item(c).SelectSingleNode("gunner") IsNot Nothing Then
                ed.gunner = n.Item(c).SelectSingleNode("gunner").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("driver") IsNot Nothing Then
                ed.driver = n.Item(c).SelectSingleNode("driver").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("charger") IsNot Nothing Then
                ed.charger = n.Item(c).SelectSingleNode("charger").InnerText
                totmen += 1
            End If
            ' For paths containing squads the commander child must be present; its first
            ' attribute, when it has one, goes to sk_commander.
            If path.Contains("squads") Then
                If n.Item(c).SelectSingleNode("commander").Attributes.Count > 0 Then
                    ed.sk_commander = n.Item(c).SelectSingleNode("commander").Attributes.Item(0).InnerText
                End If
            End If
            If n.Item(c).SelectSingleNode("commander") IsNot Nothing Then
                ed.commander = n.Item(c).SelectSingleNode("commander").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("gunner2") IsNot Nothing Then
                ed.gunner2 = n.Item(c).SelectSingleNode("gunner2").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("gunner1") IsNot Nothing Then
                ed.gunner1 = n.Item(c).SelectSingleNode("gunner1").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("gunner3") IsNot Nothing Then
                ed.gunner3 = n.Item(c).SelectSingleNode("gunner3").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat1") IsNot Nothing Then
                ed.seat1 = n.Item(c).SelectSingleNode("seat1").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat2") IsNot Nothing Then
                ed.seat2 = n.Item(c).SelectSingleNode("seat2").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat3") IsNot Nothing Then
                ed.seat3 = n.Item(c).SelectSingleNode("seat3").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat4") IsNot Nothing Then
                ed.seat4 = n.Item(c).SelectSingleNode("seat4").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat5") IsNot Nothing Then
                ed.seat5 = n.Item(c).SelectSingleNode("seat5").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat6") IsNot Nothing Then
                ed.seat6 = n.Item(c).SelectSingleNode("seat6").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat7") IsNot Nothing Then
                ed.seat7 = n.Item(c).SelectSingleNode("seat7").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat8") IsNot Nothing Then
                ed.seat8 = n.Item(c).SelectSingleNode("seat8").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat9") IsNot Nothing Then
                ed.seat9 = n.Item(c).SelectSingleNode("seat9").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("seat10") IsNot Nothing Then
                ed.seat10 = n.Item(c).SelectSingleNode("seat10").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger") IsNot Nothing Then
                ed.passenger = n.Item(c).SelectSingleNode("passenger").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger1") IsNot Nothing Then
                ed.passenger1 = n.Item(c).SelectSingleNode("passenger1").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger2") IsNot Nothing Then
                ed.passenger2 = n.Item(c).SelectSingleNode("passenger2").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger3") IsNot Nothing Then
                ed.passenger3 = n.Item(c).SelectSingleNode("passenger3").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger4") IsNot Nothing Then
                ed.passenger4 = n.Item(c).SelectSingleNode("passenger4").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger5") IsNot Nothing Then
                ed.passenger5 = n.Item(c).SelectSingleNode("passenger5").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger6") IsNot Nothing Then
                ed.passenger6 = n.Item(c).SelectSingleNode("passenger6").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger7") IsNot Nothing Then
                ed.passenger7 = n.Item(c).SelectSingleNode("passenger7").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger8") IsNot Nothing Then
                ed.passenger8 = n.Item(c).SelectSingleNode("passenger8").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger9") IsNot Nothing Then
                ed.passenger9 = n.Item(c).SelectSingleNode("passenger9").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("passenger10") IsNot Nothing Then
                ed.passenger10 = n.Item(c).SelectSingleNode("passenger10").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("radio") IsNot Nothing Then
                ed.radio = n.Item(c).SelectSingleNode("radio").InnerText
                totmen += 1
            End If
            If n.Item(c).SelectSingleNode("truck") IsNot Nothing Then
                ed.truck = n.Item(c).SelectSingleNode("truck").InnerText
            End If
            If n.Item(c).SelectSingleNode("members") IsNot Nothing Then
                Dim members As XmlNodeList
                Dim member As XmlNode

                ' Only member children of members are read. Each adds its text to members, and for
                ' squads paths its first attribute goes to sk_members when it has one, so
                ' sk_members can be shorter than members and their indexes need not line up.
                members = n.Item(c).SelectNodes("members/member")

                For c1 = 0 To members.Count - 1
                    member = members.Item(c1)
                    If member IsNot Nothing Then
                        ed.members.Add(members.Item(c1).InnerText)
                        If path.Contains("squads") Then
                            If member.Attributes.Count > 0 Then
                                ed.sk_members.Add(member.Attributes.Item(0).InnerText)
                            End If
                        End If
                    End If
                Next
                ' Counts every member node, including those without attributes.
                totmen += members.Count
            End If
            ' texfile and texnumber stay strings, and either may be absent on its own.
            If n.Item(c).SelectSingleNode("textures") IsNot Nothing Then
                If n.Item(c).SelectSingleNode("textures/file") IsNot Nothing Then
                    ed.texfile = n.Item(c).SelectSingleNode("textures/file").InnerText
                End If
                If n.Item(c).SelectSingleNode("textures/number") IsNot Nothing Then
                    ed.texnumber = n.Item(c).SelectSingleNode("textures/number").InnerText
                End If
            End If

            ed.totmen = totmen

            entdefs.Add(ed)
        Next

        Return entdefs

    End Function


    '*****************************************
    '       XML WRITING
    '*****************************************

    Public Function WriteRoot(ByVal Root As String) As XmlNode

        ' The element becomes the document's root, so this suits an empty document; XmlDocument
        ' allows one root element and throws if one exists. ReadMaps looks under /maps, so maps
        ' written below come back only when the root is named maps.
        Dim element As XmlNode
        element = _xmldoc.CreateElement(Root)

        _xmldoc.AppendChild(element)

        Return element

    End Function

    ''' <summary>
    ''' Needs a root element already in place. Writes the plan, the four bounds, mapfilename,
    ''' sourcefilename1 and the objectives; category, season, region and zones are not written. An
    ''' entry with the same plan is replaced.
    ''' </summary>
    Public Sub WriteMap(ByVal map As Map)

        Dim n1, element As XmlNode, elementbound As XmlNode

        ' Existing map children whose plan equals map.Plan are removed first; apostrophes are
        ' stripped from the plan so the XPath string literal stays well formed, and ToList copies
        ' the matches so removing them does not disturb the enumeration.
        n1 = _xmldoc.DocumentElement
        For Each old As XmlNode In n1.SelectNodes("map[plan='" & map.Plan.Replace("'", "") & "']").Cast(Of XmlNode).ToList()
            n1.RemoveChild(old)
        Next

        element = _xmldoc.CreateElement("map")
        n1.AppendChild(element)

        n1 = element

        element = _xmldoc.CreateElement("bounds")
        n1.AppendChild(element)

        ' Bounds 0 to 3 are written in index order, the order ReadMaps uses for setBound; each
        ' value goes through ToString and back to Single before Local.FloatToString formats it.
        For c As Integer = 0 To 3
            elementbound = _xmldoc.CreateElement("bound")
            elementbound.InnerText = Local.FloatToString(CType(map.getBound(c).ToString, Single))
            element.AppendChild(elementbound)
        Next

        element = _xmldoc.CreateElement("mapfilename")
        element.InnerText = map.MapFilename
        n1.AppendChild(element)

        element = _xmldoc.CreateElement("sourcefilename1")
        element.InnerText = map.SourceFilename1
        n1.AppendChild(element)

        element = _xmldoc.CreateElement("plan")
        element.InnerText = map.Plan
        n1.AppendChild(element)

        element = _xmldoc.CreateElement("objectives")
        n1.AppendChild(element)
        For Each objective As Point3D In map.Objectives
            elementbound = _xmldoc.CreateElement("objective")
            ' Coordinates are written as X Y Z separated by single spaces, the text ReadMaps
            ' passes to the Point3D constructor.
            elementbound.InnerText = Local.FloatToString(objective.X) & " " & Local.FloatToString(objective.Y) & " " & Local.FloatToString(objective.Z)
            Dim desc As XmlAttribute = _xmldoc.CreateAttribute("desc")
            desc.Value = objective.Description
            elementbound.Attributes.Append(desc)
            element.AppendChild(elementbound)
        Next

    End Sub

    '*****************************************
    '       XML READING
    '*****************************************

    Public Sub ReadMaps(ByVal mapmanager As MapManager)

        ' Creates a map through mapmanager.NewMap for each /maps/map element, in document order,
        ' and sets only the fields whose elements are present; the rest keep what NewMap gave
        ' them. category, season, region and the zone type attribute are parsed as integers and
        ' throw on non-numeric text.
        Dim nodes As XmlNodeList
        Dim node As XmlNode
        Dim c, c1 As Integer

        nodes = _xmldoc.SelectNodes("/maps/map")

        For c = 0 To nodes.Count - 1

            Dim map As Map = mapmanager.NewMap

            If nodes.Item(c).SelectSingleNode("bounds") IsNot Nothing Then
                Dim bounds As XmlNodeList
                Dim bound As XmlNode

                bounds = nodes.Item(c).SelectNodes("bounds/bound")

                ' Each bound's position in the list is its setBound index, so a file with fewer
                ' than four bounds leaves the later ones as NewMap set them.
                For c1 = 0 To bounds.Count - 1
                    bound = bounds.Item(c1)
                    If bound IsNot Nothing Then
                        map.setBound(c1, Local.StringToFloat(bounds.Item(c1).InnerText))
                    End If
                Next
            End If
            If nodes.Item(c).SelectSingleNode("plan") IsNot Nothing Then
                map.Plan = nodes.Item(c).SelectSingleNode("plan").InnerText
            End If
            If nodes.Item(c).SelectSingleNode("mapfilename") IsNot Nothing Then
                map.MapFilename = nodes.Item(c).SelectSingleNode("mapfilename").InnerText
            End If
            If nodes.Item(c).SelectSingleNode("sourcefilename1") IsNot Nothing Then
                map.SourceFilename1 = nodes.Item(c).SelectSingleNode("sourcefilename1").InnerText
            End If
            If nodes.Item(c).SelectSingleNode("sourcefilename2") IsNot Nothing Then
                map.Sourcefilename2 = nodes.Item(c).SelectSingleNode("sourcefilename2").InnerText
            End If
            If nodes.Item(c).SelectSingleNode("sourcefilename3") IsNot Nothing Then
                map.Sourcefilename3 = nodes.Item(c).SelectSingleNode("sourcefilename3").InnerText
            End If
            If nodes.Item(c).SelectSingleNode("sourcefilename4") IsNot Nothing Then
                map.Sourcefilename4 = nodes.Item(c).SelectSingleNode("sourcefilename4").InnerText
            End If
            If nodes.Item(c).SelectSingleNode("category") IsNot Nothing Then
                map.Category = Convert.ToInt32(nodes.Item(c).SelectSingleNode("category").InnerText)
            End If
            If nodes.Item(c).SelectSingleNode("season") IsNot Nothing Then
                map.Season = Convert.ToInt32(nodes.Item(c).SelectSingleNode("season").InnerText)
            End If
            If nodes.Item(c).SelectSingleNode("region") IsNot Nothing Then
                map.Region = Convert.ToInt32(nodes.Item(c).SelectSingleNode("region").InnerText)
            End If
            ' Each zone is stored at its position in the zones list through map.Zones(c1); a map
            ' without a zones element gets Zones set to Nothing.
            If nodes.Item(c).SelectSingleNode("zones") IsNot Nothing Then
                Dim zones As XmlNodeList
                Dim zone As Zone

                zones = nodes.Item(c).SelectNodes("zones/zone")

                For c1 = 0 To zones.Count - 1
                    node = zones.Item(c1)
                    If node IsNot Nothing Then
                        ' The zone's text goes to the Zone constructor, and a type attribute, when
                        ' present, sets Type.
                        zone = New Zone(zones.Item(c1).InnerText)
                        If zones.Item(c1).Attributes("type") IsNot Nothing Then
                            zone.Type = Convert.ToInt32(zones.Item(c1).Attributes("type").Value)
                        End If
                        map.Zones(c1) = zone
                    Else
                        map.Zones(c1) = Nothing
                    End If
                Next
            Else
                map.Zones = Nothing
            End If
            If nodes.Item(c).SelectSingleNode("objectives") IsNot Nothing Then
                Dim objectives As XmlNodeList
                Dim objective As Point3D

                objectives = nodes.Item(c).SelectNodes("objectives/objective")

                For c1 = 0 To objectives.Count - 1
                    node = objectives.Item(c1)
                    If node IsNot Nothing Then
                        ' Objectives are appended to map.Objectives, so they add to whatever
                        ' NewMap put there.
                        objective = New Point3D(objectives.Item(c1).InnerText)
                        If objectives.Item(c1).Attributes("desc") IsNot Nothing Then
                            objective.Description = objectives.Item(c1).Attributes("desc").Value
                        End If
                        map.Objectives.Add(objective)
                    End If
                Next
            End If

        Next
    End Sub


End Class 'FileHandlerXML
