' Rebuilds the elenco list with the vehicle types of one category whenever one of seven category
' selectors becomes checked. The faction comes from fazione and the reference date from _date.
' Every handler runs the same steps. It filters vehicletypes by nation, category and date window,
' then sorts the matches as "name,id" strings. It then resets icona, tot_men and supp_divisionale
' and adds one padded list entry per match. The handlers differ only in the category number they
' test, so a change to the filtering or the entry format must be repeated in all seven.
Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists category 1 types. The sender is read late bound, so it must expose a Checked property.
    ''' Unchecking does nothing, so moving from one selector to another rebuilds the list once, not
    ''' twice. With no faction selected the list keeps its previous contents.
    ''' </summary>
    Sub Sel_motCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then
            Dim mot As New ArrayList

            For Each itype As EntityType In vehicletypes
                ' The nation code is the last character of the selected faction text. For example,
                ' an item "Alpha X" matches only types whose nation is "X".
                If itype.nation = fazione.SelectedItem.Substring(fazione.SelectedItem.Length - 1) And itype.category = 1 Then
                    ' Both bounds are inclusive, so a type whose startdate or enddate equals _date
                    ' is still listed.
                    If Date.Compare(_date, itype.startdate) >= 0 AndAlso Date.Compare(_date, itype.enddate) <= 0 Then mot.Add(itype.name + "," + itype.id)
                End If
            Next

            ' The name comes first in each string, so the default string sort orders entries by
            ' name, and equal names fall back to comparing the id text.
            mot.Sort()
            ' The list, icon, men total and divisional-support indicator are cleared together, so
            ' no detail from a previously selected entry survives the category change, even when
            ' no type matches.
            elenco.Items.Clear()
            icona.Image = Nothing
            tot_men.Text = 0
            supp_divisionale.Visible = False

            For Each item As String In mot
                ' Splitting on the comma assumes type names contain none. A name with a comma
                ' would push part of the name into tmp(1).
                Dim tmp() As String = item.Split(",")
                ' Each entry is the name, 100 spaces, a comma and the id without its first four
                ' characters. For example, id "abcd17" yields ",17" after the padding, and an id
                ' shorter than four characters throws.
                elenco.Items.Add(tmp(0) + StrDup(100, " ") + "," + tmp(1).Substring(4))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the category 1 handler, restricted to category 2.
    ''' </summary>
    Sub Sel_mecCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then
            Dim mec As New ArrayList

            For Each itype As EntityType In vehicletypes
                If itype.nation = fazione.SelectedItem.Substring(fazione.SelectedItem.Length - 1) And itype.category = 2 Then
                    If Date.Compare(_date, itype.startdate) >= 0 AndAlso Date.Compare(_date, itype.enddate) <= 0 Then mec.Add(itype.name + "," + itype.id)
                End If
            Next

            mec.Sort()
            elenco.Items.Clear()
            icona.Image = Nothing
            tot_men.Text = 0
            supp_divisionale.Visible = False

            For Each item As String In mec
                Dim tmp() As String = item.Split(",")
                elenco.Items.Add(tmp(0) + StrDup(100, " ") + "," + tmp(1).Substring(4))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same steps, restricted to category 3.
    ''' </summary>
    Sub Sel_armLCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then
            Dim armL As New ArrayList

            For Each itype As EntityType In vehicletypes
                If itype.nation = fazione.SelectedItem.Substring(fazione.SelectedItem.Length - 1) And itype.category = 3 Then
                    If Date.Compare(_date, itype.startdate) >= 0 AndAlso Date.Compare(_date, itype.enddate) <= 0 Then armL.Add(itype.name + "," + itype.id)
                End If
            Next

            armL.Sort()
            elenco.Items.Clear()
            icona.Image = Nothing
            tot_men.Text = 0
            supp_divisionale.Visible = False

            For Each item As String In armL
                Dim tmp() As String = item.Split(",")
                elenco.Items.Add(tmp(0) + StrDup(100, " ") + "," + tmp(1).Substring(4))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same steps, restricted to category 4.
    ''' </summary>
    Sub Sel_armMCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then
            Dim armM As New ArrayList

            For Each itype As EntityType In vehicletypes
                If itype.nation = fazione.SelectedItem.Substring(fazione.SelectedItem.Length - 1) And itype.category = 4 Then
                    If Date.Compare(_date, itype.startdate) >= 0 AndAlso Date.Compare(_date, itype.enddate) <= 0 Then armM.Add(itype.name + "," + itype.id)
                End If
            Next

            armM.Sort()
            elenco.Items.Clear()
            icona.Image = Nothing
            tot_men.Text = 0
            supp_divisionale.Visible = False

            For Each item As String In armM
                Dim tmp() As String = item.Split(",")
                elenco.Items.Add(tmp(0) + StrDup(100, " ") + "," + tmp(1).Substring(4))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same steps, restricted to category 5.
    ''' </summary>
    Sub Sel_armHCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then
            Dim armH As New ArrayList

            For Each itype As EntityType In vehicletypes
                If itype.nation = fazione.SelectedItem.Substring(fazione.SelectedItem.Length - 1) And itype.category = 5 Then
                    If Date.Compare(_date, itype.startdate) >= 0 AndAlso Date.Compare(_date, itype.enddate) <= 0 Then armH.Add(itype.name + "," + itype.id)
                End If
            Next

            armH.Sort()
            elenco.Items.Clear()
            icona.Image = Nothing
            tot_men.Text = 0
            supp_divisionale.Visible = False

            For Each item As String In armH
                Dim tmp() As String = item.Split(",")
                elenco.Items.Add(tmp(0) + StrDup(100, " ") + "," + tmp(1).Substring(4))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same steps, restricted to category 0, which no other handler here lists.
    ''' </summary>
    Sub Sel_artCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then
            Dim art As New ArrayList

            For Each itype As EntityType In vehicletypes
                If itype.nation = fazione.SelectedItem.Substring(fazione.SelectedItem.Length - 1) And itype.category = 0 Then
                    If Date.Compare(_date, itype.startdate) >= 0 AndAlso Date.Compare(_date, itype.enddate) <= 0 Then art.Add(itype.name + "," + itype.id)
                End If
            Next

            art.Sort()
            elenco.Items.Clear()
            icona.Image = Nothing
            tot_men.Text = 0
            supp_divisionale.Visible = False

            For Each item As String In art
                Dim tmp() As String = item.Split(",")
                elenco.Items.Add(tmp(0) + StrDup(100, " ") + "," + tmp(1).Substring(4))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same steps, restricted to category 8. Categories 6 and 7 have no selector among these
    ''' handlers, so such types never reach elenco from this code.
    ''' </summary>
    Sub Sel_aerCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.checked And fazione.SelectedIndex > -1 Then
            Dim aer As New ArrayList

            For Each itype As EntityType In vehicletypes
                If itype.nation = fazione.SelectedItem.Substring(fazione.SelectedItem.Length - 1) And itype.category = 8 Then
                    If Date.Compare(_date, itype.startdate) >= 0 AndAlso Date.Compare(_date, itype.enddate) <= 0 Then aer.Add(itype.name + "," + itype.id)
                End If
            Next

            aer.Sort()
            elenco.Items.Clear()
            icona.Image = Nothing
            tot_men.Text = 0
            supp_divisionale.Visible = False

            For Each item As String In aer
                Dim tmp() As String = item.Split(",")
                elenco.Items.Add(tmp(0) + StrDup(100, " ") + "," + tmp(1).Substring(4))
            Next
        End If
    End Sub
End Class
