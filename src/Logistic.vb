' Edits soldier, squad and vehicle data under the mods folders through one form, and the form's
' behaviour depends on the text of logistica. Soldiers come from Infantry.xml plus breed .set
' files, squads from Squads.xml, and vehicles from Vehicles.xml plus entity .def files. Choosing a
' nation fills the lists, and selecting an entry loads that record into the editor controls. The
' save handlers then build a fresh XML element from those controls, put it in place of the old one
' and save the file. Every handler that uses the shared XmlDocument loads a file into it first,
' while categorie, tipo2 and soldiers.Tag carry state from a selection to its later save. Squad
' records are found by an id rebuilt from the visible list text, so the entry format built when
' filling the list must stay in step with the parsing in the other squad handlers.
Imports System.IO
Imports System.xml

Friend Class Logistic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds category names in document order and is refilled from Squads.xml or Vehicles.xml on
    ''' each nation change, so a name's position is its category number. Squad ids embed that
    ''' position as two digits (Format "00"), and vehicle mode looks names up by category value.
    ''' Removing or reordering entries therefore shifts every later number. Soldiers mode clears it
    ''' and leaves it empty.
    ''' </summary>
    Public categorie As New ArrayList
    ''' <summary>
    ''' Shared document for all three catalogues. Each handler that uses it loads the file it needs
    ''' right before querying or editing, so no handler relies on what an earlier one left loaded.
    ''' </summary>
    Dim disloc As New Xml.XmlDocument
    ''' <summary>
    ''' Set when an entry is selected and read later by the save handlers. In squad mode it holds
    ''' the two-digit category index, such as "03". In vehicle mode it holds the type name that
    ''' follows the id prefix, such as "mytype", which Salva_veicoloClick uses as both the folder
    ''' name and the .def file name.
    ''' </summary>
    Dim tipo2 As String

    Public Sub New()
        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Rebuilds the lists for the current mode and the chosen nation, and does nothing while
    ''' SelectedIndex is -1; AllineaClick relies on this to force a refresh. Other handlers call it
    ''' directly with nazioni as sender after saving. The squad branch reads sender.selectedindex
    ''' late-bound, so sender must be the nation list.
    ''' </summary>
    Sub NazioniSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If nazioni.SelectedIndex > -1
            soldiers.Items.Clear()
            inventario.Items.Clear()
            categories.Items.Clear()
            tipi.Items.Clear()
            ' Cleared so that the refilled category names start again at index 0 and their
            ' positions match the category order in the file.
            categorie.Clear()
            soldato.Text = ""

            Dim path As String = ""
            Select Case logistica.Text
                Case " Soldiers Management "
                    pannello2.Visible = False
                    pannello1.Visible = True
                    pannello3.Visible = False
                    tipol.Text = "Soldier"
                    elenco.Text = "Inventory"
                    manage.Text = "Soldiers"
                    disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Infantry.xml")
                    ' Soldier ids have the form mp/<code>/<name>, where code is the first three
                    ' letters of the nation entry in lower case. An entry starting "Ger" selects
                    ' every id beginning mp/ger. An entry shorter than three characters makes
                    ' Substring throw.
                    path = "soldiers/soldier[starts-with(@id,'mp/" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "')]"
                    Dim nodes As Xml.XmlNodeList = disloc.SelectNodes(path)
                    Dim i As Integer
                    For i = 0 To nodes.Count - 1
                        ' Names are shown in upper case. SoldiersSelectedIndexChanged and
                        ' Del_soldClick lowercase them again to rebuild the id or the file name,
                        ' so ids in the file are expected in lower case.
                        soldiers.Items.Add(nodes.Item(i).SelectSingleNode("member").InnerText.toupper)
                    Next
                Case " Squads Management "
                    label1.Visible = True
                    dal.Visible = True
                    dal.Text = ""
                    label2.Visible = True
                    al.Visible = True
                    al.Text = ""
                    pannello1.Visible = False
                    pannello2.Visible = True
                    pannello3.Visible = False
                    inventario.Sorted = True
                    tipol.Text = "Commander"
                    elenco.Text = "Members"
                    manage.Text = "Squads"

                    disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
                    ' The category order here fixes the numbers: the first category is 00, the
                    ' second 01 and so on. These are the two digits that follow the nation digit
                    ' in each squad id.
                    Dim cats As Xml.XmlNodeList = disloc.SelectNodes("squads/categories/category")
                    For Each xi As Xml.XmlNode In cats
                        categorie.Add(xi.InnerText)
                        categories.Items.Add(xi.InnerText)
                    Next

                    ' Squad ids begin with the nation number, SelectedIndex + 1, so the first
                    ' nation in the list is 1.
                    path = "squads/squad[starts-with(@id,'" & (sender.selectedindex + 1).tostring & "')]"
                    Dim nodes As Xml.XmlNodeList = disloc.SelectNodes(path)
                    Dim i As Integer
                    For i = 0 To nodes.Count - 1
                        ' Child 2 is the name element, which comes third after category and nation
                        ' in the order Crea_sqClick writes. Attribute 0 is the id.
                        Dim squadname As String = nodes(i).ChildNodes.Item(2).InnerText
                        Dim squadra As String = nodes.Item(i).Attributes.Item(0).InnerText
                        ' Worked example: id "10334assault" gives the category index
                        ' Substring(1,2) = "03" and the year digits Substring(3,2) = "34". With
                        ' name Alpha and categorie(3) = "assault", the entry is "Alpha '34", then
                        ' 50 spaces, then ",assault '34". Other handlers split this on the comma
                        ' and on " '" to rebuild the id, and the fixed offsets expect a one-digit
                        ' nation number.
                        soldiers.Items.Add(squadname & " '" & squadra.Substring(3, 2) & StrDup(50, " ") & "," & categorie.Item(CInt(squadra.Substring(1, 2))) & " '" & squadra.Substring(3, 2))
                    Next
                    ' Infantry.xml is loaded into the same document to fill tipi with the nation's
                    ' soldier names, which are used to pick a commander and members. FindString
                    ' matches the start of items, ignoring case, so a name is skipped when a
                    ' listed item already begins with it. For example, with "riflemanA" listed,
                    ' "rifleman" is not added.
                    disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Infantry.xml")
                    path = "soldiers/soldier[starts-with(@id,'mp/" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "')]"
                    nodes = disloc.SelectNodes(path)
                    For i = 0 To nodes.Count - 1
                        If tipi.FindString(nodes.Item(i).SelectSingleNode("./member").InnerText) = -1 Then
                            tipi.Items.Add(nodes.Item(i).SelectSingleNode("./member").InnerText)
                        End If
                    Next
                Case " Vehicles Management "
                    Dim nodes As Xml.XmlNodeList
                    disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Infantry.xml")
                    path = "soldiers/soldier[starts-with(@id,'mp/" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "')]"
                    nodes = disloc.SelectNodes(path)
                    ' elenco_truppe gets every soldier name of the nation. It is the picker
                    ' Elenco_truppeDoubleClick uses to swap the soldier in a crew or on-board
                    ' entry.
                    elenco_truppe.Items.Clear()
                    For i As Integer = 0 To nodes.Count - 1
                        elenco_truppe.Items.Add(nodes.Item(i).SelectSingleNode("member").innertext)
                    Next
                    label1.Visible = True
                    dal.Visible = True
                    dal.Text = ""
                    label2.Visible = True
                    al.Visible = True
                    al.Text = ""
                    pannello1.Visible = False
                    pannello2.Visible = False
                    pannello3.Visible = True
                    tipol.Text = "Vehicle"
                    elenco.Text = "Commander\Crew"
                    manage.Text = "Vehicles"

                    ' Entries are sorted by their text, so the list groups vehicles by their
                    ' "#<category>" prefix.
                    soldiers.Sorted = True

                    tipo_veic.Items.Clear()
                    disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Vehicles.xml")
                    ' Vehicle categories fill categorie and tipo_veic in file order.
                    ' SoldiersSelectedIndexChanged selects categorie(category value), so each
                    ' position must equal its numeric category, and a vehicle of category 8 needs
                    ' at least nine entries.
                    Dim cats As Xml.XmlNodeList = disloc.SelectNodes("vehicles/categories/category")
                    For Each xi As Xml.XmlNode In cats
                        categorie.Add(xi.InnerText)
                        tipo_veic.Items.Add(xi.InnerText)
                    Next

                    ' Vehicle ids start with the nation number. The next character must equal the
                    ' first digit of the category, because SoldiersSelectedIndexChanged rebuilds
                    ' the id that way. Then come two characters and the type name, as in
                    ' "2312mytype".
                    path = "vehicles/vehicle[starts-with(@id,'" & (Me.nazioni.SelectedIndex + 1).tostring & "')]"
                    nodes = disloc.SelectNodes(path)
                    For i As Integer = 0 To nodes.Count - 1
                        Dim squadra As String = nodes.Item(i).Attributes.Item(0).InnerText
                        ' A vehicle is listed when its category value matches the checked box: 0
                        ' or 7 with artiglieria, 1 with motorizzato, 2 with meccanizzato, 3 to 5
                        ' with corazzato, 6 with fanteria, and 8, 68 or 88 with aviazione. Other
                        ' values are not listed. The text is converted to a number for each
                        ' comparison, so non-numeric category text raises an error. For example,
                        ' id "2312mytype" with category 3 is shown as "#3 '12 mytype".
                        If (nodes.Item(i).SelectSingleNode("category").InnerText = 0 Or nodes.Item(i).SelectSingleNode("category").InnerText = 7) And artiglieria.Checked = True Then
                            soldiers.Items.Add("#" & nodes.Item(i).SelectSingleNode("category").InnerText & " '" & squadra.Substring(2, 2) & " " & squadra.Substring(4))
                        End If
                        If nodes.Item(i).SelectSingleNode("category").InnerText = 1 And motorizzato.Checked = True Then
                            soldiers.Items.Add("#" & nodes.Item(i).SelectSingleNode("category").InnerText & " '" & squadra.Substring(2, 2) & " " & squadra.Substring(4))
                        End If
                        If nodes.Item(i).SelectSingleNode("category").InnerText = 2 And meccanizzato.Checked = True Then
                            soldiers.Items.Add("#" & nodes.Item(i).SelectSingleNode("category").InnerText & " '" & squadra.Substring(2, 2) & " " & squadra.Substring(4))
                        End If
                        If nodes.Item(i).SelectSingleNode("category").InnerText > 2 And nodes.Item(i).SelectSingleNode("category").InnerText < 6 And corazzato.Checked = True Then
                            soldiers.Items.Add("#" & nodes.Item(i).SelectSingleNode("category").InnerText & " '" & squadra.Substring(2, 2) & " " & squadra.Substring(4))
                        End If
                        If nodes.Item(i).SelectSingleNode("category").InnerText = 6 And fanteria.Checked = True Then
                            soldiers.Items.Add("#" & nodes.Item(i).SelectSingleNode("category").InnerText & " '" & squadra.Substring(2, 2) & " " & squadra.Substring(4))
                        End If
                        If (nodes.Item(i).SelectSingleNode("category").InnerText = 8 Or nodes.Item(i).SelectSingleNode("category").InnerText = 68 Or nodes.Item(i).SelectSingleNode("category").InnerText = 88) And aviazione.Checked = True Then
                            soldiers.Items.Add("#" & nodes.Item(i).SelectSingleNode("category").InnerText & " '" & squadra.Substring(2, 2) & " " & squadra.Substring(4))
                        End If
                    Next
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Loads the selected record into the editor controls, parsing the list text back into an id.
    ''' The -1 guards are needed because removing the selected item, as Del_sqClick does, raises
    ''' this event without a selection.
    ''' </summary>
    Sub SoldiersSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim squadra As String
        Dim soldato As String = Nothing
        Dim squadid As String
        Dim nodes As Xml.XmlNodeList
        Select Case logistica.Text
            Case " Soldiers Management "
                If soldiers.SelectedIndex = -1 Then Exit Sub
                disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Infantry.xml")
                ' Looks up the exact id. The child positions used below (1 member, 2 inventory, 3
                ' portrait, after nation at 0) follow the order that AllineaClick and
                ' Save_soldClick write.
                Dim path As String = "soldiers/soldier[@id='mp/" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "/" & soldiers.SelectedItem.ToString.ToLower & "']"
                nodes = disloc.SelectSingleNode(path).ChildNodes
                Me.soldato.Text = nodes.Item(1).InnerText
                Me.inventario.Items.Clear()
                Dim nodiinv As Xml.XmlNodeList = nodes.Item(2).ChildNodes
                For i As Integer = 0 To nodiinv.Count - 1
                    Me.inventario.Items.Add(nodiinv.Item(i).innertext)
                Next
                ' The portrait name comes from child 3. Image.FromFile raises an exception when
                ' images/portrait/<name>.jpg does not exist.
                portrait.image = image.fromfile(appdomain.currentdomain.basedirectory & "images/portrait/" & nodes.Item(3).InnerText & ".jpg")
                ' The .set file lies under _mowfolder. breedpath keeps only the nation-relative
                ' part, so Save_soldClick writes back to the file that was read here even if
                ' soldato is edited in between.
                soldato = _mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp\" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "\" & me.soldato.text & ".set"
                breedpath.Text = Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "\" & me.soldato.text & ".set"
                If File.Exists(soldato) = True
                    Dim rdr As StreamReader = New StreamReader(soldato)
                    Dim sLine As String = ""
                    Dim testo As String = ""
                    ' Reads the whole file line by line into script, rejoining the lines with
                    ' CrLf. This is the text that Save_soldClick and New_soldClick later rewrite.
                    Do
                        sLine = rdr.ReadLine
                        If sLine Is Nothing Then Exit Do
                        testo = testo & sLine & ControlChars.CrLf
                    Loop
                    rdr.Close()
                    script.Text = testo
                Else
                    MsgBox("Soldier not found. Renew INFANTRY.XML (Breed Button)")
                End If
            Case " Squads Management "
                If sender.selectedindex > -1 Then ' gestione eventuale eliminazione squadra
                    disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
                    Dim raw() As String = soldiers.SelectedItem.split(",")
                    ' Worked example for ",assault '34": the text before the first space is
                    ' "assault", and its position in categorie, say 3, formats as "03". A name
                    ' that is not in categorie gives -1, formatted as "-01", and the
                    ' categorie(cint(tipo2)) lookup that follows then raises an error. Category
                    ' names must contain no space.
                    tipo2 = Format(categorie.IndexOf(raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))), "00")
                    ' Takes the text after the apostrophe, here "34", which is the last two digits
                    ' of the start year.
                    squadra = raw(1).ToString.Substring(raw(1).ToString.IndexOf("'") + 1)
                    ' + binds before &, and with a string operand it adds numerically.
                    ' SelectedIndex 0 + "1" is 1, so the id becomes "1" & "03" & "34" & "assault"
                    ' = "10334assault".
                    squadid = nazioni.SelectedIndex + "1".tostring & tipo2 & squadra & categorie(cint(tipo2))
                    ' The name, taken from the entry up to " '", must also match, so squads with
                    ' the same id but different names are told apart.
                    Dim path As String = "squads/squad[@id='" & squadid & "'][name='" & raw(0).Substring(0,raw(0).IndexOf(" '")) & "']"
                    Dim node As Xml.XmlNode = disloc.SelectSingleNode(path)
                    If Not node Is Nothing Then
                        dal.Text = node.SelectSingleNode("./startdate/month").InnerText & "/" & node.SelectSingleNode("./startdate/year").InnerText
                        al.Text = node.SelectSingleNode("./enddate/month").InnerText & "/" & node.SelectSingleNode("./enddate/year").InnerText
                        ' The commander text is mp/<code>/<name>. Substring(7) drops the
                        ' seven-character prefix, which holds for three-letter codes.
                        Me.soldato.Text = node.SelectSingleNode("./commander").InnerText.substring(7)
                        Me.inventario.Items.Clear()
                        Dim members As Xml.XmlNode = node.SelectSingleNode("./members")
                        If Not members Is Nothing then
                            nodes = node.SelectSingleNode("./members").ChildNodes
                            ' The total includes the commander, so a squad with three members
                            ' shows 4. A squad without a members element shows 1.
                            Me.tot.Text = (nodes.Count + 1)
                            For i As Integer = 0 To nodes.Count - 1
                                inventario.Items.Add(nodes.Item(i).InnerText.substring(7))
                            Next
                        else
                            tot.Text = 1
                        End if
                        script.Text = ""
                        Me.categories.Text = categorie(cint(tipo2))
                    Else
                        MessageBox.Show("Squad not saved or not present!")
                    End If
                End If
            Case " Vehicles Management "
                If sender.selectedindex > -1 Then
                    disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Vehicles.xml")
                    Dim nation As String = (Me.nazioni.SelectedIndex + 1)
                    ' Rebuilds the vehicle id from an entry such as "#3 '12 mytype". tipo is the
                    ' one character after '#', "3". squadra is the two characters after the
                    ' apostrophe, "12". tipo2 starts four characters past the apostrophe,
                    ' "mytype". With nation 2 the id is "2312mytype". For categories 68 and 88
                    ' only the first digit is taken.
                    Dim tipo As String = (soldiers.SelectedItem.ToString.Substring(1,1))
                    squadra = soldiers.SelectedItem.ToString.Substring(soldiers.SelectedItem.ToString.IndexOf("'") + 1,2)
                    tipo2 = soldiers.SelectedItem.ToString.Substring(soldiers.SelectedItem.ToString.IndexOf("'") + 4)
                    Dim path As String = "vehicles/vehicle[@id='" & nation & tipo & squadra & tipo2 & "']"
                    Dim node As Xml.XmlNode = disloc.SelectSingleNode(path)

                    If Not node Is Nothing Then
                        soldiers.Tag = nation & tipo & squadra & tipo2 ' lo uso per dare un tag a soldiers al momento del salvataggio veicolo
                        inventario.Items.Clear()
                        list_onboard.Items.Clear()
                        truck.Text = ""
                        mimetic2.Text = ""
                        tot.Text = ""
                        mass.Text = ""
                        ' Every vehicle field is cleared first, because the loop below sets only
                        ' the fields that have a matching child element.
                        Me.pictureBox1.Image = Nothing
                        Me.box.Items.Clear()
                        mimetic1.Text = ""

                        ' The truck controls stay hidden unless the vehicle has a truck child.
                        Me.trucks.Visible = False
                        Me.truck.Visible = False
                        nodes = node.ChildNodes
                        Dim img As String = ""
                        For i As Integer = 0 To nodes.Count - 1
                            ' Children are dispatched on the first four letters of their element
                            ' name, so a child name shorter than four characters makes Substring
                            ' throw. seat and pass elements go to list_onboard as "<soldier>
                            ' <element>", with the seven-character prefix removed. For example,
                            ' <pass2>mp/rus/scout</pass2> becomes "scout pass2", while "random" is
                            ' kept whole.
                            If nodes.Item(i).LocalName.Substring(0, 4) = "seat" Or nodes.Item(i).LocalName.Substring(0, 4) = "pass" Then
                                If nodes.Item(i).InnerText = "random" Then
                                    list_onboard.Items.Add(nodes.Item(i).InnerText & " " & nodes.Item(i).LocalName)
                                Else
                                    list_onboard.Items.Add(nodes.Item(i).InnerText.Substring(7) & " " & nodes.Item(i).LocalName)
                                End If
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "truc" Then
                                truck.Text = nodes.Item(i).InnerText
                                trucks.Visible = True
                                truck.Visible = True
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "text" Then
                                mimetic1.Text = nodes.Item(i).FirstChild.InnerText
                                If nodes.Item(i).LastChild.LocalName = "number" Then mimetic2.Text = nodes.Item(i).LastChild.InnerText
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "star" Then
                                ' Dates are stored year first, then month, so LastChild is the
                                ' month and FirstChild the year. <year>1234</year><month>5</month>
                                ' is shown as "5/1234", the M/YYYY form that the save handlers
                                ' split on the slash.
                                dal.Text = nodes.Item(i).LastChild.InnerText & "/" & nodes.Item(i).FirstChild.InnerText
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "endd" Then
                                al.Text = nodes.Item(i).LastChild.InnerText & "/" & nodes.Item(i).FirstChild.InnerText
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "cate" Then
                                ' Values 68 and 88 map to 8, so both use the category-8 entry of
                                ' categorie. Every other value indexes categorie directly and must
                                ' lie within its range.
                                Dim icat As Integer = nodes.Item(i).InnerText
                                If icat = 68 Or icat = 88 Then icat = 8
                                Me.tipo_veic.SelectedItem = categorie(icat)
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "name" Then
                                Me.soldato.Text = nodes.Item(i).InnerText
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "type" Then
                                ' The icon name is the type plus "_01". It is looked up after the
                                ' loop.
                                img = nodes.Item(i).InnerText & "_01"
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "nati" Then
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "desc" Then
                            ElseIf nodes.Item(i).LocalName.Substring(0, 4) = "rari" Then
                            Else
                                ' Any child not matched above goes to inventario in the same
                                ' "<soldier> <element>" form. nati, desc and rari children are
                                ' skipped here.
                                If nodes.Item(i).InnerText = "random" Then
                                    me.inventario.Items.Add(nodes.Item(i).InnerText & " " & nodes.Item(i).LocalName)
                                Else
                                    me.inventario.Items.Add(nodes.Item(i).InnerText.Substring(7) & " " & nodes.Item(i).LocalName)
                                End If
                            End If
                        Next
                        tot.Text = inventario.Items.Count
                        tot_onboard.Text = list_onboard.Items.Count
                        Try
                            ' An icon that is missing or cannot be read leaves the picture empty
                            ' instead of stopping the load.
                            pictureBox1.Image = image.fromfile(appdomain.currentdomain.basedirectory & "icon/" & img & ".jpg") ' find the right icon
                        Catch
                            pictureBox1.Image = Nothing
                        End Try

                        ' Searches every kind folder, and every type folder inside it, for
                        ' <tipo2>.def. The inner Exit For ends only the type loop, so the check
                        ' after it stops the kind loop, and the first match in enumeration order
                        ' wins. When no file is found, the box list and mass stay empty.
                        Dim vehiclefolder As IO.DirectoryInfo = New IO.DirectoryInfo(_Mowfolder & "\mods\vanilla_mod_for_SPC\resource\entity\-vehicle\")
                        Dim kinds As IO.DirectoryInfo() = vehiclefolder.GetDirectories
                        Dim kind As IO.DirectoryInfo
                        Dim deffile As String = Nothing
                        For Each kind In kinds
                            Dim typefolders As IO.DirectoryInfo() = kind.GetDirectories
                            Dim typefolder As IO.DirectoryInfo
                            For Each typefolder In typefolders
                                If File.Exists(_Mowfolder & "\mods\vanilla_mod_for_SPC\resource\entity\-vehicle\" & kind.Name & "\" & typefolder.Name & "\" & tipo2 & ".def") Then
                                    deffile = _Mowfolder & "\mods\vanilla_mod_for_SPC\resource\entity\-vehicle\" & kind.Name & "\" & typefolder.Name & "\" & tipo2 & ".def"
                                    Exit For
                                End If
                            Next
                            If deffile IsNot Nothing Then
                                Exit For
                            End If
                        Next


                        If deffile IsNot Nothing Then
                            Dim rdr As StreamReader = New StreamReader(deffile)
                            Dim sLine As String = ""
                            box.Items.Clear()
                            mass.text = ""
                            Do Until rdr.EndOfStream( )
                                sLine = rdr.ReadLine

                                ' A line containing "{box" (in any case) opens the box block. The
                                ' lines that follow are consumed while they hold {size, {item or
                                ' {weight, and the first other line ends the block. That ending
                                ' line is still in sLine, so it is also tested for {mass below,
                                ' and a mass line right after the box is not lost.
                                If sLine.tolower.contains("{box") Then
                                    Do Until rdr.EndOfStream( )
                                        sLine = rdr.ReadLine
                                        If Not sLine.contains("{size") And Not sLine.contains("{item") and not sLine.contains("{weight") then Exit Do
                                        If sLine.contains("{item") then
                                            ' Worked example: "{item shell 20}" becomes "shell
                                            ' 20}", withoutlast is "shell 20", and after the
                                            ' braces are removed and the text trimmed, sLine is
                                            ' also "shell 20". Its last word is numeric, so the
                                            ' flattened text is added. For "{item a {b}}",
                                            ' withoutlast is "a {b}" and sLine is "a b". The last
                                            ' word is not numeric, so withoutlast is added with
                                            ' its inner braces kept.
                                            sLine=sLine.replace("{item ", "")'remove first
                                            dim withoutlast As string = sLine.substring(0,sLine.length-1).trim'take substring minus the last char
                                            sLine = sLine.replace("}","") 'remove last
                                            sLine = sLine.replace("{","")
                                            sLine = sLine.trim'clear all whitespace
                                            sLine = Sline.TrimEnd
                                            If sLine.lastindexof(" ") > -1 AndAlso isnumeric(sLine.substring(sLine.lastindexof(" "))) Then
                                                box.items.add(sline)
                                            Else
                                                box.items.add(withoutlast)
                                            End If
                                        End If
                                    Loop
                                End If
                                ' A line "{mass 30000}" is shown as "Mass:", a line break and
                                ' "30000 Kg.".
                                if sLine.contains("{mass") Then
                                    sLine = sLine.replace("{mass ", "")
                                    sLine = sLine.replace("}","")
                                    sLine = sLine.trim
                                    sLine = sline.TrimEnd
                                    mass.Text = "Mass:" & ControlChars.CrLf & sline & " Kg."
                                End if
                            Loop
                            rdr.Close()
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The first pick fills the commander, and later picks add members. tot counts the members plus
    ''' one for a commander. Not binds more loosely than =, so the expression is Not (Text = "");
    ''' True converts to -1, and Math.Abs makes it 1. A commander plus three members gives 4.
    ''' </summary>
    Sub TipiDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If me.soldato.Text =  "" Then
            me.soldato.Text = tipi.SelectedItem.ToString
        Else
            me.inventario.Items.Add(tipi.SelectedItem.tostring)
        End If
        Me.tot.Text = me.inventario.Items.count + math.Abs(CInt(Not me.soldato.Text = "" ))
    End Sub

    ''' <summary>
    ''' Creates or replaces a squad from the editor fields. The dates must be M/YYYY or MM/YYYY,
    ''' because the year digits start three characters after the slash. Both "5/1234" and "11/1234"
    ''' give "34".
    ''' </summary>
    Sub Crea_sqClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If categories.SelectedIndex = -1 Then MessageBox.Show("Select a Category!") : Exit Sub
        If Me.dal.Text = "" Or al.Text = "" Then MessageBox.Show("Insert a date From...To...[M/YYYY]") : Exit Sub
        If Me.soldato.Text = "" Then MessageBox.Show("Insert a Commander!") : Exit Sub
        Dim nome As String = InputBox("Name for New Squad", "")
        If nome = "" Then Exit Sub
        ' neosquad uses the list entry format, so FindString can compare it with existing entries
        ' and the split below can take the name from it. FindString matches the start of items and
        ' ignores case.
        Dim neosquad As String = nome & " '" & dal.Text.Substring( dal.Text.IndexOf("/") + 3) & StrDup(50, " ") & ","   & categories.SelectedItem & " '" & dal.Text.Substring( dal.Text.IndexOf("/") + 3)

        If soldiers.FindString(neosquad) <> -1 Then MessageBox.Show("Squad already present!") : Exit Sub
        disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")

        Dim id As String = (Me.nazioni.SelectedIndex + 1)

        Dim raw() As String = neosquad.Split(",")
        ' Here the category index is the position in the categories list box. The No branch below
        ' takes it from categorie instead, and the two agree while both lists keep the same order.
        tipo2 = Format(categories.SelectedIndex, "00")
        Dim datai As String = dal.Text.Substring( dal.Text.IndexOf("/") + 3)
        Dim squadra As String = categories.SelectedItem
        ' Example: nation 1, category 03, start 5/1234 and category name assault give the id
        ' "10334assault".
        Dim path As String = "squads/squad[@id='" & id & tipo2 & datai & squadra & "']"
        Dim cmdcheck As Xml.XmlNode = disloc.SelectSingleNode(path)
        Dim ris As MsgBoxResult = MsgBoxResult.Yes
        If cmdcheck IsNot Nothing Then
            ' This prompt appears only when a squad already has this id. Yes inserts a new node,
            ' No replaces by path, and Cancel leaves the file untouched. When the id is new, ris
            ' stays Yes and the squad is inserted without asking.
            ris = MsgBox("Squad already present. Do you want to update?" & ControlChars.Cr & "Yes=UPDATE Squad" & ControlChars.Cr & "No=ADD New Squad", vbyesnocancel)

        End If
        ' Inserts the new squad before the first squad of this nation, found by id prefix. When
        ' the nation has no squad, oldNode is Nothing and XmlNode.InsertBefore appends the squad
        ' at the end of the root.
        If ris = MsgBoxResult.Yes Then
            Dim path2 As String = "squads/squad[starts-with(@id,'" & id  & "')]"

            Dim node As Xml.XmlNode
            Dim oldNode As Xml.XmlNode = disloc.SelectSingleNode(path2)
            ' Children are written in a fixed order: category, nation, name, startdate, enddate,
            ' commander, members. Readers rely on this order; for example, the list fill and
            ' Ren_squadClick take child 2 as the name.
            node = disloc.CreateNode(Xml.XmlNodeType.Element, "squad", "")
            Dim attX As Xml.XmlAttribute = disloc.CreateAttribute("id")
            attx.Value = id & tipo2 & datai & squadra
            node.Attributes.Append(attX)

            Dim cmd As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "category", "")
            cmd.InnerText = tipo2
            node.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "nation", "")
            cmd.InnerText = (Me.nazioni.SelectedIndex + 1)
            node.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "name", "")
            ' The name is everything before the first " '" in the entry, so a name that itself
            ' contains " '" is cut at that point.
            cmd.InnerText = raw(0).ToString.Substring(0, raw(0).ToString.IndexOf(" '"))
            node.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "startdate", "")
            node.AppendChild(cmd)
            Dim year As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "year", "")
            ' The year is the text after the slash and the month the text before it. Year is
            ' appended before month within each date element.
            Dim valore As String = Me.dal.Text.Substring(Me.dal.Text.IndexOf("/") + 1)
            year.InnerText = valore
            cmd.AppendChild(year)
            Dim month As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "month", "")
            Dim valore2 As String = Me.dal.Text.Substring(0, Me.dal.Text.IndexOf("/"))
            month.InnerText = valore2
            cmd.AppendChild(month)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "enddate", "")
            node.AppendChild(cmd)
            year = disloc.CreateNode(Xml.XmlNodeType.Element, "year", "")
            valore = Me.al.Text.Substring(Me.al.Text.IndexOf("/") + 1)
            year.InnerText = valore
            cmd.AppendChild(year)
            month = disloc.CreateNode(Xml.XmlNodeType.Element, "month", "")
            valore2 = Me.al.Text.Substring(0, Me.al.Text.IndexOf("/"))
            month.InnerText = valore2
            cmd.AppendChild(month)
            ' From here on, id holds the three-letter nation code, giving member paths such as
            ' mp/ger/rifleman.
            id = nazioni.SelectedItem.ToString.Substring(0,3).tolower()
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "commander", "")
            cmd.InnerText = "mp/" & id & "/" & soldato.Text
            node.AppendChild(cmd)

            ' The members element is written only when there are members. For a squad without it,
            ' SoldiersSelectedIndexChanged shows a total of 1 and Save_membClick finds nothing to
            ' update.
            If inventario.Items.Count > 0 Then
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "members", "")
                node.AppendChild(cmd)
                For i As Integer = 0 To inventario.Items.count - 1
                    year = disloc.CreateNode(Xml.XmlNodeType.Element, "member", "")
                    year.InnerText = "mp/" & id & "/" & inventario.Items.Item(i)
                    cmd.AppendChild(year)
                Next
            End If
            disloc.DocumentElement.InsertBefore(node, oldNode)
            disloc.Save(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
            MessageBox.Show("Squad ADDED successfully")

        ElseIf ris = MsgBoxResult.No Then
            ' Replaces the squad found by the full id path and keeps its position. The rebuilt id
            ' comes from categorie and the entry text, and it matches the searched path while
            ' categorie and the list box keep the same order.
            Dim oldnode As Xml.XmlNode = disloc.SelectSingleNode(path)
            Dim node As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "squad", "")
            Dim attX As Xml.XmlAttribute = disloc.CreateAttribute("id")
            tipo2 = Format(categorie.IndexOf(raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))), "00")
            datai = dal.Text.Substring( dal.Text.IndexOf("/") + 3)
            squadra = raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))
            attx.Value = id & tipo2 & datai & squadra
            node.Attributes.Append(attX)

            Dim cmd As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "category", "")
            cmd.InnerText = tipo2
            node.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "nation", "")
            cmd.InnerText = (Me.nazioni.SelectedIndex + 1)
            node.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "name", "")
            cmd.InnerText = raw(0).ToString.Substring(0, raw(0).ToString.IndexOf(" '"))
            node.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "startdate", "")
            node.AppendChild(cmd)
            Dim year As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "year", "")
            Dim valore As String = Me.dal.Text.Substring(Me.dal.Text.IndexOf("/") + 1)
            year.InnerText = valore
            cmd.AppendChild(year)
            Dim month As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "month", "")
            Dim valore2 As String = Me.dal.Text.Substring(0, Me.dal.Text.IndexOf("/"))
            month.InnerText = valore2
            cmd.AppendChild(month)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "enddate", "")
            node.AppendChild(cmd)
            year = disloc.CreateNode(Xml.XmlNodeType.Element, "year", "")
            valore = Me.al.Text.Substring(Me.al.Text.IndexOf("/") + 1)
            year.InnerText = valore
            cmd.AppendChild(year)
            month = disloc.CreateNode(Xml.XmlNodeType.Element, "month", "")
            valore2 = Me.al.Text.Substring(0, Me.al.Text.IndexOf("/"))
            month.InnerText = valore2
            cmd.AppendChild(month)
            id = nazioni.SelectedItem.ToString.Substring(0,3).tolower()
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "commander", "")
            cmd.InnerText = "mp/" & id & "/" & soldato.Text
            node.AppendChild(cmd)

            If inventario.Items.Count > 0 Then
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "members", "")
                node.AppendChild(cmd)
                For i As Integer = 0 To inventario.Items.count - 1
                    year = disloc.CreateNode(Xml.XmlNodeType.Element, "member", "")
                    year.InnerText = "mp/" & id & "/" & inventario.Items.Item(i)
                    cmd.AppendChild(year)
                Next
            End If
            disloc.DocumentElement.ReplaceChild(node, oldNode)
            disloc.Save(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
            MessageBox.Show("Squad updated successfully")
        End If
        ' Refreshes the lists from the saved file, so the new entry appears.
        NazioniSelectedIndexChanged(nazioni,Nothing)

        ' Parses the squads file again and replaces MainForm._squadtypes with the result of
        ' getEntityTypes for /squads/squad. Nothing is refreshed if ReadXML returns False.
        Dim FileXMLR As FileHandlerXML = New FileHandlerXML(System.AppDomain.CurrentDomain.BaseDirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
        ' read XML
        If (FileXMLR.ReadXML() = True) Then
            ' put new values in application
            MainForm._squadtypes.Clear()
            MainForm._squadtypes = FileXMLR.getEntityTypes("/squads/squad")
            MessageBox.Show("Squad renamed successfully")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected squad after confirmation. The id is rebuilt from the entry: for
    ''' ",assault '34" the category is "assault", at index 03 in categorie, and the year digits are
    ''' the text after the apostrophe. This gives "10334assault" for nation 1, which is matched
    ''' together with the name. When no node matches, nothing is changed or reported.
    ''' </summary>
    Sub Del_sqClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If soldiers.SelectedIndex = -1 Then MessageBox.Show("Select a Squad") : Exit Sub
        If MessageBox.Show("Operation confirmed?", "", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
        disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")

        Dim raw() As String = soldiers.SelectedItem.split(",")
        Dim id As String = (Me.nazioni.SelectedIndex + 1)
        Dim tipo2 As String = Format(categorie.IndexOf(raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))), "00")
        Dim datai As String = raw(1).ToString.Substring((raw(1).ToString.IndexOf("'") + 1))
        Dim squadra As String = raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))
        Dim path As String = "squads/squad[@id='" & id & tipo2 & datai & squadra & "'][name='" & raw(0).Substring(0,raw(0).IndexOf(" '")) & "']"
        Dim node As Xml.XmlNode = disloc.SelectSingleNode(path)
        If Not node Is Nothing Then
            soldiers.Items.RemoveAt(soldiers.SelectedIndex)
            disloc.DocumentElement.RemoveChild(node)
            disloc.Save(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
            NazioniSelectedIndexChanged(nazioni,Nothing)

            Dim FileXMLR As FileHandlerXML = New FileHandlerXML(System.AppDomain.CurrentDomain.BaseDirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
            ' read XML
            If (FileXMLR.ReadXML() = True) Then
                ' put new values in application
                MainForm._squadtypes.Clear()
                MainForm._squadtypes = FileXMLR.getEntityTypes("/squads/squad")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames the selected squad by setting child 2, its name. Entries whose category part is
    ''' "marconist" or "paratroop" are refused before any file access, and an empty answer in the
    ''' input box cancels the rename.
    ''' </summary>
    Sub Ren_squadClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If soldiers.SelectedIndex = -1 Then MessageBox.Show("Select a Squad") : Exit Sub


        Dim raw() As String = soldiers.SelectedItem.split(",")
        If Trim(raw(1).Substring(0,raw(1).IndexOf("'"))) = "marconist" Or Trim(raw(1).Substring(0,raw(1).IndexOf("'"))) = "paratroop" Then
            MsgBox("This name is HARDCODED. Do not rename!")
            Exit Sub
        End If
        Dim nome As String = InputBox("New Name for this Squad", "")
        If nome <> "" Then
            disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
            Dim id As String = (Me.nazioni.SelectedIndex + 1)
            tipo2 = Format(categorie.IndexOf(raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))), "00")
            Dim datai As String = raw(1).ToString.Substring((raw(1).ToString.IndexOf("'") + 1))
            Dim squadra As String = raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))
            ' The path is rebuilt in the same way as in Del_sqClick. A matching node is required
            ' for the name assignment that follows.
            Dim path As String = "squads/squad[@id='" & id & tipo2 & datai & squadra & "'][name='" & raw(0).Substring(0,raw(0).IndexOf(" '")) & "']"
            Dim node As Xml.XmlNode = disloc.SelectSingleNode(path)
            node.ChildNodes.Item(2).InnerText = nome
            disloc.Save(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
            NazioniSelectedIndexChanged(nazioni,Nothing)

            Dim FileXMLR As FileHandlerXML = New FileHandlerXML(System.AppDomain.CurrentDomain.BaseDirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
            ' read XML
            If (FileXMLR.ReadXML() = True) Then
                ' put new values in application
                MainForm._squadtypes.Clear()
                MainForm._squadtypes = FileXMLR.getEntityTypes("/squads/squad")
                MessageBox.Show("Squad renamed successfully")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected member and recounts, with the commander counted once. It then reselects
    ''' the first item so further clicks can keep removing.
    ''' </summary>
    Sub Del_membClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If inventario.SelectedIndex = -1 Then MessageBox.Show("Select a Member") : Exit Sub
        inventario.Items.RemoveAt(me.inventario.SelectedIndex)
        Me.tot.Text = me.inventario.Items.count + math.Abs(CInt(Not me.soldato.Text = "" ))
        If me.inventario.Items.Count > 0 Then me.inventario.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Rewrites only the members element of the selected squad. RemoveAll clears its children and
    ''' attributes, then each inventario entry is added as mp/&lt;code&gt;/&lt;name&gt;. When the
    ''' squad has no members element, nothing is written and no message appears. The cursor is reset
    ''' in both cases.
    ''' </summary>
    Sub Save_membClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If soldiers.SelectedIndex = -1 Then MessageBox.Show("Select a Squad") : Exit Sub
        Me.Cursor = Cursors.WaitCursor
        disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")

        Dim id As String = (Me.nazioni.SelectedIndex + 1)
        Dim raw() As String = soldiers.SelectedItem.split(",")
        tipo2 = Format(categorie.IndexOf(raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))), "00")
        ' The id reads nation, category index, year (the text after " '") and category name.
        Dim datai As String = raw(1).ToString.Substring(raw(1).ToString.IndexOf(" ") + 2)
        Dim squadra As String = raw(1).ToString.Substring(0,raw(1).ToString.IndexOf(" "))
        ' The path ends in /members, so the match is the members element itself. It is found by id
        ' only, without the name check that the delete and rename handlers use.
        Dim path As String = "squads/squad[@id='" & id & tipo2 & datai & squadra & "']/members"
        Dim node As Xml.XmlNode = disloc.SelectSingleNode(path)
        If Not node Is Nothing Then
            node.RemoveAll()
            Dim nodo As Xml.XmlNode
            id = nazioni.SelectedItem.ToString.Substring(0,3).tolower()
            If inventario.Items.Count > 0 Then
                For i As Integer = 0 To inventario.Items.count - 1
                    nodo = disloc.CreateNode(Xml.XmlNodeType.Element, "member", "")
                    nodo.InnerText = "mp/" & id & "/" & inventario.Items.Item(i)
                    node.AppendChild(nodo)
                Next
            End If
            disloc.Save(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
            Me.Cursor = Cursors.Arrow

            MessageBox.Show("Members saved in the SQUAD.XML file")
        End If
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Adds the new category to the list box only; Save_catClick writes it to the file. The name is
    ''' refused when an existing item starts with it, ignoring case.
    ''' </summary>
    Sub Add_catClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If nuova_cat.Text = "" Then MessageBox.Show("Insert a new Category") : Exit Sub
        If categories.FindString(nuova_cat.Text) = -1 Then
            categories.Items.Add(nuova_cat.Text)
        Else
            MessageBox.Show("Category already present!")
        End If
    End Sub

    Sub Del_catClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If categories.SelectedIndex = -1 Then MessageBox.Show("Select a Category") : Exit Sub
        MessageBox.Show("The Category is only deleted from the list, but remains in the file SQUADS.XML")
        ' categorie loses the same category, if it was saved, so it stays aligned with the listbox.
        ' The category index forms part of every squad id.
        categorie.Remove(categories.SelectedItem)
        categories.Items.RemoveAt(categories.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Saves at most one new category per click: the first list box item missing from categorie is
    ''' added to categorie and appended to squads/categories, then the method returns. The click is
    ''' refused when the list holds exactly nine items, and it does nothing when every item is
    ''' already saved.
    ''' </summary>
    Sub Save_catClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If categories.Items.count = 9 Then MessageBox.Show("Maximum Category reached!") : Exit Sub
        For i As Integer = 0 To categories.Items.Count - 1
            If categorie.Contains(Me.categories.Items.Item(i)) = False Then ' se non c'è
                categorie.Add(Me.categories.Items.Item(i))
                disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")
                Dim node As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "category", "")
                Dim att As Xml.XmlAttribute = disloc.CreateAttribute("id")
                node.InnerText = Me.categories.Items.Item(i)
                ' The id attribute is the list position, which becomes the category's number in
                ' new squad ids.
                att.Value = i
                node.Attributes.Append(att)
                disloc.SelectSingleNode("squads/categories").AppendChild(node)
                disloc.Save(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Squads.xml")

                MessageBox.Show("New Category saved")
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the commander from the picked soldier and updates the total, counting the commander
    ''' once.
    ''' </summary>
    Sub Add_cmdClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If tipi.SelectedIndex = -1 Then MessageBox.Show("Select a Soldier") : Exit Sub
        me.soldato.Text = tipi.SelectedItem
        Me.tot.Text = me.inventario.Items.count + math.Abs(CInt(Not me.soldato.Text = "" ))

    End Sub

    ''' <summary>
    ''' Adds the picked soldier as a member, with duplicates allowed. The total counts the members
    ''' plus the commander when one is set.
    ''' </summary>
    Sub Add_membClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If tipi.SelectedIndex = -1 Then MessageBox.Show("Select a Soldier") : Exit Sub
        me.inventario.Items.Add(tipi.SelectedItem)
        Me.tot.Text = me.inventario.Items.count + math.Abs(CInt(Not me.soldato.Text = "" ))
    End Sub

    ''' <summary>
    ''' Saves the selected soldier in two places: a rebuilt element in Infantry.xml and the .set
    ''' file named by breedpath.
    ''' </summary>
    Sub Save_soldClick(ByVal sender As Object, ByVal e As System.EventArgs)

        If soldiers.SelectedIndex > -1 Then

            Me.Cursor = Cursors.WaitCursor
            disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Infantry.xml")

            Dim soldatoxml As String = "mp/" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "/" & soldiers.SelectedItem.ToString.ToLower
            Dim path As String = "soldiers/soldier[@id='" & soldatoxml & "']"
            Dim node As Xml.XmlNode = disloc.SelectSingleNode(path)
            If Not node Is Nothing Then

                ' A new soldier element with the same id replaces the old one in place. member
                ' takes the current soldato text, inventory takes the current items, and portrait
                ' is copied from old child 3, so the id and portrait stay unchanged.
                Dim nodes As Xml.XmlNodeList = disloc.SelectSingleNode(path).ChildNodes
                Dim nodo As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "soldier", "")
                Dim attX As Xml.XmlAttribute = disloc.CreateAttribute("id")
                attx.Value = soldatoxml
                nodo.Attributes.Append(attX)

                Dim cmd As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "nation", "")
                cmd.InnerText = (Me.nazioni.SelectedIndex + 1)
                nodo.AppendChild(cmd)
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "member", "")
                cmd.InnerText = Me.soldato.Text
                nodo.AppendChild(cmd)
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "inventory", "")
                nodo.AppendChild(cmd)

                For i As Integer = 0 To Me.inventario.Items.Count - 1
                    Dim item As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "item", "")
                    item.InnerText = Me.inventario.Items.Item(i)
                    cmd.AppendChild(item)
                Next
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "portrait", "")
                cmd.InnerText = nodes.Item(3).InnerText
                nodo.AppendChild(cmd)
                ' ReplaceChild on the document element works because the path soldiers/soldier
                ' only matches direct children of the root.
                disloc.DocumentElement.ReplaceChild(nodo, node)
                disloc.Save(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Infantry.xml")

            End If
            ' The .set file is written even when no XML node matched, using the path recorded when
            ' the soldier was selected.
            Dim path2 As String = _mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp\" & Me.breedpath.Text

            ' Rewrites the script. The "{inventory" line is followed by one item line per entry,
            ' every original line containing "{item" is dropped, and all other lines are copied.
            ' With the items grenade and rifle, "{inventory" is followed by "{item grenade}" and
            ' "{item rifle}", each after two tabs. This is the layout AllineaClick reads back with
            ' fixed offsets.
            Dim wtr As StreamWriter = New StreamWriter(path2)
            For Each linea As String In Me.script.Lines
                If linea.Contains("{inventory") Then
                    wtr.WriteLine(linea)
                    For i As Integer = 0 To Me.inventario.Items.Count - 1
                        wtr.WriteLine(vbTab & vbTab & "{item " & Me.inventario.Items.Item(i) & "}")
                    Next
                ElseIf Not linea.Contains("{item") Then
                    wtr.WriteLine(linea)
                End If
            Next
            wtr.Close()

            Me.Cursor = Cursors.Arrow

            MessageBox.Show("Files " & Me.breedpath.Text & " and INFANTRY.XML saved")
        Else
            MsgBox("Select a Soldier")
        End If

    End Sub

    ''' <summary>
    ''' Creates a new .set file named after the soldato text from the current script, with the same
    ''' inventory substitution as Save_soldClick. A soldier must be selected so that script holds a
    ''' loaded file. An existing name is refused, and Infantry.xml is left as it is; AllineaClick
    ''' picks the new file up on its next rebuild.
    ''' </summary>
    Sub New_soldClick(ByVal sender As Object, ByVal e As System.EventArgs)

        If soldiers.SelectedIndex > -1 Then
            If Not me.soldato.Text = "" Then
                Dim path As String = _MowFolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp\" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "\" & me.soldato.text & ".set"
                If Not File.Exists(path) Then
                    Dim wtr As StreamWriter = New StreamWriter(path)
                    For Each linea As String In Me.script.Lines
                        If linea.Contains("{inventory") Then

                            wtr.WriteLine(linea)
                            For i As Integer = 0 To Me.inventario.Items.Count - 1
                                wtr.WriteLine(vbTab & vbTab & "{item " & Me.inventario.Items.Item(i) & "}")
                            Next
                        ElseIf Not linea.Contains("{item") Then
                            wtr.WriteLine(linea)
                        End If
                    Next
                    wtr.Close()

                    MsgBox("New Soldier created. Renew INFANTRY.XML")
                Else
                    MsgBox(Me.soldato.Text & " already exist!")
                    Me.soldato.Focus()
                End If
            Else
                MsgBox("Insert the New Name for New Soldier")
                Me.soldato.Focus()
            End If
        Else
            MsgBox("Select a Soldier")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the .set file of the selected soldier after confirmation. The upper-case list text
    ''' is lowercased to form the file name.
    ''' </summary>
    Sub Del_soldClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.soldiers.SelectedIndex = -1 Then
            Dim path As String = _MowFolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp\" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "\" & Me.soldiers.SelectedItem.ToString.ToLower & ".set"
            ' Only the .set file is deleted; the XML catalogues keep the soldier until regenerated.
            If MsgBox("Do you confirm?", vbYesNo, Me.soldiers.SelectedItem) = MsgBoxResult.Yes Then
                File.Delete(path)
                MsgBox("Soldier deleted. Renew INFANTRY.XML and SQUADS.XML")
            End If
        Else
            MsgBox("Select a Soldier")
        End If
    End Sub

    ''' <summary>
    ''' Appends the text of oggetti to inventario. Only a value equal to the selected entry is
    ''' refused, so duplicates of other entries can still be added.
    ''' </summary>
    Sub Add_oggClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If oggetti.Text = "" Then MsgBox("Insert an Item value") : Exit Sub
        If oggetti.Text = inventario.SelectedItem Then MessageBox.Show("Insert the New value") : Exit Sub
        inventario.Items.Add(oggetti.Text)
    End Sub

    ''' <summary>
    ''' Also re-enables inventario and soldiers, which InventarioClick disables while an entry is
    ''' being edited.
    ''' </summary>
    Sub Del_oggClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If inventario.SelectedIndex = -1 Then MessageBox.Show("Select an Item from Inventory") : Exit Sub
        inventario.Items.RemoveAt(inventario.SelectedIndex)
        inventario.Enabled = True : soldiers.Enabled = True : oggetti.text = ""
    End Sub

    ''' <summary>
    ''' Replaces the selected entry in place. The index is saved before removal, so the new text
    ''' goes back at the same position.
    ''' </summary>
    Sub Change_oggClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If inventario.SelectedIndex = -1 Then MessageBox.Show("Select an Item from Inventory") : Exit Sub
        inventario.Enabled = True
        soldiers.Enabled = True
        Dim index As Integer = inventario.SelectedIndex
        inventario.Items.RemoveAt(inventario.SelectedIndex)
        inventario.Items.Insert(index, oggetti.Text)
        oggetti.Text = ""
    End Sub

    ''' <summary>
    ''' Outside squad mode, clicking an entry starts an edit. The lists are disabled, so their
    ''' selection cannot move until CambiaClick or Cambia_annullaClick re-enables them. valore gets
    ''' the entry, and variazioni is titled "Commander\Crew", the text CambiaClick uses to write
    ''' back to inventario.
    ''' </summary>
    Sub InventarioClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If logistica.Text <> " Squads Management " Then
            oggetti.Text = inventario.SelectedItem
            If inventario.Items.Count > 0 Then
                inventario.Enabled = False
                soldiers.Enabled = False
                valore.Text = inventario.SelectedItem
                elenco_truppe.Visible = True
                elenco_truppe.BringtoFront
                variazioni.Text = "Commander\Crew"
                variazioni.visible = True
                variazioni.BringtoFront
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only box entries ending in a number can be edited, for example "shell 20". The soldier
    ''' picker is hidden because ammunition is edited as plain text.
    ''' </summary>
    Sub BoxDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If box.SelectedIndex > -1 Then
            If Isnumeric(box.selecteditem.substring(box.selecteditem.lastindexof(" ")+1)) = True then
                valore.Text = box.SelectedItem
                elenco_truppe.visible = false
                variazioni.Text = "Ammunition"
                variazioni.visible = true
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes valore back into the list named by the title of variazioni, as set by
    ''' InventarioClick, BoxDoubleClick or List_onboardDoubleClick. The target is that list's
    ''' current selection. Nothing reaches the files until a save handler runs.
    ''' </summary>
    Sub CambiaClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case variazioni.Text
            Case "Ammunition"
                box.Items.Item(box.SelectedIndex) = valore.Text
                variazioni.Visible = False
            Case "Troops on board"
                list_onboard.Items.Item(list_onboard.SelectedIndex) = valore.text
                variazioni.Visible = False
                list_onboard.Enabled = True
            Case "Commander\Crew"
                inventario.Items.Item(inventario.SelectedIndex) = valore.text
                variazioni.Visible = False
                inventario.Enabled = True
                soldiers.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Cancels an edit by re-enabling the lists and hiding the panel. No list entry changes.
    ''' </summary>
    Sub Cambia_annullaClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        list_onboard.enabled = True
        inventario.Enabled = True
        variazioni.visible = False
        soldiers.enabled = true
    End Sub

    ''' <summary>
    ''' Writes the edited vehicle back, first the ammunition box into its .def file and then a
    ''' rebuilt element into Vehicles.xml. Both steps depend on tipo2 and soldiers.Tag, which were
    ''' set when the vehicle was selected, and both paths are built under _active_mod.
    ''' </summary>
    Sub Salva_veicoloClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Dim path As String = Nothing
        ' The .def folder follows the category shown in tipo_veic: "Infantry" maps to cannon,
        ' "Art. Truck" maps to car, and any other text is used as the folder name. Inside it, the
        ' type folder and the file are both named tipo2. A missing file makes the StreamReader
        ' throw before anything is written.
        If Me.tipo_veic.Text = "Infantry" Then
            path = _MowFolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\cannon\" & tipo2 & "\" & tipo2 & ".def"
        ElseIf Me.tipo_veic.Text = "Art. Truck" Then
            path = _MowFolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\car\" & tipo2 & "\" & tipo2 & ".def"
        Else
            path = _MowFolder & "\mods\" & _active_mod & "\resource\entity\-vehicle\" & Me.tipo_veic.Text & "\" & tipo2 & "\" & tipo2 & ".def"
        End If
        Dim rdr As StreamReader = New StreamReader(path)
        Dim wtr As StreamWriter = New StreamWriter(path & ".tmp")
        Dim linea As String = ""
        ' Copies the file to a .tmp sibling. At the first line containing "{box", it writes that
        ' line and then one "{item X}" line per box entry. From there on it copies the rest of the
        ' file except lines containing "{item ", so the old items are replaced by the list
        ' contents.
        Do Until rdr.EndOfStream( )
            linea = rdr.ReadLine
            If linea is nothing then exit do
            If linea.tolower.contains("{box") Then
                wtr.WriteLine(linea)
                For i As Integer = 0 To box.Items.count - 1
                    wtr.WriteLine("{item " & box.items.item(i) & "}")
                Next
                Do Until rdr.EndOfStream( )
                    linea = rdr.ReadLine
                    If linea.Contains("{item ") = false Then
                        wtr.WriteLine(linea)
                    End If
                Loop
            Else
                wtr.WriteLine(linea)
            End If
        Loop
        rdr.Close()
        wtr.Close()
        ' The original is replaced only after both streams are closed: it is deleted, the
        ' temporary file is copied in its place, and the temporary file is deleted.
        IO.File.Delete(path)
        IO.File.Copy(path & ".tmp", path)
        IO.File.Delete(path & ".tmp")

        disloc.load(appdomain.currentdomain.basedirectory & "mods\" & _active_mod & "\Vehicles.xml")
        ' soldiers.Tag holds the id rebuilt on selection. If no vehicle was selected, no node
        ' matches and only the cursor is reset.
        Dim path2 As String = "vehicles/vehicle[@id='" & soldiers.Tag & "']"
        Dim node As Xml.XmlNode = disloc.SelectSingleNode(path2)

        If Not node Is Nothing Then
            Dim node2 As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "vehicle", "")
            Dim attX As Xml.XmlAttribute = disloc.CreateAttribute("id")
            attx.Value = soldiers.Tag
            node2.Attributes.Append(attX)

            Dim cmd As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "category", "")
            ' Category, type and nation are copied from the old node, and so are the description
            ' and rarity children that this form does not show.
            cmd.InnerText = node.SelectSingleNode("category").InnerText
            node2.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "type", "")
            cmd.InnerText = Node.SelectSingleNode("type").InnerText
            node2.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "name", "")
            cmd.InnerText = soldato.Text
            node2.AppendChild(cmd)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "nation", "")
            cmd.InnerText = Node.SelectSingleNode("nation").InnerText
            node2.AppendChild(cmd)
            For Each kept As Xml.XmlNode In node.SelectNodes("*[starts-with(local-name(),'desc') or starts-with(local-name(),'rari')]")
                node2.AppendChild(kept.CloneNode(True))
            Next
            ' Dates are written year first, then month, which matches the FirstChild/LastChild
            ' reading in SoldiersSelectedIndexChanged.
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "startdate", "")
            node2.AppendChild(cmd)
            Dim year As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "year", "")
            Dim valore As String = Me.dal.Text.Substring(Me.dal.Text.IndexOf("/") + 1)
            year.InnerText = valore
            cmd.AppendChild(year)
            Dim month As Xml.XmlNode = disloc.CreateNode(Xml.XmlNodeType.Element, "month", "")
            Dim valore2 As String = Me.dal.Text.Substring(0, Me.dal.Text.IndexOf("/"))
            month.InnerText = valore2
            cmd.AppendChild(month)
            cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "enddate", "")
            node2.AppendChild(cmd)
            valore = Me.al.Text.Substring(Me.al.Text.IndexOf("/") + 1)
            year = disloc.CreateNode(Xml.XmlNodeType.Element, "year", "")
            year.InnerText = valore
            cmd.AppendChild(year)
            valore2 = Me.al.Text.Substring(0, Me.al.Text.IndexOf("/"))
            month = disloc.CreateNode(Xml.XmlNodeType.Element, "month", "")
            month.InnerText = valore2
            cmd.AppendChild(month)
            Dim slot As String = ""
            For i As Integer = 0 To inventario.Items.count - 1
                ' Each entry "<soldier> <slot>" becomes an element named after the slot. For
                ' example, "tankman seat1" becomes <seat1>mp/ger/tankman</seat1>. An entry without
                ' a space cannot be split. A random slot stays "random".
                slot = inventario.Items(i).ToString.Substring(inventario.Items(i).ToString.IndexOf(" ") + 1)
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, slot, "")
                cmd.InnerText = inventario.Items(i).ToString.Substring(0,inventario.Items(i).ToString.IndexOf(" "))
                If cmd.InnerText <> "random" Then cmd.InnerText = "mp/" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower & "/" & cmd.InnerText
                node2.AppendChild(cmd)
            Next
            ' Entries from list_onboard are written the same way after the inventario entries, so
            ' in the file the inventario slots come first, then the on-board slots.
            For i As Integer = 0 To list_onboard.Items.Count - 1
                slot = list_onboard.Items(i).ToString.Substring(list_onboard.Items(i).ToString.IndexOf(" ") + 1)
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, slot, "")
                cmd.InnerText = list_onboard.Items(i).ToString.Substring(0,list_onboard.Items(i).ToString.IndexOf(" "))
                If cmd.InnerText <> "random" Then cmd.InnerText = "mp/" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower & "/" & cmd.InnerText
                node2.AppendChild(cmd)
            Next
            ' The truck element is written only when truck has text. Its presence is what makes
            ' the loader show the truck controls.
            If Me.truck.Text <> "" Then
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "truck", "")
                cmd.InnerText = Me.truck.Text
                node2.AppendChild(cmd)
            End If
            ' textures holds file and an optional number. They are read back as FirstChild and as
            ' a LastChild named number.
            If Me.mimetic1.Text <> "" Then
                cmd = disloc.CreateNode(Xml.XmlNodeType.Element, "textures", "")
                node2.AppendChild(cmd)
                year = disloc.CreateNode(Xml.XmlNodeType.Element, "file", "")
                year.InnerText = Me.mimetic1.Text
                cmd.AppendChild(year)
                If Me.mimetic2.Text <> "" Then
                    year = disloc.CreateNode(Xml.XmlNodeType.Element, "number", "")
                    year.InnerText = Me.mimetic2.Text
                    cmd.AppendChild(year)
                End If
            End If
            ' ReplaceChild keeps the vehicle at its old position in the file.
            disloc.DocumentElement.ReplaceChild(node2, node)
            disloc.Save(appdomain.currentdomain.basedirectory & "mods\" & _active_mod & "\Vehicles.xml")
            Me.Cursor = Cursors.Arrow

            MessageBox.Show("Vehicle saved")
        Else
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' Starts an edit of an on-board entry, titled "Troops on board" for CambiaClick, with the
    ''' soldier picker shown. list_onboard is disabled so its selection stays in place.
    ''' </summary>
    Sub List_onboardDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If list_onboard.items.Count > 0 then
            list_onboard.enabled = false
            valore.text = list_onboard.selecteditem
            elenco_truppe.visible = true
            variazioni.text = "Troops on board"
            variazioni.visible = true
        End If
    End Sub

    ''' <summary>
    ''' Swaps the soldier part of valore, the text before the first space, for the picked soldier.
    ''' For example, "scout pass2" with "driver" picked becomes "driver pass2". String.Replace
    ''' changes every occurrence of that text, and valore must contain a space.
    ''' </summary>
    Sub Elenco_truppeDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        valore.text = valore.text.replace(valore.text.substring(0,valore.text.indexof(" ")),elenco_truppe.selecteditem)
    End Sub

    ''' <summary>
    ''' When the button reads "Breed" and the user confirms, rebuilds Infantry.xml from the breed
    ''' .set files. Each subfolder of breed\mp is one nation, and each file in it becomes one
    ''' soldier element.
    ''' </summary>
    Sub AllineaClick(ByVal sender As Object, ByVal e As EventArgs)
        If allinea.Text = "Breed" Then
                If MsgBox("Create a new INFANTRY.XML file from your BREED directory?",MsgBoxStyle.YesNo)=MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    Dim settings As New XmlWriterSettings
                    settings.Indent = True
                    settings.NewLineOnAttributes = False
                    ' XmlWriter.Create overwrites the file. The Using block closes it before the
                    ' nation list is refreshed below.
                    Using writer As XmlWriter = XmlWriter.Create(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Infantry.xml", settings)
                        writer.WriteStartElement("soldiers")
                        For Each breedfolder As String In Directory.GetDirectories(_Mowfolder & "\mods\vanilla_mod_for_SPC\resource\set\breed\mp")
                            Dim nazione As String = Nothing
                            Dim portraitname As String = Nothing
                            For Each setfile As String In Directory.GetFiles(breedfolder)
                                writer.WriteStartElement("soldier")
                                ' Worked example: ...\breed\mp\ger\rifleman.set is cut to
                                ' "mp\ger\rifleman.set" from "\mp" on, without the backslash. It
                                ' then loses the four characters ".set", and its backslashes
                                ' become slashes, giving "mp/ger/rifleman". Characters 3 to 5
                                ' select the nation number. A code other than the four listed
                                ' keeps the previous value, or Nothing for the first file of a
                                ' folder.
                                Dim soldierid As String = setfile.Substring(setfile.IndexOf("\mp") + 1)
                                soldierid = soldierid.Substring(0,soldierid.Length - 4)
                                soldierid = Replace(soldierid, "\", "/", 1, -1, CompareMethod.Binary)
                                If soldierid.Substring(3, 3) = "eng" Then nazione = 1
                                If soldierid.Substring(3, 3) = "usa" Then nazione = 2
                                If soldierid.Substring(3, 3) = "rus" Then nazione = 3
                                If soldierid.Substring(3, 3) = "ger" Then nazione = 4
                                writer.WriteAttributeString("id", soldierid)
                                ' Children are written as nation, member, inventory, portrait.
                                ' Other handlers read them by those positions, 0 to 3.
                                writer.WriteElementString("nation", nazione)
                                writer.WriteElementString("member", soldierid.Substring(soldierid.LastIndexOfAny("/") + 1))
                                writer.WriteStartElement("inventory")
                                Dim reader As StreamReader = New StreamReader(setfile)
                                Dim sLine As String
                                Do Until reader.EndOfStream( )
                                    sLine = reader.ReadLine
                                    ' Fixed offsets assume two leading tabs before "{portrait " (2
                                    ' + 10 = 12) and drop the last two characters. portraitname is
                                    ' reset only per folder, so a file without a portrait line gets
                                    ' the previous file's portrait.
                                    If sLine.contains("{portrait ") Then portraitname = sLine.substring(12,sLine.length - 14)
                                    ' Item lines are expected as two tabs, "{item ", the value and
                                    ' "}". Substring(8, length - 9) keeps only the value, so
                                    ' "\t\t{item grenade}" gives "grenade"; this is the layout
                                    ' Save_soldClick writes.
                                    If sLine.contains("{item ") Then writer.WriteElementString("item", sLine.substring(8,sLine.length - 9))
                                Loop
                                reader.Close()
                                writer.WriteEndElement()
                                writer.WriteElementString("portrait", portraitname)
                                writer.WriteEndElement()
                            Next
                        Next
                        writer.WriteEndElement()
                    End Using
                    ' Setting the same index again would not raise SelectedIndexChanged. The list
                    ' therefore passes through -1, which the handler ignores, and back to the old
                    ' index, which reloads the new file.
                    Dim OldValue As Integer = nazioni.SelectedIndex
                    nazioni.SelectedIndex = -1
                    nazioni.SelectedIndex = OldValue
                    Me.Cursor = Cursors.Arrow
                End If
            End If
    End Sub




    ''' <summary>
    ''' Shows the inventory items of the picked soldier type in sold_equip, one per line, taken from
    ''' child 2 of its Infantry.xml element.
    ''' </summary>
    Sub TipiSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If tipi.SelectedIndex = -1 Then Exit Sub
        disloc.load(appdomain.currentdomain.basedirectory & "mods\vanilla_mod_for_SPC\Infantry.xml")
        Dim path As String = "soldiers/soldier[@id='mp/" & Me.nazioni.SelectedItem.ToString.Substring(0,3).tolower() & "/" & tipi.SelectedItem & "']"
        Dim nodes As Xml.XmlNodeList = disloc.SelectSingleNode(path).ChildNodes
        Dim items As Xml.XmlNodeList = nodes.Item(2).ChildNodes
        sold_equip.Text = ""
        For i As Integer = 0 To items.Count - 1
            sold_equip.Text += items.Item(i).InnerText & ControlChars.CrLf
        Next
    End Sub


End Class
