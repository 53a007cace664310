' Holds program-wide state shared by the other modules (flags, nations, folders, capture times,
' reserves, the locked map index) and converts panel positions into world coordinates of the map
' at _mappabloccata.
Imports System.Math

Public Module Globals
    Public AI_attivata As Boolean
    Public genera_odb As Boolean = False

    Public _gruppo_tattico As New ArrayList
    Public _playernation As Integer
    Public _computernation As Integer

    Public _mowfolder As String
    Public _missionfolder As String
    Public finecampagna As Boolean = False
    Public _obj_flag As Boolean

    Public _capturetimeuman As Integer
    Public _capturetimeai As Integer
    Public mappa_add As Boolean
    Public supp_div As Boolean

    ''' <summary>
    ''' Three record lists, one for each Player._index from 0 to 2; each list must be filled before
    ''' Player.AddTypes iterates it.
    ''' </summary>
    Public mezzi_simulati(2) As ArrayList

    Public _fuelreserve As Integer
    Public _productionreserve As Integer

    Public _active_mod As String
    Public MODS As String
    Public umanobj As Integer

    Public meteo As String
    Public insegna1 As String
    Public insegna2 As String

    Public savefile As String

    Public presidio As String
    Public attacca_da As String
    Public attacca_a As String
    Public _mappabloccata As Integer

    Public Function coord_trans_x(ByVal x As Single) As Single

        Dim xwbox, xebox, coef_x As Single

        xwbox = Floor(MainForm._mapmanager._maps(_mappabloccata)._bounds(0)) - 500
        xebox = Floor(MainForm._mapmanager._maps(_mappabloccata)._bounds(2)) + 500
        coef_x = xebox - xwbox

        ' Scales the position across the map bounds, widened by 500 on each side; with bounds 0 to
        ' 1000, panel width 800 and Tag 1, x = 400 gives 400/800*2000 - 500 = 500.
        Return ((x / (MainForm.panel4.Width / MainForm.panel4.Tag)) * coef_x) + xwbox

    End Function

    Public Function coord_trans_y(ByVal y As Single) As Single

        Dim ynbox, ysbox, coef_y As Single

        ynbox = Floor(MainForm._mapmanager._maps(_mappabloccata)._bounds(1)) - 500
        ysbox = Floor(MainForm._mapmanager._maps(_mappabloccata)._bounds(3)) + 500
        coef_y = ysbox - ynbox

        Return ((y / (MainForm.panel4.Height / MainForm.panel4.Tag)) * coef_y) + ynbox

    End Function

End Module
