' Builds a Vehicles.xml catalogue for the current mod (MODS) from the mod's multiplayer unit set
' file, its vehicle .def files and its desc.lng text. crea_veicoli first collects unit names from
' the set file into veicoli_del_mod.txt, then reads that list back and, for each name, finds its
' .def file and derives a category, a display name, a nation and a crew list. Each resolved
' vehicle is streamed as a vehicle element through one XmlWriter, with names it cannot resolve
' logged to anomalies.txt. A gun's truck is processed right after the gun by jumping back to the
' search with the truck's name. The written file is then reloaded so entries from truckers.xml and
' airborne.xml, and a fixed category list, can be appended before it is saved again.
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in fixed phases: choose the set file, extract and sort the unit names, write them to
    ''' veicoli_del_mod.txt, stream one vehicle element per resolvable name, then reload
    ''' Vehicles.xml to append truckers, aircraft and categories. Outputs go to mods\&lt;MODS&gt;\
    ''' under the application folder, while inputs come from the game folder in _mowfolder. The set
    ''' file is read twice, once for names and once per vehicle for nation and truck.
    ''' </summary>
    Public Sub crea_veicoli()
        ' Stays "vehicles.set" unless that file is missing, in which case the user picks another;
        ' the same name is reused when the set file is reread for each vehicle further down.
        Dim file_set As String = "vehicles.set"
        If IO.File.Exists(_mowfolder & "\mods\" & MODS & "\resource\set\multiplayer\units\vehicles.set") = False Then

            Me.openFileDialog.InitialDirectory = _mowfolder & "\mods\" & MODS & "\resource\set\multiplayer\units"
            If Me.openFileDialog.ShowDialog(Me) = DialogResult.OK Then
                ' Only the file name is kept, so the file is later opened from the multiplayer
                ' units folder even if the dialog was browsed elsewhere.
                file_set = Me.openFileDialog.SafeFileName
            Else
                ' Cancelling ends the method before any output file is created or touched.
                MsgBox("vehicles.xml was not created!")
                Exit Sub
            End If
        End If

        Me.Cursor = Cursors.WaitCursor
        ' Lets the form handle pending messages so the wait cursor shows before the long, blocking
        ' work begins.
        Application.DoEvents()


        'legge le famiglie dei cingolati
        Dim temp_file As New IO.StreamReader(_mowfolder & "\mods\" & MODS & "\resource\set\multiplayer\units\" & file_set)
        Dim tempstring2 As String
        Dim arrscritt As String()
        Dim famiglia_individual As String
        Dim riga_individual As String
        Dim arr As String()
        ' Both lists receive the same names; the first also serves as the duplicate check and is
        ' the one written to veicoli_del_mod.txt.
        Dim veicoli_scritti_set_collection As New ArrayList
        Dim veicoli_scritti_individual_set As New ArrayList


        Do Until temp_file.EndOfStream
            tempstring2 = temp_file.ReadLine

            ' A family line starts with {" and must have "(" after the name, since the name is cut
            ' out up to that bracket.
            If tempstring2.StartsWith("{" & """") Then
                ' Example: {"pz4h" (...) gives the text between index 2 and "(", which is pz4h"
                ' plus a space; TrimEnd drops the space and the next line drops the closing quote,
                ' leaving pz4h.
                famiglia_individual = tempstring2.Substring(2, tempstring2.IndexOf("(") - 2).TrimEnd
                famiglia_individual = famiglia_individual.Substring(0, famiglia_individual.Length - 1)
                If Not veicoli_scritti_set_collection.Contains(famiglia_individual) Then

                    veicoli_scritti_set_collection.Add(famiglia_individual)
                    veicoli_scritti_individual_set.Add(famiglia_individual)
                End If
            ElseIf tempstring2.StartsWith("(" & """") Then

                arr = tempstring2.Split(")")

                For Each riga_individual In arr
                    If riga_individual.Contains("c2(") Then

                        ' Takes everything after the first "(" of the piece, so a piece " c2(pz4h"
                        ' yields pz4h; only the first piece holding c2( on each line is used.
                        If Not veicoli_scritti_set_collection.Contains(riga_individual.Substring(riga_individual.IndexOf("(") + 1)) Then

                            veicoli_scritti_set_collection.Add(riga_individual.Substring(riga_individual.IndexOf("(") + 1))
                            veicoli_scritti_individual_set.Add(riga_individual.Substring(riga_individual.IndexOf("(") + 1))

                        End If
                        Exit For

                    End If
                Next

            End If
        Loop
        temp_file.Close()


        ' Sorting here fixes the alphabetical order in which vehicles are later processed and
        ' written.
        veicoli_scritti_set_collection.Sort()
        veicoli_scritti_individual_set.Sort()
        ' veicoli_del_mod.txt is the work list for the main loop, reopened below once this writer
        ' has closed it.
        Dim scrittura_semplice As New IO.StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\veicoli_del_mod.txt")
        For Each temp1 As String In veicoli_scritti_set_collection
            scrittura_semplice.WriteLine(temp1)
        Next
        scrittura_semplice.Close()


        Dim settings As New System.Xml.XmlWriterSettings()
        settings.Indent = True
        'imposto ad xml così da poter scrivere child elements by the parent.. . 
        settings.NewLineOnAttributes = False
        Dim lista_veicoli_in_set_file As New IO.StreamReader(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\veicoli_del_mod.txt")
        Dim anomalies As New IO.StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\anomalies.txt")
        Dim new_vehicles As New IO.StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\vehic_new.txt")
        ' Set when an air force or air transport vehicle is found in the mod; when still False at
        ' the end, stock entries from airborne.xml are appended instead.
        Dim ha_airborne As Boolean = False
        Dim ha_trasporto_aereo As Boolean = False
        ' Holds keys of nation code, "739" and truck name, so that each truck is written only once
        ' per nation.
        Dim trucks_scritti As New ArrayList
        Dim trucks_name As New ArrayList
        Dim aggiunto_trascurabile As Boolean = False
        Dim doc_truckers As New Xml.XmlDocument
        doc_truckers.Load(System.AppDomain.CurrentDomain.BaseDirectory & "truckers.xml")
        Dim nodes_truckers As Xml.XmlNodeList = doc_truckers.SelectNodes("//vehicle/type")
        Dim node_xml As Xml.XmlNode
        ' Empty placeholder at index 0, so that index N holds the Nth type in truckers.xml and a
        ' nation code "1" to "4" can pick its default truck directly.
        trucks_name.Add("")

        For Each node_xml In nodes_truckers
            trucks_name.Add(node_xml.InnerText)
        Next
        ' The categories element is left empty here and filled in after the file is reloaded as an
        ' XmlDocument.
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Vehicles.xml", settings)
            writer.WriteStartElement("vehicles")
            writer.WriteStartElement("categories")
            writer.WriteEndElement()
            ' veicolo_scritto carries the truck from the gun's set line; while it is non-empty
            ' after a vehicle, the search repeats with that truck's name.
            Dim veicolo_letto As String = Nothing
            Dim veicolo_scritto As String = Nothing
            ' Two search roots are used: the mod's -vehicle folder and the application folder.
            Dim arr_dir(1) As String
            Dim nationLetter_imposto_qui As String = Nothing
            Dim nazionina_letta As String = Nothing

            ' In this root the layout is category\nation\name.def, so the first folder level gives
            ' the category.
            arr_dir(0) = _mowfolder & "\mods\" & MODS & "\resource\entity\-vehicle\"
            ' Under the application folder the layout is -vehicle\category\name.def, one level
            ' shallower, so the category is the second folder level.
            arr_dir(1) = System.AppDomain.CurrentDomain.BaseDirectory

            Do Until lista_veicoli_in_set_file.EndOfStream
                veicolo_letto = lista_veicoli_in_set_file.ReadLine
' Target of the GoTo further down; re-entry with the truck's name keeps the nation and the truck
' value set for the gun.
ritorno:
                Dim f As Integer
                For f = 0 To 1
                    Dim trovato_def As Boolean = False
                    ' trovato_def is reset for each root; once set, it ends all three search loops
                    ' after the first match.
                    Dim cartella_cat As New IO.DirectoryInfo(arr_dir(f))
                    Dim array_cat As IO.DirectoryInfo() = cartella_cat.GetDirectories
                    Dim dir_cat As IO.DirectoryInfo
                    Dim dir_nat As IO.DirectoryInfo

                    For Each dir_cat In array_cat
                        Dim array_nat As IO.DirectoryInfo() = dir_cat.GetDirectories
                        For Each dir_nat In array_nat
                            ' Every two-level folder pair is tried in turn, and the first one
                            ' holding name.def wins; a name found in neither root is skipped
                            ' without any message or anomaly line.
                            If IO.File.Exists(arr_dir(f) & dir_cat.Name & "\" & dir_nat.Name & "\" & veicolo_letto & ".def") Then
                                trovato_def = True

                                Dim categoriona_letta As String = Nothing
                                Dim cartella_scambiata As String = Nothing

                                ' Picks the folder level that names the category, according to
                                ' which root matched.
                                If f = 0 Then
                                    cartella_scambiata = dir_cat.Name
                                Else
                                    cartella_scambiata = dir_nat.Name
                                End If
                                ' Types listed in truckers.xml are skipped here, because every
                                ' truckers.xml vehicle is appended after the writer closes.
                                ' trovato_def is already set, so the outer loops end as well. A
                                ' pending truck of a gun that is not listed there goes on, and
                                ' is written once per nation further down.
                                If trucks_name.Contains(veicolo_letto) Then
                                    Exit For
                                End If
                                ' A folder name not listed leaves categoriona_letta as Nothing,
                                ' which VB compares equal to "", so the vehicle is logged as
                                ' "category unknow" below.
                                Select Case cartella_scambiata

                                    Case "cannon"
                                        categoriona_letta = "0"


                                    Case "car"
                                        categoriona_letta = "1"


                                    Case "btr"
                                        categoriona_letta = "2"


                                    Case "tank_light"
                                        categoriona_letta = "3"


                                    Case "tank_medium"
                                        categoriona_letta = "4"


                                    Case "tank_heavy"
                                        categoriona_letta = "5"


                                    Case "infantry"
                                        categoriona_letta = "6"


                                    Case "air force"
                                        categoriona_letta = "8"
                                        ha_airborne = True


                                    Case "air transport"
                                        categoriona_letta = "88"
                                        ha_trasporto_aereo = True


                                End Select

                                Dim vehicleLetterType_letto As String = veicolo_letto
                                Dim vehicleLetterName_letto As IO.StreamReader = Nothing
                                ' The name text is read from desc.lng in the first of these two
                                ' mod folders where it exists.
                                If IO.File.Exists(_mowfolder & "\mods\" & MODS & "\resource\interface\text\desc.lng") Then
                                    vehicleLetterName_letto = New IO.StreamReader(_mowfolder & "\mods\" & MODS & "\resource\interface\text\desc.lng")
                                ElseIf IO.File.Exists(_mowfolder & "\mods\" & MODS & "\localization\desc.lng") Then
                                    vehicleLetterName_letto = New IO.StreamReader(_mowfolder & "\mods\" & MODS & "\localization\desc.lng")
                                End If
                                Dim nome_letto As String = Nothing
                                Do Until vehicleLetterName_letto.EndOfStream
                                    Dim testo_desc As String = vehicleLetterName_letto.ReadLine


                                    ' A line matches when it contains {" followed by the type and
                                    ' a closing quote, so pz4 does not match a line for pz4h.
                                    If testo_desc.Contains("{""" & vehicleLetterType_letto & """") Then
                                        ' Example: {"pz4h" "Pz IV" "Ausf H"} splits on quotes into
                                        ' {, pz4h, space, Pz IV, space, Ausf H, }, so index 3 is
                                        ' the name and index 5, when present, is appended, giving
                                        ' Pz IV Ausf H.
                                        Dim testo_letto As String() = testo_desc.Split(Chr(34))
                                        nome_letto = testo_letto(3)
                                        If testo_letto.Length > 5 Then
                                            nome_letto &= " " & testo_letto(5)
                                        End If
                                        ' Commas in the display name become dots, so the written
                                        ' name carries no commas.
                                        If nome_letto.Contains(",") Then
                                            nome_letto = Replace(nome_letto, ",", ".")
                                        End If
                                        Exit Do
                                    End If
                                Loop
                                vehicleLetterName_letto.Close()


                                'serve a verificare che veicolo_letto sia quello giusto. 
                                If veicolo_letto <> veicolo_scritto Then
                                    'lettura del file vehicles.set
                                    temp_file = New IO.StreamReader(_mowfolder & "\mods\" & MODS & "\resource\set\multiplayer\units\" & file_set)
                                    ' Becomes True when a nation or the unit itself is found
                                    ' during the scan; if it is still False after the scan, nation
                                    ' and truck are cleared.
                                    Dim dentro_a_camp_file_set As Boolean = False
                                    Do Until temp_file.EndOfStream
                                        tempstring2 = temp_file.ReadLine

                                        If tempstring2.StartsWith("{""") Then
                                            ' The first tab- or space-separated token must equal
                                            ' {" plus the type plus a quote for a family line to
                                            ' match.
                                            arrscritt = tempstring2.Split(ControlChars.Tab, " "c)

                                            If arrscritt(0) = "{""" & vehicleLetterType_letto & """" Then

                                                For Each temp1 As String In arrscritt
                                                    If temp1.StartsWith("s(") Then
                                                        dentro_a_camp_file_set = True

                                                        ' The three letters after s( pick the nation; for
                                                        ' example s(ger... gives code "4" and folder ger,
                                                        ' and a family match carries no truck.
                                                        Select Case temp1.Substring(2, 3)
                                                            Case "eng"
                                                                nationLetter_imposto_qui = "1"
                                                                nazionina_letta = "eng"
                                                            Case "usa"
                                                                nationLetter_imposto_qui = "2"
                                                                nazionina_letta = "usa"
                                                            Case "rus"
                                                                nationLetter_imposto_qui = "3"
                                                                nazionina_letta = "rus"
                                                            Case "ger"
                                                                nationLetter_imposto_qui = "4"
                                                                nazionina_letta = "ger"
                                                            Case Else
                                                                nationLetter_imposto_qui = ""
                                                                nazionina_letta = ""
                                                        End Select
                                                        veicolo_scritto = ""
                                                        Exit For
                                                    End If
                                                Next
                                                ' The scan stops at the first matching family line,
                                                ' even if it has no s( token.
                                                Exit Do

                                            End If

                                        ElseIf tempstring2.StartsWith("(""") Then
                                            arr = tempstring2.Split(ControlChars.Tab, " "c)
                                            ' Truck is reset for every unit line, so only a c1(
                                            ' token on the matching line itself survives.
                                            veicolo_scritto = Nothing

                                            For Each riga_individual In arr

                                                If riga_individual.StartsWith("side(") Then
                                                    dentro_a_camp_file_set = True
                                                    ' The three letters after side( pick the nation; the
                                                    ' values persist across lines, so a matching line
                                                    ' without side( keeps the nation left by an earlier
                                                    ' line.
                                                    Select Case riga_individual.Substring(5, 3)
                                                        Case "eng"
                                                            nationLetter_imposto_qui = "1"
                                                            nazionina_letta = "eng"
                                                        Case "usa"
                                                            nationLetter_imposto_qui = "2"
                                                            nazionina_letta = "usa"
                                                        Case "rus"
                                                            nationLetter_imposto_qui = "3"
                                                            nazionina_letta = "rus"
                                                        Case "ger"
                                                            nationLetter_imposto_qui = "4"
                                                            nazionina_letta = "ger"
                                                        Case Else
                                                            nationLetter_imposto_qui = ""
                                                            nazionina_letta = ""
                                                            dentro_a_camp_file_set = False
                                                    End Select

                                                End If

                                                If riga_individual.Contains("c1(") Then
                                                    ' Drops the c1( prefix and the last character; for
                                                    ' example c1(opel) has length 8, and Substring(3, 4)
                                                    ' gives opel.
                                                    veicolo_scritto = riga_individual.Substring(3, riga_individual.Length - 4)
                                                End If

                                                ' Tokens are taken in order and the scan ends at
                                                ' this match, so side( and c1( must come before c2(
                                                ' on the line to be captured.
                                                If riga_individual.Contains("c2(" & vehicleLetterType_letto & ")") Then
                                                    dentro_a_camp_file_set = True
                                                    Exit Do

                                                End If
                                            Next

                                        End If

                                    Loop
                                    temp_file.Close()
                                    If Not dentro_a_camp_file_set Then
                                        nationLetter_imposto_qui = ""
                                        nazionina_letta = ""
                                        veicolo_scritto = ""
                                    End If
                                End If


                                ' Any missing piece clears the pending truck and logs one reason,
                                ' checked in the order nation, type, then category.
                                If nationLetter_imposto_qui = "" Or vehicleLetterType_letto = "" Or categoriona_letta = "" Then
                                    veicolo_scritto = ""
                                    If nationLetter_imposto_qui = "" Then
                                        anomalies.WriteLine(vehicleLetterType_letto & vbTab & "nation unknow")
                                    Else
                                        If vehicleLetterType_letto = "" Then
                                            anomalies.WriteLine(vehicleLetterType_letto & vbTab & "type unknow")
                                        Else
                                            anomalies.WriteLine(vehicleLetterType_letto & vbTab & "category unknow")
                                        End If

                                    End If
                                Else

                                    ' A prepared crew file in the application's
                                    ' -vehicle\<category> folder takes precedence; otherwise a
                                    ' crew file is generated into mods\<MODS>\-vehicle\<folder>
                                    ' from the mod's .def.
                                    If Not IO.File.Exists(arr_dir(1) & "-vehicle\" & cartella_scambiata & "\" & veicolo_letto & ".def") Then
                                        If Not IO.Directory.Exists(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name) Then
                                            IO.Directory.CreateDirectory(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name)
                                        End If

                                        ' Reads the .def found in the mod root; each branch below
                                        ' ends the scan at its first match, so only the first crew
                                        ' marker in the file counts.
                                        Dim tempfile_def As New IO.StreamReader(arr_dir(0) & dir_cat.Name & "\" & dir_nat.Name & "\" & veicolo_letto & ".def")
                                        Dim text_temp As String
                                        Dim crew_scritto As New ArrayList

                                        Dim crew_trovato As Boolean = False
                                        Do Until tempfile_def.EndOfStream

                                            ' Only this first read is lowercased, so the markers
                                            ' are matched in lowercase; the reads inside the
                                            ' branches keep their original case.
                                            text_temp = tempfile_def.ReadLine.ToLower

                                            ' From the crew_human line on, each line's first token
                                            ' holding place( gives one role; for example
                                            ' place(driver) has ")" at index 12, so Substring(6,
                                            ' 6) gives driver and "driver," is written.
                                            If text_temp.Contains("crew_human") Then
                                                crew_trovato = True
                                                Dim file_crew_scritto As New IO.StreamWriter(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def")

                                                Do Until tempfile_def.EndOfStream

                                                    Dim arrcrew As String() = text_temp.Split(Chr(9) & " ")
                                                    For Each temp_riga As String In arrcrew

                                                        If temp_riga.Contains("place(") Then
                                                            file_crew_scritto.WriteLine(temp_riga.Substring(6, temp_riga.IndexOf(")") - 6) & ",")
                                                            Exit For
                                                        End If
                                                    Next

                                                    text_temp = tempfile_def.ReadLine

                                                Loop

                                                file_crew_scritto.Close()
                                                Exit Do

                                            ElseIf text_temp.Contains("crew_3_human") Or text_temp.Contains("crew_3_human_2") Or text_temp.Contains("crew_4_human_2") Or text_temp.Contains("crew_4_human_extender") Or text_temp.Contains("crew_4_human") Or text_temp.Contains("crew_5_human") Or text_temp.Contains("crew_6_human") Then

                                                ' Fixed roles depend on the marker: crew_4_human
                                                ' gives gunner, driver, charger, commander;
                                                ' crew_3_human gives gunner, driver, charger;
                                                ' crew_3_human_2 gives gunner, driver, since it also
                                                ' contains crew_3_human; crew_6_human adds gunner3
                                                ' and gunner4.
                                                crew_trovato = True
                                                Dim file_crew_scritto As New IO.StreamWriter(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def")

                                                file_crew_scritto.WriteLine("gunner,")
                                                file_crew_scritto.WriteLine("driver,")
                                                If Not text_temp.Contains("crew_3_human_2") And Not text_temp.Contains("crew_4_human_2") Then file_crew_scritto.WriteLine("charger,")
                                                If text_temp.Contains("crew_4_human_2") Or text_temp.Contains("crew_5_human") Or text_temp.Contains("crew_6_human") Then file_crew_scritto.WriteLine("gunner3,")
                                                If text_temp.Contains("crew_6_human") Then file_crew_scritto.WriteLine("gunner4,")
                                                If Not text_temp.Contains("crew_3_human") Then file_crew_scritto.WriteLine("commander,")

                                                Do Until tempfile_def.EndOfStream

                                                    text_temp = tempfile_def.ReadLine
                                                    ' Every later place( line except crew_human_visible
                                                    ' adds one role, read from the second
                                                    ' space-separated token, which must be the
                                                    ' place(...) token.
                                                    If text_temp.Contains("place(") And Not text_temp.Contains("crew_human_visible") Then

                                                        Dim arrcrew As String() = text_temp.Split(Chr(32))

                                                        file_crew_scritto.WriteLine(arrcrew(1).Substring(6, arrcrew(1).IndexOf(")") - 6) & ",")

                                                    End If

                                                Loop
                                                file_crew_scritto.Close()

                                                Exit Do
                                            ElseIf text_temp.Contains("crew_2_human") Then
                                                crew_trovato = True
                                                Dim file_crew_scritto As New IO.StreamWriter(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def")

                                                If dir_cat.Name = "car" Then
                                                    file_crew_scritto.WriteLine("driver,")
                                                Else
                                                    file_crew_scritto.WriteLine("gunner,")
                                                    file_crew_scritto.WriteLine("driver,")
                                                End If
                                                file_crew_scritto.WriteLine("commander,")
                                                Do Until tempfile_def.EndOfStream

                                                    text_temp = tempfile_def.ReadLine
                                                    If Not text_temp.StartsWith(";") And (text_temp.Contains("crew_") Or text_temp.Contains("seat_")) And text_temp.Contains("place(") Then
                                                        Dim arrcrew As String() = text_temp.Split(ControlChars.Tab, " "c)

                                                        For Each temp_riga As String In arrcrew
                                                            If temp_riga.Contains("place(") Then
                                                                file_crew_scritto.WriteLine(temp_riga.Substring(6, temp_riga.IndexOf(")") - 6) & ",")
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                Loop
                                                file_crew_scritto.Close()

                                                Exit Do
                                            ElseIf text_temp.Contains("{extension ""crew.ext""}") Then
                                                If IO.File.Exists(arr_dir(0) & dir_cat.Name & "\" & dir_nat.Name & "\crew.ext") Then

                                                    crew_trovato = True
                                                    Dim file_crew_scritto As New IO.StreamWriter(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def")


                                                    Dim file_crew_letto As New IO.StreamReader(arr_dir(0) & dir_cat.Name & "\" & dir_nat.Name & "\crew.ext")

                                                    Do Until file_crew_letto.EndOfStream

                                                        text_temp = file_crew_letto.ReadLine
                                                        ' The first crew_human or seat_human line holding
                                                        ' place( starts the copy; a crew_2_human line
                                                        ' instead gives the fixed two-man list.
                                                        If (text_temp.Contains("crew_human") Or text_temp.Contains("seat_human")) And text_temp.Contains("place(") Then

                                                            ' From the first matching line to the end of
                                                            ' crew.ext, every line that names a place is
                                                            ' taken as a place line.
                                                            Do


                                                                Dim arrcrew As String() = text_temp.Split(Chr(32))

                                                                ' ReadLine returns Nothing at the end of the file,
                                                                ' which ends the copy loop; the second
                                                                ' space-separated token must be the place(...)
                                                                ' token.
                                                                If text_temp.Contains("place(") Then file_crew_scritto.WriteLine(arrcrew(1).Substring(6, arrcrew(1).IndexOf(")") - 6) & ",")

                                                                text_temp = file_crew_letto.ReadLine

                                                            Loop Until text_temp Is Nothing
                                                            Exit Do
                                                        ElseIf text_temp.Contains("crew_2_human") Then

                                                            If dir_cat.Name = "car" Then
                                                                file_crew_scritto.WriteLine("driver,")
                                                            Else
                                                                file_crew_scritto.WriteLine("gunner,")
                                                                file_crew_scritto.WriteLine("driver,")
                                                            End If
                                                            file_crew_scritto.WriteLine("commander,")
                                                            Exit Do
                                                        End If
                                                    Loop
                                                    ' If crew.ext holds neither pattern, an empty crew
                                                    ' file is still written and crew_trovato stays True.
                                                    file_crew_scritto.Close()
                                                    file_crew_letto.Close()
                                                    Exit Do
                                                End If

                                            ElseIf text_temp.Contains("crew_wheeled_gun") Then
                                                ' A wheeled gun always gets exactly gunner and
                                                ' commander.
                                                crew_trovato = True
                                                Dim file_crew_scritto As New IO.StreamWriter(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def")

                                                file_crew_scritto.WriteLine("gunner,")
                                                file_crew_scritto.WriteLine("commander,")

                                                file_crew_scritto.Close()
                                                Exit Do
                                            ElseIf text_temp.Contains("{placer") Then
                                                ' A {placer block collects roles into crew_scritto,
                                                ' which is written to a file only after the block
                                                ' has been read.
                                                crew_trovato = True
                                                crew_scritto.Clear()
                                                Do Until tempfile_def.EndOfStream

                                                    text_temp = tempfile_def.ReadLine
                                                    If text_temp.Contains("{place ") Then
                                                        Dim arrcrew As String() = text_temp.Split(Chr(32))

                                                        ' Example: {place "loader" ... gives the token
                                                        ' "loader" with quotes, which is trimmed to loader;
                                                        ' tokens holding % are skipped.
                                                        If Not arrcrew(1).Contains("%") Then

                                                            crew_scritto.Add(arrcrew(1).Substring(1, arrcrew(1).Length - 2) & ",")
                                                        End If
                                                    End If
                                                    ' A wheeled-gun marker inside the block replaces
                                                    ' everything collected with gunner and commander.
                                                    If text_temp.Contains("crew_wheeled_gun") Then
                                                        crew_scritto.Clear()
                                                        crew_scritto.Add("gunner,")
                                                        crew_scritto.Add("commander,")
                                                        Exit Do
                                                    End If
                                                    If text_temp.Contains("place(") Then

                                                        ' A place( line that also names crew_ discards the
                                                        ' roles from {place lines, so the place( run alone
                                                        ' defines the crew.
                                                        If text_temp.Contains("crew_") Then
                                                            crew_scritto.Clear()
                                                        End If

                                                        ' Collects the run of consecutive place( lines,
                                                        ' stopping at the first line without place(; that
                                                        ' stopping line is not used.
                                                        Do Until tempfile_def.EndOfStream

                                                            Dim arrcrew As String() = text_temp.Split(Chr(32))

                                                            crew_scritto.Add(arrcrew(1).Substring(6, arrcrew(1).IndexOf(")") - 6) & ",")

                                                            text_temp = tempfile_def.ReadLine
                                                            If Not text_temp.Contains("place(") Then
                                                                Exit Do
                                                            End If
                                                        Loop

                                                        Exit Do
                                                    End If
                                                Loop
                                                Dim file_crew_scritto As New IO.StreamWriter(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def")

                                                For Each temp_crew As String In crew_scritto
                                                    file_crew_scritto.WriteLine(temp_crew)

                                                Next


                                                file_crew_scritto.Close()
                                                Exit Do
                                            End If


                                        Loop
                                        tempfile_def.Close()

                                        ' When no crew marker is found, the folder name picks a
                                        ' default crew; folders not listed here get an empty crew
                                        ' file.
                                        If Not crew_trovato Then
                                            Dim file_crew_scritto As New IO.StreamWriter(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def")

                                            If dir_cat.Name = "airborne" Then
                                                file_crew_scritto.WriteLine("driver,")
                                            Else
                                                If dir_cat.Name = "car" Then
                                                    file_crew_scritto.WriteLine("driver,")
                                                    file_crew_scritto.WriteLine("commander,")
                                                ElseIf dir_cat.Name = "btr" Then
                                                    file_crew_scritto.WriteLine("driver,")
                                                    file_crew_scritto.WriteLine("gunner,")
                                                    file_crew_scritto.WriteLine("commander,")
                                                ElseIf dir_cat.Name = "cannon" Then
                                                    file_crew_scritto.WriteLine("gunner,")
                                                    file_crew_scritto.WriteLine("commander,")
                                                ElseIf dir_cat.Name = "tank_light" Then
                                                    file_crew_scritto.WriteLine("driver,")
                                                    file_crew_scritto.WriteLine("gunner,")
                                                    file_crew_scritto.WriteLine("commander,")
                                                ElseIf dir_cat.Name = "tank_medium" Then
                                                    file_crew_scritto.WriteLine("driver,")
                                                    file_crew_scritto.WriteLine("gunner,")
                                                    file_crew_scritto.WriteLine("charger,")
                                                    file_crew_scritto.WriteLine("commander,")
                                                ElseIf dir_cat.Name = "tank_heavy" Then
                                                    file_crew_scritto.WriteLine("driver,")
                                                    file_crew_scritto.WriteLine("gunner,")
                                                    file_crew_scritto.WriteLine("charger,")
                                                    file_crew_scritto.WriteLine("commander,")
                                                End If
                                            End If
                                            file_crew_scritto.Close()

                                        End If
                                    End If

                                    ' Either the prepared or the generated crew file must exist;
                                    ' otherwise the vehicle is logged and reported as not found.
                                    If IO.File.Exists(arr_dir(1) & "-vehicle\" & cartella_scambiata & "\" & veicolo_letto & ".def") Or IO.File.Exists(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def") Then
                                        ' Writes a normal vehicle or a gun with a pending truck;
                                        ' on the truck pass, writes only if that truck has no key
                                        ' yet, so with nation "4" and truck opel the key 4739opel
                                        ' blocks a second copy.
                                        If (veicolo_letto = veicolo_scritto And Not trucks_scritti.Contains(nationLetter_imposto_qui & "739" & veicolo_scritto)) Or veicolo_letto <> veicolo_scritto Then


                                            writer.WriteStartElement("vehicle")
                                            If nome_letto = "" Then
                                                nome_letto = vehicleLetterType_letto
                                            End If
                                            aggiunto_trascurabile = False
                                            ' A cannon with no truck from the set file prompts for
                                            ' a default truck; on Yes, one from truckers.xml is
                                            ' attached below.
                                            If categoriona_letta = 0 And veicolo_scritto = "" Then

                                                If MsgBox("ADD default Truck for this Gun?", MsgBoxStyle.YesNo, nome_letto) = MsgBoxResult.Yes Then
                                                    aggiunto_trascurabile = True
                                                End If
                                            End If
                                            Dim doc_vehicles_xml As New Xml.XmlDocument
                                            doc_vehicles_xml.Load(System.AppDomain.CurrentDomain.BaseDirectory & "vehicles.xml")
                                            ' The application's vehicles.xml supplies dates for a
                                            ' type listed there; the first match is used.
                                            Dim vehiclekeep_xml As Xml.XmlNodeList = doc_vehicles_xml.SelectNodes("//vehicle[type='" & vehicleLetterType_letto & "']")
                                            If vehiclekeep_xml.Count = 0 Then
                                                If categoriona_letta = 0 And veicolo_scritto = "" And Not aggiunto_trascurabile Then
                                                    ' id is nation, category, two-digit start year and
                                                    ' type; without an entry in vehicles.xml the year
                                                    ' part is 39, so nation "4", category "3", type pz3
                                                    ' gives 4339pz3.
                                                    writer.WriteAttributeString("id", nationLetter_imposto_qui & categoriona_letta & "39" & vehicleLetterType_letto)
                                                Else
                                                    writer.WriteAttributeString("id", nationLetter_imposto_qui & categoriona_letta & "39" & vehicleLetterType_letto)
                                                End If

                                            Else
                                                If categoriona_letta = 0 And veicolo_scritto = "" And Not aggiunto_trascurabile Then
                                                    ' Substring(2) keeps the last two digits of the
                                                    ' year, so 1941 gives 41 and the id becomes for
                                                    ' example 4341pz3.
                                                    writer.WriteAttributeString("id", nationLetter_imposto_qui & categoriona_letta & vehiclekeep_xml.Item(0).SelectSingleNode("startdate/year").InnerText.Substring(2) & vehicleLetterType_letto)
                                                Else
                                                    writer.WriteAttributeString("id", nationLetter_imposto_qui & categoriona_letta & vehiclekeep_xml.Item(0).SelectSingleNode("startdate/year").InnerText.Substring(2) & vehicleLetterType_letto)
                                                End If
                                            End If
                                            If categoriona_letta = 0 And veicolo_scritto = "" And Not aggiunto_trascurabile Then
                                                writer.WriteElementString("category", categoriona_letta)
                                            Else
                                                writer.WriteElementString("category", categoriona_letta)
                                            End If

                                            writer.WriteElementString("type", vehicleLetterType_letto)
                                            writer.WriteElementString("name", nome_letto)
                                            writer.WriteElementString("nation", nationLetter_imposto_qui)

                                            ' Types missing from vehicles.xml get the fixed period
                                            ' September 1939 to June 1945.
                                            If vehiclekeep_xml.Count = 0 Then
                                                writer.WriteStartElement("startdate")
                                                writer.WriteElementString("year", "1939")
                                                writer.WriteElementString("month", "9")
                                                writer.WriteEndElement()
                                                writer.WriteStartElement("enddate")
                                                writer.WriteElementString("year", "1945")
                                                writer.WriteElementString("month", "6")
                                                writer.WriteEndElement()
                                            Else
                                                writer.WriteStartElement("startdate")
                                                writer.WriteElementString("year", vehiclekeep_xml.Item(0).SelectSingleNode("startdate/year").InnerText)
                                                writer.WriteElementString("month", vehiclekeep_xml.Item(0).SelectSingleNode("startdate/month").InnerText)
                                                writer.WriteEndElement()
                                                writer.WriteStartElement("enddate")
                                                writer.WriteElementString("year", vehiclekeep_xml.Item(0).SelectSingleNode("enddate/year").InnerText)
                                                writer.WriteElementString("month", vehiclekeep_xml.Item(0).SelectSingleNode("enddate/month").InnerText)
                                                writer.WriteEndElement()
                                            End If


                                            'CARICO IL FILE DA CUI RICAVO L'EQUIPAGGIO CHE POSSO TROVARE NELLA CARTELLA NORMALE O IN QUELLA IMPOSTATA NEL FILE DI SETTINGS
                                            Dim crew_xml As IO.StreamReader = Nothing
                                            ' Uses the same precedence as the generation step:
                                            ' prepared crew file first, generated one second.
                                            If IO.File.Exists(arr_dir(1) & "-vehicle\" & cartella_scambiata & "\" & veicolo_letto & ".def") Then
                                                crew_xml = New IO.StreamReader(arr_dir(1) & "-vehicle\" & cartella_scambiata & "\" & veicolo_letto & ".def")
                                            Else
                                                crew_xml = New IO.StreamReader(arr_dir(1) & "mods\" & MODS & "\-vehicle\" & dir_cat.Name & "\" & veicolo_letto & ".def")
                                            End If
                                            Dim split_crew_xml As String()

                                            Do Until crew_xml.EndOfStream
                                                ' Each crew line is role then optional unit,
                                                ' separated by a comma; every line needs the comma,
                                                ' or index 1 does not exist.
                                                split_crew_xml = (crew_xml.ReadLine).Split(",")


                                                ' VB treats Nothing as equal to "", so an empty unit
                                                ' after the comma takes the default branch.
                                                If split_crew_xml(1) <> Nothing Then
                                                    ' Example: role gunner with unit sniper and nation
                                                    ' ger gives a gunner element holding mp/ger/sniper;
                                                    ' a bare "gunner," gives mp/ger/tankman.
                                                    writer.WriteElementString(split_crew_xml(0), "mp/" & nazionina_letta & "/" & split_crew_xml(1))
                                                Else
                                                    ' Roles starting with passenger or seat default to
                                                    ' vehicle_supporter, and every other role to
                                                    ' tankman.
                                                    If split_crew_xml(0).StartsWith("passenger") Or split_crew_xml(0).StartsWith("seat") Then
                                                        writer.WriteElementString(split_crew_xml(0), "mp/" & nazionina_letta & "/" & "vehicle_supporter")
                                                    Else
                                                        writer.WriteElementString(split_crew_xml(0), "mp/" & nazionina_letta & "/" & "tankman")
                                                    End If
                                                End If
                                            Loop
                                            'CREW LETTO
                                            crew_xml.Close()
                                            If categoriona_letta = 0 And veicolo_scritto <> "" Then
                                                writer.WriteElementString("truck", veicolo_scritto)
                                            ElseIf categoriona_letta = 0 And veicolo_scritto = "" And aggiunto_trascurabile Then
                                                ' The nation code string converts to an index, so
                                                ' nation "2" picks the second type read from
                                                ' truckers.xml, since index 0 is the placeholder.
                                                writer.WriteElementString("truck", trucks_name.Item(nationLetter_imposto_qui))
                                            End If
                                            writer.WriteEndElement()
                                            ' Records the truck after its own pass and clears
                                            ' veicolo_scritto, so the GoTo below does not run
                                            ' again.
                                            If veicolo_letto = veicolo_scritto And Not trucks_scritti.Contains(nationLetter_imposto_qui & "739" & veicolo_scritto) Then

                                                trucks_scritti.Add(nationLetter_imposto_qui & "739" & veicolo_scritto)
                                                veicolo_scritto = ""
                                            End If
                                            ' A gun whose truck is already recorded for this
                                            ' nation clears the pending truck, so that truck is
                                            ' not written again.
                                            If trucks_scritti.Contains(nationLetter_imposto_qui & "739" & veicolo_scritto) Then
                                                veicolo_scritto = ""
                                            End If
                                        Else
                                            ' A truck already written for this nation ends the
                                            ' chain here without a second element.
                                            veicolo_scritto = ""
                                        End If
                                    Else
                                        ' Shows a message box for each missing crew file,
                                        ' interrupting the run until it is closed.
                                        anomalies.WriteLine(veicolo_letto & vbTab & "not found")
                                        MsgBox("Vehicle not found!", MsgBoxStyle.Exclamation, dir_cat.Name & "\" & veicolo_letto)
                                    End If


                                End If

                                ' Restarts the search with the truck's name so the truck's element
                                ' follows its gun; nation and truck survive the jump because the
                                ' set-file scan is skipped when the names are equal.
                                If veicolo_scritto <> "" Then
                                    veicolo_letto = veicolo_scritto
                                    GoTo ritorno
                                End If
                                ' Only the first matching nation folder is handled; trovato_def
                                ' then ends the category and root loops too.
                                Exit For

                            End If
                        Next


                        If trovato_def Then

                            Exit For
                        End If

                    Next

                    If trovato_def Then

                        Exit For
                    End If

                Next

            Loop

            lista_veicoli_in_set_file.Close()
            new_vehicles.Close()
            anomalies.Close()
            ' Closes the vehicles root element; leaving the Using block flushes and closes the
            ' file so it can be reloaded below.
            writer.WriteEndElement()
        End Using
        Dim doc_vehicles As New Xml.XmlDocument
        doc_vehicles.Load(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Vehicles.xml")
        ' Every truckers.xml vehicle is imported deeply and appended under the root, whatever is
        ' already in the file; these types were skipped during the scan.
        doc_truckers = New Xml.XmlDocument
        doc_truckers.Load(System.AppDomain.CurrentDomain.BaseDirectory & "truckers.xml")
        nodes_truckers = doc_truckers.SelectNodes("//vehicle")
        Dim node_xml_truck As Xml.XmlNode
        For Each node_xml_truck In nodes_truckers
            Dim nodo As Xml.XmlNode = doc_vehicles.ImportNode(node_xml_truck, True)


            doc_vehicles.DocumentElement.AppendChild(nodo)
        Next
        Dim doc_airborne As New Xml.XmlDocument
        doc_airborne.Load(System.AppDomain.CurrentDomain.BaseDirectory & "airborne.xml")
        Dim nodes_airborne As Xml.XmlNodeList = doc_airborne.SelectNodes("//vehicle")
        Dim node_xml_airborne As Xml.XmlNode
        ' Stock category "8" aircraft from airborne.xml are added only when the mod contributed no
        ' air force vehicle.
        If ha_airborne = False Then
            For Each node_xml_airborne In nodes_airborne
                If node_xml_airborne.SelectSingleNode("category").InnerText = "8" Then
                    Dim nodo As Xml.XmlNode = doc_vehicles.ImportNode(node_xml_airborne, True)

                    doc_vehicles.DocumentElement.AppendChild(nodo)
                End If

            Next
        End If
        ' Stock entries are added when the mod had no air transport vehicle; they are selected by
        ' category "68".
        If ha_trasporto_aereo = False Then
            For Each node_xml_trasporto_aereo As Xml.XmlNode In nodes_airborne
                If node_xml_trasporto_aereo.SelectSingleNode("category").InnerText = "68" Then
                    Dim nodo As Xml.XmlNode = doc_vehicles.ImportNode(node_xml_trasporto_aereo, True)

                    doc_vehicles.DocumentElement.AppendChild(nodo)
                End If

            Next
        End If
        'scrive le categorie
        Dim importedNode As Xml.XmlNode
        Dim xpathMyElement As Xml.XmlNode
        ' Fills the empty categories element written at the start with the fixed list of ids 0 to
        ' 8 and their labels.
        xpathMyElement = doc_vehicles.SelectSingleNode("//categories")


        ' Each entry follows the same pattern, for example a category element with id 0 and text
        ' cannon.
        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Dim Attrib As Xml.XmlAttribute = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "0"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "cannon"
        xpathMyElement.AppendChild(importedNode)

        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Attrib = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "1"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "car"
        xpathMyElement.AppendChild(importedNode)

        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Attrib = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "2"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "btr"
        xpathMyElement.AppendChild(importedNode)

        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Attrib = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "3"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "tank_light"
        xpathMyElement.AppendChild(importedNode)

        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Attrib = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "4"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "tank_medium"
        xpathMyElement.AppendChild(importedNode)

        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Attrib = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "5"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "tank_heavy"
        xpathMyElement.AppendChild(importedNode)

        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Attrib = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "6"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "Infantry"
        xpathMyElement.AppendChild(importedNode)

        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Attrib = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "7"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "Art. Truck"
        xpathMyElement.AppendChild(importedNode)

        importedNode = doc_vehicles.CreateNode(Xml.XmlNodeType.Element, "category", "")
        Attrib = doc_vehicles.CreateAttribute("id")
        Attrib.Value = "8"
        importedNode.Attributes.Append(Attrib)
        importedNode.InnerText = "Airborne"
        xpathMyElement.AppendChild(importedNode)

        ' Overwrites the streamed file with the version that holds the appended vehicles and
        ' categories.
        doc_vehicles.Save(System.AppDomain.CurrentDomain.BaseDirectory & "mods\" & MODS & "\Vehicles.xml")

        ' For this mod the cursor is left as the wait cursor and no completion message is shown.
        If Not MODS = "vanilla_mod_for_SPC" Then
            Me.Cursor = Cursors.Arrow
            MsgBox("VEHICLES.XML create!")
        End If

    End Sub

End Class
