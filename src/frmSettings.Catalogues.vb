' For the currently selected mod, checks the three catalogues Maps.xml, Vehicles.xml and
' Squads.xml in that order under the application's mods folder and rebuilds or creates each one as
' the user chooses. For "vanilla_mod_for_SPC" a missing catalogue is built without asking.
' crea_mappe lists the map folders found under the game folder in a modal Mapper dialog. Both
' methods read the shared MODS and _mowfolder values. The existence checks look under the
' application's base directory, while map folders are read under _mowfolder.
Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form

  Public Sub crea_xml()
      If IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Maps.xml") Then
          Dim risps As MsgBoxResult
          ' The mod name becomes the message box title.
          risps = MsgBox("MAPS.XML for this mod already exist." & vbCr & "Do you want to edit MAPS.XML?", MsgBoxStyle.YesNo, MODS)
          ' Any other answer leaves the file as it is.
          If risps = MsgBoxResult.Yes Then
              crea_mappe()
          End If
      Else
          'COMPATIBILITY with version 1.5 of SPC
          'If the mod is vanilla_mod_for_SPC (the MoW clone) then create maps.xml automatically for it
          If MODS = "vanilla_mod_for_SPC" Then
              Dim mapdialog As New Mapper()

              ' GetDirectories throws if this map folder does not exist, so the mod must ship
              ' resource\map\multi.
              Dim di As New System.IO.DirectoryInfo(_mowfolder & "\mods\" & MODS & "\resource\map\multi")
              Dim directories() As System.IO.DirectoryInfo
              directories = di.GetDirectories()
              Dim dri As System.IO.DirectoryInfo
              mapdialog.mappe.Tag = MODS
              For Each dri In directories
                  mapdialog.mappe.Items.Add(dri.Name)
              Next
              ' Needs at least one map subfolder, because setting index 0 on an empty list throws.
              mapdialog.mappe.SelectedIndex = 0
              mapdialog.Text &= " - " & MODS
              ' ConfermaClick runs once per listed map with no sender or event arguments. The loop
              ' variable is not passed, so Mapper's own state decides which map each call handles.
              For Each s As String In mapdialog.mappe.Items
                  mapdialog.ConfermaClick(Nothing, Nothing)
              Next
          Else

              Dim risps As MsgBoxResult
              risps = MsgBox("MAPS.XML for this mod not exist yet." & vbCr & "Do you want to create it now?" & vbCr & "(If you answer No, SPC will not be playable!)", MsgBoxStyle.YesNo)
              If risps = MsgBoxResult.Yes Then
                  crea_mappe()
              End If
          End If
      End If
      ' Vehicles is handled after maps whatever the maps answer was, so each catalogue gets its
      ' own prompt.
      If IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Vehicles.xml") Then
          Dim risps As MsgBoxResult
          risps = MsgBox("VEHICLES.XML for this mod already exist." & vbCr & "Do you want to recreate VEHICLES.XML?", MsgBoxStyle.YesNo, MODS)
          If risps = MsgBoxResult.Yes Then
              crea_veicoli()
          End If
      Else
          'COMPATIBILITY WITH VERSION 1.5
          'create vehicles.xml automatically for vanilla_mod_for_SPC
          If MODS = "vanilla_mod_for_SPC" Then
              crea_veicoli()
          Else
              Dim risps As MsgBoxResult
              risps = MsgBox("VEHICLES.XML for this mod not exist yet." & vbCr & "Do you want to create it now?" & vbCr & "(If you answer No, SPC will not be playable!)", MsgBoxStyle.YesNo)
              If risps = MsgBoxResult.Yes Then
                  crea_veicoli()
              End If
          End If
      End If
      If IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Squads.xml") Then
          Dim risps As MsgBoxResult
          risps = MsgBox("SQUADS.XML for this mod already exist." & vbCr & "Do you want to recreate SQUADS.XML?", MsgBoxStyle.YesNo, MODS)
          If risps = MsgBoxResult.Yes Then
              ' Only the vanilla mod rebuilds its infantry catalogue, and always before squads,
              ' matching the automatic branch below.
              If MODS = "vanilla_mod_for_SPC" Then
                  crea_fanteria()
              End If
              crea_squadre()
          End If
      Else
          'COMPATIBILITY WITH VERSION 1.5
          'create infantry and squads automatically for vanilla_mod_for_SPC
          If MODS = "vanilla_mod_for_SPC" Then
              crea_fanteria()
              crea_squadre()
          Else

              Dim risps As MsgBoxResult
              risps = MsgBox("SQUADS.XML for this mod not exist yet." & vbCr & "Do you want to create it now?" & vbCr & "(If you answer No, SPC will not be playable!)", MsgBoxStyle.YesNo)
              If risps = MsgBoxResult.Yes Then
                  crea_squadre()
              End If
          End If
      End If
      ' Restores the normal cursor. DoEvents processes pending messages so the change shows at
      ' once.
      Me.Cursor = Cursors.Arrow
      Application.DoEvents()
  End Sub

  Public Sub crea_mappe()
      Dim mapdialog As New Mapper()
      Dim di As New IO.DirectoryInfo(_mowfolder & "\mods\" & MODS & "\resource\map\multi")
      Dim directories() As IO.DirectoryInfo
      directories = di.GetDirectories()
      Dim dri As IO.DirectoryInfo
      mapdialog.mappe.Tag = MODS
      For Each dri In directories
          mapdialog.mappe.Items.Add(dri.Name)
      Next
      mapdialog.mappe.SelectedIndex = 0
      mapdialog.Text &= " - " & MODS
      ' Modal, so this method returns only after the user closes the dialog. ShowDialog does not
      ' dispose the form, hence the explicit Dispose.
      mapdialog.ShowDialog()
      mapdialog.Dispose()

  End Sub

End Class
