Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Lays out the stand-in game, builds the default mod once, and reaches the forms' private parts
''' and modal dialogs the way a user would.
''' </summary>
Friend Module Helpers
    Private _vanillaGame As String

    ''' <summary>
    ''' The program's folder. The program joins file names straight onto BaseDirectory, which ends
    ''' in a separator beside mow.exe but not in the test runner's domain: the runner's is mended.
    ''' </summary>
    Public ReadOnly Property Bin As String
        Get
            If Not AppDomain.CurrentDomain.BaseDirectory.EndsWith("/") Then
                Dim setup As AppDomainSetup = CType(GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(AppDomain.CurrentDomain), AppDomainSetup)
                setup.ApplicationBase &= "/"
            End If
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    ''' <summary>A fresh stand-in game folder from stubs/game/make_game.sh.</summary>
    Public Function NewGame() As String
        Dim dir As String = Bin.TrimEnd("/"c)
        Do Until File.Exists(Path.Combine(dir, "stubs/game/make_game.sh"))
            dir = Path.GetDirectoryName(dir)
        Loop
        Dim game As String = Path.Combine(Path.GetTempPath(), "game-" & Guid.NewGuid().ToString("N"))
        Dim p As Process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(dir, "stubs/game/make_game.sh") & """ """ & game & """") With {.UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
        Return game
    End Function

    ''' <summary>A stand-in game with vanilla_mod_for_SPC built by the settings dialog's crea_vanilla (again when fresh).</summary>
    Public Function VanillaGame(Optional ByVal fresh As Boolean = False) As String
        If fresh OrElse _vanillaGame Is Nothing OrElse Not File.Exists(Bin & "mods/vanilla_mod_for_SPC/Squads.xml") Then
            _vanillaGame = NewGame()
            If Directory.Exists(Bin & "mods/vanilla_mod_for_SPC") Then Directory.Delete(Bin & "mods/vanilla_mod_for_SPC", True)
            _mowfolder = _vanillaGame
            Using settings As New frmSettings
                settings.crea_vanilla()
            End Using
        End If
        _mowfolder = _vanillaGame
        MODS = "vanilla_mod_for_SPC"
        Return _vanillaGame
    End Function

    ''' <summary>The main window as the program starts it: Settings.xml names the game, and the default mod is active.</summary>
    Public Function StartMainForm() As MainForm
        Dim game As String = VanillaGame()
        Call New FileHandlerXML(Bin & "Settings.xml").WriteXML("settings/fowfolder", game)
        _active_mod = "vanilla_mod_for_SPC"
        If mow.My.MyProject.Forms.MainForm IsNot Nothing Then mow.My.MyProject.Forms.MainForm.pulisce_mod()
        mow.My.MyProject.Forms.MainForm = Nothing
        Dim form As MainForm = mow.My.MyProject.Forms.MainForm
        form.MainFormLoad(form, EventArgs.Empty)
        Return form
    End Function

    Public Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Return CType(owner.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner), T)
    End Function

    Public Sub Invoke(ByVal owner As Object, ByVal name As String, ParamArray args() As Object)
        owner.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(owner, args)
    End Sub

    ''' <summary>
    ''' Answers every modal dialog that opens while it lives: a message box gets the given button,
    ''' any other dialog is handed to the given action (or closed).
    ''' </summary>
    Friend Class DialogAnswerer
        Implements IDisposable
        Private WithEvents _timer As New Timer With {.Interval = 100}
        Private ReadOnly _button As DialogResult
        Private ReadOnly _other As Action(Of Form)
        Public ReadOnly Answered As New List(Of String)
        Private ReadOnly _handled As New HashSet(Of Form)

        Public Sub New(ByVal button As DialogResult, Optional ByVal other As Action(Of Form) = Nothing)
            _button = button
            _other = other
            _timer.Start()
        End Sub

        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If Not f.Modal OrElse Not f.Visible OrElse Not _handled.Add(f) Then Continue For
                Answered.Add(f.GetType().Name & ": " & f.Text)
                If f.GetType().Name = "MessageBoxForm" Then
                    f.DialogResult = _button
                ElseIf _other IsNot Nothing Then
                    ' Run after this tick: the timer does not tick again until its handler returns.
                    Dim dialog As Form = f
                    f.BeginInvoke(New MethodInvoker(Sub() _other(dialog)))
                Else
                    f.Close()
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
        End Sub
    End Class
End Module
