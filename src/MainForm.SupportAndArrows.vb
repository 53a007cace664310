' Form event handlers keep the supp_div flag, the meteo value and the split view's layout in step
' with the controls, and faccia draws a short violet arrow on the canvas for a unit. Each arrow is
' a LineShape keyed by the unit name plus "F", so a later call with the same name moves the
' existing line instead of adding another.
Imports Microsoft.VisualBasic.PowerPacks
Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

    Sub Div_supp_artCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Both checkbox handlers recompute the flag from both boxes, so supp_div is True only
        ' while both are checked, whichever box changed last.
        If div_supp_art.Checked And div_supp_air.Checked Then
            supp_div = True
        Else
            supp_div = False
        End If
    End Sub
    Sub Div_supp_airCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If div_supp_art.Checked And div_supp_air.Checked Then
            supp_div = True
        Else
            supp_div = False
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''' dinamica eventi form ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Sub EnvironmentSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        meteo = environment.SelectedItem
    End Sub
    Sub MainFormResize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Nothing happens while the form is minimized. Otherwise the split view fills the form's
        ' width, is 50 pixels shorter than the form, and leaves about 250 pixels to the right of
        ' the splitter.
        If Not WindowState = FormWindowState.Minimized Then
            Me.simula.Width = Me.Width
            Me.simula.Height = Me.Height - 50
            Me.simula.SplitterDistance = Me.Width - 250
        End If
    End Sub
    ''' <summary>
    ''' disegna le freccette delle direzioni
    ''' </summary>
    ''' <param name="valori"></param>
    Public Sub faccia(ByVal valori() As String)
        ' The second character of valori(0) is the direction digit; "-" means no arrow is drawn or
        ' moved.
        If Not valori(0).Substring(1, 1) = "-" Then
            Dim mline As New LineShape

            If canvas.Shapes.ContainsKey(valori(5) + "F") Then
                mline = canvas.Shapes(canvas.Shapes.IndexOfKey(valori(5) + "F"))
            Else
                mline.Name = valori(5) + "F"
                mline.Parent = canvas
                mline.BorderWidth = 2
                mline.BorderColor = Color.Violet
            End If

            ' The coordinates in valori(6) and valori(7) are scaled by panel4.Tag; for example, 10
            ' and 4 with a Tag of 2 start the arrow at (20, 8).
            Dim X As Integer = valori(6) * panel4.Tag
            Dim Y As Integer = valori(7) * panel4.Tag
            mline.StartPoint = New Point(X, Y)
            ' Each digit picks a fixed offset for the arrow tip: 0 up, 4 up-right, 1 right, 7
            ' down-right, 2 down, 5 down-left, 3 left, 6 up-left. Any other character leaves
            ' EndPoint as it was.
            Select Case valori(0).Substring(1, 1)
                Case "0"
                    mline.EndPoint = New Point(X, Y - 8)
                Case "4"
                    mline.EndPoint = New Point(X + 8, Y - 8)
                Case "1"
                    mline.EndPoint = New Point(X + 13, Y)
                Case "7"
                    mline.EndPoint = New Point(X + 7, Y + 7)
                Case "2"
                    mline.EndPoint = New Point(X, Y + 8)
                Case "5"
                    mline.EndPoint = New Point(X - 8, Y + 8)
                Case "3"
                    mline.EndPoint = New Point(X - 13, Y)
                Case "6"
                    mline.EndPoint = New Point(X - 8, Y - 8)
            End Select
            ' Find returns an empty array if no control is named valori(5), and cc(0) then throws.
            Dim cc() As Control = panel4.Controls.Find(valori(5), True)
            cc(0).BringToFront()
        End If
    End Sub
End Class
