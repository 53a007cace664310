''' <summary>
''' Stores a line, a position and an open flag, all set together by its only constructor.
''' </summary>
Friend Structure Brace
    Public linea As Integer
    Public posiz As Integer
    Public aperto As Boolean
    Public Sub New(ByVal Line As Integer, ByVal Pos As Integer, ByVal Open As Boolean)
        linea = Line
        posiz = Pos
        aperto = Open
    End Sub
End Structure
