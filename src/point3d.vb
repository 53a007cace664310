''' <summary>
''' Holds a 3D point with an optional description and pointer; the string constructor reads the
''' first three space-separated values, so fewer than three values throws, and doubled spaces leave
''' empty fields for StringToFloat.
''' </summary>
Friend Class Point3D

    Public X, Y, Z As Single
    Public Description As String
    Public Pointer As Integer

    Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    Sub New(ByVal coordinates As String)
        Dim coords() As String
        Dim Splitter As Char() = {" "c}
        coords = coordinates.Split(Splitter)
        X = StringToFloat(coords(0))
        Y = StringToFloat(coords(1))
        Z = StringToFloat(coords(2))
    End Sub

    Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal desc As String, ByVal wp As Integer)
        Me.X = x
        Me.Y = y
        Me.Z = z
        Description = desc
        Pointer = wp
    End Sub

End Class
