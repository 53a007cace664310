Public Class MainFormTests
    Private Shared Function Click(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        Return New MouseEventArgs(button, 1, x, y, 0)
    End Function

    ''' <summary>Russians against Germans on the steppe, 1 June 1943, with the placement panel open.</summary>
    Private Shared Function NewMission() As MainForm
        Dim form As MainForm = StartMainForm()
        form.cboPlayer.SelectedIndex = 2
        form.cboComputer.SelectedIndex = 3
        form.mappe.SelectedItem = "steppe"
        Field(Of MonthCalendar)(form, "Calendar").SetDate(New Date(1943, 6, 1))
        form.btnNewMission_Click(form, EventArgs.Empty)
        Return form
    End Function

    ''' <summary>Chooses side and unit type as the placement panel does, then right-clicks the map.</summary>
    Private Shared Function Place(ByVal form As MainForm, ByVal side As Integer, ByVal category As String, ByVal unit As String, ByVal x As Integer, ByVal y As Integer) As String
        Field(Of ComboBox)(form, "fazione").SelectedIndex = side
        Field(Of RadioButton)(form, category).Checked = True
        Dim elenco As ListBox = Field(Of ListBox)(form, "elenco")
        elenco.SelectedIndex = -1
        elenco.SelectedItem = elenco.Items.Cast(Of String).First(Function(s) s.StartsWith(unit & " "))
        form.Panel4MouseDown(form.panel4, Click(MouseButtons.Right, x, y))
        Return form.panel4.Controls.Cast(Of Control).Last(Function(c) c.Name.StartsWith("ico")).Name
    End Function

    <Fact>
    Public Sub ChoosingTheNationsSetsTheEarliestDate()
        Dim form As MainForm = StartMainForm()
        Dim calendar As MonthCalendar = Field(Of MonthCalendar)(form, "Calendar")
        form.cboPlayer.SelectedIndex = 2
        form.cboComputer.SelectedIndex = 3
        Assert.Equal(New Date(1941, 6, 21), calendar.MinDate)
        form.cboComputer.SelectedIndex = 0
        Assert.Equal(New Date(1940, 5, 10), calendar.MinDate)
    End Sub

    <Fact>
    Public Sub ChoosingAMapShowsItWithItsObjectives()
        Dim form As MainForm = StartMainForm()
        form.mappe.SelectedItem = "village"
        Assert.Equal("village", CType(form._mapmanager._maps(_mappabloccata), Map).Plan)
        Assert.Equal(256, form.panel4.Width)
        Dim boxes As Control() = form.panel4.Controls.Cast(Of Control).Where(Function(c) c.Name.StartsWith("obj")).OrderBy(Function(c) c.Name).ToArray()
        Assert.Equal({"obj0", "obj1"}, boxes.Select(Function(b) b.Name).ToArray())
        ' Church at world 800,900 of -500..3500 by -500..2500 on a 256 px minimap, box centred.
        Assert.Equal("78,114", boxes(0).Tag)
        Assert.InRange(coord_trans_x(boxes(0).Left + 5), 780.0F, 820.0F)
    End Sub

    <Fact>
    Public Sub UnitListsFollowSideCategoryAndDate()
        Dim form As MainForm = NewMission()
        Dim elenco As ListBox = Field(Of ListBox)(form, "elenco")
        Assert.Equal({"RUSSIAN 3", "GERMAN 4"}, Field(Of ComboBox)(form, "fazione").Items.Cast(Of String).ToArray())
        Field(Of RadioButton)(form, "sel_par").Checked = True
        Assert.Equal({"Paratroopers" & StrDup(100, " ") & ",paratroop"}, elenco.Items.Cast(Of String).ToArray())
        Field(Of RadioButton)(form, "sel_inf").Checked = True
        Assert.Equal({"Marconist", "Rifle squad", "Sapper squad"}, elenco.Items.Cast(Of String).Select(Function(s) s.Split(","c)(0).TrimEnd()).ToArray())
        Field(Of RadioButton)(form, "sel_armH").Checked = True
        Assert.Empty(elenco.Items) ' the IS-2 enters service in 1944
        Field(Of ComboBox)(form, "fazione").SelectedIndex = 1
        Assert.Equal({"Tiger"}, elenco.Items.Cast(Of String).Select(Function(s) s.Split(","c)(0).TrimEnd()).ToArray())
        elenco.SelectedIndex = 0
        Assert.Equal("4", Field(Of Label)(form, "tot_men").Text)
        Assert.NotNull(Field(Of PictureBox)(form, "icona").Image)
    End Sub

    <Fact>
    Public Sub PlacingAUnitAddsItsRecordAndRosterLine()
        Dim form As MainForm = NewMission()
        Dim name As String = Place(form, 0, "sel_armM", "T-34", 100, 50)
        Assert.Equal("0-;RUSSIAN;Medium armour;T-34;t34;" & name & ";100;50", mezzi_simulati(0).Cast(Of String).Last())
        Assert.Equal("T-34" & StrDup(100, " ") & "," & name, Field(Of ListBox)(form, "roster_h").Items.Cast(Of String).Last())
        Assert.Equal(New System.Drawing.Point(91, 46), form.panel4.Controls(name).Location)
    End Sub
End Class
