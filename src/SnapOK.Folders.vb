' Lists the source entries named inside a chosen project file and writes an HTML index page that
' links each selected entry in three columns. The drive list feeds the folder list, which feeds
' the file list File1Leggi; clicking a file there reads its Form, Module, Class or Compile Include
' lines into File1, and CreaIndice writes Indice.Html from the File1 items that are selected. Each
' folder change clears File1, empties Destinazione and Sorgente, and, while Avvio is False, saves
' the folder to INI\Defaultdir.INI. Load restores that folder and fills seventeen text boxes from
' Default.ini, and it must run before any save because it sets MyDirPath.
Option Strict Off

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Snap
Partial Friend Class SnapOK
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Application folder with everything from "\bin" onward cut off, so a run from bin\Debug still
    ''' uses the project folder for INI files.
    ''' </summary>
    Dim MyDirPath As String
    Dim Stringa
    Dim MiaDir As String
    ''' <summary>
    ''' Untyped position counter used by Cerca's backward scan.
    ''' </summary>
    Dim B
    ''' <summary>
    ''' Folder changes are saved to Defaultdir.INI only while this is False.
    ''' </summary>
    Dim Avvio As Boolean

	Public Progetto As String
	Public Form As String
	Public Indice
	Public CmdBrowse As String

    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    '****
    ' Crea l'Indice
    '****

    Private Sub CreaIndice(ByVal CmdBrowse As String)
		' Var1 and Var2 end up as the highest entry number in the first and second columns, and
		' Var4 is nonzero only when a third column is needed.
		Dim Var1, Var2 As String
		Dim Var4 As Integer
		Dim FormH, Maxi1, Maxi2, Maxi3, Termini As String
		Dim I As Object, H, J As Integer
        Dim Controllo As Boolean

        Controllo = (VB.Dir(CmdBrowse & "\Indice.Html") <> "")
        If Controllo = True Then
            Kill(CmdBrowse & "\Indice.Html")

        End If

        '***
        ' Apre il nuovo file ...
        '***


        FileOpen(2, CmdBrowse & "\Indice.Html", OpenMode.Output)

        ' File number 2 stays open until FileClose at the end, and every PrintLine below writes to
        ' it.
        PrintLine(2, "<html>")
        PrintLine(2, "")
        PrintLine(2, "<head>")
        PrintLine(2, "<title>Indice Progetto di Documentazione</title>")
        PrintLine(2, "<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">")
		PrintLine(2, "<meta name=""GENERATOR"">")
        PrintLine(2, "</head>")
        PrintLine(2, "")
        PrintLine(2, "<body background=""BLULETHR.GIF"" style=""font-family: Arial; font-size: 12"">")
        PrintLine(2, "<div align=""center""><center>")

        Var1 = ""
        Var2 = "0"
        Termini = ""
        FormH = ""
        Maxi1 = ""
        Maxi2 = ""
        Maxi3 = ""
		' H counts only the selected entries, since unselected ones get no link.
		For I = 0 To File1.Items.Count - 1
			If File1.GetSelected(I) = True Then
				H = H + 1
			End If
		Next
		' For H = 7, each share is 2 with 1 left over, so Var1 becomes 3 and Var2 becomes 5:
		' entries 1-3, 4-5 and 6-7.
		If H >= 3 Then
			Var1 = CStr(Int(H / 3))
			Var2 = CStr(Int(H / 3))
			Var4 = Int(H / 3)
			' What is left over after three equal columns: with H = 8 this leaves 2.
			H = H - (CDbl(Var1) + CDbl(Var2) + Var4)
			If H > 0 And H = 1 Then ' Resto 1 ...
				Var1 = CDbl(Var1) + 1
			Else
				If H > 0 And H = 2 Then ' ... Resto 2 ...
					Var1 = CDbl(Var1) + 1
					Var2 = CDbl(Var2) + 1
				End If
			End If
			' Var2 becomes the last J placed in the second column, e.g. 3 and 3 give 6.
			Var2 = CDbl(Var1) + CDbl(Var2)
		Else    '   H a distribuzione nei cicli per voci ...
            ' With fewer than three entries, Var4 stays 0 so no third column is printed, and with
            ' H = 1 Var2 is 0 so only the first column is printed. With H = 0 Var1 is never read
            ' as a number.
            If H = 2 Then
                Var1 = 1
                Var2 = 2
                Var4 = 0
            Else
                If H = 1 Then
                    Var1 = 1
                    Var2 = 0
                    Var4 = 0
                End If
            End If
        End If
        For I = 0 To File1.Items.Count - 1
            If File1.GetSelected(I) = True Then
                ' The last four characters are dropped as the extension, so "Main.frm" links to
                ' CmdBrowse\Main.Html.
                FormH = CmdBrowse & "\" & Mid(VB6.GetItemString(File1, I), 1, VB.Len(VB6.GetItemString(File1, I)) - 4) & ".Html"    ' Riga del File ....
                J = J + 1
                ' J numbers the selected entries in list order, and the Var1 and Var2 bounds place
                ' each link in a column.
                If J <= CDbl(Var1) Then
					Maxi1 = Maxi1 & "<a href=""" & FormH & """>" & VB6.GetItemString(File1, I) & "<br>"
                Else
                    If J > CDbl(Var1) And J <= CDbl(Var2) Then
                        Maxi2 = Maxi2 & "<a href=""" & FormH & """>" & VB6.GetItemString(File1, I) & "<br>"
                    Else
                        Maxi3 = Maxi3 & "<a href=""" & FormH & """>" & VB6.GetItemString(File1, I) & "<br>"
					End If
                End If
            End If

        Next
        PrintLine(2, "<table border=""0"" cellpadding=""0"" cellspacing=""0"" width=""90%"">")
        PrintLine(2, " <tr>")
        PrintLine(2, "   <td align=""center"" valign=""top"" colspan=""5"" width=""100%""><p align=""center""><font size=""7"">Documentazione progetto ...</font><font size=""6""><br>")
        PrintLine(2, "   </font><font size=""5"">Indice generale Form e/o procedure</font>&nbsp;&nbsp;<p align=""center"">&nbsp;</td>")
        PrintLine(2, " </tr>")
        PrintLine(2, "   <tr>")
        PrintLine(2, "     <td width=""30%""></td>")
        PrintLine(2, "     <td width=""5%""></td>")
        PrintLine(2, "     <td width=""30%""></td>")
        PrintLine(2, "     <td width=""5%""></td>")
        PrintLine(2, "     <td width=""30%""></td>")
        PrintLine(2, "   </tr>")
        PrintLine(2, "   <tr>")
		PrintLine(2, "   <td valign=""top"" width=""30%"">" & Maxi1 & "</a></td>")
        PrintLine(2, "    <td width=""5%""></td>")
        ' The second cell appears only when H is at least 2 and the third only when H is at least
        ' 3. The row is closed only inside the third-cell branch.
        If CDbl(Var2) >= 1 Then
			PrintLine(2, "  <td valign=""top"" width=""30%"">" & Maxi2 & "</a></td>")
			PrintLine(2, "    <td width=""5%""></td>")
		End If
		If CDbl(Var4) >= 1 Then
			PrintLine(2, "    <td valign=""top"" width=""30%"">" & Maxi3 & "</a></td>")
			PrintLine(2, "  </tr>")
		End If
		PrintLine(2, "</table>")
		PrintLine(2, "<p align=""center"">&nbsp;</p>")
		PrintLine(2, "<p align=""center""><img border=""0"" src=""Autore.gif"" width=""429"" height=""124""></p>")
		PrintLine(2, "</BODY>")
		PrintLine(2, "</HTML>")
		FileClose(2)

		I = MsgBox("Documentazione HTML riuscita." & Chr(13) & "Vuoi visualizzare l'indice?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Visualizzazione Documentazione HTML")
		If I = vbYes Then
			ChDir(CmdBrowse)
			' Explorer opens the index after the working folder is moved to the output folder.
			I = Shell("Explorer """ & CmdBrowse & "\Indice.Html""", AppWinStyle.MaximizedFocus)
			' The working folder is moved back to the folder shown in Dir1.
			ChDir(Dir1.Path)    '   ??? Non lo memorizzo ....
		End If

	End Sub

	'****
	' Toglie dei caratteri
	'****
	Private Function Togli(ByVal St As String) As String
		Dim A As Integer

		A = 0
		' Every "../" is removed, wherever it occurs, and nothing else changes.
		St = Replace(St, "../", "")
		Togli = St
	End Function

	Public Sub ScriviDir(ByVal MDir As String)
		Dim Fileout, Filein
		' From here on, a failing step is skipped and the next one runs.
		On Error Resume Next

		' A folder is made only if it is missing, with an OK.LOG note inside it. MiaDir is set
		' either way.
		If VB.Dir(MDir, FileAttribute.Directory) = "" Then
			MkDir(MDir)
			FileOpen(7, MDir & "\OK.LOG", OpenMode.Output)
			PrintLine(7, "Ok! Directory Creata, ora mettiamoci al lavoro ...")
			FileClose(7)
			MiaDir = MDir
		Else
			MiaDir = MDir
		End If
		' The selected file is copied from the Dir1 folder into MDir under the same name, but only
		' when its trimmed name is not empty.
		If Len(Trim(File1Leggi.Items(File1Leggi.SelectedIndex))) > 0 Then
			Filein = Dir1.Path & "\" & File1Leggi.Items(File1Leggi.SelectedIndex)
			Fileout = MDir & "\" & File1Leggi.Items(File1Leggi.SelectedIndex)
			FileCopy(Filein, Fileout)
		End If
		Dir1.Refresh()
	End Sub

	Private Function Cerca(ByVal MiaDir As String, ByVal Sorgente As String) As String
		' The cut point is the last "\" in Destinazione, but the cut is applied to Sorgente. With
		' Destinazione "C:\Out" and Sorgente "C:\Src\a.frm", position 3 gives
		' Dir1.Path\Appoggio\Src\a.frm. With no "\", Sorgente is returned unchanged.
		For B = Len(Destinazione) To 1 Step -1
			If Mid(Destinazione, B, 1) = "\" Then
				Sorgente = Dir1.Path & "\Appoggio\" & Mid(Sorgente, B + 1, Len(Sorgente))
				Exit For
			End If
		Next

		Cerca = Sorgente
	End Function

 Private Sub Dir1_Change1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dir1.Change
        On Error GoTo L0
        ' A new folder starts with no source or destination chosen.
        Destinazione = ""
        Sorgente = ""
        File1Leggi.Path = Dir1.Path
        ' Project, web and text files are offered for reading.
        File1Leggi.Pattern = "*.vbp;*.asp;*.html;*.htm;*.vbproj;*.txt"    ' 18/03/10
        File1Leggi.Refresh()
        ChDir(Dir1.Path)
        ' Entries read from the previous folder's project no longer apply.
        File1.Items.Clear()

        If Avvio = False Then
            ' Load reads this line back on the next start to reopen the same folder.
            FileOpen(1, MyDirPath & "\INI\Defaultdir.INI", OpenMode.Output)
            PrintLine(1, Dir1.Path)
            FileClose(1)
        End If
        Exit Sub

