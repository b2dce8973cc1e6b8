Namespace Snap
Partial Friend Class SnapOK
	Inherits System.Windows.Forms.Form
	Public WithEvents ProgressBar1 As AxComctlLib.AxProgressBar
	Private Sub File1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles File1.DoubleClick
		Dim a As Long
		Dim Trovato As Boolean = False
		ProgressBar1.Max = File1.Items.Count
		ProgressBar1.Visible = True
		ProgressBar1.Value = 0
		a = 0
		
		For I = 0 To File1.Items.Count - 1
			
			' Every item advances the bar, selected or not; the check keeps Value from passing
			' Max.
			If ProgressBar1.Value + 1 <= ProgressBar1.Max Then ProgressBar1.Value = ProgressBar1.Value + 1
			
			If File1.GetSelected(I) = True Then
				' Example: "abc1.dat" has its dot at 5, so 5-2=3 characters give "abc.log",
				' dropping the character before the dot; a name with no dot is taken as ending in one.
				a = InStr(File1.Items.Item(I) & ".", ".") ''Mettere la posizione d'inizio del punto tolgo 2 caratteri 
				Stringa = LCase(Mid(File1.Items.Item(I), 1, a - 2)) & ".log"
				Trovato = False
				''Prima leva due caratteri quindi trova il file
				If Dir(Dir1.Path & "\appoggio\" & Stringa) <> "" Then
					If FileLen(Dir1.Path & "\appoggio\" & Stringa) > 0 Then
						' Quotes keep paths with spaces intact.
						Shell("Notepad.exe """ & Dir1.Path & "\appoggio\" & Stringa & """", AppWinStyle.NormalFocus)
					Else
						MsgBox("File vuoto", MsgBoxStyle.Information)
					End If
					Trovato = True
				Else
					a = InStr(File1.Items.Item(I) & ".", ".") ''Mettere la posizione d'inizio del punto tolgo 1 caratteri 
					' The second try keeps the whole base name: "abc1.dat" gives "abc1.log".
					Stringa = LCase(Mid(File1.Items.Item(I), 1, a - 1)) & ".log"
					''se non trova nulla prova a togliere un carattere 
					If Dir(Dir1.Path & "\appoggio\" & Stringa) <> "" Then
						If FileLen(Dir1.Path & "\appoggio\" & Stringa) > 0 Then
							Shell("Notepad.exe """ & Dir1.Path & "\appoggio\" & Stringa & """", AppWinStyle.NormalFocus)
						Else
							MsgBox("File vuoto", MsgBoxStyle.Information)
						End If
						Trovato = True
					End If
				End If
				If Trovato = False Then
					If Dir(Dir1.Path & "\appoggio\" & Stringa) <> "" Then
						If FileLen(Dir1.Path & "\appoggio\" & Stringa) > 0 Then
							Shell("Notepad.exe """ & Dir1.Path & "\appoggio\" & Stringa & """", AppWinStyle.NormalFocus)
						End If
						Trovato = True
					End If
				End If
			End If
		Next 
		' Trovato is reset for every selected file, so this message reflects only the last
		' selected one.
		If Trovato = False Then MsgBox("Dal menu UTILITY seleziona il primo o secondo menu" & vbCrLf & " per creare prima il file", MsgBoxStyle.Critical, "File non generato ancora ...")
		
		ProgressBar1.Visible = False
		ProgressBar1.Value = 0
	End Sub
End Class
End Namespace
