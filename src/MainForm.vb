' Declares the main window's state as a partial, assembly-visible Form: the control fields it lays
' out, Public references to the mission, entity manager and map manager, and private fields for
' map, drawing and selection state. The Public fields are how the rest of the assembly reaches
' this form, since other code reads and writes them directly through the form instance rather than
' through properties. Disposal first releases the components container, then hands off to the base
' Form, which tears down the window and its child controls.
Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Date is a value type, so this holds Date's default value, not Nothing, until some caller
    ''' assigns it.
    ''' </summary>
    Public _date As Date
    ''' <summary>
    ''' These reference fields start as Nothing, and each must be assigned before use or any member
    ''' access on it throws a NullReferenceException.
    ''' </summary>
    Public mission As Mission
    Public _entitymanager As EntityManager
    Public _mapmanager As MapManager

    ''' <summary>
    ''' Container whose registered components are disposed together, but only when the form is
    ''' disposed with disposing set to True.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Private coordinate As System.Windows.Forms.Label
    ''' <summary>
    ''' These controls are Public so code outside the form can read their values directly, and any
    ''' rename or type change must be matched wherever the assembly uses them.
    ''' </summary>
    Public div_supp_air As System.Windows.Forms.CheckBox
    Public div_supp_air_time As System.Windows.Forms.TextBox
    Public div_supp_air_num As System.Windows.Forms.TextBox
    Public div_supp_art_time As System.Windows.Forms.TextBox
    Public div_supp_art_num As System.Windows.Forms.TextBox
    Public div_supp_art As System.Windows.Forms.CheckBox
    Private pictureBox1 As System.Windows.Forms.PictureBox
    Private pictureBox2 As System.Windows.Forms.PictureBox
    Private supp_divisionale As System.Windows.Forms.GroupBox
    Private panel5 As System.Windows.Forms.Panel
    Private look_0 As System.Windows.Forms.CheckBox
    Private look_1 As System.Windows.Forms.CheckBox
    Private no0 As System.Windows.Forms.RadioButton
    Private ne0 As System.Windows.Forms.RadioButton
    Private so0 As System.Windows.Forms.RadioButton
    Private se0 As System.Windows.Forms.RadioButton
    Private no1 As System.Windows.Forms.RadioButton
    Private ne1 As System.Windows.Forms.RadioButton
    Private so1 As System.Windows.Forms.RadioButton
    Private se1 As System.Windows.Forms.RadioButton
    Private tot_men As System.Windows.Forms.Label
    Private toolTip1 As System.Windows.Forms.ToolTip
    Private label3 As System.Windows.Forms.Label
    Private environment As System.Windows.Forms.ComboBox
    Private Calendar As System.Windows.Forms.MonthCalendar
    Private simul As System.Windows.Forms.Label
    Public look0 As System.Windows.Forms.Label
    Public look1 As System.Windows.Forms.Label
    Private panel2 As System.Windows.Forms.Panel
    Private panel3 As System.Windows.Forms.Panel
    Private up0 As System.Windows.Forms.RadioButton
    Private right0 As System.Windows.Forms.RadioButton
    Private down0 As System.Windows.Forms.RadioButton
    Private left0 As System.Windows.Forms.RadioButton
    Private up1 As System.Windows.Forms.RadioButton
    Private right1 As System.Windows.Forms.RadioButton
    Private down1 As System.Windows.Forms.RadioButton
    Private left1 As System.Windows.Forms.RadioButton
    Private crea_sim As System.Windows.Forms.Button
    Private crea_sp As System.Windows.Forms.Button
    Private panel1 As System.Windows.Forms.Panel
    Private label4 As System.Windows.Forms.Label
    Private label1 As System.Windows.Forms.Label
    Private openFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private carica As System.Windows.Forms.Button
    Private saveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Private salva As System.Windows.Forms.Button
    Private roster_h As System.Windows.Forms.ListBox
    Private roster_c As System.Windows.Forms.ListBox
    Private label9 As System.Windows.Forms.Label
    Public panel4 As System.Windows.Forms.Panel
    Private icona As System.Windows.Forms.PictureBox
    Private start_forzata As System.Windows.Forms.Button
    Private chiudi As System.Windows.Forms.Button
    Private sel_armH As System.Windows.Forms.RadioButton
    Private sel_armM As System.Windows.Forms.RadioButton
    Private sel_armL As System.Windows.Forms.RadioButton
    Private elenco As System.Windows.Forms.ListBox
    Private il1 As System.Windows.Forms.ImageList
    Private sel_par As System.Windows.Forms.RadioButton
    Private sel_inf As System.Windows.Forms.RadioButton
    Private sel_mot As System.Windows.Forms.RadioButton
    Private sel_mec As System.Windows.Forms.RadioButton
    Private sel_aer As System.Windows.Forms.RadioButton
    Private sel_art As System.Windows.Forms.RadioButton
    Private fazione As System.Windows.Forms.ComboBox
    Private label16 As System.Windows.Forms.Label
    Private simula As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Also Public, like active_mod, cboComputer and cboPlayer below, so other classes can set or
    ''' read these controls directly.
    ''' </summary>
    Public mappe As System.Windows.Forms.ComboBox
    Private linkLabel1 As System.Windows.Forms.LinkLabel
    Public active_mod As System.Windows.Forms.Label
    Private label8 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Public cboComputer As System.Windows.Forms.ComboBox
    Private timer1 As System.Windows.Forms.Timer
    Public cboPlayer As System.Windows.Forms.ComboBox
    Private lblPlayer As System.Windows.Forms.Label
    Private lblComputer As System.Windows.Forms.Label
    Private btnNewMission As System.Windows.Forms.Button
    Private btnSettings As System.Windows.Forms.Button

    ''' <summary>
    ''' gestione di eliminazione
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' This is True only on an explicit Dispose call, while on the finalizer path managed
        ' objects such as the container may already be finalized, so they are left alone.
        If disposing Then
            ' The container stays Nothing if it was never created, and this check avoids calling
            ' Dispose on a null reference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This runs on both paths, so the base Form always gets to release its window handle and
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' These Boolean fields start False and prox starts at 0 until code sets them.
    ''' </summary>
    Private _fogofwar As Boolean
    Private map As Map
    Private g As System.Drawing.Graphics
    Private bm As System.Drawing.Bitmap
    Private bmp As System.Drawing.Bitmap
    Private prox As Integer
    Private traccio As Boolean
    Private selez As Boolean

End Class
