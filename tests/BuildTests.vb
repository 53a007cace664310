Imports System.IO.Compression

Public Class BuildTests
    <Fact>
    Public Sub ExtractMapsPutsMapFilesUnderMultiAndFilesSinglePlayerMapsThere()
        Dim work As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(work)
        Dim pak As String = Path.Combine(work, "game.pak")
        Using zip As ZipArchive = ZipFile.Open(pak, ZipArchiveMode.Create)
            For Each name As String In {"map/", "map/multi/", "map/multi/dunes/", "map/multi/dunes/map", "map/multi/dunes/map.net", "map/multi/dunes/notes.txt",
                                         "map/single/", "map/single/c1/", "map/single/c1/0.mi", "map/multi/../evil.mi"}
                Dim entry As ZipArchiveEntry = zip.CreateEntry(name)
                If Not name.EndsWith("/") Then
                    Using w As New StreamWriter(entry.Open())
                        w.Write(name)
                    End Using
                End If
            Next
        End Using

        AddZipNewMap.ExtractMaps(pak, work & "/out/")

        Assert.Equal("map/multi/dunes/map", File.ReadAllText(work & "/out/map/multi/dunes/map"))
        Assert.True(File.Exists(work & "/out/map/multi/dunes/map.net"))
        Assert.False(File.Exists(work & "/out/map/multi/dunes/notes.txt"))
        Assert.Equal("map/single/c1/0.mi", File.ReadAllText(work & "/out/map/multi/c1/0.mi"))
        Assert.False(Directory.Exists(work & "/out/map/single"))
        Assert.False(File.Exists(work & "/out/map/evil.mi"))
    End Sub

    <Fact>
    Public Sub TheThreeFormsAreCreatedFromTheirResources()
        Dim form As MainForm = mow.My.MyProject.Forms.MainForm
        Assert.Equal({"ENGLISH", "USA", "RUSSIAN", "GERMAN"}, form.cboPlayer.Items.Cast(Of String).ToArray())
        Assert.Equal({"ENGLISH", "USA", "RUSSIAN", "GERMAN"}, form.cboComputer.Items.Cast(Of String).ToArray())
        Using settings As New frmSettings
            Assert.Equal(21, Field(Of ImageList)(settings, "imageList1").Images.Count)
        End Using
        Using logistic As New Logistic
            Assert.Equal(13, logistic.iconlist.Images.Count)
            Assert.NotNull(Field(Of CheckBox)(logistic, "corazzato").Image)
        End Using
    End Sub
End Class
