' Saves a three-level tree of factions, nations and regions (dislocamenti) to deployment.xml and
' then builds odb.xml from it. It also handles clicks on that tree and imports mod folders.
' Save_deplMouseDown writes deployment.xml in one of three ways: emptied (resetoob), random
' (randgen) or copied from the tree. Unless the reset path ran, it reads that file back and calls
' MainForm.newMission(True) for each tactical unit. It records the mission's squads as a
' TacticalGroup in odb.xml. DislocamentiNodeMouseClick reads odb.xml back to list a unit's
' contents, and Scan_modsClick compares the folders under _mowfolder\mods with mods_list.
Imports System.IO

Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scan_modsClick matches folder names against these items and adds newly accepted mods to
    ''' them.
    ''' </summary>
    Public mods_list As System.Windows.Forms.ComboBox
    Private etichetta As System.Windows.Forms.Label
    Private gruppo_tattico As System.Windows.Forms.ListBox
    Private resetoob As System.Windows.Forms.CheckBox
    Private randgen As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Advanced once per generated unit during the odb.xml pass, reaching at most just under 100.
    ''' </summary>
    Public progressBar1 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' The odb_* labels and pannello_odb show the faction, nation, region and unit currently being
    ''' generated while the odb.xml loop runs.
    ''' </summary>
    Public odb_fazione As System.Windows.Forms.Label
    Public odb_nazione As System.Windows.Forms.Label
    Public odb_terrirorio As System.Windows.Forms.Label
    Public odb_reparto As System.Windows.Forms.Label
    Public pannello_odb As System.Windows.Forms.Panel
    ''' <summary>
    ''' When not empty, this text replaces the index-based name of every tactical written in the
    ''' tree-based save.
    ''' </summary>
    Private insegna As System.Windows.Forms.TextBox
    Private vehicles As System.Windows.Forms.Button
    Private squads As System.Windows.Forms.Button

    ''' <summary>
    ''' Acts only on a left click with Ctrl released; a left click with Ctrl held reaches the empty
    ''' ElseIf and does nothing. After the campaign confirmation, resetoob is checked before
    ''' randgen, so reset wins when both are ticked.
    ''' </summary>
    Sub Save_deplMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Declared at method scope and used only by the random path. When no regioni2 row matches
        ' a region, the search loop leaves reg_id at 201, and reg_code keeps the value it had for
        ' the previous territory (0 for the first).
        Dim reg_id As Integer
        Dim reg_code As Integer

        ' And is not short-circuiting here, so both sides are evaluated; the masked ModifierKeys
        ' value is 0 exactly when Ctrl is not down.
        If e.Button = System.Windows.Forms.MouseButtons.Left And (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Control) = 0 Then
            If MessageBox.Show("The Campaign will be terminated!" & Chr(13) & "Continue?", "Intelligence Report", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                'settings x il salvataggio del Deployment
                Dim oSettings As System.Xml.XmlWriterSettings = New Xml.XmlWriterSettings()
                oSettings.Indent = True
                oSettings.NewLineOnAttributes = False

                Dim oSettings2 As System.Xml.XmlWriterSettings = New Xml.XmlWriterSettings()
                oSettings2.Indent = True
                oSettings2.NewLineOnAttributes = False

                'resetto tutta l odb??!
                If resetoob.Checked Then
                    ' Answering No leaves the handler without writing either file.
                    If MessageBox.Show("ALL Orders of Battle will be discharged!" & Chr(13) & "Confirm?", "Intelligence Report", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        Me.Cursor = Cursors.WaitCursor

                        'cleare tutta l'odb
                        Dim i, x, d As Integer
                        ' XmlWriter.Create overwrites deployment.xml in the current working
                        ' directory, and the Using block closes the file before odb.xml is
                        ' written.
                        Using writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create("deployment.xml", oSettings)
                            writer.WriteComment("campaign.editor@mail.example")
                            writer.WriteStartElement("Regions")
                            writer.WriteElementString("saved", "True")

                            ' The outer loop walks factions, the middle one nations and the inner
                            ' one regions; tactical nodes below regions are not written, so every
                            ' territory is saved without units.
                            For i = 0 To dislocamenti.Nodes.Count - 1
                                For x = 0 To dislocamenti.Nodes.Item(i).Nodes.Count - 1
                                    For d = 0 To dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Count - 1
                                        writer.WriteStartElement("territory")
                                        ' ID is the three indexes joined with no separator, e.g.
                                        ' faction 0, nation 2, region 5 gives "025".
                                        writer.WriteAttributeString("ID", i.ToString & x.ToString & d.ToString)
                                        writer.WriteElementString("faction", dislocamenti.Nodes.Item(i).Text)
                                        writer.WriteElementString("nation", dislocamenti.Nodes.Item(i).Nodes.Item(x).Text)
                                        writer.WriteElementString("region", dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Item(d).Text)
                                        writer.WriteEndElement()
                                    Next d
                                Next x
                            Next i
                            writer.WriteEndElement()
                        End Using

                        'resetta odb
                        Dim altr_xml As System.Xml.XmlDocument
                        Dim obj_nodo As System.Xml.XmlNode
                        altr_xml = New System.Xml.XmlDocument
                        ' odb.xml becomes a single empty OrderOfBattle element with no XML
                        ' declaration.
                        obj_nodo = altr_xml.CreateNode(Xml.XmlNodeType.Element, "OrderOfBattle", "")
                        obj_nodo.InnerText = ""
                        altr_xml.AppendChild(obj_nodo)
                        altr_xml.Save("odb.xml")

                        ' The tree is emptied before FrmSettingsShown is called directly with
                        ' Nothing for both sender and event args, so that handler receives no
                        ' event data.
                        ctr = 0
                        dislocamenti.Nodes.Clear()
                        FrmSettingsShown(Nothing, Nothing)

                        Me.Cursor = Cursors.Arrow
                    Else
                        Exit Sub
                    End If
                    ' The reset path ends here, so the odb.xml generation further down never runs
                    ' after a reset.
                    Exit Sub
                End If

                ' Every territory gets exactly one randomly built tactical; existing tactical
                ' nodes in the tree are ignored.
                If randgen.Checked Then
                    If MessageBox.Show("ALL Orders of Battle will be changed randomly!" & Chr(13) & "Confirm?", "Intelligence Report", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        Dim force, dtype As String
                        Dim count, i, x, z As Integer
                        Dim has_artillery, has_air As Boolean
                        Dim reg_val As String
                        ' Created once per save, so all territories draw from one sequence.
                        Dim rnd As New Random()

                        Me.Cursor = Cursors.WaitCursor

                        force = ""
                        dtype = ""
                        Using writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create("deployment.xml", oSettings)
                            writer.WriteComment("campaign.editor@mail.example")
                            writer.WriteStartElement("Regions")
                            writer.WriteElementString("saved", "True")
                            'genero random la nuova odb - territorio per territorio
                            'faccio un loop dei Nodes x territorio
                            For i = 0 To dislocamenti.Nodes.Count - 1
                                For x = 0 To dislocamenti.Nodes.Item(i).Nodes.Count - 1
                                    For z = 0 To dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Count - 1
                                        reg_val = dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Item(z).Text
                                        ' Finds the regioni2 row whose column 1 equals the region
                                        ' text; column 7 of that row, converted with CInt, becomes
                                        ' reg_code, which later forms the unit name.
                                        For reg_id = 1 To 200
                                            If regioni2(reg_id, 1) = reg_val Then
                                                reg_code = CInt(regioni2(reg_id, 7)) 'potrebbe essere 0 se non punto a nulla
                                                Exit For
                                            End If
                                        Next reg_id

                                        writer.WriteStartElement("territory")
                                        ' Unlike the other two paths, the ID here is the matching
                                        ' regioni2 row number, converted to text implicitly.
                                        writer.WriteAttributeString("ID", reg_id)
                                        writer.WriteElementString("faction", dislocamenti.Nodes.Item(i).Text)
                                        writer.WriteElementString("nation", dislocamenti.Nodes.Item(i).Nodes.Item(x).Text)
                                        writer.WriteElementString("region", dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Item(z).Text)

                                        writer.WriteStartElement("tacticals")

                                        ' The range 0 To 0 runs the body once, so count is always
                                        ' 0.
                                        For count = 0 To 0
                                            ' The selector is the constant 3, so force is always
                                            ' "Brigade".
                                            Select Case 3
                                                Case 0
                                                    force = "Company"
                                                Case 1
                                                    force = "Battalion"
                                                Case 2
                                                    force = "Regiment"
                                                Case 3
                                                    force = "Brigade"
                                            End Select
                                            ' Random.Next(0, 4) yields 0 to 3, so each of the four
                                            ' types has an equal chance.
                                            Select Case rnd.Next(0, 4) 'numero rando che viene trovato tra 0 e 4 (4 escluso)
                                                Case 0
                                                    dtype = "Infantry"
                                                Case 1
                                                    dtype = "Motorized"
                                                Case 2
                                                    dtype = "Mechanized"
                                                Case 3
                                                    dtype = "Armored"
                                            End Select
                                            ' Random.Next(0, 2) yields 0 or 1, a coin flip for
                                            ' artillery.
                                            Select Case rnd.Next(0, 2)
                                                Case 0
                                                    has_artillery = False
                                                Case 1
                                                    has_artillery = True
                                            End Select
                                            ' The selector is the constant 0, so air is always
                                            ' False.
                                            Select Case 0
                                                Case 0
                                                    has_air = False
                                                Case 1
                                                    has_air = True
                                            End Select

                                            writer.WriteStartElement("tactical")
                                            ' The value 1 is written as "1", which is what the
                                            ' //tactical[@condition='1'] query below selects.
                                            writer.WriteAttributeString("condition", 1)
                                            ' Name is reg_code, nation index, region index and
                                            ' count joined as text, e.g. reg_code 12, x 0, z 3,
                                            ' count 0 gives "12030".
                                            writer.WriteElementString("name", reg_code.ToString & x.ToString & z.ToString & count.ToString)
                                            writer.WriteElementString("force", force)
                                            writer.WriteElementString("type", dtype)
                                            ' The Booleans are written as "True" or "False", the
                                            ' exact strings the generation loop compares against.
                                            writer.WriteElementString("artillery", has_artillery)
                                            writer.WriteElementString("air", has_air)
                                            writer.WriteEndElement()
                                        Next count
                                        writer.WriteEndElement()
                                        writer.WriteEndElement()
                                    Next z
                                Next x
                            Next i
                            writer.WriteEndElement()
                        End Using
                        ' The tree is cleared and rebuilt as in the reset path, but control then
                        ' falls through to generation, which reads deployment.xml from disk rather
                        ' than the tree.
                        ctr = 0
                        dislocamenti.Nodes.Clear()
                        FrmSettingsShown(Nothing, Nothing)


                    Else
                        ' Answering No leaves without writing any file.
                        Exit Sub
                    End If
                Else
                    ' Copies the tree as it stands: every region becomes a territory, and its
                    ' child nodes become tacticals.
                    Me.Cursor = Cursors.WaitCursor
                    Dim i, x, d, z, tot As Integer

                    Using writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create("deployment.xml", oSettings)
                        writer.WriteComment("campaign.editor@mail.example")
                        writer.WriteStartElement("Regions")
                        writer.WriteElementString("saved", "True")
                        For i = 0 To dislocamenti.Nodes.Count - 1
                            For x = 0 To dislocamenti.Nodes.Item(i).Nodes.Count - 1
                                For d = 0 To dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Count - 1
                                    writer.WriteStartElement("territory")

                                    writer.WriteAttributeString("ID", i.ToString & x.ToString & d.ToString)
                                    writer.WriteElementString("faction", dislocamenti.Nodes.Item(i).Text)
                                    writer.WriteElementString("nation", dislocamenti.Nodes.Item(i).Nodes.Item(x).Text)
                                    writer.WriteElementString("region", dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Item(d).Text)

                                    tot = dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Item(d).Nodes.Count
                                    ' Regions with no child nodes get no tacticals element at all.
                                    If dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Item(d).Nodes.Count > 0 Then
                                        writer.WriteStartElement("tacticals")
                                        For z = 0 To dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Item(d).Nodes.Count - 1
                                            ' A tactical node's Name is expected to hold at least
                                            ' five space-separated tokens: name, force, type,
                                            ' "ART" or a placeholder, and "AIR" or a placeholder.
                                            ' This is the same layout the generation loop builds
                                            ' for unit_name. A Name with fewer tokens raises
                                            ' IndexOutOfRangeException at the first missing index.
                                            Dim data As String = dislocamenti.Nodes.Item(i).Nodes.Item(x).Nodes.Item(d).Nodes.Item(z).Name
                                            Dim ar_data() As String = data.Split(CChar(" "))

                                            writer.WriteStartElement("tactical")
                                            writer.WriteAttributeString("condition", 1)

                                            ' With insegna empty the name is the four indexes
                                            ' joined, e.g. 0,1,2,0 gives "0120".
                                            If insegna.Text = "" Then
                                                writer.WriteElementString("name", i.ToString & x.ToString & d.ToString & z.ToString)
                                            Else
                                                writer.WriteElementString("name", insegna.Text)
                                            End If

                                            writer.WriteElementString("force", ar_data(1))
                                            writer.WriteElementString("type", ar_data(2))


                                            ' Only the exact token "ART" counts as artillery; any
                                            ' other token writes False. The same rule applies to
                                            ' "AIR" below.
                                            If ar_data(3) = "ART" Then
                                                writer.WriteElementString("artillery", "True")
                                            Else
                                                writer.WriteElementString("artillery", "False")
                                            End If

                                            If ar_data(4) = "AIR" Then
                                                writer.WriteElementString("air", "True")
                                            Else
                                                writer.WriteElementString("air", "False")
                                            End If
                                            writer.WriteEndElement()
                                        Next z
                                        writer.WriteEndElement()
                                    End If
                                    writer.WriteEndElement()
                                Next d
                            Next x
                        Next i
                        writer.WriteEndElement()
                    End Using
                End If

                ' Held True for the whole generation pass and set back to False once odb.xml is
                ' saved.
                Globals.genera_odb = True
                etichetta.Visible = False
                gruppo_tattico.Visible = False
                pannello_odb.Visible = True

                ' Lets the form repaint so the panel appears before the long loop starts.
                Call My.Application.DoEvents()

                Dim xmlDoc, xmlDoc_sav As System.Xml.XmlDocument
                Dim dlNode, odbNode, tatNode As System.Xml.XmlNode
                Dim xmlEl As System.Xml.XmlElement
                Dim xmlAtt As System.Xml.XmlAttribute
                Dim typeid, unit_name, idtext As String
                Dim odbNodes As System.Xml.XmlNodeList
                Dim dbz As Integer
                Dim squadriglie As ArrayList

                Me.Cursor = Cursors.WaitCursor
                xmlDoc = New System.Xml.XmlDocument
                xmlDoc_sav = New System.Xml.XmlDocument

                ' The declaration gives encoding UTF-8 and an empty standalone value; it is
                ' appended before the root, which is added only after the loop.
                dlNode = xmlDoc_sav.CreateXmlDeclaration("1.0", "UTF-8", "")
                xmlDoc_sav.AppendChild(dlNode)

                odbNode = xmlDoc_sav.CreateNode(Xml.XmlNodeType.Element, "OrderOfBattle", "")

                ' Reads back the file just written by whichever path ran, so the generated units
                ' come from deployment.xml, not from the tree.
                xmlDoc.Load("deployment.xml")
                odbNodes = xmlDoc.SelectNodes("//tactical[@condition='1']")

                For dbz = 0 To odbNodes.Count - 1
                    ' Each selected tactical must have name, force, type, artillery and air
                    ' children; a missing one makes SelectSingleNode return Nothing and the
                    ' InnerText access throw. Every writer in this handler writes all five.
                    unit_name = odbNodes.Item(dbz).SelectSingleNode("name").InnerText & " " & odbNodes.Item(dbz).SelectSingleNode("force").InnerText & " " & odbNodes.Item(dbz).SelectSingleNode("type").InnerText

                    If odbNodes.Item(dbz).SelectSingleNode("artillery").InnerText = "True" Then
                        unit_name = unit_name & " ART"
                    Else
                        unit_name = unit_name & " -"
                    End If

                    If odbNodes.Item(dbz).SelectSingleNode("air").InnerText = "True" Then
                        unit_name = unit_name & " AIR"
                    Else
                        unit_name = unit_name & " -"
                    End If

                    ' The first parent is the tacticals element and the second is the territory
                    ' holding faction, nation and region.
                    dlNode = odbNodes.Item(dbz).ParentNode.ParentNode
                    odb_fazione.Text = dlNode.SelectSingleNode("faction").InnerText
                    odb_nazione.Text = dlNode.SelectSingleNode("nation").InnerText
                    odb_terrirorio.Text = dlNode.SelectSingleNode("region").InnerText
                    odb_reparto.Text = unit_name
                    Call My.Application.DoEvents()
                    unit_name = unit_name
                    ' Must run before the squad list is read below, because that list is taken
                    ' from MainForm.mission.
                    MainForm.newMission(True)

                    tatNode = xmlDoc_sav.CreateNode(Xml.XmlNodeType.Element, "TacticalGroup", "")

                    xmlAtt = xmlDoc_sav.CreateAttribute("id")
                    ' DislocamentiNodeMouseClick later finds this group by matching id against the
                    ' text before the first space of a tree node's Name.
                    xmlAtt.Value = insegna1
                    tatNode.Attributes.Append(xmlAtt)

                    ' region and name are always the first two children; the click handler skips
                    ' exactly these two by starting at index 2.
                    xmlEl = xmlDoc_sav.CreateElement("region")
                    xmlEl.InnerText = odb_terrirorio.Text
                    tatNode.AppendChild(xmlEl)

                    xmlEl = xmlDoc_sav.CreateElement("name")
                    xmlEl.InnerText = unit_name
                    tatNode.AppendChild(xmlEl)
                    squadriglie = New ArrayList()
                    squadriglie = MainForm.mission._entitymanager._squadmanager._squads

                    For count As Integer = 0 To squadriglie.Count - 1
                        ' Squads without a name are left out of the group.
                        If squadriglie(count)._name IsNot Nothing Then
                            idtext = CStr(squadriglie(count)._id)
                            ' Strips the id's digits from the end of the name, e.g. name "ab1027"
                            ' with id 27 gives typeid "ab10"; a name shorter than its id text
                            ' throws ArgumentOutOfRangeException.
                            typeid = squadriglie(count)._name.Substring(0, squadriglie(count)._name.Length - idtext.Length)
                            ' Crewed squads are classed by the second character of their name; all
                            ' others are written as infantry.
                            If squadriglie(count).crew Then
                                Dim typename As String = ""

                                ' typename stays empty when no vehicle type id matches typeid, so
                                ' desc is written empty.
                                For x As Integer = 0 To squadriglie(count).player.vehicletypes.count - 1
                                    ' Compares each vehicle type id of the squad's player with
                                    ' typeid and takes the first matching name.
                                    If squadriglie(count).player.vehicletypes.item(x).id = (typeid) Then
                                        typename = squadriglie(count).player.vehicletypes.item(x).name
                                        Exit For
                                    End If
                                Next

                                ' The one-character string is compared with a number through
                                ' late-bound conversion, so a non-numeric second character throws
                                ' InvalidCastException. A 0 marks artillery, an 8 airforce, a 7
                                ' writes nothing, and any other digit writes a vehicle.
                                If squadriglie(count)._name.Substring(1, 1) = 0 Then
                                    xmlEl = xmlDoc_sav.CreateElement("artillery")
                                    xmlEl.InnerText = typeid
                                    xmlAtt = xmlDoc_sav.CreateAttribute("desc")
                                    xmlAtt.Value() = typename
                                    xmlEl.Attributes.Append(xmlAtt)
                                    tatNode.AppendChild(xmlEl)
                                ElseIf squadriglie(count)._name.Substring(1, 1) = 8 Then
                                    xmlEl = xmlDoc_sav.CreateElement("airforce")
                                    xmlEl.InnerText = typeid
                                    xmlAtt = xmlDoc_sav.CreateAttribute("desc")
                                    xmlAtt.Value = typename
                                    xmlEl.Attributes.Append(xmlAtt)
                                    tatNode.AppendChild(xmlEl)
                                ElseIf squadriglie(count)._name.Substring(1, 1) = 7 Then
                                    'nient'altro che un treno...
                                Else
                                    xmlEl = xmlDoc_sav.CreateElement("vehicle")
                                    xmlEl.InnerText = typeid
                                    xmlAtt = xmlDoc_sav.CreateAttribute("desc")
                                    xmlAtt.Value = typename
                                    xmlEl.Attributes.Append(xmlAtt)
                                    tatNode.AppendChild(xmlEl)
                                End If
                            Else
                                ' Infantry entries carry no desc attribute; the click handler
                                ' relies on this by reading their text instead of attribute 0.
                                xmlEl = xmlDoc_sav.CreateElement("infantry")
                                xmlEl.InnerText = typeid
                                tatNode.AppendChild(xmlEl)
                            End If
                        End If
                    Next count

                    odbNode.AppendChild(tatNode)
                    ' dbz / (Count / 100) is the percentage done, e.g. 25 of 50 units gives 25 /
                    ' 0.5 = 50. The last index is Count - 1, so 100 is never reached. With no
                    ' units the loop body never runs, so no division by zero happens.
                    progressBar1.Value = CInt(dbz / (odbNodes.Count / 100))
                    Call My.Application.DoEvents()
                Next dbz

                ' The root is attached only now, after all TacticalGroup children are added, and
                ' Save overwrites odb.xml.
                xmlDoc_sav.AppendChild(odbNode)
                xmlDoc_sav.Save("odb.xml")

                MainForm.mission.forze.Add("Deployment")
                ' Both nations are the selected combo index plus one, so no selection (-1) gives
                ' 0.
                _playernation = MainForm.cboPlayer.SelectedIndex + 1
                _computernation = MainForm.cboComputer.SelectedIndex + 1
                Me.Cursor = Cursors.Arrow
                MessageBox.Show("Deployment saved and Order of Battle created")
                Globals.genera_odb = False
                pannello_odb.Visible = False
                etichetta.Visible = True
                gruppo_tattico.Visible = True
            End If
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Left And (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Control) > 0 Then
        End If
    End Sub



    ''' <summary>
    ''' Level 0 (faction) clicks do nothing. Level 1 syncs nazioni and level 2 syncs nazioni and
    ''' regioni. Level 3, a tactical node, lists that unit's contents from odb.xml in
    ''' gruppo_tattico.
    ''' </summary>
    Sub DislocamentiNodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        'click navigazione odb

        Select Case e.Node.Level

            Case 1
                nazioni.SelectedItem = e.Node.Text

            Case 2
                nazioni.SelectedItem = e.Node.Parent.Text
                regioni.SelectedItem = e.Node.Text

            Case 3
                ' The id is the Name text before the first space; a Name with no space makes
                ' IndexOf return -1, and Substring then throws.
                Dim testo As String = e.Node.Name.Substring(0, e.Node.Name.IndexOf(" "))
                Dim o As Integer
                Dim antecedente As System.Xml.XmlNodeList
                Dim attribut As System.Xml.XmlAttributeCollection
                Dim info As String

                gruppo_tattico.Items.Clear()
                ' Reloaded on every click, so the list reflects the last odb.xml written.
                disloc.Load("odb.xml")

                ' If no TacticalGroup has this id, SelectSingleNode returns Nothing and reading
                ' ChildNodes throws; an apostrophe in testo breaks the quoted XPath literal.
                antecedente = disloc.SelectSingleNode("//TacticalGroup[@id=" & "'" & testo & "']").ChildNodes
                etichetta.Text = e.Node.Name

                ' Starts at 2 to skip the region and name children that the generation loop always
                ' writes first.
                For o = 2 To antecedente.Count - 1
                    If antecedente.Item(o).LocalName = "infantry" Then
                        ' Shows the text from index 4 on, then the two characters at index 2, e.g.
                        ' "ab12rifle" becomes "rifle '12"; text shorter than four characters
                        ' throws.
                        gruppo_tattico.Items.Add(antecedente.Item(o).InnerText.Substring(4) & " '" & antecedente.Item(o).InnerText.Substring(2, 2))
                    Else
                        attribut = antecedente.Item(o).Attributes
                        ' Attribute 0 is the desc written during generation, so the entry shows
                        ' the vehicle type name, which is empty when no type matched.
                        info = attribut.Item(0).InnerText
                        If antecedente.Item(o).LocalName = "artillery" Then
                            gruppo_tattico.Items.Add("Artillery  -> " & info)
                        ElseIf antecedente.Item(o).LocalName = "airforce" Then
                            gruppo_tattico.Items.Add("AirForce -> " & info)
                        Else
                            gruppo_tattico.Items.Add(info)
                        End If
                    End If

                Next o

        End Select

    End Sub
    

    Sub nuova_mappaClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' For each subfolder not yet listed, asks whether to add it. A listed folder that is also
    ''' selected instead offers to re-run crea_xml for it.
    ''' </summary>
    Sub Scan_modsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Directory.Exists(_mowfolder & "\mods") Then
            Dim di As New IO.DirectoryInfo(_mowfolder & "\mods\")
            Dim aryDi As IO.DirectoryInfo() = di.GetDirectories
            Dim mod_path As IO.DirectoryInfo
            For Each mod_path In aryDi
                ' FindStringExact matches a whole item, ignoring case, so only a folder already listed
                ' under its own name is skipped.
                If mods_list.FindStringExact(mod_path.Name) = -1 Then
                    Dim msgRisp As MsgBoxResult = MsgBox("This MOD is present in your mod folder of Men of War:" & Chr(13) & "Do you want add it to SPC?", MsgBoxStyle.YesNo, mod_path.Name)
                    If msgRisp = MsgBoxResult.Yes Then
                        mods_list.Items.Add(mod_path.Name)
                        ' The local folder under the application base directory is created only if
                        ' absent. If it already exists, the mod is just added to the list and
                        ' crea_xml is not run.
                        If Not Directory.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods\" & mod_path.Name) Then
                            Directory.CreateDirectory(AppDomain.CurrentDomain.BaseDirectory & "mods\" & mod_path.Name)
                            ' Globals.MODS and _active_mod are set before crea_xml runs, and MODS
                            ' names the folder checked afterwards.
                            Globals.MODS = mod_path.Name
                            _active_mod = mod_path.Name
                            crea_xml()

                            Dim dirc As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory & "mods\" & mod_path.Name)
                            Dim files As FileInfo() = dirc.GetFiles()

                            ' If crea_xml left no files in the new folder, the mod is removed from
                            ' the list and its empty folder deleted.
                            If files.Length = 0 Then
                                mods_list.Items.Remove(Globals.MODS)
                                Directory.Delete(AppDomain.CurrentDomain.BaseDirectory & "mods\" & mod_path.Name)
                            Else
                                ' The mod stays active only when Maps.xml, Vehicles.xml and
                                ' Squads.xml all exist in its folder; if any is missing,
                                ' _active_mod is cleared.
                                If Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods\" & Globals.MODS & "\Maps.xml") Then
                                    _active_mod = Nothing
                                ElseIf Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods\" & Globals.MODS & "\Vehicles.xml") Then
                                    _active_mod = Nothing
                                ElseIf Not System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "mods\" & Globals.MODS & "\Squads.xml") Then
                                    _active_mod = Nothing
                                Else
                                    _active_mod = Globals.MODS
                                End If
                            End If
                        End If
                    End If
                ElseIf mods_list.SelectedItem = mod_path.Name Then
                    'Richieste se fare l overwrite del MOD se dovesse essere un MOD USER col lo stesso nome
                    Dim msgRisp As MsgBoxResult = MsgBox("Do you want EDIT this MOD?", MsgBoxStyle.YesNo, mod_path.Name)
                    ' This branch runs only for a folder already in the list that is also the
                    ' selected item; Yes re-runs crea_xml for it without changing _active_mod.
                    If msgRisp = MsgBoxResult.Yes Then
                        Globals.MODS = mod_path.Name
                        crea_xml()
                    End If
                End If
            Next
        Else
            ' Shown when _mowfolder has no mods subfolder; nothing else happens.
            MsgBox("Directory \Mods\ not found!", MsgBoxStyle.OkOnly)
        End If
    End Sub


End Class
