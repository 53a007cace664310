<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Logistic
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Logistic))
        Me.logistica = New System.Windows.Forms.GroupBox
        Me.portrait = New System.Windows.Forms.PictureBox
        Me.tot = New System.Windows.Forms.Label
        Me.al = New System.Windows.Forms.TextBox
        Me.dal = New System.Windows.Forms.TextBox
        Me.allinea = New System.Windows.Forms.Button
        Me.soldato = New System.Windows.Forms.TextBox
        Me.soldiers = New System.Windows.Forms.ListBox
        Me.inventario = New System.Windows.Forms.ListBox
        Me.label2 = New System.Windows.Forms.Label
        Me.elenco = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.manage = New System.Windows.Forms.Label
        Me.tipol = New System.Windows.Forms.Label
        Me.nazioni = New System.Windows.Forms.ComboBox
        Me.pannello3 = New System.Windows.Forms.Panel
        Me.variazioni = New System.Windows.Forms.GroupBox
        Me.valore = New System.Windows.Forms.TextBox
        Me.cambia_annulla = New System.Windows.Forms.Button
        Me.cambia = New System.Windows.Forms.Button
        Me.elenco_truppe = New System.Windows.Forms.ListBox
        Me.tot_onboard = New System.Windows.Forms.Label
        Me.tipo_veic = New System.Windows.Forms.ComboBox
        Me.salva_veicolo = New System.Windows.Forms.Button
        Me.box = New System.Windows.Forms.ListBox
        Me.corazzato = New System.Windows.Forms.CheckBox
        Me.aviazione = New System.Windows.Forms.CheckBox
        Me.artiglieria = New System.Windows.Forms.CheckBox
        Me.motorizzato = New System.Windows.Forms.CheckBox
        Me.meccanizzato = New System.Windows.Forms.CheckBox
        Me.fanteria = New System.Windows.Forms.CheckBox
        Me.pictureBox1 = New System.Windows.Forms.PictureBox
        Me.label8 = New System.Windows.Forms.Label
        Me.trucks = New System.Windows.Forms.Label
        Me.label6 = New System.Windows.Forms.Label
        Me.mimetic1 = New System.Windows.Forms.TextBox
        Me.mass = New System.Windows.Forms.Label
        Me.label5 = New System.Windows.Forms.Label
        Me.mimetic2 = New System.Windows.Forms.TextBox
        Me.truck = New System.Windows.Forms.TextBox
        Me.list_onboard = New System.Windows.Forms.ListBox
        Me.pannello1 = New System.Windows.Forms.Panel
        Me.script = New System.Windows.Forms.TextBox
        Me.breedpath = New System.Windows.Forms.Label
        Me.change_ogg = New System.Windows.Forms.Button
        Me.del_ogg = New System.Windows.Forms.Button
        Me.del_sold = New System.Windows.Forms.Button
        Me.new_sold = New System.Windows.Forms.Button
        Me.save_sold = New System.Windows.Forms.Button
        Me.add_ogg = New System.Windows.Forms.Button
        Me.oggetti = New System.Windows.Forms.TextBox
        Me.pannello2 = New System.Windows.Forms.Panel
        Me.sold_equip = New System.Windows.Forms.TextBox
        Me.tipi = New System.Windows.Forms.ListBox
        Me.add_memb = New System.Windows.Forms.Button
        Me.add_cmd = New System.Windows.Forms.Button
        Me.categories = New System.Windows.Forms.ListBox
        Me.label4 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.crea_sq = New System.Windows.Forms.Button
        Me.save_memb = New System.Windows.Forms.Button
        Me.save_cat = New System.Windows.Forms.Button
        Me.ren_squad = New System.Windows.Forms.Button
        Me.del_sq = New System.Windows.Forms.Button
        Me.del_memb = New System.Windows.Forms.Button
        Me.del_cat = New System.Windows.Forms.Button
        Me.nuova_cat = New System.Windows.Forms.TextBox
        Me.add_cat = New System.Windows.Forms.Button
        Me.iconlist = New System.Windows.Forms.ImageList(Me.components)
        Me.logistica.SuspendLayout()
        CType(Me.portrait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pannello3.SuspendLayout()
        Me.variazioni.SuspendLayout()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pannello1.SuspendLayout()
        Me.pannello2.SuspendLayout()
        Me.SuspendLayout()
        '
        'logistica
        '
        Me.logistica.Controls.Add(Me.portrait)
        Me.logistica.Controls.Add(Me.tot)
        Me.logistica.Controls.Add(Me.al)
        Me.logistica.Controls.Add(Me.dal)
        Me.logistica.Controls.Add(Me.allinea)
        Me.logistica.Controls.Add(Me.soldato)
        Me.logistica.Controls.Add(Me.soldiers)
        Me.logistica.Controls.Add(Me.inventario)
        Me.logistica.Controls.Add(Me.label2)
        Me.logistica.Controls.Add(Me.elenco)
        Me.logistica.Controls.Add(Me.label1)
        Me.logistica.Controls.Add(Me.manage)
        Me.logistica.Controls.Add(Me.tipol)
        Me.logistica.Controls.Add(Me.nazioni)
        Me.logistica.Controls.Add(Me.pannello3)
        Me.logistica.Controls.Add(Me.pannello1)
        Me.logistica.Controls.Add(Me.pannello2)
        Me.logistica.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.logistica.Location = New System.Drawing.Point(12, 12)
        Me.logistica.Name = "logistica"
        Me.logistica.Size = New System.Drawing.Size(355, 506)
        Me.logistica.TabIndex = 29
        Me.logistica.TabStop = False
        '
        'portrait
        '
        Me.portrait.Location = New System.Drawing.Point(232, 67)
        Me.portrait.Name = "portrait"
        Me.portrait.Size = New System.Drawing.Size(48, 67)
        Me.portrait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.portrait.TabIndex = 34
        Me.portrait.TabStop = False
        Me.portrait.Visible = False
        '
        'tot
        '
        Me.tot.Location = New System.Drawing.Point(319, 128)
        Me.tot.Name = "tot"
        Me.tot.Size = New System.Drawing.Size(25, 14)
        Me.tot.TabIndex = 33
        Me.tot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'al
        '
        Me.al.Location = New System.Drawing.Point(291, 98)
        Me.al.Name = "al"
        Me.al.Size = New System.Drawing.Size(55, 20)
        Me.al.TabIndex = 5
        '
        'dal
        '
        Me.dal.Location = New System.Drawing.Point(208, 98)
        Me.dal.Name = "dal"
        Me.dal.Size = New System.Drawing.Size(55, 20)
        Me.dal.TabIndex = 5
        '
        'allinea
        '
        Me.allinea.Location = New System.Drawing.Point(92, 25)
        Me.allinea.Name = "allinea"
        Me.allinea.Size = New System.Drawing.Size(59, 21)
        Me.allinea.TabIndex = 30
        Me.allinea.Text = "Breed"
        Me.allinea.UseVisualStyleBackColor = True
        Me.allinea.Visible = False
        AddHandler Me.allinea.Click, AddressOf Me.AllineaClick
        '
        'soldato
        '
        Me.soldato.Location = New System.Drawing.Point(164, 27)
        Me.soldato.Name = "soldato"
        Me.soldato.Size = New System.Drawing.Size(182, 20)
        Me.soldato.TabIndex = 5
        '
        'soldiers
        '
        Me.soldiers.FormattingEnabled = True
        Me.soldiers.Location = New System.Drawing.Point(6, 67)
        Me.soldiers.Name = "soldiers"
        Me.soldiers.Size = New System.Drawing.Size(147, 173)
        Me.soldiers.Sorted = True
        Me.soldiers.TabIndex = 4
        AddHandler Me.soldiers.SelectedIndexChanged, AddressOf Me.SoldiersSelectedIndexChanged
        '
        'inventario
        '
        Me.inventario.FormattingEnabled = True
        Me.inventario.Location = New System.Drawing.Point(164, 145)
        Me.inventario.Name = "inventario"
        Me.inventario.Size = New System.Drawing.Size(182, 95)
        Me.inventario.TabIndex = 4
        AddHandler Me.inventario.Click, AddressOf Me.InventarioClick
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(266, 97)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(26, 21)
        Me.label2.TabIndex = 3
        Me.label2.Text = "To"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'elenco
        '
        Me.elenco.Location = New System.Drawing.Point(164, 128)
        Me.elenco.Name = "elenco"
        Me.elenco.Size = New System.Drawing.Size(149, 14)
        Me.elenco.TabIndex = 3
        Me.elenco.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(164, 97)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(38, 21)
        Me.label1.TabIndex = 3
        Me.label1.Text = "From"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'manage
        '
        Me.manage.Location = New System.Drawing.Point(6, 49)
        Me.manage.Name = "manage"
        Me.manage.Size = New System.Drawing.Size(147, 16)
        Me.manage.TabIndex = 3
        Me.manage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tipol
        '
        Me.tipol.Location = New System.Drawing.Point(164, 10)
        Me.tipol.Name = "tipol"
        Me.tipol.Size = New System.Drawing.Size(182, 13)
        Me.tipol.TabIndex = 3
        Me.tipol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nazioni
        '
        Me.nazioni.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nazioni.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nazioni.FormattingEnabled = True
        Me.nazioni.Items.AddRange(New Object() {"ENGLISH", "USA", "RUSSIAN", "GERMAN"})
        Me.nazioni.Location = New System.Drawing.Point(6, 25)
        Me.nazioni.Name = "nazioni"
        Me.nazioni.Size = New System.Drawing.Size(80, 21)
        Me.nazioni.TabIndex = 2
        AddHandler Me.nazioni.SelectedIndexChanged, AddressOf Me.NazioniSelectedIndexChanged
        '
        'pannello3
        '
        Me.pannello3.Controls.Add(Me.variazioni)
        Me.pannello3.Controls.Add(Me.tot_onboard)
        Me.pannello3.Controls.Add(Me.tipo_veic)
        Me.pannello3.Controls.Add(Me.salva_veicolo)
        Me.pannello3.Controls.Add(Me.box)
        Me.pannello3.Controls.Add(Me.corazzato)
        Me.pannello3.Controls.Add(Me.aviazione)
        Me.pannello3.Controls.Add(Me.artiglieria)
        Me.pannello3.Controls.Add(Me.motorizzato)
        Me.pannello3.Controls.Add(Me.meccanizzato)
        Me.pannello3.Controls.Add(Me.fanteria)
        Me.pannello3.Controls.Add(Me.pictureBox1)
        Me.pannello3.Controls.Add(Me.label8)
        Me.pannello3.Controls.Add(Me.trucks)
        Me.pannello3.Controls.Add(Me.label6)
        Me.pannello3.Controls.Add(Me.mimetic1)
        Me.pannello3.Controls.Add(Me.mass)
        Me.pannello3.Controls.Add(Me.label5)
        Me.pannello3.Controls.Add(Me.mimetic2)
        Me.pannello3.Controls.Add(Me.truck)
        Me.pannello3.Controls.Add(Me.list_onboard)
        Me.pannello3.Location = New System.Drawing.Point(1, 246)
        Me.pannello3.Name = "pannello3"
        Me.pannello3.Size = New System.Drawing.Size(352, 257)
        Me.pannello3.TabIndex = 32
        Me.pannello3.Visible = False
        '
        'variazioni
        '
        Me.variazioni.Controls.Add(Me.valore)
        Me.variazioni.Controls.Add(Me.cambia_annulla)
        Me.variazioni.Controls.Add(Me.cambia)
        Me.variazioni.Controls.Add(Me.elenco_truppe)
        Me.variazioni.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.variazioni.Location = New System.Drawing.Point(163, 7)
        Me.variazioni.Name = "variazioni"
        Me.variazioni.Size = New System.Drawing.Size(181, 201)
        Me.variazioni.TabIndex = 18
        Me.variazioni.TabStop = False
        Me.variazioni.Visible = False
        '
        'valore
        '
        Me.valore.Location = New System.Drawing.Point(6, 32)
        Me.valore.Name = "valore"
        Me.valore.Size = New System.Drawing.Size(169, 20)
        Me.valore.TabIndex = 1
        '
        'cambia_annulla
        '
        Me.cambia_annulla.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cambia_annulla.ForeColor = System.Drawing.Color.Black
        Me.cambia_annulla.Location = New System.Drawing.Point(20, 173)
        Me.cambia_annulla.Name = "cambia_annulla"
        Me.cambia_annulla.Size = New System.Drawing.Size(59, 22)
        Me.cambia_annulla.TabIndex = 0
        Me.cambia_annulla.Text = "Cancel"
        Me.cambia_annulla.UseVisualStyleBackColor = True
        AddHandler Me.cambia_annulla.Click, AddressOf Me.Cambia_annullaClick
        '
        'cambia
        '
        Me.cambia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cambia.ForeColor = System.Drawing.Color.Black
        Me.cambia.Location = New System.Drawing.Point(101, 173)
        Me.cambia.Name = "cambia"
        Me.cambia.Size = New System.Drawing.Size(59, 22)
        Me.cambia.TabIndex = 0
        Me.cambia.Text = "Change"
        Me.cambia.UseVisualStyleBackColor = True
        AddHandler Me.cambia.Click, AddressOf Me.CambiaClick
        '
        'elenco_truppe
        '
        Me.elenco_truppe.FormattingEnabled = True
        Me.elenco_truppe.Location = New System.Drawing.Point(6, 71)
        Me.elenco_truppe.Name = "elenco_truppe"
        Me.elenco_truppe.Size = New System.Drawing.Size(169, 95)
        Me.elenco_truppe.TabIndex = 15
        Me.elenco_truppe.Visible = False
        AddHandler Me.elenco_truppe.DoubleClick, AddressOf Me.Elenco_truppeDoubleClick
        '
        'tot_onboard
        '
        Me.tot_onboard.Location = New System.Drawing.Point(124, 80)
        Me.tot_onboard.Name = "tot_onboard"
        Me.tot_onboard.Size = New System.Drawing.Size(22, 13)
        Me.tot_onboard.TabIndex = 34
        Me.tot_onboard.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tipo_veic
        '
        Me.tipo_veic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tipo_veic.FormattingEnabled = True
        Me.tipo_veic.Location = New System.Drawing.Point(6, 56)
        Me.tipo_veic.Name = "tipo_veic"
        Me.tipo_veic.Size = New System.Drawing.Size(143, 21)
        Me.tipo_veic.TabIndex = 19
        '
        'salva_veicolo
        '
        Me.salva_veicolo.Location = New System.Drawing.Point(200, 15)
        Me.salva_veicolo.Name = "salva_veicolo"
        Me.salva_veicolo.Size = New System.Drawing.Size(112, 23)
        Me.salva_veicolo.TabIndex = 18
        Me.salva_veicolo.Text = "Save Vehicle"
        Me.salva_veicolo.UseVisualStyleBackColor = True
        AddHandler Me.salva_veicolo.Click, AddressOf Me.Salva_veicoloClick
        '
        'box
        '
        Me.box.FormattingEnabled = True
        Me.box.Location = New System.Drawing.Point(164, 113)
        Me.box.Name = "box"
        Me.box.Size = New System.Drawing.Size(180, 95)
        Me.box.TabIndex = 17
        AddHandler Me.box.DoubleClick, AddressOf Me.BoxDoubleClick
        '
        'corazzato
        '
        Me.corazzato.Checked = True
        Me.corazzato.CheckState = System.Windows.Forms.CheckState.Checked
        Me.corazzato.Image = CType(resources.GetObject("corazzato.Image"), System.Drawing.Image)
        Me.corazzato.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.corazzato.Location = New System.Drawing.Point(56, 19)
        Me.corazzato.Name = "corazzato"
        Me.corazzato.Size = New System.Drawing.Size(45, 21)
        Me.corazzato.TabIndex = 16
        Me.corazzato.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.corazzato.UseVisualStyleBackColor = True
        '
        'aviazione
        '
        Me.aviazione.Checked = True
        Me.aviazione.CheckState = System.Windows.Forms.CheckState.Checked
        Me.aviazione.Image = CType(resources.GetObject("aviazione.Image"), System.Drawing.Image)
        Me.aviazione.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.aviazione.Location = New System.Drawing.Point(104, 19)
        Me.aviazione.Name = "aviazione"
        Me.aviazione.Size = New System.Drawing.Size(45, 21)
        Me.aviazione.TabIndex = 16
        Me.aviazione.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.aviazione.UseVisualStyleBackColor = True
        '
        'artiglieria
        '
        Me.artiglieria.Checked = True
        Me.artiglieria.CheckState = System.Windows.Forms.CheckState.Checked
        Me.artiglieria.Image = CType(resources.GetObject("artiglieria.Image"), System.Drawing.Image)
        Me.artiglieria.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.artiglieria.Location = New System.Drawing.Point(105, 1)
        Me.artiglieria.Name = "artiglieria"
        Me.artiglieria.Size = New System.Drawing.Size(45, 21)
        Me.artiglieria.TabIndex = 16
        Me.artiglieria.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.artiglieria.UseVisualStyleBackColor = True
        '
        'motorizzato
        '
        Me.motorizzato.Checked = True
        Me.motorizzato.CheckState = System.Windows.Forms.CheckState.Checked
        Me.motorizzato.Image = CType(resources.GetObject("motorizzato.Image"), System.Drawing.Image)
        Me.motorizzato.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.motorizzato.Location = New System.Drawing.Point(56, 1)
        Me.motorizzato.Name = "motorizzato"
        Me.motorizzato.Size = New System.Drawing.Size(45, 21)
        Me.motorizzato.TabIndex = 16
        Me.motorizzato.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.motorizzato.UseVisualStyleBackColor = True
        '
        'meccanizzato
        '
        Me.meccanizzato.Checked = True
        Me.meccanizzato.CheckState = System.Windows.Forms.CheckState.Checked
        Me.meccanizzato.Image = CType(resources.GetObject("meccanizzato.Image"), System.Drawing.Image)
        Me.meccanizzato.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.meccanizzato.Location = New System.Drawing.Point(5, 1)
        Me.meccanizzato.Name = "meccanizzato"
        Me.meccanizzato.Size = New System.Drawing.Size(45, 21)
        Me.meccanizzato.TabIndex = 16
        Me.meccanizzato.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.meccanizzato.UseVisualStyleBackColor = True
        '
        'fanteria
        '
        Me.fanteria.Checked = True
        Me.fanteria.CheckState = System.Windows.Forms.CheckState.Checked
        Me.fanteria.Image = CType(resources.GetObject("fanteria.Image"), System.Drawing.Image)
        Me.fanteria.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.fanteria.Location = New System.Drawing.Point(5, 19)
        Me.fanteria.Name = "fanteria"
        Me.fanteria.Size = New System.Drawing.Size(45, 21)
        Me.fanteria.TabIndex = 16
        Me.fanteria.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.fanteria.UseVisualStyleBackColor = True
        '
        'pictureBox1
        '
        Me.pictureBox1.Location = New System.Drawing.Point(164, 55)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(104, 52)
        Me.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pictureBox1.TabIndex = 6
        Me.pictureBox1.TabStop = False
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(5, 211)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(73, 13)
        Me.label8.TabIndex = 7
        Me.label8.Text = "Camouflage"
        Me.label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'trucks
        '
        Me.trucks.Location = New System.Drawing.Point(5, 168)
        Me.trucks.Name = "trucks"
        Me.trucks.Size = New System.Drawing.Size(73, 13)
        Me.trucks.TabIndex = 8
        Me.trucks.Text = "Truck"
        Me.trucks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(5, 80)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(110, 13)
        Me.label6.TabIndex = 9
        Me.label6.Text = "Troops on board"
        Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mimetic1
        '
        Me.mimetic1.Location = New System.Drawing.Point(5, 229)
        Me.mimetic1.Name = "mimetic1"
        Me.mimetic1.Size = New System.Drawing.Size(339, 20)
        Me.mimetic1.TabIndex = 10
        '
        'mass
        '
        Me.mass.Location = New System.Drawing.Point(274, 56)
        Me.mass.Name = "mass"
        Me.mass.Size = New System.Drawing.Size(70, 51)
        Me.mass.TabIndex = 11
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(4, 39)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(123, 15)
        Me.label5.TabIndex = 11
        Me.label5.Text = "Vehicle Type"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mimetic2
        '
        Me.mimetic2.Location = New System.Drawing.Point(84, 208)
        Me.mimetic2.Name = "mimetic2"
        Me.mimetic2.Size = New System.Drawing.Size(65, 20)
        Me.mimetic2.TabIndex = 12
        '
        'truck
        '
        Me.truck.Location = New System.Drawing.Point(5, 184)
        Me.truck.Name = "truck"
        Me.truck.Size = New System.Drawing.Size(144, 20)
        Me.truck.TabIndex = 13
        '
        'list_onboard
        '
        Me.list_onboard.FormattingEnabled = True
        Me.list_onboard.Location = New System.Drawing.Point(5, 96)
        Me.list_onboard.Name = "list_onboard"
        Me.list_onboard.Size = New System.Drawing.Size(144, 69)
        Me.list_onboard.TabIndex = 15
        AddHandler Me.list_onboard.DoubleClick, AddressOf Me.List_onboardDoubleClick
        '
        'pannello1
        '
        Me.pannello1.Controls.Add(Me.script)
        Me.pannello1.Controls.Add(Me.breedpath)
        Me.pannello1.Controls.Add(Me.change_ogg)
        Me.pannello1.Controls.Add(Me.del_ogg)
        Me.pannello1.Controls.Add(Me.del_sold)
        Me.pannello1.Controls.Add(Me.new_sold)
        Me.pannello1.Controls.Add(Me.save_sold)
        Me.pannello1.Controls.Add(Me.add_ogg)
        Me.pannello1.Controls.Add(Me.oggetti)
        Me.pannello1.Location = New System.Drawing.Point(1, 246)
        Me.pannello1.Name = "pannello1"
        Me.pannello1.Size = New System.Drawing.Size(352, 257)
        Me.pannello1.TabIndex = 31
        Me.pannello1.Visible = False
        '
        'script
        '
        Me.script.Location = New System.Drawing.Point(5, 74)
        Me.script.Multiline = True
        Me.script.Name = "script"
        Me.script.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.script.Size = New System.Drawing.Size(340, 180)
        Me.script.TabIndex = 16
        '
        'breedpath
        '
        Me.breedpath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.breedpath.Location = New System.Drawing.Point(5, 58)
        Me.breedpath.Name = "breedpath"
        Me.breedpath.Size = New System.Drawing.Size(340, 15)
        Me.breedpath.TabIndex = 17
        Me.breedpath.Text = "breed path"
        Me.breedpath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'change_ogg
        '
        Me.change_ogg.Location = New System.Drawing.Point(286, 22)
        Me.change_ogg.Name = "change_ogg"
        Me.change_ogg.Size = New System.Drawing.Size(59, 34)
        Me.change_ogg.TabIndex = 30
        Me.change_ogg.Text = "Change Esc"
        Me.change_ogg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.change_ogg.UseVisualStyleBackColor = True
        AddHandler Me.change_ogg.Click, AddressOf Me.Change_oggClick
        '
        'del_ogg
        '
        Me.del_ogg.Location = New System.Drawing.Point(225, 22)
        Me.del_ogg.Name = "del_ogg"
        Me.del_ogg.Size = New System.Drawing.Size(59, 34)
        Me.del_ogg.TabIndex = 30
        Me.del_ogg.Text = "Del Item"
        Me.del_ogg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.del_ogg.UseVisualStyleBackColor = True
        AddHandler Me.del_ogg.Click, AddressOf Me.Del_oggClick
        '
        'del_sold
        '
        Me.del_sold.Location = New System.Drawing.Point(5, 34)
        Me.del_sold.Name = "del_sold"
        Me.del_sold.Size = New System.Drawing.Size(147, 22)
        Me.del_sold.TabIndex = 30
        Me.del_sold.Text = "Delete Soldier"
        Me.del_sold.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.del_sold.UseVisualStyleBackColor = True
        AddHandler Me.del_sold.Click, AddressOf Me.Del_soldClick
        '
        'new_sold
        '
        Me.new_sold.Location = New System.Drawing.Point(5, 1)
        Me.new_sold.Name = "new_sold"
        Me.new_sold.Size = New System.Drawing.Size(70, 34)
        Me.new_sold.TabIndex = 30
        Me.new_sold.Text = "New Soldier"
        Me.new_sold.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.new_sold.UseVisualStyleBackColor = True
        AddHandler Me.new_sold.Click, AddressOf Me.New_soldClick
        '
        'save_sold
        '
        Me.save_sold.Location = New System.Drawing.Point(82, 0)
        Me.save_sold.Name = "save_sold"
        Me.save_sold.Size = New System.Drawing.Size(70, 34)
        Me.save_sold.TabIndex = 30
        Me.save_sold.Text = "Save Soldier"
        Me.save_sold.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.save_sold.UseVisualStyleBackColor = True
        AddHandler Me.save_sold.Click, AddressOf Me.Save_soldClick
        '
        'add_ogg
        '
        Me.add_ogg.Location = New System.Drawing.Point(163, 22)
        Me.add_ogg.Name = "add_ogg"
        Me.add_ogg.Size = New System.Drawing.Size(59, 34)
        Me.add_ogg.TabIndex = 30
        Me.add_ogg.Text = "Add Item"
        Me.add_ogg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.add_ogg.UseVisualStyleBackColor = True
        AddHandler Me.add_ogg.Click, AddressOf Me.Add_oggClick
        '
        'oggetti
        '
        Me.oggetti.Location = New System.Drawing.Point(163, 2)
        Me.oggetti.Name = "oggetti"
        Me.oggetti.Size = New System.Drawing.Size(182, 20)
        Me.oggetti.TabIndex = 5
        '
        'pannello2
        '
        Me.pannello2.Controls.Add(Me.sold_equip)
        Me.pannello2.Controls.Add(Me.tipi)
        Me.pannello2.Controls.Add(Me.add_memb)
        Me.pannello2.Controls.Add(Me.add_cmd)
        Me.pannello2.Controls.Add(Me.categories)
        Me.pannello2.Controls.Add(Me.label4)
        Me.pannello2.Controls.Add(Me.label3)
        Me.pannello2.Controls.Add(Me.crea_sq)
        Me.pannello2.Controls.Add(Me.save_memb)
        Me.pannello2.Controls.Add(Me.save_cat)
        Me.pannello2.Controls.Add(Me.ren_squad)
        Me.pannello2.Controls.Add(Me.del_sq)
        Me.pannello2.Controls.Add(Me.del_memb)
        Me.pannello2.Controls.Add(Me.del_cat)
        Me.pannello2.Controls.Add(Me.nuova_cat)
        Me.pannello2.Controls.Add(Me.add_cat)
        Me.pannello2.Location = New System.Drawing.Point(1, 246)
        Me.pannello2.Name = "pannello2"
        Me.pannello2.Size = New System.Drawing.Size(352, 257)
        Me.pannello2.TabIndex = 31
        Me.pannello2.Visible = False
        '
        'sold_equip
        '
        Me.sold_equip.Location = New System.Drawing.Point(163, 134)
        Me.sold_equip.Multiline = True
        Me.sold_equip.Name = "sold_equip"
        Me.sold_equip.ReadOnly = True
        Me.sold_equip.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.sold_equip.Size = New System.Drawing.Size(181, 118)
        Me.sold_equip.TabIndex = 31
        Me.sold_equip.WordWrap = False
        '
        'tipi
        '
        Me.tipi.FormattingEnabled = True
        Me.tipi.Location = New System.Drawing.Point(6, 134)
        Me.tipi.Name = "tipi"
        Me.tipi.Size = New System.Drawing.Size(135, 69)
        Me.tipi.Sorted = True
        Me.tipi.TabIndex = 4
        AddHandler Me.tipi.SelectedIndexChanged, AddressOf Me.TipiSelectedIndexChanged
        AddHandler Me.tipi.DoubleClick, AddressOf Me.TipiDoubleClick
        '
        'add_memb
        '
        Me.add_memb.Location = New System.Drawing.Point(6, 231)
        Me.add_memb.Name = "add_memb"
        Me.add_memb.Size = New System.Drawing.Size(135, 21)
        Me.add_memb.TabIndex = 30
        Me.add_memb.Text = "Add Member"
        Me.add_memb.UseVisualStyleBackColor = True
        AddHandler Me.add_memb.Click, AddressOf Me.Add_membClick
        '
        'add_cmd
        '
        Me.add_cmd.Location = New System.Drawing.Point(6, 209)
        Me.add_cmd.Name = "add_cmd"
        Me.add_cmd.Size = New System.Drawing.Size(135, 21)
        Me.add_cmd.TabIndex = 30
        Me.add_cmd.Text = "Add Cmd."
        Me.add_cmd.UseVisualStyleBackColor = True
        AddHandler Me.add_cmd.Click, AddressOf Me.Add_cmdClick
        '
        'categories
        '
        Me.categories.FormattingEnabled = True
        Me.categories.Location = New System.Drawing.Point(6, 71)
        Me.categories.Name = "categories"
        Me.categories.Size = New System.Drawing.Size(103, 43)
        Me.categories.TabIndex = 4
        '
        'label4
        '
        Me.label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label4.Location = New System.Drawing.Point(6, 118)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(73, 13)
        Me.label4.TabIndex = 3
        Me.label4.Text = "Soldiers"
        Me.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label3
        '
        Me.label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label3.Location = New System.Drawing.Point(6, 55)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(69, 13)
        Me.label3.TabIndex = 3
        Me.label3.Text = "Categories"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'crea_sq
        '
        Me.crea_sq.Location = New System.Drawing.Point(3, 2)
        Me.crea_sq.Name = "crea_sq"
        Me.crea_sq.Size = New System.Drawing.Size(75, 48)
        Me.crea_sq.TabIndex = 30
        Me.crea_sq.Text = "Create New Squad"
        Me.crea_sq.UseVisualStyleBackColor = True
        AddHandler Me.crea_sq.Click, AddressOf Me.Crea_sqClick
        '
        'save_memb
        '
        Me.save_memb.Location = New System.Drawing.Point(254, 2)
        Me.save_memb.Name = "save_memb"
        Me.save_memb.Size = New System.Drawing.Size(92, 21)
        Me.save_memb.TabIndex = 30
        Me.save_memb.Text = "Save Member"
        Me.save_memb.UseVisualStyleBackColor = True
        AddHandler Me.save_memb.Click, AddressOf Me.Save_membClick
        '
        'save_cat
        '
        Me.save_cat.Location = New System.Drawing.Point(6, 224)
        Me.save_cat.Name = "save_cat"
        Me.save_cat.Size = New System.Drawing.Size(103, 21)
        Me.save_cat.TabIndex = 30
        Me.save_cat.Text = "Save Category"
        Me.save_cat.UseVisualStyleBackColor = True
        Me.save_cat.Visible = False
        AddHandler Me.save_cat.Click, AddressOf Me.Save_catClick
        '
        'ren_squad
        '
        Me.ren_squad.Location = New System.Drawing.Point(77, 3)
        Me.ren_squad.Name = "ren_squad"
        Me.ren_squad.Size = New System.Drawing.Size(75, 22)
        Me.ren_squad.TabIndex = 30
        Me.ren_squad.Text = "Name Sq."
        Me.ren_squad.UseVisualStyleBackColor = True
        AddHandler Me.ren_squad.Click, AddressOf Me.Ren_squadClick
        '
        'del_sq
        '
        Me.del_sq.Location = New System.Drawing.Point(77, 28)
        Me.del_sq.Name = "del_sq"
        Me.del_sq.Size = New System.Drawing.Size(75, 22)
        Me.del_sq.TabIndex = 30
        Me.del_sq.Text = "Del Sq."
        Me.del_sq.UseVisualStyleBackColor = True
        AddHandler Me.del_sq.Click, AddressOf Me.Del_sqClick
        '
        'del_memb
        '
        Me.del_memb.Location = New System.Drawing.Point(163, 2)
        Me.del_memb.Name = "del_memb"
        Me.del_memb.Size = New System.Drawing.Size(92, 21)
        Me.del_memb.TabIndex = 30
        Me.del_memb.Text = "Del Member"
        Me.del_memb.UseVisualStyleBackColor = True
        AddHandler Me.del_memb.Click, AddressOf Me.Del_membClick
        '
        'del_cat
        '
        Me.del_cat.Location = New System.Drawing.Point(59, 193)
        Me.del_cat.Name = "del_cat"
        Me.del_cat.Size = New System.Drawing.Size(50, 21)
        Me.del_cat.TabIndex = 30
        Me.del_cat.Text = "Del"
        Me.del_cat.UseVisualStyleBackColor = True
        Me.del_cat.Visible = False
        AddHandler Me.del_cat.Click, AddressOf Me.Del_catClick
        '
        'nuova_cat
        '
        Me.nuova_cat.Location = New System.Drawing.Point(6, 171)
        Me.nuova_cat.Name = "nuova_cat"
        Me.nuova_cat.Size = New System.Drawing.Size(103, 20)
        Me.nuova_cat.TabIndex = 5
        Me.nuova_cat.Visible = False
        '
        'add_cat
        '
        Me.add_cat.Location = New System.Drawing.Point(6, 193)
        Me.add_cat.Name = "add_cat"
        Me.add_cat.Size = New System.Drawing.Size(50, 21)
        Me.add_cat.TabIndex = 30
        Me.add_cat.Text = "Add"
        Me.add_cat.UseVisualStyleBackColor = True
        Me.add_cat.Visible = False
        AddHandler Me.add_cat.Click, AddressOf Me.Add_catClick
        '
        'iconlist
        '
        Me.iconlist.ImageStream = CType(resources.GetObject("iconlist.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iconlist.TransparentColor = System.Drawing.Color.Transparent
        Me.iconlist.Images.SetKeyName(0, "I0.jpg")
        Me.iconlist.Images.SetKeyName(1, "I1.jpg")
        Me.iconlist.Images.SetKeyName(2, "I2.jpg")
        Me.iconlist.Images.SetKeyName(3, "I3.jpg")
        Me.iconlist.Images.SetKeyName(4, "I4.jpg")
        Me.iconlist.Images.SetKeyName(5, "V0.jpg")
        Me.iconlist.Images.SetKeyName(6, "V1.jpg")
        Me.iconlist.Images.SetKeyName(7, "V2.jpg")
        Me.iconlist.Images.SetKeyName(8, "V3.jpg")
        Me.iconlist.Images.SetKeyName(9, "V4.jpg")
        Me.iconlist.Images.SetKeyName(10, "V5.jpg")
        Me.iconlist.Images.SetKeyName(11, "V7.jpg")
        Me.iconlist.Images.SetKeyName(12, "V8.JPG")
        '
        'Logistic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 530)
        Me.Controls.Add(Me.logistica)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Logistic"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Single Player Creator - Barrack"
        Me.logistica.ResumeLayout(False)
        Me.logistica.PerformLayout()
        CType(Me.portrait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pannello3.ResumeLayout(False)
        Me.pannello3.PerformLayout()
        Me.variazioni.ResumeLayout(False)
        Me.variazioni.PerformLayout()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pannello1.ResumeLayout(False)
        Me.pannello1.PerformLayout()
        Me.pannello2.ResumeLayout(False)
        Me.pannello2.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Private sold_equip As System.Windows.Forms.TextBox
    Private ren_squad As System.Windows.Forms.Button
    Private del_sold As System.Windows.Forms.Button
    Private new_sold As System.Windows.Forms.Button
    Public portrait As System.Windows.Forms.PictureBox
    Private tipol As System.Windows.Forms.Label
    Public allinea As System.Windows.Forms.Button
    Private tot_onboard As System.Windows.Forms.Label
    Private tipo_veic As System.Windows.Forms.ComboBox
    Private tot As System.Windows.Forms.Label
    Private trucks As System.Windows.Forms.Label
    Private elenco_truppe As System.Windows.Forms.ListBox
    Private salva_veicolo As System.Windows.Forms.Button
    Private cambia_annulla As System.Windows.Forms.Button
    Private valore As System.Windows.Forms.TextBox
    Private cambia As System.Windows.Forms.Button
    Private variazioni As System.Windows.Forms.GroupBox
    Private artiglieria As System.Windows.Forms.CheckBox
    Private aviazione As System.Windows.Forms.CheckBox
    Private fanteria As System.Windows.Forms.CheckBox
    Private motorizzato As System.Windows.Forms.CheckBox
    Private meccanizzato As System.Windows.Forms.CheckBox
    Private corazzato As System.Windows.Forms.CheckBox
    Private mass As System.Windows.Forms.Label
    Public iconlist As System.Windows.Forms.ImageList
    Private box As System.Windows.Forms.ListBox
    Private pictureBox1 As System.Windows.Forms.PictureBox
    Private list_onboard As System.Windows.Forms.ListBox
    Private truck As System.Windows.Forms.TextBox
    Private mimetic2 As System.Windows.Forms.TextBox
    Private mimetic1 As System.Windows.Forms.TextBox
    Private label8 As System.Windows.Forms.Label
    Private label5 As System.Windows.Forms.Label
    Private label6 As System.Windows.Forms.Label
    Private pannello3 As System.Windows.Forms.Panel
    Private oggetti As System.Windows.Forms.TextBox
    Private add_ogg As System.Windows.Forms.Button
    Private save_sold As System.Windows.Forms.Button
    Private del_ogg As System.Windows.Forms.Button
    Private change_ogg As System.Windows.Forms.Button
    Private del_sq As System.Windows.Forms.Button
    Private manage As System.Windows.Forms.Label
    Private add_memb As System.Windows.Forms.Button
    Private save_memb As System.Windows.Forms.Button
    Private del_memb As System.Windows.Forms.Button
    Private add_cmd As System.Windows.Forms.Button
    Private crea_sq As System.Windows.Forms.Button
    Private nuova_cat As System.Windows.Forms.TextBox
    Private save_cat As System.Windows.Forms.Button
    Private label4 As System.Windows.Forms.Label
    Private tipi As System.Windows.Forms.ListBox
    Private add_cat As System.Windows.Forms.Button
    Private del_cat As System.Windows.Forms.Button
    Private label3 As System.Windows.Forms.Label
    Private categories As System.Windows.Forms.ListBox
    Private pannello2 As System.Windows.Forms.Panel
    Private pannello1 As System.Windows.Forms.Panel
    Public al As System.Windows.Forms.TextBox
    Public dal As System.Windows.Forms.TextBox
    Public label1 As System.Windows.Forms.Label
    Public label2 As System.Windows.Forms.Label
    Private breedpath As System.Windows.Forms.Label
    Private elenco As System.Windows.Forms.Label
    Private script As System.Windows.Forms.TextBox
    Private soldato As System.Windows.Forms.TextBox
    Private inventario As System.Windows.Forms.ListBox
    Private soldiers As System.Windows.Forms.ListBox
    Private nazioni As System.Windows.Forms.ComboBox
    Public logistica As System.Windows.Forms.GroupBox
End Class
