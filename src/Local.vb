Public Class Local
    ''' <summary>
    ''' A comma is read as the decimal separator, as a dot is: "1.5" and "1,5" both give 1.5 with
    ''' the invariant culture. The retry only runs when that parse throws: it swaps dots for commas
    ''' and parses with the current culture.
    ''' </summary>
    Public Shared Function StringToFloat(ByVal floatstring As String) As Single
        Try
            Return Convert.ToSingle(floatstring.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)

        Catch

            Return Convert.ToSingle(floatstring.Replace(".", ","))
        End Try

    End Function
    Public Shared Function FloatToString(ByVal value As Single) As String
        ' Uses the current culture, then forces a dot. On a comma-decimal culture, 1.5 prints
        ' "1,5" and comes back as "1.5".
        Return value.ToString().Replace(",", ".")
    End Function
End Class
