Partial Friend Class frmSettings
	Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on the Dispose() path. When disposing is False, the
        ' call comes from the finalizer, and other managed objects must not be touched.
        If disposing Then
            ' components stays Nothing when the form holds no designer component that needs
            ' disposal, so this check avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether disposing is True or False, so the form's own handle and
        ' resources are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Private import_map As System.Windows.Forms.Button
    Private clone_mod As System.Windows.Forms.Button
    ''' <summary>
    ''' Public controls can be read and set from outside this form. Renaming them or narrowing their
    ''' access breaks those references.
    ''' </summary>
    Public checkBox1 As System.Windows.Forms.CheckBox
    Private label6 As System.Windows.Forms.Label
    Public CaptureTimeAI As System.Windows.Forms.TextBox
    Public obj_flag As System.Windows.Forms.CheckBox
    Private label3 As System.Windows.Forms.Label
    Public CaptureTimeUman As System.Windows.Forms.TextBox
    Private esci As System.Windows.Forms.Button
    Private chiudi As System.Windows.Forms.Button
    Private del_mod As System.Windows.Forms.Button
    Private scan_mods As System.Windows.Forms.Button
    Private label23 As System.Windows.Forms.Label
    Private label21 As System.Windows.Forms.Label
    Private save_depl As System.Windows.Forms.Button
    Private cancella As System.Windows.Forms.Button
    Private imageList1 As System.Windows.Forms.ImageList
    Private label20 As System.Windows.Forms.Label
    Private groupBox3 As System.Windows.Forms.GroupBox
    Private label19 As System.Windows.Forms.Label
    Private aggiungi As System.Windows.Forms.Button
    Private rimuovi As System.Windows.Forms.Button
    Private salva As System.Windows.Forms.Button
    Private label8 As System.Windows.Forms.Label
    Private label14 As System.Windows.Forms.Label
    Private factories As System.Windows.Forms.CheckBox
    Private groupBox2 As System.Windows.Forms.GroupBox
    Public fuelreserve As System.Windows.Forms.NumericUpDown
    Public productionpoints As System.Windows.Forms.NumericUpDown
    Public chkFogofWar As System.Windows.Forms.CheckBox
    Private label37 As System.Windows.Forms.Label
    Private label38 As System.Windows.Forms.Label
    Private lblFolderFow As System.Windows.Forms.Label
    Private btnFolderFow As System.Windows.Forms.Button

    ' Variabili ODB e dislocator
    Private datamap As String

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
		Me.btnFolderFow = New System.Windows.Forms.Button()
		Me.txtFolderFow = New System.Windows.Forms.TextBox()
		Me.lblFolderFow = New System.Windows.Forms.Label()
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.checkBox1 = New System.Windows.Forms.CheckBox()
		Me.obj_flag = New System.Windows.Forms.CheckBox()
		Me.CaptureTimeAI = New System.Windows.Forms.TextBox()
		Me.label6 = New System.Windows.Forms.Label()
		Me.CaptureTimeUman = New System.Windows.Forms.TextBox()
		Me.label3 = New System.Windows.Forms.Label()
		Me.chkFogofWar = New System.Windows.Forms.CheckBox()
		Me.vehicles = New System.Windows.Forms.Button()
		Me.productionpoints = New System.Windows.Forms.NumericUpDown()
		Me.squads = New System.Windows.Forms.Button()
		Me.fuelreserve = New System.Windows.Forms.NumericUpDown()
		Me.soldiers = New System.Windows.Forms.Button()
		Me.label38 = New System.Windows.Forms.Label()
		Me.label37 = New System.Windows.Forms.Label()
		Me.groupBox2 = New System.Windows.Forms.GroupBox()
		Me.insegna = New System.Windows.Forms.TextBox()
		Me.odb = New System.Windows.Forms.ListBox()
		Me.salva = New System.Windows.Forms.Button()
		Me.forza = New System.Windows.Forms.NumericUpDown()
		Me.rimuovi = New System.Windows.Forms.Button()
		Me.cancella = New System.Windows.Forms.Button()
		Me.aggiungi = New System.Windows.Forms.Button()
		Me.factories = New System.Windows.Forms.CheckBox()
		Me.medicines = New System.Windows.Forms.CheckBox()
		Me.spare = New System.Windows.Forms.CheckBox()
		Me.mines = New System.Windows.Forms.CheckBox()
		Me.air = New System.Windows.Forms.CheckBox()
		Me.art = New System.Windows.Forms.CheckBox()
		Me.oil = New System.Windows.Forms.CheckBox()
		Me.regioni = New System.Windows.Forms.ListBox()
		Me.max_truppe = New System.Windows.Forms.Label()
		Me.label14 = New System.Windows.Forms.Label()
		Me.fazione = New System.Windows.Forms.Label()
		Me.label20 = New System.Windows.Forms.Label()
		Me.label19 = New System.Windows.Forms.Label()
		Me.label21 = New System.Windows.Forms.Label()
		Me.label8 = New System.Windows.Forms.Label()
		Me.tipo = New System.Windows.Forms.ComboBox()
		Me.reparto = New System.Windows.Forms.ComboBox()
		Me.nazioni = New System.Windows.Forms.ComboBox()
		Me.folderBrowser = New System.Windows.Forms.FolderBrowserDialog()
		Me.groupBox3 = New System.Windows.Forms.GroupBox()
		Me.etichetta = New System.Windows.Forms.Label()
		Me.randgen = New System.Windows.Forms.CheckBox()
		Me.pannello_odb = New System.Windows.Forms.Panel()
		Me.progressBar1 = New System.Windows.Forms.ProgressBar()
		Me.gruppo_tattico = New System.Windows.Forms.ListBox()
		Me.odb_reparto = New System.Windows.Forms.Label()
		Me.odb_terrirorio = New System.Windows.Forms.Label()
		Me.odb_nazione = New System.Windows.Forms.Label()
		Me.odb_fazione = New System.Windows.Forms.Label()
		Me.resetoob = New System.Windows.Forms.CheckBox()
		Me.save_depl = New System.Windows.Forms.Button()
		Me.dislocamenti = New System.Windows.Forms.TreeView()
		Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
		Me.mod_panel = New System.Windows.Forms.Panel()
		Me.import_map = New System.Windows.Forms.Button()
		Me.clone_mod = New System.Windows.Forms.Button()
		Me.esci = New System.Windows.Forms.Button()
		Me.chiudi = New System.Windows.Forms.Button()
		Me.del_mod = New System.Windows.Forms.Button()
		Me.mods_list = New System.Windows.Forms.ComboBox()
		Me.scan_mods = New System.Windows.Forms.Button()
		Me.label23 = New System.Windows.Forms.Label()
		Me.groupBox1.SuspendLayout()
		CType(Me.productionpoints, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.fuelreserve, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBox2.SuspendLayout()
		CType(Me.forza, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBox3.SuspendLayout()
		Me.pannello_odb.SuspendLayout()
		Me.mod_panel.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnFolderFow
		'
		Me.btnFolderFow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnFolderFow.Location = New System.Drawing.Point(462, 8)
		Me.btnFolderFow.Name = "btnFolderFow"
		Me.btnFolderFow.Size = New System.Drawing.Size(39, 20)
		Me.btnFolderFow.TabIndex = 14
		Me.btnFolderFow.Text = "..."
		Me.btnFolderFow.UseVisualStyleBackColor = True
		AddHandler Me.btnFolderFow.Click, AddressOf Me.BtnFolderFowClick
		'
		'txtFolderFow
		'
		Me.txtFolderFow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtFolderFow.Location = New System.Drawing.Point(84, 9)
		Me.txtFolderFow.Name = "txtFolderFow"
		Me.txtFolderFow.Size = New System.Drawing.Size(372, 20)
		Me.txtFolderFow.TabIndex = 13
		'
		'lblFolderFow
		'
		Me.lblFolderFow.AutoSize = True
		Me.lblFolderFow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFolderFow.Location = New System.Drawing.Point(12, 13)
		Me.lblFolderFow.Name = "lblFolderFow"
		Me.lblFolderFow.Size = New System.Drawing.Size(66, 13)
		Me.lblFolderFow.TabIndex = 12
		Me.lblFolderFow.Text = "MoW Path"
		'
		'groupBox1
		'
		Me.groupBox1.Controls.Add(Me.checkBox1)
		Me.groupBox1.Controls.Add(Me.obj_flag)
		Me.groupBox1.Controls.Add(Me.CaptureTimeAI)
		Me.groupBox1.Controls.Add(Me.label6)
		Me.groupBox1.Controls.Add(Me.CaptureTimeUman)
		Me.groupBox1.Controls.Add(Me.label3)
		Me.groupBox1.Controls.Add(Me.chkFogofWar)
		Me.groupBox1.Controls.Add(Me.vehicles)
		Me.groupBox1.Controls.Add(Me.productionpoints)
		Me.groupBox1.Controls.Add(Me.squads)
		Me.groupBox1.Controls.Add(Me.fuelreserve)
		Me.groupBox1.Controls.Add(Me.soldiers)
		Me.groupBox1.Controls.Add(Me.label38)
		Me.groupBox1.Controls.Add(Me.label37)
		Me.groupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.groupBox1.Location = New System.Drawing.Point(12, 44)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(488, 102)
		Me.groupBox1.TabIndex = 24
		Me.groupBox1.TabStop = False
		'
		'checkBox1
		'
		Me.checkBox1.AutoSize = True
		Me.checkBox1.Location = New System.Drawing.Point(235, 74)
		Me.checkBox1.Name = "checkBox1"
		Me.checkBox1.Size = New System.Drawing.Size(95, 17)
		Me.checkBox1.TabIndex = 31
		Me.checkBox1.Text = "AI activated"
		Me.checkBox1.UseVisualStyleBackColor = True
		AddHandler Me.checkBox1.CheckedChanged, AddressOf Me.CheckBox1CheckedChanged
		'
		'obj_flag
		'
		Me.obj_flag.AutoSize = True
		Me.obj_flag.Checked = True
		Me.obj_flag.CheckState = System.Windows.Forms.CheckState.Checked
		Me.obj_flag.Location = New System.Drawing.Point(235, 47)
		Me.obj_flag.Name = "obj_flag"
		Me.obj_flag.Size = New System.Drawing.Size(148, 17)
		Me.obj_flag.TabIndex = 31
		Me.obj_flag.Text = "Objective Flag visible"
		Me.obj_flag.UseVisualStyleBackColor = True
		'
		'CaptureTimeAI
		'
		Me.CaptureTimeAI.Location = New System.Drawing.Point(9, 72)
		Me.CaptureTimeAI.Name = "CaptureTimeAI"
		Me.CaptureTimeAI.Size = New System.Drawing.Size(25, 20)
		Me.CaptureTimeAI.TabIndex = 30
		AddHandler Me.CaptureTimeAI.TextChanged, AddressOf Me.CaptureTimeAITextChanged
		'
		'label6
		'
		Me.label6.AutoSize = True
		Me.label6.Location = New System.Drawing.Point(40, 75)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(175, 13)
		Me.label6.TabIndex = 29
		Me.label6.Text = "Capture Time Computer (sec.)"
		'
		'CaptureTimeUman
		'
		Me.CaptureTimeUman.Location = New System.Drawing.Point(9, 21)
		Me.CaptureTimeUman.Name = "CaptureTimeUman"
		Me.CaptureTimeUman.Size = New System.Drawing.Size(25, 20)
		Me.CaptureTimeUman.TabIndex = 27
		AddHandler Me.CaptureTimeUman.TextChanged, AddressOf Me.CaptureTimeUmanTextChanged
		'
		'label3
		'
		Me.label3.AutoSize = True
		Me.label3.Location = New System.Drawing.Point(40, 24)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(161, 13)
		Me.label3.TabIndex = 28
		Me.label3.Text = "Capture Time Human (sec.)"
		'
		'chkFogofWar
		'
		Me.chkFogofWar.AutoSize = True
		Me.chkFogofWar.Checked = True
		Me.chkFogofWar.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkFogofWar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkFogofWar.Location = New System.Drawing.Point(235, 21)
		Me.chkFogofWar.Name = "chkFogofWar"
		Me.chkFogofWar.Size = New System.Drawing.Size(102, 17)
		Me.chkFogofWar.TabIndex = 22
		Me.chkFogofWar.Text = "Real Visibility"
		Me.chkFogofWar.UseVisualStyleBackColor = True
		'
		'vehicles
		'
		Me.vehicles.Enabled = False
		Me.vehicles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.vehicles.Location = New System.Drawing.Point(418, 69)
		Me.vehicles.Name = "vehicles"
		Me.vehicles.Size = New System.Drawing.Size(64, 22)
		Me.vehicles.TabIndex = 0
		Me.vehicles.Text = "Vehicles"
		Me.vehicles.UseVisualStyleBackColor = True
		AddHandler Me.vehicles.Click, AddressOf Me.VehiclesClick
		'
		'productionpoints
		'
		Me.productionpoints.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.productionpoints.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.productionpoints.Location = New System.Drawing.Point(303, 188)
		Me.productionpoints.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
		Me.productionpoints.Name = "productionpoints"
		Me.productionpoints.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.productionpoints.Size = New System.Drawing.Size(47, 20)
		Me.productionpoints.TabIndex = 25
		Me.productionpoints.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'squads
		'
		Me.squads.Enabled = False
		Me.squads.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.squads.Location = New System.Drawing.Point(418, 42)
		Me.squads.Name = "squads"
		Me.squads.Size = New System.Drawing.Size(64, 22)
		Me.squads.TabIndex = 0
		Me.squads.Text = "Squads"
		Me.squads.UseVisualStyleBackColor = True
		AddHandler Me.squads.Click, AddressOf Me.SquadsClick
		'
		'fuelreserve
		'
		Me.fuelreserve.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fuelreserve.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.fuelreserve.Location = New System.Drawing.Point(235, 188)
		Me.fuelreserve.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
		Me.fuelreserve.Name = "fuelreserve"
		Me.fuelreserve.Size = New System.Drawing.Size(47, 20)
		Me.fuelreserve.TabIndex = 25
		Me.fuelreserve.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'soldiers
		'
		Me.soldiers.Enabled = False
		Me.soldiers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.soldiers.Location = New System.Drawing.Point(418, 16)
		Me.soldiers.Name = "soldiers"
		Me.soldiers.Size = New System.Drawing.Size(64, 22)
		Me.soldiers.TabIndex = 0
		Me.soldiers.Text = "Soldiers"
		Me.soldiers.UseVisualStyleBackColor = True
		AddHandler Me.soldiers.Click, AddressOf Me.SoldiersClick
		'
		'label38
		'
		Me.label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label38.Location = New System.Drawing.Point(356, 188)
		Me.label38.Name = "label38"
		Me.label38.Size = New System.Drawing.Size(110, 20)
		Me.label38.TabIndex = 23
		Me.label38.Text = "Production Points"
		Me.label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'label37
		'
		Me.label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label37.Location = New System.Drawing.Point(138, 188)
		Me.label37.Name = "label37"
		Me.label37.Size = New System.Drawing.Size(91, 20)
		Me.label37.TabIndex = 23
		Me.label37.Text = "Fuel Reserve"
		Me.label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'groupBox2
		'
		Me.groupBox2.Controls.Add(Me.insegna)
		Me.groupBox2.Controls.Add(Me.odb)
		Me.groupBox2.Controls.Add(Me.salva)
		Me.groupBox2.Controls.Add(Me.forza)
		Me.groupBox2.Controls.Add(Me.rimuovi)
		Me.groupBox2.Controls.Add(Me.cancella)
		Me.groupBox2.Controls.Add(Me.aggiungi)
		Me.groupBox2.Controls.Add(Me.factories)
		Me.groupBox2.Controls.Add(Me.medicines)
		Me.groupBox2.Controls.Add(Me.spare)
		Me.groupBox2.Controls.Add(Me.mines)
		Me.groupBox2.Controls.Add(Me.air)
		Me.groupBox2.Controls.Add(Me.art)
		Me.groupBox2.Controls.Add(Me.oil)
		Me.groupBox2.Controls.Add(Me.regioni)
		Me.groupBox2.Controls.Add(Me.max_truppe)
		Me.groupBox2.Controls.Add(Me.label14)
		Me.groupBox2.Controls.Add(Me.fazione)
		Me.groupBox2.Controls.Add(Me.label20)
		Me.groupBox2.Controls.Add(Me.label19)
		Me.groupBox2.Controls.Add(Me.label21)
		Me.groupBox2.Controls.Add(Me.label8)
		Me.groupBox2.Controls.Add(Me.tipo)
		Me.groupBox2.Controls.Add(Me.reparto)
		Me.groupBox2.Controls.Add(Me.nazioni)
		Me.groupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.groupBox2.Location = New System.Drawing.Point(21, 371)
		Me.groupBox2.Name = "groupBox2"
		Me.groupBox2.Size = New System.Drawing.Size(586, 208)
		Me.groupBox2.TabIndex = 26
		Me.groupBox2.TabStop = False
		Me.groupBox2.Text = " Economy \ Deployment "
		'
		'insegna
		'
		Me.insegna.Location = New System.Drawing.Point(250, 79)
		Me.insegna.Name = "insegna"
		Me.insegna.Size = New System.Drawing.Size(153, 20)
		Me.insegna.TabIndex = 26
		Me.insegna.Visible = False
		'
		'odb
		'
		Me.odb.FormattingEnabled = True
		Me.odb.Location = New System.Drawing.Point(250, 101)
		Me.odb.Name = "odb"
		Me.odb.Size = New System.Drawing.Size(324, 69)
		Me.odb.TabIndex = 14
		'
		'salva
		'
		Me.salva.Location = New System.Drawing.Point(494, 173)
		Me.salva.Name = "salva"
		Me.salva.Size = New System.Drawing.Size(80, 22)
		Me.salva.TabIndex = 11
		Me.salva.Text = "Deployed"
		Me.salva.UseVisualStyleBackColor = True
		AddHandler Me.salva.Click, AddressOf Me.SalvaClick
		'
		'forza
		'
		Me.forza.Enabled = False
		Me.forza.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.forza.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.forza.Location = New System.Drawing.Point(250, 33)
		Me.forza.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.forza.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.forza.Name = "forza"
		Me.forza.Size = New System.Drawing.Size(37, 20)
		Me.forza.TabIndex = 25
		Me.forza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.forza.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'rimuovi
		'
		Me.rimuovi.Location = New System.Drawing.Point(408, 173)
		Me.rimuovi.Name = "rimuovi"
		Me.rimuovi.Size = New System.Drawing.Size(80, 22)
		Me.rimuovi.TabIndex = 13
		Me.rimuovi.Text = "Discharged"
		Me.rimuovi.UseVisualStyleBackColor = True
		AddHandler Me.rimuovi.Click, AddressOf Me.RimuoviClick
		'
		'cancella
		'
		Me.cancella.Location = New System.Drawing.Point(310, 173)
		Me.cancella.Name = "cancella"
		Me.cancella.Size = New System.Drawing.Size(54, 22)
		Me.cancella.TabIndex = 13
		Me.cancella.Text = "Cancel"
		Me.cancella.UseVisualStyleBackColor = True
		AddHandler Me.cancella.Click, AddressOf Me.CancellaClick
		'
		'aggiungi
		'
		Me.aggiungi.Location = New System.Drawing.Point(250, 173)
		Me.aggiungi.Name = "aggiungi"
		Me.aggiungi.Size = New System.Drawing.Size(54, 22)
		Me.aggiungi.TabIndex = 13
		Me.aggiungi.Text = "Add"
		Me.aggiungi.UseVisualStyleBackColor = True
		AddHandler Me.aggiungi.Click, AddressOf Me.AggiungiClick
		'
		'factories
		'
		Me.factories.BackColor = System.Drawing.Color.Thistle
		Me.factories.Location = New System.Drawing.Point(146, 174)
		Me.factories.Name = "factories"
		Me.factories.Size = New System.Drawing.Size(85, 18)
		Me.factories.TabIndex = 10
		Me.factories.Text = "Factories"
		Me.factories.UseVisualStyleBackColor = False
		'
		'medicines
		'
		Me.medicines.BackColor = System.Drawing.Color.Red
		Me.medicines.Location = New System.Drawing.Point(146, 150)
		Me.medicines.Name = "medicines"
		Me.medicines.Size = New System.Drawing.Size(85, 18)
		Me.medicines.TabIndex = 10
		Me.medicines.Text = "Medicines"
		Me.medicines.UseVisualStyleBackColor = False
		'
		'spare
		'
		Me.spare.BackColor = System.Drawing.Color.LightSteelBlue
		Me.spare.Location = New System.Drawing.Point(146, 126)
		Me.spare.Name = "spare"
		Me.spare.Size = New System.Drawing.Size(85, 18)
		Me.spare.TabIndex = 10
		Me.spare.Text = "Spare"
		Me.spare.UseVisualStyleBackColor = False
		'
		'mines
		'
		Me.mines.BackColor = System.Drawing.Color.Lime
		Me.mines.Location = New System.Drawing.Point(146, 102)
		Me.mines.Name = "mines"
		Me.mines.Size = New System.Drawing.Size(85, 18)
		Me.mines.TabIndex = 10
		Me.mines.Text = "Mines"
		Me.mines.UseVisualStyleBackColor = False
		'
		'air
		'
		Me.air.BackColor = System.Drawing.SystemColors.ButtonFace
		Me.air.Location = New System.Drawing.Point(502, 54)
		Me.air.Name = "air"
		Me.air.Size = New System.Drawing.Size(78, 21)
		Me.air.TabIndex = 10
		Me.air.Text = "Air Supp."
		Me.air.UseVisualStyleBackColor = False
		'
		'art
		'
		Me.art.BackColor = System.Drawing.SystemColors.ButtonFace
		Me.art.Location = New System.Drawing.Point(422, 54)
		Me.art.Name = "art"
		Me.art.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.art.Size = New System.Drawing.Size(79, 21)
		Me.art.TabIndex = 10
		Me.art.Text = "Art.Supp."
		Me.art.UseVisualStyleBackColor = False
		'
		'oil
		'
		Me.oil.BackColor = System.Drawing.Color.DarkOrange
		Me.oil.Location = New System.Drawing.Point(146, 78)
		Me.oil.Name = "oil"
		Me.oil.Size = New System.Drawing.Size(85, 18)
		Me.oil.TabIndex = 10
		Me.oil.Text = "Oil"
		Me.oil.UseVisualStyleBackColor = False
		'
		'regioni
		'
		Me.regioni.FormattingEnabled = True
		Me.regioni.Location = New System.Drawing.Point(6, 75)
		Me.regioni.Name = "regioni"
		Me.regioni.Size = New System.Drawing.Size(130, 121)
		Me.regioni.Sorted = True
		Me.regioni.TabIndex = 9
		AddHandler Me.regioni.SelectedIndexChanged, AddressOf Me.RegioniSelectedIndexChanged
		'
		'max_truppe
		'
		Me.max_truppe.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.max_truppe.Location = New System.Drawing.Point(409, 81)
		Me.max_truppe.Name = "max_truppe"
		Me.max_truppe.Size = New System.Drawing.Size(165, 19)
		Me.max_truppe.TabIndex = 8
		Me.max_truppe.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'label14
		'
		Me.label14.Location = New System.Drawing.Point(6, 60)
		Me.label14.Name = "label14"
		Me.label14.Size = New System.Drawing.Size(56, 15)
		Me.label14.TabIndex = 8
		Me.label14.Text = "Regions"
		'
		'fazione
		'
		Me.fazione.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.fazione.Location = New System.Drawing.Point(68, 40)
		Me.fazione.Name = "fazione"
		Me.fazione.Size = New System.Drawing.Size(163, 21)
		Me.fazione.TabIndex = 7
		Me.fazione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'label20
		'
		Me.label20.Location = New System.Drawing.Point(424, 17)
		Me.label20.Name = "label20"
		Me.label20.Size = New System.Drawing.Size(56, 14)
		Me.label20.TabIndex = 7
		Me.label20.Text = "Type"
		'
		'label19
		'
		Me.label19.Location = New System.Drawing.Point(294, 17)
		Me.label19.Name = "label19"
		Me.label19.Size = New System.Drawing.Size(56, 14)
		Me.label19.TabIndex = 7
		Me.label19.Text = "Force"
		'
		'label21
		'
		Me.label21.Location = New System.Drawing.Point(250, 62)
		Me.label21.Name = "label21"
		Me.label21.Size = New System.Drawing.Size(56, 15)
		Me.label21.TabIndex = 7
		Me.label21.Text = "Name"
		Me.label21.Visible = False
		'
		'label8
		'
		Me.label8.Location = New System.Drawing.Point(6, 20)
		Me.label8.Name = "label8"
		Me.label8.Size = New System.Drawing.Size(56, 20)
		Me.label8.TabIndex = 7
		Me.label8.Text = "Nations"
		'
		'tipo
		'
		Me.tipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.tipo.FormattingEnabled = True
		Me.tipo.Location = New System.Drawing.Point(421, 32)
		Me.tipo.Name = "tipo"
		Me.tipo.Size = New System.Drawing.Size(153, 21)
		Me.tipo.TabIndex = 6
		'
		'reparto
		'
		Me.reparto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.reparto.FormattingEnabled = True
		Me.reparto.Location = New System.Drawing.Point(292, 32)
		Me.reparto.Name = "reparto"
		Me.reparto.Size = New System.Drawing.Size(123, 21)
		Me.reparto.TabIndex = 6
		'
		'nazioni
		'
		Me.nazioni.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.nazioni.FormattingEnabled = True
		Me.nazioni.Location = New System.Drawing.Point(68, 17)
		Me.nazioni.Name = "nazioni"
		Me.nazioni.Size = New System.Drawing.Size(163, 21)
		Me.nazioni.Sorted = True
		Me.nazioni.TabIndex = 6
		AddHandler Me.nazioni.SelectedIndexChanged, AddressOf Me.NazioniSelectedIndexChanged
		'
		'groupBox3
		'
		Me.groupBox3.Controls.Add(Me.etichetta)
		Me.groupBox3.Controls.Add(Me.randgen)
		Me.groupBox3.Controls.Add(Me.pannello_odb)
		Me.groupBox3.Controls.Add(Me.resetoob)
		Me.groupBox3.Controls.Add(Me.save_depl)
		Me.groupBox3.Controls.Add(Me.dislocamenti)
		Me.groupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.groupBox3.Location = New System.Drawing.Point(644, 9)
		Me.groupBox3.Name = "groupBox3"
		Me.groupBox3.Size = New System.Drawing.Size(311, 509)
		Me.groupBox3.TabIndex = 27
		Me.groupBox3.TabStop = False
		Me.groupBox3.Text = " Order of Battle (OofB) "
		'
		'etichetta
		'
		Me.etichetta.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.etichetta.Location = New System.Drawing.Point(6, 409)
		Me.etichetta.Name = "etichetta"
		Me.etichetta.Size = New System.Drawing.Size(298, 19)
		Me.etichetta.TabIndex = 31
		Me.etichetta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'randgen
		'
		Me.randgen.Location = New System.Drawing.Point(165, 362)
		Me.randgen.Name = "randgen"
		Me.randgen.Size = New System.Drawing.Size(138, 17)
		Me.randgen.TabIndex = 2
		Me.randgen.Text = "Random Generation"
		Me.randgen.UseVisualStyleBackColor = True
		'
		'pannello_odb
		'
		Me.pannello_odb.BackColor = System.Drawing.Color.LightSteelBlue
		Me.pannello_odb.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pannello_odb.Controls.Add(Me.progressBar1)
		Me.pannello_odb.Controls.Add(Me.gruppo_tattico)
		Me.pannello_odb.Controls.Add(Me.odb_reparto)
		Me.pannello_odb.Controls.Add(Me.odb_terrirorio)
		Me.pannello_odb.Controls.Add(Me.odb_nazione)
		Me.pannello_odb.Controls.Add(Me.odb_fazione)
		Me.pannello_odb.Location = New System.Drawing.Point(7, 408)
		Me.pannello_odb.Name = "pannello_odb"
		Me.pannello_odb.Size = New System.Drawing.Size(299, 95)
		Me.pannello_odb.TabIndex = 28
		Me.pannello_odb.Visible = False
		'
		'progressBar1
		'
		Me.progressBar1.Location = New System.Drawing.Point(-1, 81)
		Me.progressBar1.Name = "progressBar1"
		Me.progressBar1.Size = New System.Drawing.Size(296, 10)
		Me.progressBar1.TabIndex = 29
		'
		'gruppo_tattico
		'
		Me.gruppo_tattico.FormattingEnabled = True
		Me.gruppo_tattico.Location = New System.Drawing.Point(-3, 22)
		Me.gruppo_tattico.Name = "gruppo_tattico"
		Me.gruppo_tattico.Size = New System.Drawing.Size(298, 69)
		Me.gruppo_tattico.TabIndex = 30
		'
		'odb_reparto
		'
		Me.odb_reparto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.odb_reparto.Location = New System.Drawing.Point(3, 60)
		Me.odb_reparto.Name = "odb_reparto"
		Me.odb_reparto.Size = New System.Drawing.Size(289, 18)
		Me.odb_reparto.TabIndex = 0
		Me.odb_reparto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'odb_terrirorio
		'
		Me.odb_terrirorio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.odb_terrirorio.Location = New System.Drawing.Point(3, 42)
		Me.odb_terrirorio.Name = "odb_terrirorio"
		Me.odb_terrirorio.Size = New System.Drawing.Size(289, 18)
		Me.odb_terrirorio.TabIndex = 0
		Me.odb_terrirorio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'odb_nazione
		'
		Me.odb_nazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.odb_nazione.Location = New System.Drawing.Point(3, 24)
		Me.odb_nazione.Name = "odb_nazione"
		Me.odb_nazione.Size = New System.Drawing.Size(289, 18)
		Me.odb_nazione.TabIndex = 0
		Me.odb_nazione.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'odb_fazione
		'
		Me.odb_fazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.odb_fazione.Location = New System.Drawing.Point(3, 6)
		Me.odb_fazione.Name = "odb_fazione"
		Me.odb_fazione.Size = New System.Drawing.Size(289, 18)
		Me.odb_fazione.TabIndex = 0
		Me.odb_fazione.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'resetoob
		'
		Me.resetoob.Location = New System.Drawing.Point(7, 362)
		Me.resetoob.Name = "resetoob"
		Me.resetoob.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.resetoob.Size = New System.Drawing.Size(147, 17)
		Me.resetoob.TabIndex = 1
		Me.resetoob.Text = "Reset Order of Battle"
		Me.resetoob.UseVisualStyleBackColor = True
		'
		'save_depl
		'
		Me.save_depl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.save_depl.Location = New System.Drawing.Point(228, 381)
		Me.save_depl.Name = "save_depl"
		Me.save_depl.Size = New System.Drawing.Size(76, 22)
		Me.save_depl.TabIndex = 0
		Me.save_depl.Text = "Save OofB"
		Me.save_depl.UseVisualStyleBackColor = True
		AddHandler Me.save_depl.MouseDown, AddressOf Me.Save_deplMouseDown
		'
		'dislocamenti
		'
		Me.dislocamenti.ImageIndex = 0
		Me.dislocamenti.ImageList = Me.imageList1
		Me.dislocamenti.Location = New System.Drawing.Point(6, 19)
		Me.dislocamenti.Name = "dislocamenti"
		Me.dislocamenti.SelectedImageIndex = 0
		Me.dislocamenti.ShowNodeToolTips = True
		Me.dislocamenti.Size = New System.Drawing.Size(299, 337)
		Me.dislocamenti.StateImageList = Me.imageList1
		Me.dislocamenti.TabIndex = 0
		AddHandler Me.dislocamenti.NodeMouseClick, AddressOf Me.DislocamentiNodeMouseClick
		'
		'imageList1
		'
		Me.imageList1.ImageStream = (CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer))
		Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
		Me.imageList1.Images.SetKeyName(0, "vuoto.jpg")
		Me.imageList1.Images.SetKeyName(1, "annientato")
		Me.imageList1.Images.SetKeyName(2, "1.flag")
		Me.imageList1.Images.SetKeyName(3, "2.flag")
		Me.imageList1.Images.SetKeyName(4, "3.flag")
		Me.imageList1.Images.SetKeyName(5, "brigadearmored")
		Me.imageList1.Images.SetKeyName(6, "battalionarmored")
		Me.imageList1.Images.SetKeyName(7, "companyarmored")
		Me.imageList1.Images.SetKeyName(8, "regimentarmored")
		Me.imageList1.Images.SetKeyName(9, "brigadeinfantry")
		Me.imageList1.Images.SetKeyName(10, "battalioninfantry")
		Me.imageList1.Images.SetKeyName(11, "companyinfantry")
		Me.imageList1.Images.SetKeyName(12, "regimentinfantry")
		Me.imageList1.Images.SetKeyName(13, "brigademechanized")
		Me.imageList1.Images.SetKeyName(14, "battalionmechanized")
		Me.imageList1.Images.SetKeyName(15, "companymechanized")
		Me.imageList1.Images.SetKeyName(16, "regimentmechanized")
		Me.imageList1.Images.SetKeyName(17, "brigademotorized")
		Me.imageList1.Images.SetKeyName(18, "battalionmotorized")
		Me.imageList1.Images.SetKeyName(19, "companymotorized")
		Me.imageList1.Images.SetKeyName(20, "regimentmotorized")
		'
		'openFileDialog
		'
		Me.openFileDialog.Filter = "File set|*.set"
		'
		'mod_panel
		'
		Me.mod_panel.Controls.Add(Me.import_map)
		Me.mod_panel.Controls.Add(Me.clone_mod)
		Me.mod_panel.Controls.Add(Me.esci)
		Me.mod_panel.Controls.Add(Me.chiudi)
		Me.mod_panel.Controls.Add(Me.del_mod)
		Me.mod_panel.Controls.Add(Me.mods_list)
		Me.mod_panel.Controls.Add(Me.scan_mods)
		Me.mod_panel.Controls.Add(Me.label23)
		Me.mod_panel.Location = New System.Drawing.Point(1, 152)
		Me.mod_panel.Name = "mod_panel"
		Me.mod_panel.Size = New System.Drawing.Size(499, 46)
		Me.mod_panel.TabIndex = 32
		Me.mod_panel.Visible = False
		'
		'import_map
		'
		Me.import_map.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.import_map.Location = New System.Drawing.Point(342, 1)
		Me.import_map.Name = "import_map"
		Me.import_map.Size = New System.Drawing.Size(81, 21)
		Me.import_map.TabIndex = 38
		Me.import_map.Text = "Import Map"
		Me.import_map.UseVisualStyleBackColor = True
		AddHandler Me.import_map.Click, AddressOf Me.Import_mapClick
		'
		'clone_mod
		'
		Me.clone_mod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.clone_mod.Location = New System.Drawing.Point(342, 22)
		Me.clone_mod.Name = "clone_mod"
		Me.clone_mod.Size = New System.Drawing.Size(81, 21)
		Me.clone_mod.TabIndex = 37
		Me.clone_mod.Text = "Clone Mod"
		Me.clone_mod.UseVisualStyleBackColor = True
		AddHandler Me.clone_mod.Click, AddressOf Me.Clone_modClick
		'
		'esci
		'
		Me.esci.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.esci.ForeColor = System.Drawing.Color.Red
		Me.esci.Location = New System.Drawing.Point(433, 22)
		Me.esci.Name = "esci"
		Me.esci.Size = New System.Drawing.Size(66, 21)
		Me.esci.TabIndex = 36
		Me.esci.Text = "Abort"
		Me.esci.UseVisualStyleBackColor = True
		AddHandler Me.esci.Click, AddressOf Me.EsciClick
		'
		'chiudi
		'
		Me.chiudi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chiudi.ForeColor = System.Drawing.Color.Green
		Me.chiudi.Location = New System.Drawing.Point(433, 1)
		Me.chiudi.Name = "chiudi"
		Me.chiudi.Size = New System.Drawing.Size(66, 21)
		Me.chiudi.TabIndex = 36
		Me.chiudi.Text = "Continue"
		Me.chiudi.UseVisualStyleBackColor = True
		AddHandler Me.chiudi.Click, AddressOf Me.ChiudiClick
		'
		'del_mod
		'
		Me.del_mod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.del_mod.Location = New System.Drawing.Point(261, 22)
		Me.del_mod.Name = "del_mod"
		Me.del_mod.Size = New System.Drawing.Size(81, 21)
		Me.del_mod.TabIndex = 35
		Me.del_mod.Text = "Delete Mod"
		Me.del_mod.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.del_mod.UseVisualStyleBackColor = True
		AddHandler Me.del_mod.Click, AddressOf Me.Del_modClick
		'
		'mods_list
		'
		Me.mods_list.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.mods_list.FormattingEnabled = True
		Me.mods_list.Location = New System.Drawing.Point(56, 12)
		Me.mods_list.Name = "mods_list"
		Me.mods_list.Size = New System.Drawing.Size(201, 21)
		Me.mods_list.TabIndex = 34
		AddHandler Me.mods_list.SelectedIndexChanged, AddressOf Me.Mods_listSelectedIndexChanged
		'
		'scan_mods
		'
		Me.scan_mods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.scan_mods.Location = New System.Drawing.Point(261, 1)
		Me.scan_mods.Name = "scan_mods"
		Me.scan_mods.Size = New System.Drawing.Size(81, 21)
		Me.scan_mods.TabIndex = 32
		Me.scan_mods.Text = "Scan\Edit"
		Me.scan_mods.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.scan_mods.UseVisualStyleBackColor = True
		AddHandler Me.scan_mods.Click, AddressOf Me.Scan_modsClick
		'
		'label23
		'
		Me.label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label23.Location = New System.Drawing.Point(11, 7)
		Me.label23.Name = "label23"
		Me.label23.Size = New System.Drawing.Size(47, 28)
		Me.label23.TabIndex = 33
		Me.label23.Text = "Added Mods"
		Me.label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'frmSettings
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(513, 213)
		Me.ControlBox = False
		Me.Controls.Add(Me.groupBox3)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.btnFolderFow)
		Me.Controls.Add(Me.txtFolderFow)
		Me.Controls.Add(Me.lblFolderFow)
		Me.Controls.Add(Me.groupBox2)
		Me.Controls.Add(Me.mod_panel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSettings"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Single Player Creator - Settings & MODS"
		AddHandler Me.Shown, AddressOf Me.FrmSettingsShown
		Me.groupBox1.ResumeLayout(False)
		Me.groupBox1.PerformLayout()
		CType(Me.productionpoints, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.fuelreserve, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBox2.ResumeLayout(False)
		Me.groupBox2.PerformLayout()
		CType(Me.forza, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBox3.ResumeLayout(False)
		Me.pannello_odb.ResumeLayout(False)
		Me.mod_panel.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