L0:
        MsgBox(Err.Number & Err.Description, MsgBoxStyle.Question)
    End Sub

    Private Sub Dir1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dir1.SelectedIndexChanged
        On Error GoTo L0
        Destinazione = ""
        Sorgente = ""
        File1Leggi.Path = Dir1.Path
        ' Unlike the Change handler, this calls CheckControlla and keeps the current file pattern.
        CheckControlla()
        File1Leggi.Refresh()
        ChDir(Dir1.Path)
        File1.Items.Clear()

        If Avvio = False Then
            FileOpen(1, MyDirPath & "\INI\Defaultdir.INI", OpenMode.Output)
            PrintLine(1, Dir1.Path)
            FileClose(1)
        End If
        Exit Sub

L0:
        MsgBox(Err.Number & Err.Description, MsgBoxStyle.Question)
    End Sub

    Private Sub Drive1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Drive1.SelectedIndexChanged

        On Error GoTo Err_Trap
        Dir1.Path = Drive1.Drive
        Destinazione = ""
        Sorgente = ""

' Without an error, control falls through to this label too, and the Err.Number check keeps it
' silent. After an error, the drive is reset to C: and Resume Next carries on after the failed
' step.
Err_Trap:            ' Error-handling routine.
            If Err.Number > 0 Then
                Beep()
            MsgBox("Verificare il Driver .. non risponde", MsgBoxStyle.Critical, "Driver Vuoto (?)")
            Drive1.Drive = "C:"
            Resume Next
            End If
    End Sub

    Private Sub File1Leggi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles File1Leggi.Click
        Dim I As Integer
        Dim VoceForm As String
        Dim Riga As String
        Dim Trovato As Boolean
        Dim LungSx As Integer

        VoceForm = ""
        Riga = ""
        ' A click on the list with no file chosen reads nothing.
        If File1Leggi.SelectedIndex < 0 Then Exit Sub
        ' A file already in the list only beeps; it is not read again.
        For I = 0 To File1.Items.Count - 1
            ' Matching compares the chosen file name with the entry strings already in File1.
            If File1Leggi.Items(File1Leggi.SelectedIndex) = File1.Items(I) Then
                Beep()
                Exit Sub
            End If
        Next
        ' The file is read from the Dir1 folder one line at a time on file number 1.
        FileOpen(1, Dir1.Path & "\" & File1Leggi.Items(File1Leggi.SelectedIndex), OpenMode.Input)
        Trovato = False
        Do Until EOF(1)
            Riga = LineInput(1)
            ' Lines that mention "My Project\" are skipped entirely.
            If InStr(Riga, "My Project\") <> 0 Then
                GoTo Avanti
            End If
            ' Everything from the sixth character on is kept, so "Form=Main.frm" gives "Main.frm".
            If Mid(Riga, 1, 4) = "Form" Then
                File1.Items.Add(Trim(Mid(Riga, 6, Len(Riga))))
                Trovato = True
            ElseIf Mid(Riga, 1, 6) = "Module" Then
                ' The text after the first ";" is kept, so "Module=M1; M1.bas" gives "M1.bas".
                ' With no ";", LungSx is 0 and the whole line is kept.
                LungSx = InStr(1, Riga, ";")
                File1.Items.Add(Trim(Mid(Riga, LungSx + 1, Len(Riga))))
                Trovato = True
            ElseIf Mid(Riga, 1, 5) = "Class" Then
                LungSx = InStr(1, Riga, ";")
                File1.Items.Add(Trim(Mid(Riga, LungSx + 1, Len(Riga))))
                Trovato = True
            ElseIf Mid(Trim(Riga), 1, 17) = "<Compile Include=" Then
                LungSx = InStr(LCase(Riga), ".designer.vb")
                If LungSx = 0 Then
                    Riga = Replace(Trim(Riga), """", "")
                    Riga = Replace(Riga, ">", "")
                    Riga = Replace(Riga, "/", "")
                    Riga = Replace(Riga, "<Compile Include=", "")
                    File1.Items.Add(Trim(Riga))
                    Trovato = True
                End If
            End If
Avanti:
        Loop
        FileClose(1)
        ' A file with no recognised lines is listed under its own name.
        If Trovato = False Then File1.Items.Add(File1Leggi.Items(File1Leggi.SelectedIndex))

        ' The menu caption is set before its handler is called directly, so the handler sees this
        ' text.
        mnuSeleziona.Text = "Seleziona tutto"
        mnuSeleziona_Click(mnuSeleziona, New System.EventArgs())
    End Sub

    Private Sub SnapOK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MyDirPath = My.Application.Info.DirectoryPath
        ' InStr finds the first "\bin", and everything from there on is cut off.
        I = InStr(MyDirPath, "\bin")
        If I > 0 Then MyDirPath = Mid(MyDirPath, 1, I - 1)

        If Dir(MyDirPath & "\INI", FileAttribute.Directory) = "" Then
            MkDir(MyDirPath & "\INI")
        End If
        ' Only the first line is read, and the folder is restored only if it still exists.
        If Not Dir(MyDirPath & "\INI\Defaultdir.INI", FileAttribute.Normal) = "" Then
            FileOpen(1, MyDirPath & "\INI\Defaultdir.INI", OpenMode.Input)
            Stringa = LineInput(1)
            FileClose(1)
            If Not Dir(Stringa, FileAttribute.Directory) = "" Then
                Dir1.Path = Stringa
                File1Leggi.Path = Dir1.Path
                File1Leggi.Pattern = "*.vbp;*.asp;*.html;*.htm;*.vbproj;*.txt"
                File1Leggi.Refresh()


            End If
        End If
        Avvio = False

        ' Default.ini is read from the untrimmed application folder, not MyDirPath. It must hold
        ' at least seventeen lines, which go to TextBox1 through TextBox17 in order.
        If Not Dir(My.Application.Info.DirectoryPath & "\Default.ini", FileAttribute.Normal) = "" Then
            FileOpen(10, My.Application.Info.DirectoryPath & "\Default.ini", OpenMode.Input)
            TextBox1.Text = LineInput(10)
            TextBox2.Text = LineInput(10)
            TextBox3.Text = LineInput(10)
            TextBox4.Text = LineInput(10)
            TextBox5.Text = LineInput(10)
            TextBox6.Text = LineInput(10)
            TextBox7.Text = LineInput(10)
            TextBox8.Text = LineInput(10)
            TextBox9.Text = LineInput(10)
            TextBox10.Text = LineInput(10)
            TextBox11.Text = LineInput(10)
            TextBox12.Text = LineInput(10)
            TextBox13.Text = LineInput(10)
            TextBox14.Text = LineInput(10)
            TextBox15.Text = LineInput(10)
            TextBox16.Text = LineInput(10)
            TextBox17.Text = LineInput(10)
            FileClose(10)
        End If
    End Sub
End Class
End Namespace
