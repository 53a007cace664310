Imports System.IO

''' <summary>
''' Confirms the maps of a mod into its Maps.xml: the combo lists the map folders, and each
''' confirmation records the selected one (plan, camera bounds, objectives) and moves to the next.
''' </summary>
Friend Class Mapper
    Inherits System.Windows.Forms.Form

    Public mappe As System.Windows.Forms.ComboBox
    Private conferma As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.mappe = New System.Windows.Forms.ComboBox()
        Me.conferma = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'mappe
        '
        Me.mappe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mappe.Location = New System.Drawing.Point(12, 12)
        Me.mappe.Name = "mappe"
        Me.mappe.Size = New System.Drawing.Size(260, 21)
        '
        'conferma
        '
        Me.conferma.Location = New System.Drawing.Point(12, 44)
        Me.conferma.Name = "conferma"
        Me.conferma.Size = New System.Drawing.Size(260, 25)
        Me.conferma.Text = "Confirm map into MAPS.XML"
        Me.conferma.UseVisualStyleBackColor = True
        AddHandler Me.conferma.Click, AddressOf Me.ConfermaClick
        '
        'Mapper
        '
        Me.ClientSize = New System.Drawing.Size(284, 81)
        Me.Controls.Add(Me.mappe)
        Me.Controls.Add(Me.conferma)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Mapper"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Mapper"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The mod is Tag when set (an imported map), else mappe.Tag. The objectives are the zones of
    ''' the folder's 0.mi: a "{zone" line, then its position line and its Name line.
    ''' </summary>
    Public Sub ConfermaClick(ByVal sender As Object, ByVal e As EventArgs)
        If mappe.SelectedIndex = -1 Then Exit Sub
        Dim modname As String = If(Tag IsNot Nothing, Tag, mappe.Tag)
        Dim folder As String = _mowfolder & "\mods\" & modname & "\resource\map\multi\" & mappe.SelectedItem

        Dim map As New Map(Nothing, folder & "\map", _mowfolder, "\resource\game.pak")
        map.LoadMap()
        map.Plan = mappe.SelectedItem
        map.MapFilename = mappe.SelectedItem & "/map"
        If File.Exists(folder & "\0.mi") Then
            Dim sr As New StreamReader(folder & "\0.mi")
            Dim line As String = sr.ReadLine
            While line IsNot Nothing
                If line.Contains("{zone") Then
                    Dim position As String = sr.ReadLine
                    position = position.Substring(position.IndexOf("position") + 9)
                    Dim objective As New Point3D(position.Substring(0, position.IndexOf("}")))
                    Dim name As String = sr.ReadLine
                    name = name.Substring(name.IndexOf("Name") + 6)
                    objective.Description = name.Substring(0, name.IndexOf(Chr(34)))
                    map.Objectives.Add(objective)
                End If
                line = sr.ReadLine
            End While
            sr.Close()
        End If

        Dim catalogue As New FileHandlerXML(AppDomain.CurrentDomain.BaseDirectory & "mods\" & modname & "\Maps.xml")
        If Not catalogue.ReadXML() Then catalogue.WriteRoot("maps")
        catalogue.WriteMap(map)
        catalogue.WriteXML()

        If mappe.SelectedIndex < mappe.Items.Count - 1 Then mappe.SelectedIndex += 1
    End Sub

End Class
