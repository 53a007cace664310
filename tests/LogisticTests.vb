Imports System.Xml

Public Class LogisticTests
    ''' <summary>The Logistic window as the settings dialog opens it, with the Russians chosen.</summary>
    Private Shared Function Open(ByVal mode As String) As Logistic
        VanillaGame()
        _active_mod = "vanilla_mod_for_SPC"
        Dim frm As New Logistic
        frm.logistica.Text = mode
        Field(Of ComboBox)(frm, "nazioni").SelectedIndex = 2
        Return frm
    End Function

    Private Shared Function Node(ByVal catalogue As String, ByVal path As String) As XmlNode
        Dim doc As New XmlDocument
        doc.Load(Bin & "mods/vanilla_mod_for_SPC/" & catalogue)
        Return doc.SelectSingleNode(path)
    End Function

    <Fact>
    Public Sub SoldiersAreListedByNationAndAnEditedInventoryIsSaved()
        Using frm As Logistic = Open(" Soldiers Management ")
            Dim soldiers As ListBox = Field(Of ListBox)(frm, "soldiers")
            Assert.Contains("RIFLEMAN", soldiers.Items.Cast(Of String))
            Assert.DoesNotContain("GRENADIER", soldiers.Items.Cast(Of String))
            soldiers.SelectedItem = "RIFLEMAN"
            Dim inventario As ListBox = Field(Of ListBox)(frm, "inventario")
            Assert.Equal({"mosin"}, inventario.Items.Cast(Of String).ToArray())
            Assert.NotNull(frm.portrait.Image)
            inventario.Items.Add("grenade")
            Using New DialogAnswerer(DialogResult.OK)
                frm.Save_soldClick(frm, EventArgs.Empty)
            End Using
        End Using
        Assert.Equal(2, Node("Infantry.xml", "//soldier[@id='mp/rus/rifleman']/inventory").ChildNodes.Count)
        Assert.Contains(vbTab & vbTab & "{item grenade}", File.ReadAllText(_mowfolder & "/mods/vanilla_mod_for_SPC/resource/set/breed/mp/rus/rifleman.set"))
    End Sub

    <Fact>
    Public Sub SquadsAreListedByNationAndTheirMembersAreSaved()
        Using frm As Logistic = Open(" Squads Management ")
            Dim soldiers As ListBox = Field(Of ListBox)(frm, "soldiers")
            Assert.Equal({"Marconist", "Paratroopers", "Rifle squad", "Sapper squad"}, soldiers.Items.Cast(Of String).Select(Function(s) s.Substring(0, s.IndexOf(" '"))).OrderBy(Function(s) s).ToArray())
            soldiers.SelectedItem = soldiers.Items.Cast(Of String).First(Function(s) s.StartsWith("Rifle squad"))
            Dim inventario As ListBox = Field(Of ListBox)(frm, "inventario")
            Assert.Equal({"rifleman", "rifleman", "rifleman"}, inventario.Items.Cast(Of String).ToArray())
            Assert.Equal("sergeant", Field(Of TextBox)(frm, "soldato").Text)
            inventario.SelectedIndex = 0
            frm.Del_membClick(frm, EventArgs.Empty)
            Using New DialogAnswerer(DialogResult.OK)
                frm.Save_membClick(frm, EventArgs.Empty)
            End Using
        End Using
        Assert.Equal(2, Node("Squads.xml", "//squad[@id='30039rifle']/members").ChildNodes.Count)
    End Sub

    <Fact>
    Public Sub VehiclesAreListedByCategoryAndAChangedCrewIsSaved()
        VanillaGame()
        Dim vehicles As String = File.ReadAllText(Bin & "mods/vanilla_mod_for_SPC/Vehicles.xml")
        File.WriteAllText(Bin & "mods/vanilla_mod_for_SPC/Vehicles.xml", vehicles.Replace("<name>T-34</name>", "<name>T-34</name><description>Soviet medium tank</description><seat1>random</seat1>"))
        Using frm As Logistic = Open(" Vehicles Management ")
            Dim soldiers As ListBox = Field(Of ListBox)(frm, "soldiers")
            For Each category As String In {"artiglieria", "motorizzato", "meccanizzato", "fanteria", "aviazione"}
                Field(Of CheckBox)(frm, category).Checked = False
            Next
            Field(Of CheckBox)(frm, "corazzato").Checked = True
            Field(Of ComboBox)(frm, "nazioni").SelectedIndex = -1
            Field(Of ComboBox)(frm, "nazioni").SelectedIndex = 2
            Assert.Equal({"#4 '41 t34", "#5 '44 is2"}, soldiers.Items.Cast(Of String).ToArray())
            soldiers.SelectedIndex = 0
            Dim inventario As ListBox = Field(Of ListBox)(frm, "inventario")
            Assert.Equal("tankman driver", inventario.Items(0))
            inventario.SelectedIndex = 0
            Field(Of TextBox)(frm, "valore").Text = "sergeant driver"
            Field(Of GroupBox)(frm, "variazioni").Text = "Commander\Crew"
            frm.CambiaClick(frm, EventArgs.Empty)
            Using New DialogAnswerer(DialogResult.OK)
                frm.Salva_veicoloClick(frm, EventArgs.Empty)
            End Using
        End Using
        Dim t34 As XmlNode = Node("Vehicles.xml", "//vehicle[@id='3441t34']")
        File.WriteAllText(Bin & "mods/vanilla_mod_for_SPC/Vehicles.xml", vehicles)
        Assert.Equal("mp/rus/sergeant", t34.SelectSingleNode("driver").InnerText)
        Assert.Equal("mp/rus/tankman", t34.SelectSingleNode("gunner").InnerText)
        Assert.Equal("random", t34.SelectSingleNode("seat1").InnerText)
        Assert.Equal("Soviet medium tank", t34.SelectSingleNode("description").InnerText)
    End Sub

    <Fact>
    Public Sub DeletingASoldierRemovesItsBreedFile()
        Using frm As Logistic = Open(" Soldiers Management ")
            Dim infantry As String = File.ReadAllText(Bin & "mods/vanilla_mod_for_SPC/Infantry.xml")
            Dim soldiers As ListBox = Field(Of ListBox)(frm, "soldiers")
            soldiers.SelectedItem = "RIFLEMAN"
            Field(Of TextBox)(frm, "soldato").Text = "corporal"
            Using New DialogAnswerer(DialogResult.Yes)
                frm.New_soldClick(frm, EventArgs.Empty)
                frm.AllineaClick(frm, EventArgs.Empty)
                soldiers.SelectedItem = "CORPORAL"
                frm.Del_soldClick(frm, EventArgs.Empty)
            End Using
            File.WriteAllText(Bin & "mods/vanilla_mod_for_SPC/Infantry.xml", infantry)
            Assert.Equal("CORPORAL", soldiers.SelectedItem)
        End Using
        Assert.False(File.Exists(_mowfolder & "/mods/vanilla_mod_for_SPC/resource/set/breed/mp/rus/corporal.set"))
    End Sub

    <Fact>
    Public Sub ANewSquadIsAddedAsTypedWithNoQuestionAsked()
        Using frm As Logistic = Open(" Squads Management ")
            Dim squads As String = File.ReadAllText(Bin & "mods/vanilla_mod_for_SPC/Squads.xml")
            Dim soldiers As ListBox = Field(Of ListBox)(frm, "soldiers")
            soldiers.SelectedItem = soldiers.Items.Cast(Of String).First(Function(s) s.StartsWith("Rifle squad"))
            Dim inventario As ListBox = Field(Of ListBox)(frm, "inventario")
            Do While inventario.Items.Count > 0
                inventario.SelectedIndex = 0
                frm.Del_membClick(frm, EventArgs.Empty)
            Loop
            Dim tipi As ListBox = Field(Of ListBox)(frm, "tipi")
            tipi.SelectedItem = "paratrooper"
            frm.Add_cmdClick(frm, EventArgs.Empty)
            tipi.SelectedItem = "rifleman"
            frm.Add_membClick(frm, EventArgs.Empty)
            frm.Add_membClick(frm, EventArgs.Empty)
            Field(Of TextBox)(frm, "dal").Text = "5/1942"
            Field(Of TextBox)(frm, "al").Text = "12/1944"
            Field(Of ListBox)(frm, "categories").SelectedItem = "sapper"
            Dim name As Action(Of Form) = Sub(dialog)
                                              dialog.Controls.OfType(Of TextBox).First().Text = "Assault group"
                                              dialog.AcceptButton.PerformClick()
                                          End Sub
            Using New DialogAnswerer(DialogResult.No, name) ' No would replace a squad that is not there
                frm.Crea_sqClick(frm, EventArgs.Empty)
            End Using
            Dim squad As Xml.XmlNode = Node("Squads.xml", "//squad[name='Assault group']")
            ' Another name with the same category and year is the same id: No updates that squad.
            Field(Of TextBox)(frm, "soldato").Text = "paratrooper"
            Field(Of TextBox)(frm, "dal").Text = "5/1942"
            Field(Of TextBox)(frm, "al").Text = "12/1944"
            Field(Of ListBox)(frm, "categories").SelectedItem = "sapper"
            name = Sub(dialog)
                       dialog.Controls.OfType(Of TextBox).First().Text = "Storm group"
                       dialog.AcceptButton.PerformClick()
                   End Sub
            Using New DialogAnswerer(DialogResult.No, name)
                frm.Crea_sqClick(frm, EventArgs.Empty)
            End Using
            Dim updated As Xml.XmlNode = Node("Squads.xml", "//squad[@id='30142sapper']")
            File.WriteAllText(Bin & "mods/vanilla_mod_for_SPC/Squads.xml", squads)
            Assert.Equal("Storm group", updated.SelectSingleNode("name").InnerText)
            Assert.Equal("30142sapper", squad.Attributes("id").Value)
            Assert.Equal("mp/rus/paratrooper", squad.SelectSingleNode("commander").InnerText)
            Assert.Equal("1942 5 1944 12", squad.SelectSingleNode("startdate/year").InnerText & " " & squad.SelectSingleNode("startdate/month").InnerText & " " & squad.SelectSingleNode("enddate/year").InnerText & " " & squad.SelectSingleNode("enddate/month").InnerText)
            Assert.Equal({"mp/rus/rifleman", "mp/rus/rifleman"}, squad.SelectNodes("members/member").Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText).ToArray())
        End Using
    End Sub
End Class
