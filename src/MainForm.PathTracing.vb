Imports System.Drawing

Partial Class MainForm
	Inherits System.Windows.Forms.Form
	
	
	
	Public Sub obiettivoMouseDown(sender As Object, e As system.Windows.Forms.MouseEventArgs)
			
		Dim percorso As Microsoft.VisualBasic.PowerPacks.LineShape
		Dim percorso_stringa As String
			
		If e.Button = Windows.Forms.MouseButtons.Left Then
		
			'cerca se è già stato cliccato
			For Each ctrl As Control In panel4.Controls
				If TypeOf ctrl Is PictureBox Then
					
					Dim pic As PictureBox
					pic = ctrl
					
					' A border marks the selected vehicle. Clearing it deselects it, and only the
					' first bordered one is handled.
					If pic.BorderStyle > 0 Then
						pic.BorderStyle = BorderStyle.None
									
						
						For g As Integer = 0 To 1
							For m = 0 To mezzi_simulati(g).Count - 1
								Dim mezzo_2() As String
								mezzo_2 = mezzi_simulati(g)(m).Split (";")
								' A record with more than nine fields already holds a path, so a
								' new one is refused.
								If mezzo_2.Length > 9 Then
									If mezzo_2(5) = pic.Name Then
										MsgBox ("Delete first the waypoint path...")
										Exit Sub
									End If
								End If
							Next
						Next
					
						
						'sender è l'obiettivo cliccato, pic lo può essere anche se non so come trovarlo
						'crea il percorso partendo dall'obiettivo selezionato
				      
						'primo elemento
						percorso = New Microsoft.VisualBasic.PowerPacks.LineShape()
						    
						'calcola le stringa
						percorso_stringa = Nothing
						    
						    	
				       	' A single entry means only the starting point is saved, so the list is
				       	' rebuilt and the path starts at the selected vehicle.
				       	If percorsi.Count = 1 Then
							percorsi.Clear()
							'metto da parte il percorso salvato
							percorso.Name = pic.Name
							percorso.Parent = canvas
							percorso.BorderWidth = 2
							percorso.StartPoint = New Point(pic.Left + (pic.Width / 2), pic.Top + (pic.Height / 2))
						    percorso.EndPoint = New Point(sender.Left + sender.Width/2, sender.Top + sender.Height/2)
						    AddHandler percorso.MouseDoubleClick, AddressOf lineaMouseDoubleClick
						    
						    'porto davanti la linea
						    pic.BringToFront
						   	sender.BringToFront
						
							'può crearsi solo da Origine obiettivo
						    'genera il path string
						    percorso_stringa = pic.tag.substring(0,1) + ":" + pic.Name + ":" + (pic.left/panel4.tag + pic.width/2).ToString() + ":" + (pic.top/panel4.tag + pic.height/2).ToString() + "#" + percorso.Name + ":" + (sender.left/panel4.tag + sender.width/2).ToString() + ":" + (sender.top/panel4.tag + sender.height/2).ToString 			
				       	else
				       		Dim partenza() As String
				       		partenza = percorsi(0).split(":")
							
							percorso.Name = partenza(1) + percorsi.count.ToString
							percorso.Parent = canvas
							percorso.BorderWidth = 2
							Dim runner() As String
							runner = percorsi(percorsi.Count - 1).split(":")
							' Saved points are divided by panel4.Tag, so they are multiplied back
							' to get pixels. With Tag 2, a stored x of 150 gives pixel 300.
							percorso.StartPoint = New Point(runner(1)*panel4.tag, runner(2)*panel4.tag)
						    percorso.EndPoint = New Point(sender.left + sender.width/2, sender.top + sender.height/2)
						    AddHandler percorso.MouseDoubleClick, AddressOf lineaMouseDoubleClick
						    
						    'porto davanti la linea
						    pic.BringToFront
						   	sender.BringToFront
						   	percorsi.Add( percorso.Name + ":" + (sender.left/panel4.tag + sender.width/2).ToString() + ":" + (sender.top/panel4.tag + sender.height/2).ToString())
						   	
						   	For Each percorso_substring As String In percorsi
						   		percorso_stringa = percorso_stringa + percorso_substring + "#"
						   	Next
						   	
						   	percorso_stringa = percorso_stringa.Substring(0, percorso_stringa.Length - 1)
                    	End If
				       	For g As Integer = 0 To 1
							For m = 0 To mezzi_simulati(g).Count - 1
								Dim mezzo_2() As String
								mezzo_2 = mezzi_simulati(g)(m).Split (";")
								If mezzo_2(5) = pic.Name Then
									' The side index picks the colour: 0 is blue, 1 is red.
									If g = 0 Then
					    				percorso.BorderColor = Color.Blue
										
									Else
										percorso.BorderColor = Color.Red
									End If
														
									'azzero quella salvata
									mezzi_simulati(g)(m) = Nothing
									
									' Only the first eight fields (0 to 7) are kept, so any older
									' path is dropped. The record must have at least eight fields
									' or this indexing throws.
									For j = 0 To 7
					    					mezzi_simulati(g)(m) +=  mezzo_2(j) + ";"
									Next
									
									'pulito quindi asegno il path salvato prima (che non centra nulla col mezzo) al mezzo
									mezzi_simulati(g)(m) += percorso_stringa + ";" + sender.Name.Substring(3)
									Exit For
								End If
							Next
						Next
						
						Exit For
					End If
					
				End If
				'assegno a quell'indice li, quella roba li
			Next
		
		End If
		
	End Sub
	
	
	
	
	Public Sub Panel4MouseMove(sender As Object,e As system.Windows.Forms.MouseEventArgs) 
		coordinate.Text = coord_trans_x(e.X/panel4.Tag).ToString & "  " & coord_trans_y(e.Y/panel4.Tag).ToString
		
		
		If traccio Then
			'aggiorna il punto della linea che sta tracciando
			Dim linea As Microsoft.VisualBasic.PowerPacks.LineShape
			' This relies on the line being traced always being the last shape added to canvas.
			linea = canvas.Shapes.Item(canvas.Shapes.Count - 1)
			linea.EndPoint = New Point(e.X, e.Y)			
		End If
	End Sub
	
	
	Public Sub lineaMouseClick(sender As Object, e As MouseEventArgs)
		
		'controlla quale mouse è stato premuto
		If traccio And e.Button = Windows.Forms.MouseButtons.Left Then
			
			'---- click sinistro -> traccia una nuova linea --- 
			'creo la linea prima del clik in modo che possa sempre esistere
			Dim  linea As Microsoft.VisualBasic.PowerPacks.LineShape
			Dim  linea_precedente As Microsoft.VisualBasic.PowerPacks.LineShape
			
			'aggiunge la posizione del mouse alla lista
			linea_precedente = canvas.Shapes.Item(canvas.Shapes.Count - 1)
			' The previous line's end is stored in map units before the next line is made.
			percorsi.Add (linea_precedente.Name & ":" & (linea_precedente.EndPoint.X/panel4.Tag).ToString & ":" & (linea_precedente.EndPoint.Y/panel4.Tag).ToString)
						
			
			
			'stavolta crea la linea "momentonea" visto che il precendenet viene memorizzato  e da ora con le coordinate x e y del mouse
			Dim temporanea_split() As String
			linea = New Microsoft.VisualBasic.PowerPacks.LineShape()
			temporanea_split = percorsi(0).split(":")
			linea.Name = temporanea_split(1) & percorsi.count.ToString
			linea.Parent = canvas
			linea.BorderWidth = 2
			
			temporanea_split = percorsi(percorsi.Count - 1).split(":")
			
			' VB's True is -1, so (1 And Count = 1) gives 1 only while percorsi holds just its
			' first entry. That entry carries a side field before name, x and y, so x and y sit
			' one index later: 2 and 3 instead of 1 and 2.
			linea.StartPoint = New Point(temporanea_split(1 + (1 And percorsi.Count = 1))*panel4.tag, temporanea_split(2 + (1 And percorsi.Count = 1))*panel4.tag)
		    ' The new line starts with zero length and only stretches as mouse moves update its
		    ' end.
		    linea.EndPoint = New Point(linea_precedente.EndPoint.X, linea_precedente.EndPoint.Y)
		    If percorsi(0).substring(0, 1) = 0 Then 
					linea.BorderColor = Color.Blue
				Else
					linea.BorderColor = Color.Red
			End If
		    AddHandler linea.MouseDoubleClick, AddressOf lineaMouseDoubleClick
			' Clicks landing on the new line keep the trace going.
			AddHandler linea.MouseClick, AddressOf lineaMouseClick
	
			
		else if traccio And e.Button = Windows.Forms.MouseButtons.Right Then   
			
			'--- click destro -> fine traccia --- 
	       	traccio = false
	
			'creazione della stringa `
			Dim percorso As Microsoft.VisualBasic.PowerPacks.LineShape
			Dim percorso_stringa As String 
			Dim percorso_substring As String
			percorso_stringa = Nothing
			Dim veicolo_piccolo As PictureBox
			
			'crea la string della linea
			percorso = canvas.Shapes.Item(canvas.Shapes.Count - 1)
			percorsi.Add (percorso.Name & ":" & (percorso.EndPoint.X/panel4.Tag).ToString & ":" & (percorso.EndPoint.Y/panel4.Tag).ToString)
			veicolo_piccolo = Nothing
		        
			
			For Each ctrl As Control In panel4.Controls
				If TypeOf ctrl Is PictureBox Then
					
					veicolo_piccolo = ctrl
					
					If veicolo_piccolo.BorderStyle > 0 Then
						veicolo_piccolo.BorderStyle = BorderStyle.None
						Exit For
					End If
				End If
			Next
		    
			For Each percorso_substring In percorsi
				percorso_stringa += percorso_substring & "#"
			Next
			
			' This drops the trailing "#". percorsi is never empty here because an entry was just
			' added.
			percorso_stringa = percorso_stringa.substring(0,percorso_stringa.length -1)
			'cerca il percorso specifico per sostituirlo
			For g As Integer = 0 To 1
				For m = 0 To mezzi_simulati(g).Count - 1
					Dim mezzo_2() As String
					mezzo_2 = mezzi_simulati(g)(m).Split (";")
					If mezzo_2(5) = veicolo_piccolo.Name Then
						mezzi_simulati(g)(m) = Nothing
						'pulito quindi asegno il path salvato prima (che non centra nulla col mezzo) al mezzo
						For i = 0 To 7
		    				mezzi_simulati(g)(m) += mezzo_2(i) + ";"
						Next
						' Here -1 takes the place of the target name that the click-on-target path
						' stores.
						mezzi_simulati(g)(m) += percorso_stringa & ";-1"
						'messo il percorso ora inivio
						Exit For
					End If
				Next
			Next
		End If
		
	End Sub
	
	
End Class
