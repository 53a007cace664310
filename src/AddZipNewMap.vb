' Packs a user-chosen map folder into map_mod.pak in the game folder, keeping the maps already in
' that archive, and records the new map's bounds, zones and objectives in Maps.xml. CreateZipFile
' extracts the old archive's maps into a map_mod work folder with ExtractMaps, reopens map_mod.pak
' for writing, and repacks that folder with ZipOldDirectory. It then adds the new map with
' ZipDirectory, which calls add_info_map for the prompts and the XML. The shared fos, zos and miss
' fields carry the open archive and the outcome flag through these calls. The other shared Extract
' methods copy chosen entries out of a pak archive by name pattern, all through ExtractFile and
' CopyStream.
Imports System.Xml

Friend Class AddZipNewMap
    Inherits Form

    ''' <summary>
    ''' Opened in CreateZipFile and passed down through every packing call, so all entries of one
    ''' run go through the same zip stream into this file.
    ''' </summary>
    Private fos As java.io.FileOutputStream
    Private zos As java.util.zip.ZipOutputStream

    ''' <summary>
    ''' di is the map folder being added and dipak the folder the old archive was extracted into.
    ''' </summary>
    Private di, dipak As IO.DirectoryInfo
    Protected _xmldoc As New XmlDocument
    ''' <summary>
    ''' Becomes True when a 0.mi is found or a duplicate is reported, and add_info_map resets it to
    ''' False when the user cancels; ZipDirectory reads it to stop early and to pick its final
    ''' message.
    ''' </summary>
    Private miss As Boolean = False


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Does nothing unless sPath is an existing folder; miss is reset so a previous run's result
    ''' does not carry over.
    ''' </summary>
    Public Sub CreateZipFile(ByVal sPath As String)
        miss = False
        If IO.Directory.Exists(sPath) Then

            ' Clearing map_mod keeps leftovers from a previous run out of the new archive. Its
            ' map\multi folder is always there, so the archive always lists the "map/multi/" folder
            ' entry that ExtractMaps looks for before the maps.
            If IO.Directory.Exists(_mowfolder & "\map_mod") Then _
                IO.Directory.Delete(_mowfolder & "\map_mod", True)
            IO.Directory.CreateDirectory(_mowfolder & "\map_mod\map\multi")

            ' Extraction must come before the next line, because opening a FileOutputStream on
            ' map_mod.pak truncates the old archive.
            If IO.File.Exists(_mowfolder & "\map_mod.pak") Then ExtractMaps(_mowfolder & "\map_mod.pak", _mowfolder & "\map_mod\")

            fos = New java.io.FileOutputStream(_mowfolder & "\map_mod.pak")
            zos = New java.util.zip.ZipOutputStream(fos)
            Try
                di = New IO.DirectoryInfo(sPath)
                dipak = New IO.DirectoryInfo(_mowfolder & "\map_mod")
                ZipOldDirectory(fos, zos, dipak, _mowfolder & "\map_mod")

                Me.Cursor = Cursors.Arrow
                ' Takes the last path segment, e.g. "C:\maps\Dunes" gives "Dunes", which
                ' ZipDirectory uses for its duplicate check.
                Dim p As String = sPath.Substring(sPath.LastIndexOf("\") + 1)
                ZipDirectory(fos, zos, di, sPath, p)

                ' This runs inside the Try, so if packing throws, the map_mod work folder is left
                ' on disk.
                IO.Directory.Delete(_mowfolder & "\map_mod", True)
            Finally
                ' Closing the zip stream first writes the archive's closing records before the
                ' file stream underneath is closed.
                zos.close()
                fos.close()
            End Try
            zos.flush()
            fos.flush()
        End If
    End Sub

    ''' <summary>
    ''' Walks the folder depth-first, files before subfolders; SRootDir stays the same through the
    ''' recursion so every entry name is cut at the same point.
    ''' </summary>
    Private Sub ZipOldDirectory(ByVal fos As java.io.FileOutputStream, ByVal zos As java.util.zip.ZipOutputStream, ByVal di As IO.DirectoryInfo, ByVal SRootDir As String)
        For Each fi As IO.FileInfo In di.GetFiles
            ' Adding 9 skips the "\map_mod\" segment, so entries are named relative to that
            ' folder with forward slashes, as in the game's packs, e.g.
            ' "C:\Game\map_mod\map\multi\Dunes\map" becomes "map/multi/Dunes/map".
            Dim ze As New java.util.zip.ZipEntry(fi.FullName.Substring(SRootDir.LastIndexOf("\") + 9).Replace("\", "/"))
            zos.putNextEntry(ze)
            Dim FIS As New java.io.FileInputStream(fi.FullName)
            CopyStream(FIS, zos)
            zos.closeEntry()
            FIS.close()
        Next
        For Each d As IO.DirectoryInfo In di.GetDirectories
            ' Each folder gets its own entry before its contents, e.g. "map/multi/".
            zos.putNextEntry(New java.util.zip.ZipEntry(d.FullName.Substring(SRootDir.LastIndexOf("\") + 9).Replace("\", "/") & "/"))
            zos.closeEntry()
            ZipOldDirectory(fos, zos, d, SRootDir)
        Next
    End Sub

    ''' <summary>
    ''' Only a folder that holds a 0.mi gets its files handled; the first loop only looks for that
    ''' file and leaves after the first match.
    ''' </summary>
    Private Sub ZipDirectory(ByVal fos As java.io.FileOutputStream, ByVal zos As java.util.zip.ZipOutputStream, ByVal di As IO.DirectoryInfo, ByVal SRootDir As String, ByVal namemod As String)

        ' A map folder that already holds a map file in the extracted archive, under map\multi,
        ' counts as a duplicate and is not packed.
        If IO.File.Exists(_mowfolder & "\map_mod\map\multi\" & namemod & "\map") Then
            MessageBox.Show("This MAP is already present!", di.Name)
            miss = True
        Else
            For Each fi As IO.FileInfo In di.GetFiles
                If fi.Name.ToLower = "0.mi" Then
                    ' Second pass over the same files: 0.mi goes to add_info_map, .jpg files are
                    ' copied into the mods maps folder, and only the rest are written to the
                    ' archive.
                    For Each fi2 As IO.FileInfo In di.GetFiles
                        If fi2.Name.ToLower = "0.mi" Then
                            miss = True
                            add_info_map(di.FullName)
                            ' A cancelled prompt leaves miss False, so this call stops here;
                            ' entries written before that point stay in the archive.
                            If miss = False Then Exit Sub
                        ElseIf fi2.Name.ToLower.EndsWith(".jpg") Then
                            ' Overwrites any image of the same name already in that folder, since
                            ' the last argument allows it.
                            IO.File.Copy(di.FullName & "\" & fi2.Name, _mowfolder & "\mods\Tactical Training Simulator\maps\" & fi2.Name, True)
                        Else
                            ' Entry names start at the map folder itself, under map/multi as
                            ' the maps already packed, e.g. sPath "C:\maps\Dunes" and file
                            ' "C:\maps\Dunes\map" give "map/multi/Dunes/map".
                            Dim ze As New java.util.zip.ZipEntry("map/multi/" & fi2.FullName.Substring(SRootDir.LastIndexOf("\") + 1).Replace("\", "/"))
                            zos.putNextEntry(ze)
                            Dim FIS As New java.io.FileInputStream(fi2.FullName)
                            CopyStream(FIS, zos)
                            zos.closeEntry()
                            FIS.close()

                        End If
                    Next
                    ' Subfolders of a folder holding 0.mi are packed here, with the same namemod.
                    For Each d As IO.DirectoryInfo In di.GetDirectories
                        ZipDirectory(fos, zos, d, SRootDir, namemod)
                    Next
                    Exit For
                End If
            Next
        End If

        For Each d As IO.DirectoryInfo In di.GetDirectories
            ' Builds the name from the root folder and this subfolder, e.g. SRootDir
            ' "C:\maps\Dunes" and subfolder "Extra" give "Dunes\Extra", so the duplicate check
            ' looks for map\multi\Dunes\Extra\map.
            namemod = SRootDir.Substring(SRootDir.LastIndexOf("\") + 1) & "\" & d.Name
            ZipDirectory(fos, zos, d, SRootDir, namemod)
        Next
        ' The check runs at the end of every call, recursive ones included, whenever no 0.mi was
        ' handled or the user cancelled.
        If miss = False Then _
            MessageBox.Show("Mission File (0.mi) not found!" & Chr(13) & _
                            "You can not add information on objectives and areas of deployment (Maps.xml).")

    End Sub

    ''' <summary>
    ''' Entries are read in archive order; nothing is taken until an entry ending in "map/multi/" or
    ''' "map/single/" appears, and the inner loop then consumes every remaining entry, so the outer
    ''' loop ends with it.
    ''' </summary>
    Public Shared Sub ExtractMaps(ByVal filename As String, ByVal outputfolder As String)
        Dim zf As New java.util.zip.ZipFile(filename)
        Dim ents As java.util.Enumeration = zf.entries
        While ents.hasMoreElements
            Dim entry As java.util.zip.ZipEntry = ents.nextElement
            Dim s As String = entry.getName
            If s.EndsWith("map/multi/") Or s.EndsWith("map/single/") Then
                While ents.hasMoreElements
                    entry = ents.nextElement
                    s = entry.getName
                    ' Names holding a ".." segment are skipped so nothing is written outside
                    ' outputfolder.
                    If (s.Contains("map/multi/") Or s.Contains("map/single/")) AndAlso Not HasParentSegment(s) Then
                        If s.EndsWith("/map") Or s.EndsWith("dds") Or s.EndsWith("grs") Or s.EndsWith("net") _
                                        Or s.EndsWith("ply") Or s.EndsWith("jpg") Or s.EndsWith("mi") Or entry.isDirectory Then
                            Dim f As String = s.Replace("/", "\")
                            If entry.isDirectory Then
                                ' Folder entries under single are not created, since their files
                                ' are moved under multi below; e.g. "map/multi/Dunes/" creates
                                ' outputfolder & "map\multi\Dunes".
                                If Not f.Contains("\single\") Then _
                                    IO.Directory.CreateDirectory(outputfolder & f.Substring(0, f.LastIndexOf("\")))
                            Else
                                ' Keeps only the map's own folder, e.g. "map\single\Dunes\map"
                                ' gives "map\multi\Dunes\map", and "map\single\a\b\map" gives
                                ' "map\multi\b\map".
                                If f.Contains("\single\") Then 'convert "single" to "multi"
                                    Dim filepart, folderpart As String
                                    filepart = f.Substring(f.LastIndexOf("\"))
                                    folderpart = f.Substring(0, f.LastIndexOf("\"))
                                    f = "map\multi" & folderpart.Substring(folderpart.LastIndexOf("\")) & filepart
                                End If
                                If Not IO.Directory.Exists(outputfolder & f.Substring(0, f.LastIndexOf("\"))) Then _
                                    IO.Directory.CreateDirectory(outputfolder & f.Substring(0, f.LastIndexOf("\")))
                                ExtractFile(zf, s, outputfolder & f)
                            End If
                        End If
                    End If
                End While
            End If
        End While
        zf.close()
    End Sub

    ''' <summary>
    ''' After the first folder entry ending in "set/multiplayer/units/", every later entry naming
    ''' vehicles.set or squads.set is extracted; no folders are created here, so the target folders
    ''' must already exist.
    ''' </summary>
    Public Shared Sub ExtractUnitSets(ByVal filename As String, ByVal outputfolder As String)
        Dim zf As New java.util.zip.ZipFile(filename)
        Dim ents As java.util.Enumeration = zf.entries
        While ents.hasMoreElements
            Dim entry As java.util.zip.ZipEntry = ents.nextElement
            Dim s As String = entry.getName
            If s.EndsWith("set/multiplayer/units/") Then
                While ents.hasMoreElements
                    entry = ents.nextElement
                    s = entry.getName
                    If s.Contains("vehicles.set") Or s.Contains("squads.set") Then
                        Dim f As String = s.Replace("/", "\")
                        ExtractFile(zf, s, outputfolder & f)
                    End If
                End While
            End If
        End While
        zf.close()
    End Sub
    ''' <summary>
    ''' After the first entry containing "set/breed/mp/", every later entry under that path is
    ''' handled; folder entries create folders only for the eng, usa, rus and ger paths, while files
    ''' create whatever parent folder they need.
    ''' </summary>
    Public Shared Sub ExtractBreeds(ByVal filename As String, ByVal outputfolder As String)
        Dim zf As New java.util.zip.ZipFile(filename)
        Dim ents As java.util.Enumeration = zf.entries
        While ents.hasMoreElements
            Dim entry As java.util.zip.ZipEntry = ents.nextElement
            Dim s As String = entry.getName
            If s.Contains("set/breed/mp/") Then
                While ents.hasMoreElements
                    entry = ents.nextElement
                    s = entry.getName
                    Dim f As String = s.Replace("/", "\")
                    If entry.isDirectory And s.Contains("set/breed/mp/") And Not HasParentSegment(s) Then
                        If f.Contains("\eng\") Or f.Contains("\usa\") Or f.Contains("\rus\") Or f.Contains("\ger\") Then _
                            IO.Directory.CreateDirectory(outputfolder & f.Substring(0, f.LastIndexOf("\")))
                    ElseIf s.Contains("set/breed/mp/") And Not HasParentSegment(s) Then
                        If Not IO.Directory.Exists(outputfolder & f.Substring(0, f.LastIndexOf("\"))) Then _
                            IO.Directory.CreateDirectory(outputfolder & f.Substring(0, f.LastIndexOf("\")))
                        ExtractFile(zf, s, outputfolder & f)
                    End If
                End While
            End If
        End While
        zf.close()
    End Sub
    ''' <summary>
    ''' Extracts only the first entry ending in "desc.lng" and stops; its target folder must already
    ''' exist.
    ''' </summary>
    Public Shared Sub ExtractDescription(ByVal filename As String, ByVal outputfolder As String)
        Dim zf As New java.util.zip.ZipFile(filename)
        Dim ents As java.util.Enumeration = zf.entries
        While ents.hasMoreElements
            Dim entry As java.util.zip.ZipEntry = ents.nextElement
            Dim s As String = entry.getName
            If s.EndsWith("desc.lng") Then
                Dim f As String = s.Replace("/", "\")
                ExtractFile(zf, s, outputfolder & f)
                Exit While
            End If
        End While
        zf.close()
    End Sub

    ''' <summary>
    ''' Unlike the other extractors there is no start entry: every entry with "-vehicle" in its name
    ''' that is a .def file or a folder is taken.
    ''' </summary>
    Public Shared Sub ExtractVehicleDefinitions(ByVal filename As String, ByVal outputfolder As String)
        Dim zf As New java.util.zip.ZipFile(filename)
        Dim ents As java.util.Enumeration = zf.entries
        While ents.hasMoreElements
            Dim entry As java.util.zip.ZipEntry = ents.nextElement
            Dim s As String = entry.getName
            If s.Contains("-vehicle") Then
                If (s.EndsWith(".def") Or entry.isDirectory) AndAlso Not HasParentSegment(s) Then
                    Dim f As String = s.Replace("/", "\")
                    If entry.isDirectory Then
                        IO.Directory.CreateDirectory(outputfolder & f.Substring(0, f.LastIndexOf("\")))
                    Else
                        If Not IO.Directory.Exists(outputfolder & f.Substring(0, f.LastIndexOf("\"))) Then _
                            IO.Directory.CreateDirectory(outputfolder & f.Substring(0, f.LastIndexOf("\")))
                        ExtractFile(zf, s, outputfolder & f)
                    End If
                End If
            End If
        End While
        zf.close()
    End Sub


    ''' <summary>
    ''' A name with no entry in the archive, or with a ".." segment, is skipped without an error.
    ''' </summary>
    Public Shared Sub ExtractFile(ByVal file As java.util.zip.ZipFile, ByVal source As String, ByVal destination As String)
        Dim entry As java.util.zip.ZipEntry = file.getEntry(source)
        If Not entry Is Nothing AndAlso Not HasParentSegment(source) Then
            Dim input As java.io.InputStream = file.getInputStream(entry)
            ' The nested Try blocks close the output and then the input even when the copy throws.
            Try
                Dim output As New java.io.FileOutputStream(destination)
                Try
                    CopyStream(input, output)
                Finally
                    output.close()
                End Try
            Finally
                input.close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Splits on both separators, so "a/../b" and "a\..\b" give True, while "..x" does not count as
    ''' a segment and gives False.
    ''' </summary>
    Private Shared Function HasParentSegment(ByVal name As String) As Boolean
        For Each part As String In name.Split(New Char() {"/"c, "\"c})
            If part = ".." Then Return True
        Next
        Return False
    End Function

    Public Shared Sub CopyStream(ByVal FromStream As java.io.InputStream, ByVal ToStream As java.io.OutputStream)
        Dim count As Integer = 0
        ' A VB array bound is inclusive, so this buffer holds 8193 bytes; the Java stream calls
        ' take signed bytes.
        Dim buf(8192) As SByte
        count = FromStream.read(buf, 0, buf.Length)
        ' read returns -1 at end of stream, which ends the loop; a read of 0 would also end it.
        While count > 0
            ToStream.write(buf, 0, count)
            count = FromStream.read(buf, 0, buf.Length)
        End While
    End Sub

    ''' <summary>
    ''' SRootDir is the map folder; reads its map file and 0.mi and appends one map element to
    ''' Maps.xml.
    ''' </summary>
    Private Sub add_info_map(ByVal SRootDir As String)
        Dim nameparent As XmlNode = Nothing
        Dim nodeParent As XmlNode
        Dim category As String = ""
        Dim nodecat As XmlNode
        Dim reader As System.IO.TextReader
        Dim coordinates, objectives As ArrayList
        Dim nodevisit As XmlNode
        Dim nodemapfile As XmlNode
        Dim nodeplan As XmlNode
        Dim line As String
        Dim nodereg As XmlNode
        Dim nodeseason As XmlNode
        Dim nodesource As XmlNode


        Dim region As String = ""
        Dim season As String = ""
        Me.Cursor = Cursors.Arrow

        While True
            category = InputBox("1 for Beach" & Chr(13) & _
                       "2 for River\lake" & Chr(13) & _
                       "3 for Urban" & Chr(13) & _
                       "4 for Rural" & Chr(13) & _
                       "5 for Desert" & Chr(13), "Insert Category number for " & _
                       SRootDir.Substring(SRootDir.LastIndexOf("\") + 1) & " MAP")
            region = InputBox("1 for Western Front" & Chr(13) & _
                    "2 for Eastern Front" & Chr(13) & _
                    "3 for North Africa Theater" & Chr(13), "Insert Region number for " & _
                    SRootDir.Substring(SRootDir.LastIndexOf("\") + 1) & " MAP")
            season = InputBox("1 for Winter" & Chr(13) & _
                    "2 for Spring" & Chr(13) & _
                    "3 for Summer" & Chr(13) & _
                    "4 for Autumn" & Chr(13), "Insert Season number for " & _
                    SRootDir.Substring(SRootDir.LastIndexOf("\") + 1) & " MAP")
            ' InputBox gives an empty string on Cancel, so an empty answer in any box aborts the
            ' whole addition.
            If category <> "" And region <> "" And season <> "" Then
                ' Non-numeric input shows the message too, before any conversion to a number.
                If Not (IsNumeric(category) And IsNumeric(region) And IsNumeric(season)) OrElse ((category < 1 Or category > 5) Or (region < 1 Or region > 3) Or (season < 1 Or season > 4)) Then
                    MessageBox.Show("Error Value!")
                Else
                    Exit While
                End If
            Else
                MessageBox.Show("New Map operation aborted!")
                miss = False
                Exit Sub
            End If
        End While


        My.Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor

        coordinates = New ArrayList
        objectives = New ArrayList
        reader = New IO.StreamReader(SRootDir & "\map")
        line = reader.ReadLine
        While Not line Is Nothing
            If line.Contains("{world") Then
                ' For "{world 0 0 10 10}" the two cuts leave "0 0 10 10", which splits into four
                ' values; only the first four become bounds.
                line = line.Substring(line.IndexOf("world") + 6)
                line = line.Substring(0, line.IndexOf("}"))
                Dim values() As String
                Dim value As String
                values = line.Split(" ")
                For Each value In values
                    coordinates.Add(value)
                Next
                Exit While
            End If
            line = reader.ReadLine
        End While
        reader.Close()


        reader = New IO.StreamReader(SRootDir & "\0.mi")
        line = reader.ReadLine
        While Not line Is Nothing
            ' The zone position is expected on the next line and its Name on the one after.
            ' objectives always receives a position/name pair, which the step-2 objectives loop
            ' depends on.
            If line.Contains("{zone") Then
                line = reader.ReadLine
                ' Adding 9 skips "position" and one more character, e.g. "{position 10 20}" gives
                ' "10 20".
                line = line.Substring(line.IndexOf("position") + 9)
                line = line.Substring(0, line.IndexOf("}"))
                objectives.Add(line)

                line = reader.ReadLine
                ' Adding 6 skips "Name" and two more characters, e.g. {Name "Bridge"} leaves
                ' Bridge and the quote cut removes the rest.
                line = line.Substring(line.IndexOf("Name") + 6)
                line = line.Substring(0, line.IndexOf(Chr(34)))
                objectives.Add(line)
            End If

            ' Reads four waypoint blocks of six lines each; the first position keeps its leading
            ' values up to the last space and the second keeps its leading space, e.g. "{position
            ' 10 20 0}" and "{position 30 40 0}" join to "10 20 30 40".
            If line.Contains("{waypoints") Then
                Dim puntistart As String
                For ii As Integer = 1 To 4 Step 1
                    line = reader.ReadLine
                    line = reader.ReadLine
                    line = line.Substring(line.IndexOf("position") + 9)
                    puntistart = line.Substring(0, line.LastIndexOf(" "))

                    line = reader.ReadLine
                    line = reader.ReadLine
                    line = reader.ReadLine
                    line = line.Substring(line.IndexOf("position") + 8)
                    line = line.Substring(0, line.LastIndexOf(" "))

                    coordinates.Add(puntistart & line)
                    line = reader.ReadLine
                Next ii
            End If



            line = reader.ReadLine
        End While
        reader.Close()

        ' With no resolver, loading does not fetch external resources such as DTDs.
        _xmldoc.XmlResolver = Nothing
        ' A relative path, so Maps.xml is read from and saved to the current working directory.
        _xmldoc.Load("Maps.xml")
        nameparent = _xmldoc.DocumentElement
        nodeParent = _xmldoc.CreateElement("map")
        nameparent.AppendChild(nodeParent)
        nodevisit = _xmldoc.CreateElement("bounds")
        nodeParent.AppendChild(nodevisit)

        ' coordinates(0) to coordinates(3) come from the world line and coordinates(4) to
        ' coordinates(7) from the waypoints. Fewer entries throw here or in the zones loop.
        For ii As Integer = 0 To 3 Step 1
            Dim nodefigli As XmlNode = _xmldoc.CreateElement("bound")
            nodefigli.InnerText = coordinates(ii)
            nodevisit.AppendChild(nodefigli)
        Next ii

        nodemapfile = _xmldoc.CreateElement("mapfilename")
        nodemapfile.InnerText = SRootDir.Substring(SRootDir.LastIndexOf("\") + 1) & "/map"
        nodeParent.AppendChild(nodemapfile)

        nodeplan = _xmldoc.CreateElement("plan")
        nodeplan.InnerText = SRootDir.Substring(SRootDir.LastIndexOf("\") + 1) & ".jpg"
        nodeParent.AppendChild(nodeplan)

        nodesource = _xmldoc.CreateElement("sourcefilename1")
        nodesource.InnerText = "\resource\game.pak"
        nodeParent.AppendChild(nodesource)
        nodesource = _xmldoc.CreateElement("sourcefilename2")
        nodesource.InnerText = "\map_mod.pak"
        nodeParent.AppendChild(nodesource)

        nodecat = _xmldoc.CreateElement("category")
        nodecat.InnerText = category
        nodeParent.AppendChild(nodecat)

        nodereg = _xmldoc.CreateElement("region")
        nodereg.InnerText = region
        nodeParent.AppendChild(nodereg)


        nodeseason = _xmldoc.CreateElement("season")
        nodeseason.InnerText = season
        nodeParent.AppendChild(nodeseason)


        nodevisit = _xmldoc.CreateElement("zones")
        nodeParent.AppendChild(nodevisit)
        ' Zones are the four joined waypoint values that follow the four world values.
        For ii As Integer = 4 To 7 Step 1
            Dim nodefigli As XmlNode = _xmldoc.CreateElement("zone")
            nodefigli.InnerText = coordinates(ii)
            nodevisit.AppendChild(nodefigli)
        Next ii

        nodevisit = _xmldoc.CreateElement("objectives")
        nodeParent.AppendChild(nodevisit)

        ' objectives holds pairs, position then name; two zones give four entries, so ii takes 0
        ' and 2.
        For ii As Integer = 0 To objectives.Count - 1 Step 2
            Dim nodefigli As XmlNode = _xmldoc.CreateElement("objective")

            Dim attributo As XmlAttribute = _xmldoc.CreateAttribute("desc")
            attributo.Value = objectives(ii + 1)
            nodefigli.Attributes.Append(attributo)

            nodefigli.InnerText = objectives(ii)
            nodevisit.AppendChild(nodefigli)
        Next ii
        ' The whole document is written back, with the new map element added after the existing
        ' ones.
        _xmldoc.Save("Maps.xml")
        Me.Cursor = Cursors.Arrow
        MessageBox.Show(SRootDir.Substring(SRootDir.LastIndexOf("\") + 1) & " MAP was added!")
    End Sub

End Class
