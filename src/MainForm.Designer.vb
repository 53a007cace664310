Imports System.Threading

Partial Friend Class MainForm
	Inherits System.Windows.Forms.Form

	Public vehicletypes As New System.Collections.ArrayList()  'elenco generale interno dei veicoli del gioco (da file dati)
	Public _squadtypes As New System.Collections.ArrayList()   'elenco generale interno delle squadre del gioco (da file dati)
	''' <summary>
	''' One shared instance, because Random objects created close together get the same time-based
	''' seed and repeat values.
	''' </summary>
	Public rand As New Random()
	Public descrizione As New System.Collections.ArrayList()  'elenco descrizione terreno

	Dim canvas As New Microsoft.VisualBasic.PowerPacks.ShapeContainer()

	Dim percorsi As New System.Collections.ArrayList()

	''' <summary>
	''' Controls and their event handlers exist only after InitializeComponent runs.
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.simula = New System.Windows.Forms.SplitContainer()
        Me.panel4 = New System.Windows.Forms.Panel()
        Me.panel5 = New System.Windows.Forms.Panel()
        Me.coordinate = New System.Windows.Forms.Label()
        Me.supp_divisionale = New System.Windows.Forms.GroupBox()
        Me.div_supp_air = New System.Windows.Forms.CheckBox()
        Me.div_supp_art = New System.Windows.Forms.CheckBox()
        Me.div_supp_air_time = New System.Windows.Forms.TextBox()
        Me.div_supp_air_num = New System.Windows.Forms.TextBox()
        Me.div_supp_art_time = New System.Windows.Forms.TextBox()
        Me.div_supp_art_num = New System.Windows.Forms.TextBox()
        Me.pictureBox2 = New System.Windows.Forms.PictureBox()
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.icona = New System.Windows.Forms.PictureBox()
        Me.look_1 = New System.Windows.Forms.CheckBox()
        Me.simul = New System.Windows.Forms.Label()
        Me.look_0 = New System.Windows.Forms.CheckBox()
        Me.label16 = New System.Windows.Forms.Label()
        Me.sel_par = New System.Windows.Forms.RadioButton()
        Me.panel3 = New System.Windows.Forms.Panel()
        Me.se1 = New System.Windows.Forms.RadioButton()
        Me.so1 = New System.Windows.Forms.RadioButton()
        Me.left1 = New System.Windows.Forms.RadioButton()
        Me.ne1 = New System.Windows.Forms.RadioButton()
        Me.down1 = New System.Windows.Forms.RadioButton()
        Me.no1 = New System.Windows.Forms.RadioButton()
        Me.up1 = New System.Windows.Forms.RadioButton()
        Me.right1 = New System.Windows.Forms.RadioButton()
        Me.sel_inf = New System.Windows.Forms.RadioButton()
        Me.panel2 = New System.Windows.Forms.Panel()
        Me.se0 = New System.Windows.Forms.RadioButton()
        Me.so0 = New System.Windows.Forms.RadioButton()
        Me.ne0 = New System.Windows.Forms.RadioButton()
        Me.no0 = New System.Windows.Forms.RadioButton()
        Me.up0 = New System.Windows.Forms.RadioButton()
        Me.right0 = New System.Windows.Forms.RadioButton()
        Me.down0 = New System.Windows.Forms.RadioButton()
        Me.left0 = New System.Windows.Forms.RadioButton()
        Me.sel_armL = New System.Windows.Forms.RadioButton()
        Me.look1 = New System.Windows.Forms.Label()
        Me.sel_armM = New System.Windows.Forms.RadioButton()
        Me.carica = New System.Windows.Forms.Button()
        Me.sel_armH = New System.Windows.Forms.RadioButton()
        Me.fazione = New System.Windows.Forms.ComboBox()
        Me.crea_sp = New System.Windows.Forms.Button()
        Me.salva = New System.Windows.Forms.Button()
        Me.sel_mot = New System.Windows.Forms.RadioButton()
        Me.elenco = New System.Windows.Forms.ListBox()
        Me.sel_mec = New System.Windows.Forms.RadioButton()
        Me.look0 = New System.Windows.Forms.Label()
        Me.sel_aer = New System.Windows.Forms.RadioButton()
        Me.tot_men = New System.Windows.Forms.Label()
        Me.sel_art = New System.Windows.Forms.RadioButton()
        Me.label9 = New System.Windows.Forms.Label()
        Me.roster_c = New System.Windows.Forms.ListBox()
        Me.chiudi = New System.Windows.Forms.Button()
        Me.crea_sim = New System.Windows.Forms.Button()
        Me.roster_h = New System.Windows.Forms.ListBox()
        Me.start_forzata = New System.Windows.Forms.Button()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.Calendar = New System.Windows.Forms.MonthCalendar()
        Me.linkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.cboPlayer = New System.Windows.Forms.ComboBox()
        Me.cboComputer = New System.Windows.Forms.ComboBox()
        Me.mappe = New System.Windows.Forms.ComboBox()
        Me.lblPlayer = New System.Windows.Forms.Label()
        Me.environment = New System.Windows.Forms.ComboBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.active_mod = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.lblComputer = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnNewMission = New System.Windows.Forms.Button()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.il1 = New System.Windows.Forms.ImageList(Me.components)
        Me.saveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.openFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.toolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.simula.Panel1.SuspendLayout()
        Me.simula.Panel2.SuspendLayout()
        Me.simula.SuspendLayout()
        Me.panel5.SuspendLayout()
        Me.supp_divisionale.SuspendLayout()
        CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.icona, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel3.SuspendLayout()
        Me.panel2.SuspendLayout()
        Me.panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'simula
        '
        Me.simula.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.simula, "simula")
        Me.simula.Name = "simula"
        '
        'simula.Panel1
        '
        resources.ApplyResources(Me.simula.Panel1, "simula.Panel1")
        Me.simula.Panel1.Controls.Add(Me.panel4)
        '
        'simula.Panel2
        '
        Me.simula.Panel2.Controls.Add(Me.panel5)
        Me.simula.Panel2.Controls.Add(Me.panel1)
        resources.ApplyResources(Me.simula.Panel2, "simula.Panel2")
        '
        'panel4
        '
        Me.panel4.AllowDrop = True
        resources.ApplyResources(Me.panel4, "panel4")
        Me.panel4.Name = "panel4"
        AddHandler Me.panel4.MouseMove, AddressOf Me.Panel4MouseMove
        AddHandler Me.panel4.DragDrop, AddressOf Me.Panel4DragDrop
        AddHandler Me.panel4.MouseDown, AddressOf Me.Panel4MouseDown
        AddHandler Me.panel4.DragEnter, AddressOf Me.Panel4DragEnter
        '
        'panel5
        '
        Me.panel5.Controls.Add(Me.coordinate)
        Me.panel5.Controls.Add(Me.supp_divisionale)
        Me.panel5.Controls.Add(Me.icona)
        Me.panel5.Controls.Add(Me.look_1)
        Me.panel5.Controls.Add(Me.simul)
        Me.panel5.Controls.Add(Me.look_0)
        Me.panel5.Controls.Add(Me.label16)
        Me.panel5.Controls.Add(Me.sel_par)
        Me.panel5.Controls.Add(Me.panel3)
        Me.panel5.Controls.Add(Me.sel_inf)
        Me.panel5.Controls.Add(Me.panel2)
        Me.panel5.Controls.Add(Me.sel_armL)
        Me.panel5.Controls.Add(Me.look1)
        Me.panel5.Controls.Add(Me.sel_armM)
        Me.panel5.Controls.Add(Me.carica)
        Me.panel5.Controls.Add(Me.sel_armH)
        Me.panel5.Controls.Add(Me.fazione)
        Me.panel5.Controls.Add(Me.crea_sp)
        Me.panel5.Controls.Add(Me.salva)
        Me.panel5.Controls.Add(Me.sel_mot)
        Me.panel5.Controls.Add(Me.elenco)
        Me.panel5.Controls.Add(Me.sel_mec)
        Me.panel5.Controls.Add(Me.look0)
        Me.panel5.Controls.Add(Me.sel_aer)
        Me.panel5.Controls.Add(Me.tot_men)
        Me.panel5.Controls.Add(Me.sel_art)
        Me.panel5.Controls.Add(Me.label9)
        Me.panel5.Controls.Add(Me.roster_c)
        Me.panel5.Controls.Add(Me.chiudi)
        Me.panel5.Controls.Add(Me.crea_sim)
        Me.panel5.Controls.Add(Me.roster_h)
        Me.panel5.Controls.Add(Me.start_forzata)
        resources.ApplyResources(Me.panel5, "panel5")
        Me.panel5.Name = "panel5"
        '
        'coordinate
        '
        resources.ApplyResources(Me.coordinate, "coordinate")
        Me.coordinate.ForeColor = System.Drawing.Color.Green
        Me.coordinate.Name = "coordinate"
        '
        'supp_divisionale
        '
        Me.supp_divisionale.Controls.Add(Me.div_supp_air)
        Me.supp_divisionale.Controls.Add(Me.div_supp_art)
        Me.supp_divisionale.Controls.Add(Me.div_supp_air_time)
        Me.supp_divisionale.Controls.Add(Me.div_supp_air_num)
        Me.supp_divisionale.Controls.Add(Me.div_supp_art_time)
        Me.supp_divisionale.Controls.Add(Me.div_supp_art_num)
        Me.supp_divisionale.Controls.Add(Me.pictureBox2)
        Me.supp_divisionale.Controls.Add(Me.pictureBox1)
        resources.ApplyResources(Me.supp_divisionale, "supp_divisionale")
        Me.supp_divisionale.Name = "supp_divisionale"
        Me.supp_divisionale.TabStop = False
        '
        'div_supp_air
        '
        resources.ApplyResources(Me.div_supp_air, "div_supp_air")
        Me.div_supp_air.Checked = True
        Me.div_supp_air.CheckState = System.Windows.Forms.CheckState.Checked
        Me.div_supp_air.Name = "div_supp_air"
        Me.div_supp_air.UseVisualStyleBackColor = True
        AddHandler Me.div_supp_air.CheckedChanged, AddressOf Me.Div_supp_airCheckedChanged
        '
        'div_supp_art
        '
        resources.ApplyResources(Me.div_supp_art, "div_supp_art")
        Me.div_supp_art.Checked = True
        Me.div_supp_art.CheckState = System.Windows.Forms.CheckState.Checked
        Me.div_supp_art.Name = "div_supp_art"
        Me.div_supp_art.UseVisualStyleBackColor = True
        AddHandler Me.div_supp_art.CheckedChanged, AddressOf Me.Div_supp_artCheckedChanged
        '
        'div_supp_air_time
        '
        resources.ApplyResources(Me.div_supp_air_time, "div_supp_air_time")
        Me.div_supp_air_time.Name = "div_supp_air_time"
        '
        'div_supp_air_num
        '
        resources.ApplyResources(Me.div_supp_air_num, "div_supp_air_num")
        Me.div_supp_air_num.Name = "div_supp_air_num"
        '
        'div_supp_art_time
        '
        resources.ApplyResources(Me.div_supp_art_time, "div_supp_art_time")
        Me.div_supp_art_time.Name = "div_supp_art_time"
        '
        'div_supp_art_num
        '
        resources.ApplyResources(Me.div_supp_art_num, "div_supp_art_num")
        Me.div_supp_art_num.Name = "div_supp_art_num"
        '
        'pictureBox2
        '
        resources.ApplyResources(Me.pictureBox2, "pictureBox2")
        Me.pictureBox2.Name = "pictureBox2"
        Me.pictureBox2.TabStop = False
        '
        'pictureBox1
        '
        resources.ApplyResources(Me.pictureBox1, "pictureBox1")
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.TabStop = False
        '
        'icona
        '
        resources.ApplyResources(Me.icona, "icona")
        Me.icona.Name = "icona"
        Me.icona.TabStop = False
        AddHandler Me.icona.MouseDown, AddressOf Me.IconaMouseDown
        '
        'look_1
        '
        resources.ApplyResources(Me.look_1, "look_1")
        Me.look_1.Checked = True
        Me.look_1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.look_1.Name = "look_1"
        Me.look_1.UseVisualStyleBackColor = True
        '
        'simul
        '
        Me.simul.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.simul, "simul")
        Me.simul.ForeColor = System.Drawing.Color.Green
        Me.simul.Name = "simul"
        '
        'look_0
        '
        resources.ApplyResources(Me.look_0, "look_0")
        Me.look_0.Checked = True
        Me.look_0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.look_0.Name = "look_0"
        Me.look_0.UseVisualStyleBackColor = True
        '
        'label16
        '
        resources.ApplyResources(Me.label16, "label16")
        Me.label16.Name = "label16"
        '
        'sel_par
        '
        resources.ApplyResources(Me.sel_par, "sel_par")
        Me.sel_par.Name = "sel_par"
        Me.sel_par.TabStop = True
        Me.sel_par.UseVisualStyleBackColor = True
        AddHandler Me.sel_par.CheckedChanged, AddressOf Me.Sel_parCheckedChanged
        '
        'panel3
        '
        Me.panel3.Controls.Add(Me.se1)
        Me.panel3.Controls.Add(Me.so1)
        Me.panel3.Controls.Add(Me.left1)
        Me.panel3.Controls.Add(Me.ne1)
        Me.panel3.Controls.Add(Me.down1)
        Me.panel3.Controls.Add(Me.no1)
        Me.panel3.Controls.Add(Me.up1)
        Me.panel3.Controls.Add(Me.right1)
        resources.ApplyResources(Me.panel3, "panel3")
        Me.panel3.Name = "panel3"
        '
        'se1
        '
        resources.ApplyResources(Me.se1, "se1")
        Me.se1.Name = "se1"
        Me.se1.TabStop = True
        Me.se1.UseVisualStyleBackColor = True
        AddHandler Me.se1.CheckedChanged, AddressOf Me.Se1CheckedChanged
        '
        'so1
        '
        resources.ApplyResources(Me.so1, "so1")
        Me.so1.Name = "so1"
        Me.so1.TabStop = True
        Me.so1.UseVisualStyleBackColor = True
        AddHandler Me.so1.CheckedChanged, AddressOf Me.So1CheckedChanged
        '
        'left1
        '
        resources.ApplyResources(Me.left1, "left1")
        Me.left1.Name = "left1"
        Me.left1.TabStop = True
        Me.left1.UseVisualStyleBackColor = True
        AddHandler Me.left1.CheckedChanged, AddressOf Me.Left1CheckedChanged
        '
        'ne1
        '
        resources.ApplyResources(Me.ne1, "ne1")
        Me.ne1.Name = "ne1"
        Me.ne1.TabStop = True
        Me.ne1.UseVisualStyleBackColor = True
        AddHandler Me.ne1.CheckedChanged, AddressOf Me.Ne1CheckedChanged
        '
        'down1
        '
        resources.ApplyResources(Me.down1, "down1")
        Me.down1.Name = "down1"
        Me.down1.TabStop = True
        Me.down1.UseVisualStyleBackColor = True
        AddHandler Me.down1.CheckedChanged, AddressOf Me.Down1CheckedChanged
        '
        'no1
        '
        resources.ApplyResources(Me.no1, "no1")
        Me.no1.Name = "no1"
        Me.no1.TabStop = True
        Me.no1.UseVisualStyleBackColor = True
        AddHandler Me.no1.CheckedChanged, AddressOf Me.No1CheckedChanged
        '
        'up1
        '
        resources.ApplyResources(Me.up1, "up1")
        Me.up1.Name = "up1"
        Me.up1.TabStop = True
        Me.up1.UseVisualStyleBackColor = True
        AddHandler Me.up1.CheckedChanged, AddressOf Me.Up1CheckedChanged
        '
        'right1
        '
        resources.ApplyResources(Me.right1, "right1")
        Me.right1.Name = "right1"
        Me.right1.TabStop = True
        Me.right1.UseVisualStyleBackColor = True
        AddHandler Me.right1.CheckedChanged, AddressOf Me.Right1CheckedChanged
        '
        'sel_inf
        '
        resources.ApplyResources(Me.sel_inf, "sel_inf")
        Me.sel_inf.Name = "sel_inf"
        Me.sel_inf.TabStop = True
        Me.sel_inf.UseVisualStyleBackColor = True
        AddHandler Me.sel_inf.CheckedChanged, AddressOf Me.Sel_infCheckedChanged
        '
        'panel2
        '
        Me.panel2.Controls.Add(Me.se0)
        Me.panel2.Controls.Add(Me.so0)
        Me.panel2.Controls.Add(Me.ne0)
        Me.panel2.Controls.Add(Me.no0)
        Me.panel2.Controls.Add(Me.up0)
        Me.panel2.Controls.Add(Me.right0)
        Me.panel2.Controls.Add(Me.down0)
        Me.panel2.Controls.Add(Me.left0)
        resources.ApplyResources(Me.panel2, "panel2")
        Me.panel2.Name = "panel2"
        '
        'se0
        '
        resources.ApplyResources(Me.se0, "se0")
        Me.se0.Name = "se0"
        Me.se0.TabStop = True
        Me.se0.UseVisualStyleBackColor = True
        AddHandler Me.se0.CheckedChanged, AddressOf Me.Se0CheckedChanged
        '
        'so0
        '
        resources.ApplyResources(Me.so0, "so0")
        Me.so0.Name = "so0"
        Me.so0.TabStop = True
        Me.so0.UseVisualStyleBackColor = True
        AddHandler Me.so0.CheckedChanged, AddressOf Me.So0CheckedChanged
        '
        'ne0
        '
        resources.ApplyResources(Me.ne0, "ne0")
        Me.ne0.Name = "ne0"
        Me.ne0.TabStop = True
        Me.ne0.UseVisualStyleBackColor = True
        AddHandler Me.ne0.CheckedChanged, AddressOf Me.Ne0CheckedChanged
        '
        'no0
        '
        resources.ApplyResources(Me.no0, "no0")
        Me.no0.Name = "no0"
        Me.no0.TabStop = True
        Me.no0.UseVisualStyleBackColor = True
        AddHandler Me.no0.CheckedChanged, AddressOf Me.No0CheckedChanged
        '
        'up0
        '
        resources.ApplyResources(Me.up0, "up0")
        Me.up0.Name = "up0"
        Me.up0.TabStop = True
        Me.up0.UseVisualStyleBackColor = True
        AddHandler Me.up0.CheckedChanged, AddressOf Me.Up0CheckedChanged
        '
        'right0
        '
        resources.ApplyResources(Me.right0, "right0")
        Me.right0.Name = "right0"
        Me.right0.TabStop = True
        Me.right0.UseVisualStyleBackColor = True
        AddHandler Me.right0.CheckedChanged, AddressOf Me.Right0CheckedChanged
        '
        'down0
        '
        resources.ApplyResources(Me.down0, "down0")
        Me.down0.Name = "down0"
        Me.down0.TabStop = True
        Me.down0.UseVisualStyleBackColor = True
        AddHandler Me.down0.CheckedChanged, AddressOf Me.Down0CheckedChanged
        '
        'left0
        '
        resources.ApplyResources(Me.left0, "left0")
        Me.left0.Name = "left0"
        Me.left0.TabStop = True
        Me.left0.UseVisualStyleBackColor = True
        AddHandler Me.left0.CheckedChanged, AddressOf Me.Left0CheckedChanged
        '
        'sel_armL
        '
        resources.ApplyResources(Me.sel_armL, "sel_armL")
        Me.sel_armL.Name = "sel_armL"
        Me.sel_armL.TabStop = True
        Me.sel_armL.UseVisualStyleBackColor = True
        AddHandler Me.sel_armL.CheckedChanged, AddressOf Me.Sel_armLCheckedChanged
        '
        'look1
        '
        resources.ApplyResources(Me.look1, "look1")
        Me.look1.ForeColor = System.Drawing.Color.Red
        Me.look1.Name = "look1"
        '
        'sel_armM
        '
        resources.ApplyResources(Me.sel_armM, "sel_armM")
        Me.sel_armM.Name = "sel_armM"
        Me.sel_armM.TabStop = True
        Me.sel_armM.UseVisualStyleBackColor = True
        AddHandler Me.sel_armM.CheckedChanged, AddressOf Me.Sel_armMCheckedChanged
        '
        'carica
        '
        resources.ApplyResources(Me.carica, "carica")
        Me.carica.Name = "carica"
        Me.carica.UseVisualStyleBackColor = True
        AddHandler Me.carica.Click, AddressOf Me.CaricaClick
        '
        'sel_armH
        '
        resources.ApplyResources(Me.sel_armH, "sel_armH")
        Me.sel_armH.Name = "sel_armH"
        Me.sel_armH.TabStop = True
        Me.sel_armH.UseVisualStyleBackColor = True
        AddHandler Me.sel_armH.CheckedChanged, AddressOf Me.Sel_armHCheckedChanged
        '
        'fazione
        '
        Me.fazione.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fazione.FormattingEnabled = True
        resources.ApplyResources(Me.fazione, "fazione")
        Me.fazione.Name = "fazione"
        AddHandler Me.fazione.SelectedIndexChanged, AddressOf Me.FazioneSelectedIndexChanged
        '
        'crea_sp
        '
        resources.ApplyResources(Me.crea_sp, "crea_sp")
        Me.crea_sp.Name = "crea_sp"
        Me.crea_sp.UseVisualStyleBackColor = True
        AddHandler Me.crea_sp.Click, AddressOf Me.Crea_spClick
        '
        'salva
        '
        resources.ApplyResources(Me.salva, "salva")
        Me.salva.Name = "salva"
        Me.salva.UseVisualStyleBackColor = True
        AddHandler Me.salva.Click, AddressOf Me.SalvaClick
        '
        'sel_mot
        '
        resources.ApplyResources(Me.sel_mot, "sel_mot")
        Me.sel_mot.Name = "sel_mot"
        Me.sel_mot.TabStop = True
        Me.sel_mot.UseVisualStyleBackColor = True
        AddHandler Me.sel_mot.CheckedChanged, AddressOf Me.Sel_motCheckedChanged
        '
        'elenco
        '
        Me.elenco.FormattingEnabled = True
        resources.ApplyResources(Me.elenco, "elenco")
        Me.elenco.Name = "elenco"
        AddHandler Me.elenco.SelectedIndexChanged, AddressOf Me.ElencoSelectedIndexChanged
        '
        'sel_mec
        '
        resources.ApplyResources(Me.sel_mec, "sel_mec")
        Me.sel_mec.Name = "sel_mec"
        Me.sel_mec.TabStop = True
        Me.sel_mec.UseVisualStyleBackColor = True
        AddHandler Me.sel_mec.CheckedChanged, AddressOf Me.Sel_mecCheckedChanged
        '
        'look0
        '
        resources.ApplyResources(Me.look0, "look0")
        Me.look0.ForeColor = System.Drawing.Color.Blue
        Me.look0.Name = "look0"
        '
        'sel_aer
        '
        resources.ApplyResources(Me.sel_aer, "sel_aer")
        Me.sel_aer.Name = "sel_aer"
        Me.sel_aer.TabStop = True
        Me.sel_aer.UseVisualStyleBackColor = True
        AddHandler Me.sel_aer.CheckedChanged, AddressOf Me.Sel_aerCheckedChanged
        '
        'tot_men
        '
        resources.ApplyResources(Me.tot_men, "tot_men")
        Me.tot_men.ForeColor = System.Drawing.Color.Blue
        Me.tot_men.Name = "tot_men"
        '
        'sel_art
        '
        resources.ApplyResources(Me.sel_art, "sel_art")
        Me.sel_art.Name = "sel_art"
        Me.sel_art.TabStop = True
        Me.sel_art.UseVisualStyleBackColor = True
        AddHandler Me.sel_art.CheckedChanged, AddressOf Me.Sel_artCheckedChanged
        '
        'label9
        '
        resources.ApplyResources(Me.label9, "label9")
        Me.label9.Name = "label9"
        '
        'roster_c
        '
        Me.roster_c.FormattingEnabled = True
        resources.ApplyResources(Me.roster_c, "roster_c")
        Me.roster_c.Name = "roster_c"
        '
        'chiudi
        '
        resources.ApplyResources(Me.chiudi, "chiudi")
        Me.chiudi.Name = "chiudi"
        Me.chiudi.UseVisualStyleBackColor = True
        AddHandler Me.chiudi.Click, AddressOf Me.ChiudiClick
        '
        'crea_sim
        '
        resources.ApplyResources(Me.crea_sim, "crea_sim")
        Me.crea_sim.Name = "crea_sim"
        Me.crea_sim.UseVisualStyleBackColor = True
        AddHandler Me.crea_sim.Click, AddressOf Me.Crea_simClick
        '
        'roster_h
        '
        Me.roster_h.FormattingEnabled = True
        resources.ApplyResources(Me.roster_h, "roster_h")
        Me.roster_h.Name = "roster_h"
        '
        'start_forzata
        '
        resources.ApplyResources(Me.start_forzata, "start_forzata")
        Me.start_forzata.Name = "start_forzata"
        Me.start_forzata.UseVisualStyleBackColor = True
        AddHandler Me.start_forzata.Click, AddressOf Me.Start_forzataClick
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.Calendar)
        Me.panel1.Controls.Add(Me.linkLabel1)
        Me.panel1.Controls.Add(Me.btnSettings)
        Me.panel1.Controls.Add(Me.cboPlayer)
        Me.panel1.Controls.Add(Me.cboComputer)
        Me.panel1.Controls.Add(Me.mappe)
        Me.panel1.Controls.Add(Me.lblPlayer)
        Me.panel1.Controls.Add(Me.environment)
        Me.panel1.Controls.Add(Me.label8)
        Me.panel1.Controls.Add(Me.active_mod)
        Me.panel1.Controls.Add(Me.label3)
        Me.panel1.Controls.Add(Me.label2)
        Me.panel1.Controls.Add(Me.lblComputer)
        Me.panel1.Controls.Add(Me.label1)
        Me.panel1.Controls.Add(Me.label4)
        Me.panel1.Controls.Add(Me.btnNewMission)
        resources.ApplyResources(Me.panel1, "panel1")
        Me.panel1.Name = "panel1"
        '
        'Calendar
        '
        Me.Calendar.BackColor = System.Drawing.SystemColors.ButtonFace
        resources.ApplyResources(Me.Calendar, "Calendar")
        Me.Calendar.MaxSelectionCount = 1
        Me.Calendar.Name = "Calendar"
        Me.Calendar.ShowToday = False
        Me.Calendar.ShowTodayCircle = False
        Me.Calendar.TodayDate = New Date(2010, 9, 24, 0, 0, 0, 0)
        AddHandler Me.Calendar.DateChanged, AddressOf Me.calendarDateChanged
        '
        'linkLabel1
        '
        Me.linkLabel1.DisabledLinkColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.linkLabel1, "linkLabel1")
        Me.linkLabel1.ForeColor = System.Drawing.Color.Red
        Me.linkLabel1.LinkColor = System.Drawing.Color.Red
        Me.linkLabel1.Name = "linkLabel1"
        Me.linkLabel1.TabStop = True
        Me.linkLabel1.VisitedLinkColor = System.Drawing.Color.Red
        AddHandler Me.linkLabel1.LinkClicked, AddressOf Me.LinkLabel1LinkClicked
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.UseVisualStyleBackColor = True
        AddHandler Me.btnSettings.Click, AddressOf Me.btnSettings_Click
        '
        'cboPlayer
        '
        Me.cboPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPlayer.FormattingEnabled = True
        Me.cboPlayer.Items.AddRange(New Object() {resources.GetString("cboPlayer.Items"), resources.GetString("cboPlayer.Items1"), resources.GetString("cboPlayer.Items2"), resources.GetString("cboPlayer.Items3")})
        resources.ApplyResources(Me.cboPlayer, "cboPlayer")
        Me.cboPlayer.Name = "cboPlayer"
        AddHandler Me.cboPlayer.SelectedIndexChanged, AddressOf Me.cboPlayerSelectedIndexChanged
        '
        'cboComputer
        '
        Me.cboComputer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboComputer.FormattingEnabled = True
        Me.cboComputer.Items.AddRange(New Object() {resources.GetString("cboComputer.Items"), resources.GetString("cboComputer.Items1"), resources.GetString("cboComputer.Items2"), resources.GetString("cboComputer.Items3")})
        resources.ApplyResources(Me.cboComputer, "cboComputer")
        Me.cboComputer.Name = "cboComputer"
        AddHandler Me.cboComputer.SelectedIndexChanged, AddressOf Me.cboComputerSelectedIndexChanged
        '
        'mappe
        '
        Me.mappe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mappe.FormattingEnabled = True
        resources.ApplyResources(Me.mappe, "mappe")
        Me.mappe.Name = "mappe"
        Me.mappe.Sorted = True
        AddHandler Me.mappe.SelectedIndexChanged, AddressOf Me.MappeSelectedIndexChanged
        '
        'lblPlayer
        '
        resources.ApplyResources(Me.lblPlayer, "lblPlayer")
        Me.lblPlayer.Name = "lblPlayer"
        '
        'environment
        '
        Me.environment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.environment.FormattingEnabled = True
        resources.ApplyResources(Me.environment, "environment")
        Me.environment.Name = "environment"
        AddHandler Me.environment.SelectedIndexChanged, AddressOf Me.EnvironmentSelectedIndexChanged
        '
        'label8
        '
        resources.ApplyResources(Me.label8, "label8")
        Me.label8.Name = "label8"
        '
        'active_mod
        '
        Me.active_mod.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.active_mod, "active_mod")
        Me.active_mod.ForeColor = System.Drawing.Color.Green
        Me.active_mod.Name = "active_mod"
        '
        'label3
        '
        resources.ApplyResources(Me.label3, "label3")
        Me.label3.ForeColor = System.Drawing.Color.Red
        Me.label3.Name = "label3"
        '
        'label2
        '
        resources.ApplyResources(Me.label2, "label2")
        Me.label2.Name = "label2"
        '
        'lblComputer
        '
        resources.ApplyResources(Me.lblComputer, "lblComputer")
        Me.lblComputer.Name = "lblComputer"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'label4
        '
        resources.ApplyResources(Me.label4, "label4")
        Me.label4.Name = "label4"
        '
        'btnNewMission
        '
        resources.ApplyResources(Me.btnNewMission, "btnNewMission")
        Me.btnNewMission.Name = "btnNewMission"
        Me.btnNewMission.UseVisualStyleBackColor = True
        AddHandler Me.btnNewMission.Click, AddressOf Me.btnNewMission_Click
        '
        'timer1
        '
        Me.timer1.Interval = 5000
        AddHandler Me.timer1.Tick, AddressOf Me.timer1_Tick
        '
        'il1
        '
        Me.il1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        resources.ApplyResources(Me.il1, "il1")
        Me.il1.TransparentColor = System.Drawing.Color.Transparent
        '
        'saveFileDialog1
        '
        Me.saveFileDialog1.DefaultExt = "spc"
        resources.ApplyResources(Me.saveFileDialog1, "saveFileDialog1")
        AddHandler Me.saveFileDialog1.FileOk, AddressOf Me.SaveFileDialog1FileOk
        '
        'openFileDialog1
        '
        Me.openFileDialog1.FileName = "openFileDialog1"
        resources.ApplyResources(Me.openFileDialog1, "openFileDialog1")
        AddHandler Me.openFileDialog1.FileOk, AddressOf Me.OpenFileDialog1FileOk
        '
        'toolTip1
        '
        Me.toolTip1.AutoPopDelay = 2000
        Me.toolTip1.InitialDelay = 500
        Me.toolTip1.ReshowDelay = 100
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.simula)
        Me.Name = "MainForm"
        Me.ShowIcon = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        AddHandler Me.Load, AddressOf Me.MainFormLoad
        AddHandler Me.FormClosed, AddressOf Me.frmMain_FormClosed
        AddHandler Me.Resize, AddressOf Me.MainFormResize
        Me.simula.Panel1.ResumeLayout(False)
        Me.simula.Panel2.ResumeLayout(False)
        Me.simula.ResumeLayout(False)
        Me.panel5.ResumeLayout(False)
        Me.panel5.PerformLayout()
        Me.supp_divisionale.ResumeLayout(False)
        Me.supp_divisionale.PerformLayout()
        CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.icona, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel3.ResumeLayout(False)
        Me.panel3.PerformLayout()
        Me.panel2.ResumeLayout(False)
        Me.panel2.PerformLayout()
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        Me.ResumeLayout(False)

	End Sub

End Class
