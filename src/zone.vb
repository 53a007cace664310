''' <summary>
''' Stores a rectangle by two corners and its center, the mean of the corners, so (0,0) and (10,4)
''' give (5,2); the string form reads four space-separated values, and neither constructor sets X0
''' or Type.
''' </summary>
Friend Class Zone

    Public X0, X1, Y1, X2, Y2, CenterX, CenterY As Single
    Public Type As Integer

    Sub New(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Me.X1 = x1
        Me.Y1 = y1
        Me.X2 = x2
        Me.Y2 = y2
        CenterX = (Me.X1 + Me.X2) / 2
        CenterY = (Me.Y1 + Me.Y2) / 2
    End Sub

    Sub New(ByVal coordinates As String)
        Dim coords() As String
        Dim Splitter As Char() = {" "c}
        coords = coordinates.Split(Splitter)
        X1 = StringToFloat(coords(0))
        Y1 = StringToFloat(coords(1))
        X2 = StringToFloat(coords(2))
        Y2 = StringToFloat(coords(3))
        CenterX = (X1 + X2) / 2
        CenterY = (Y1 + Y2) / 2
    End Sub

End Class
