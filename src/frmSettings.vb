' Lets the user assign forces to regions, grouped by faction and nation, and opens logistics
' dialogs for soldiers, squads and vehicles. Choosing a nation fills the region list from the
' regioni2 table and sets the faction label. Choosing a region shows its force limit and resource
' flags, and loads that region's saved forces from the dislocamenti tree into the odb list.
' Entries are added to or deleted from odb and then saved back, replacing the region's tree nodes.
' Every tree lookup goes faction label text, then selected nation, then selected region, so a
' nation and a region must be chosen first.
Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form
    Dim max_truppe As System.Windows.Forms.Label
    Dim tipo As System.Windows.Forms.ComboBox
    Dim dislocamenti As System.Windows.Forms.TreeView
    Dim reparto As System.Windows.Forms.ComboBox
    Dim art As System.Windows.Forms.CheckBox
    Dim air As System.Windows.Forms.CheckBox
    Public forza As System.Windows.Forms.NumericUpDown
    Dim odb As System.Windows.Forms.ListBox
    Dim fazione As System.Windows.Forms.Label
    Dim nazioni As System.Windows.Forms.ComboBox
    Dim regioni As System.Windows.Forms.ListBox
    Dim oil As System.Windows.Forms.CheckBox
    Dim mines As System.Windows.Forms.CheckBox
    Dim spare As System.Windows.Forms.CheckBox
    Dim medicines As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Region table indexed from 1 to ctr; column 1 is the region name, 2 the owning nation, 4 the
    ''' force limit, 6 the faction code, and 11 and 12 the resource codes.
    ''' </summary>
    Dim regioni2(200, 19) As String
    Dim ctr As Integer
    Dim disloc As New System.Xml.XmlDocument

    Public Sub New()
        InitializeComponent()
    End Sub

    Sub NazioniSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        regioni.Items.Clear()
        odb.Items.Clear()
        oil.Checked = False
        mines.Checked = False
        spare.Checked = False
        medicines.Checked = False
        factories.Checked = False
        ' Rows whose column 2 matches the chosen nation add their region; a later matching row's
        ' faction code overwrites an earlier one, and codes other than 1 to 3 leave the label
        ' unchanged.
        For c = 1 To ctr
            If regioni2(c, 2) = sender.Text Then
                regioni.Items.Add(regioni2(c, 1))
                Select Case regioni2(c, 6)
                    Case 1
                        fazione.Text = "ALLIED FORCES"
                    Case 2
                        fazione.Text = "AXIS FORCES"
                    Case 3
                        fazione.Text = "NEUTRAL FORCES"
                End Select
            End If
        Next c
    End Sub
    Sub RegioniSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For c = 1 To ctr
            If regioni2(c, 1) = sender.Text Then
                max_truppe.Text = "max. " + regioni2(c, 4).ToString + " Force deployable."
                max_truppe.Tag = regioni2(c, 4)
                ' Column 11 can set at most one of oil or mines, and column 12 at most one of
                ' spare, medicines or factories; each flag is rewritten, so the previous region's
                ' values never remain.
                If regioni2(c, 11) = "P" Then oil.Checked = True Else oil.Checked = False
                If regioni2(c, 11) = "M" Then mines.Checked = True Else mines.Checked = False
                If regioni2(c, 12) = "S" Then spare.Checked = True Else spare.Checked = False
                If regioni2(c, 12) = "H" Then medicines.Checked = True Else medicines.Checked = False
                If regioni2(c, 12) = "I" Then factories.Checked = True Else factories.Checked = False

                'truppe dislocate
                odb.Items.Clear()
                ' Root nodes are keyed by the faction label text, so these keys must match the
                ' strings set in NazioniSelectedIndexChanged; any missing level leaves odb empty.
                If dislocamenti.Nodes.ContainsKey(fazione.Text) Then
                    If dislocamenti.Nodes(fazione.Text).Nodes.ContainsKey(nazioni.SelectedItem) Then
                        If dislocamenti.Nodes(fazione.Text).Nodes.Item(nazioni.SelectedItem).Nodes.ContainsKey(regioni.SelectedItem) Then
                            For I As Integer = 0 To dislocamenti.Nodes(fazione.Text). _
                                        Nodes.Item(nazioni.SelectedItem).Nodes.Item(regioni.SelectedItem).Nodes.Count - 1
                                odb.Items.Add(dislocamenti.Nodes(fazione.Text). _
                                        Nodes.Item(nazioni.SelectedItem).Nodes.Item(regioni.SelectedItem).Nodes(I).Name)
                            Next I
                        End If
                    End If
                End If
                ' Only the first row with a matching region name is used.
                Exit For
            End If
        Next c
    End Sub
    Sub SalvaClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fields() As String
        Dim type As String
        If odb.Items.Count > 0 Then
            ' Saving replaces rather than merges: every existing child of the region node is
            ' removed before odb is written back.
            While dislocamenti.Nodes(fazione.Text).Nodes.Item(nazioni. _
            SelectedItem).Nodes.Item(regioni.SelectedItem).Nodes.Count <> 0
                dislocamenti.Nodes(fazione.Text). _
                Nodes.Item(nazioni.SelectedItem). _
                    Nodes.Item(regioni.SelectedItem).Nodes.Item(0).Remove()
            End While
            For i As Integer = 0 To odb.Items.Count - 1
                ' The indexes follow the five space-separated parts built in AggiungiClick:
                ' strength, force, type, then the ART and AIR markers.
                fields = odb.Items(i).Split(" ")
                type = ""
                If fields(3) = "ART" Then type &= " + Artillery"
                If fields(4) = "AIR" Then type &= " + AirForce"
                ' Each node is keyed and tooltipped by the full entry text, shows the extra types
                ' as its text and uses force plus type as its image key; for example "5 Infantry
                ' Light ART -" gets the text " + Artillery" and the image key "InfantryLight".
                dislocamenti.Nodes(fazione.Text).Nodes.Item(nazioni.SelectedItem). _
                    Nodes.Item(regioni.SelectedItem).Nodes.Add(odb.Items(i), type, fields(1) + fields(2), fields(1) + fields(2))

                dislocamenti.Nodes(fazione.Text).Nodes.Item(nazioni.SelectedItem). _
                    Nodes.Item(regioni.SelectedItem).Nodes.Item(odb.Items(i)).ToolTipText = odb.Items(i)
                dislocamenti.Nodes(fazione.Text).Expand()
                dislocamenti.Nodes(fazione.Text).Nodes.Item(nazioni.SelectedItem).Expand()
                dislocamenti.Nodes(fazione.Text).Nodes.Item(nazioni.SelectedItem). _
                    Nodes.Item(regioni.SelectedItem).Expand()
            Next
            ' Clearing the selection empties the list, so the next region must be chosen again
            ' before more entries are added.
            odb.Items.Clear()
            regioni.SelectedIndex = -1
        Else
            MessageBox.Show("Nothing to save!")
        End If
    End Sub
    Sub AggiungiClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'max. n force deployables indicator
        If max_truppe.Tag Is Nothing OrElse odb.Items.Count < max_truppe.Tag Then
            If nazioni.SelectedIndex > -1 Then
                If regioni.SelectedIndex > -1 Then
                    If reparto.SelectedIndex > -1 Then
                        If tipo.SelectedIndex > -1 Then
                            Dim temp As String = ""
                            ' Builds the entry as strength, force and type, followed by "ART" or
                            ' "-" and "AIR" or "-", so every entry has five parts for SalvaClick
                            ' to split.
                            temp = forza.Value.ToString + " " + reparto.SelectedItem + " " + tipo.SelectedItem
                            If art.Checked Then temp &= " ART" Else temp &= " -"
                            If air.Checked Then temp &= " AIR" Else temp &= " -"
                            odb.Items.Add(temp)
                        Else
                            MessageBox.Show("Select a Type")
                        End If
                    Else
                        MessageBox.Show("Select a Force")
                    End If
                Else
                    MessageBox.Show("Select a Region")
                End If
            Else
                MessageBox.Show("Select a Nation")
            End If
        Else
            MessageBox.Show("Maximum number reached!")
        End If
    End Sub
    Sub CancellaClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Removes only the list entry; the tree keeps its node until the next save replaces the
        ' region's nodes.
        If odb.SelectedIndex > -1 Then
            odb.Items.RemoveAt(odb.SelectedIndex)
        End If
    End Sub
    Sub RimuoviClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If odb.SelectedIndex > -1 Then
            If MessageBox.Show("Remove Force from deployment." + Chr(13) + _
            "Order confirmed, Sir?", "HQ - Deployment service", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                ' The node is found by the entry text; an entry not saved to the tree yet has none.
                ' The list item is removed only after the tree node.
                dislocamenti.Nodes(fazione.Text)?. _
                Nodes.Item(nazioni.SelectedItem)?. _
                Nodes.Item(regioni.SelectedItem)?. _
                Nodes.Item(odb.SelectedItem)?.Remove()
                odb.Items.RemoveAt(odb.SelectedIndex)
            End If
        End If
    End Sub
    Sub SoldiersClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' crea_fanteria is called only when Infantry.xml is absent from the mod folder under the
        ' application base directory.
        If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory + "mods\vanilla_mod_for_SPC\Infantry.xml") = False Then crea_fanteria()
        ' The same Logistic form serves all three buttons; each handler sets the caption and the
        ' controls to show before opening it modally, then disposes it.
        Dim frm As New mow.Logistic
        frm.logistica.Text = " Soldiers Management "
        frm.label1.Visible = False
        frm.label2.Visible = False
        frm.dal.Visible = False
        frm.al.Visible = False
        ' The soldiers view hides label1, label2, dal and al, and shows portrait and allinea.
        frm.portrait.Visible = True
        frm.allinea.Visible = True
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    Sub SquadsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New mow.Logistic
        frm.logistica.Text = " Squads Management "
        ' The squads view keeps the default controls and only relabels allinea.
        frm.allinea.Text = "Squads"
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    Sub VehiclesClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New mow.Logistic
        frm.logistica.Text = " Vehicles Management "
        frm.ShowDialog()
        frm.Dispose()
    End Sub
End Class
