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
        Assert.Equal("mp/rus/sergeant", Node("Vehicles.xml", "//vehicle[@id='3441t34']/driver").InnerText)
        Assert.Equal("mp/rus/tankman", Node("Vehicles.xml", "//vehicle[@id='3441t34']/gunner").InnerText)
    End Sub
End Class
