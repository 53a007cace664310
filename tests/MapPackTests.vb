Imports System.IO.Compression

Public Class MapPackTests
    ''' <summary>
    ''' Each call makes a new, empty folder under the system temp path, named by a GUID in "N"
    ''' format (32 hex digits, no hyphens), so tests never share or inherit files.
    ''' </summary>
    Private Shared Function TempFolder() As String
        Dim work As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
        Return work
    End Function

    <Fact>
    Public Sub ExtractRandomMapWritesTheChosenMapWithItsCompanionFiles()
        Dim work As String = TempFolder()
        ' The pack holds a single map folder, dunes, with the map file and its three companion
        ' files, and each entry's text is its own name so every extracted file can be traced back
        ' to its entry.
        Using zip As ZipArchive = ZipFile.Open(work & "/game.pak", ZipArchiveMode.Create)
            For Each name As String In {"map/multi/dunes/map", "map/multi/dunes/map.grs", "map/multi/dunes/map.net", "map/multi/dunes/map.ply"}
                Using w As New StreamWriter(zip.CreateEntry(name).Open())
                    w.Write(name)
                End Using
            Next
        End Using
        ' The pack has only one map under map/multi, so whichever map is chosen, the returned
        ' entry path must be dunes'.
        Assert.Equal("map/multi/dunes/map", FileHandlerPak.ExtractRandomMap(New Map(Nothing, "x\map", work, ""), work & "/game.pak", work))
        ' The empty suffix checks the map file itself; each file written into the folder must hold
        ' the name of the entry it came from, e.g. work/map.net must read
        ' "map/multi/dunes/map.net".
        For Each suffix As String In {"", ".grs", ".net", ".ply"}
            Assert.Equal("map/multi/dunes/map" & suffix, File.ReadAllText(work & "/map" & suffix))
        Next
    End Sub

    ''' <summary>A map folder as add_info_map reads it: camera world bounds, one zone and four waypoint entries.</summary>
    Private Shared Sub MapFolder(ByVal folder As String)
        Directory.CreateDirectory(folder)
        ' The map file declares world bounds 0 0 2000 2000, one block closed by a brace on its own
        ' line.
        File.WriteAllText(folder & "/map", "{map" & vbLf & "{world 0 0 2000 2000}" & vbLf & "}" & vbLf)
        Dim mission As New Text.StringBuilder("{mission" & vbLf & "{zone" & vbLf & "{position 100 200 0}" & vbLf & "{Name ""Farm""}" & vbLf & "}" & vbLf & "{waypoints" & vbLf)
        For i As Integer = 1 To 4
            ' For i = 2 this appends waypoint "2" at position 2 10 0 and waypoint "2b" at 2 20 0,
            ' each block closed by its own brace line.
            mission.Append("{""" & i & """" & vbLf & "{position " & i & " 10 0}" & vbLf & "}" & vbLf & "{""" & i & "b""" & vbLf & "{position " & i & " 20 0}" & vbLf & "}" & vbLf)
        Next
        File.WriteAllText(folder & "/0.mi", mission.Append("}" & vbLf & "}" & vbLf).ToString())
    End Sub

    Private Shared Function Entries(ByVal pak As String) As String()
        Using zip As ZipArchive = ZipFile.OpenRead(pak)
            ' ToArray is needed before the Using ends, since a lazy Select would otherwise read
            ' the archive after it is disposed.
            Return zip.Entries.Select(Function(e) e.FullName).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub AddingMapsKeepsThoseAlreadyPackedAndRefusesOneTwice()
        Dim work As String = TempFolder()
        Dim here As String = Environment.CurrentDirectory
        File.WriteAllText(work & "/Maps.xml", "<maps />")
        MapFolder(work & "/src/Dunes")
        MapFolder(work & "/src/Hills")
        ' The shared _mowfolder is pointed at the temp folder, where the test's Maps.xml and the
        ' resulting pack are read.
        _mowfolder = work
        Dim prompts As Integer = 0
        Dim answer As Action(Of Form) = Sub(dialog)
                                            prompts += 1
                                            ' Only the first prompt gets "x"; every later prompt
                                            ' gets "1".
                                            dialog.Controls.OfType(Of TextBox).First().Text = If(prompts = 1, "x", "1")
                                            dialog.AcceptButton.PerformClick()
                                        End Sub
        ' The process-wide current directory is changed and restored in Finally so it cannot leak
        ' into other tests, even when packing throws.
        Environment.CurrentDirectory = work
        Try
            Using answerer As New DialogAnswerer(DialogResult.OK, answer), adder As New AddZipNewMap
                adder.CreateZipFile(work & "/src\Dunes")
                adder.CreateZipFile(work & "/src\Hills")
                ' The third call repeats Dunes and must add nothing.
                adder.CreateZipFile(work & "/src\Dunes")
            End Using
        Finally
            Environment.CurrentDirectory = here
        End Try
        Assert.Equal(9, prompts) ' a first answer "x" is asked again, then three for each map
        Assert.Contains("map/multi/", Entries(work & "/map_mod.pak"))
        Assert.Contains("map/multi/Dunes/map", Entries(work & "/map_mod.pak"))
        Assert.Contains("map/multi/Hills/map", Entries(work & "/map_mod.pak"))
        Dim maps As New Xml.XmlDocument
        maps.Load(work & "/Maps.xml")
        ' Three calls but two map nodes: the repeated Dunes was refused.
        Assert.Equal(2, maps.SelectNodes("/maps/map").Count)
    End Sub
End Class
