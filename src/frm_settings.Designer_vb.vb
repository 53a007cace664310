Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on the Dispose() path. When disposing is False, the
        ' call comes from the finalizer, and other managed objects must not be touched.
        If disposing Then
            ' components stays Nothing when the form holds no designer component that needs
            ' disposal, so this check avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether disposing is True or False, so the form's own handle and
        ' resources are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Private import_map As System.Windows.Forms.Button
    Private clone_mod As System.Windows.Forms.Button
    ''' <summary>
    ''' Public controls can be read and set from outside this form. Renaming them or narrowing their
    ''' access breaks those references.
    ''' </summary>
    Public checkBox1 As System.Windows.Forms.CheckBox
    Private label6 As System.Windows.Forms.Label
    Public CaptureTimeAI As System.Windows.Forms.TextBox
    Public obj_flag As System.Windows.Forms.CheckBox
    Private label3 As System.Windows.Forms.Label
    Public CaptureTimeUman As System.Windows.Forms.TextBox
    Private esci As System.Windows.Forms.Button
    Private chiudi As System.Windows.Forms.Button
    Private del_mod As System.Windows.Forms.Button
    Private scan_mods As System.Windows.Forms.Button
    Private label23 As System.Windows.Forms.Label
    Private label21 As System.Windows.Forms.Label
    Private save_depl As System.Windows.Forms.Button
    Private cancella As System.Windows.Forms.Button
    Private imageList1 As System.Windows.Forms.ImageList
    Private label20 As System.Windows.Forms.Label
    Private groupBox3 As System.Windows.Forms.GroupBox
    Private label19 As System.Windows.Forms.Label
    Private aggiungi As System.Windows.Forms.Button
    Private rimuovi As System.Windows.Forms.Button
    Private salva As System.Windows.Forms.Button
    Private label8 As System.Windows.Forms.Label
    Private label14 As System.Windows.Forms.Label
    Private factories As System.Windows.Forms.CheckBox
    Private groupBox2 As System.Windows.Forms.GroupBox
    Public fuelreserve As System.Windows.Forms.NumericUpDown
    Public productionpoints As System.Windows.Forms.NumericUpDown
    Public chkFogofWar As System.Windows.Forms.CheckBox
    Private label37 As System.Windows.Forms.Label
    Private label38 As System.Windows.Forms.Label
    Private lblFolderFow As System.Windows.Forms.Label
    Private btnFolderFow As System.Windows.Forms.Button

    ' Variabili ODB e dislocator
    Private datamap As String
End Class
