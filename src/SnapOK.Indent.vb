' Reads each selected file in the list line by line, trims it, and sorts the line by its leading
' text or its content. The classes are ASP delimiters, comment styles, VB keywords, table tags,
' closing tags, quoted text and tags. Each line is written to a "NEW.txt" copy, indented by the
' number of spaces typed in the matching TextBox. When TestNumeri is checked, each line is tagged
' with its rule number and a line total is added, and each copy is then opened in Notepad. File
' numbers 1 and 2 are reused for every file, and MultiRiga carries the last chosen indent across
' lines so that continuation lines can be placed 5 spaces deeper.
Imports System.Data.Odbc
Imports System.IO
Imports VB = Microsoft.VisualBasic

Namespace Snap
Partial Friend Class SnapOK
    Inherits System.Windows.Forms.Form

    Private Sub IdentazioneHTMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IdentazioneHTMLToolStripMenuItem.Click
        Dim k As Long
        ' Passed as the RecordLength argument of FileOpen, where -1 means the default record
        ' length.
        Const adDefault = -1

        On Error GoTo Errore
        ' The button waits until this run has finished, so a second click cannot start another.
        Button2.Enabled = False
        Progress.Visible = True
        Progress.Value = 0
        ' The bar moves one step per list entry, selected or not, so the extra 2 keeps it short of
        ' full until the loop ends.
        Progress.Max = File1.Items.Count + 2

        For IndiceFile As Long = 0 To File1.Items.Count - 1
            Application.DoEvents()
            Progress.Value = Progress.Value + 1
            Dim NumeroRiga As Long
            Dim PosizioneChiusura As Long
            Dim MultiRiga As Long

            NumeroRiga = 5
            ' Reset per file, so each footer counts only that file's lines.
            k = 0
            If Not File1.GetSelected(IndiceFile) Then
                GoTo ProssimoFile
            End If
            Me.Text = Dir1.Path & "\" & (File1.Items.Item(IndiceFile)) & " ....in lavorazione "


            ' A file that cannot be opened shows its message and is skipped.
            On Error GoTo NonAperto
            ' Input is number 1, and the output at 40 is number 2, named by appending "NEW.txt" to
            ' the full name, so "a.asp" becomes "a.aspNEW.txt".
            FileOpen(1, Dir1.Path & "\" & (File1.Items.Item(IndiceFile)), OpenMode.Input, , , adDefault)
            ' From here on, a failure shows its message and Resume Next continues with the
            ' statement after the one that failed.
            On Error GoTo Errore
            FileOpen(2, Dir1.Path & "\" & (File1.Items.Item(IndiceFile)) & "NEW.txt", OpenMode.Output, , , adDefault)

            Do While Not EOF(1)
' Jumps back to this label skip the Do While test, so the EOF check below is what ends a file,
' through GoTo fine.
ProssimoElemento:
                Application.DoEvents()
                ' k counts the lines read, for the footer total.
                If Not EOF(1) Then
                    Stringa = LineInput(1)
                    k = k + 1
                    ' VB Trim strips only spaces, so a line led by tabs keeps them and fails the
                    ' prefix tests that follow.
                    Stringa = Trim(Stringa)
                    ' An exact "<%", or a line starting with "<%@" or "%>", gets the TextBox1
                    ' indent plus a blank line after it, and skips all other rules.
                    If Stringa = "<%" Or Mid(Stringa, 1, 3) = "<%@" Or Mid(Stringa, 1, 2) = "%>" Then
                        If Not TestNumeri.Checked Then
                            ' Val turns non-numeric text into 0, giving no indent, while a
                            ' negative value makes Space fail, so the line is dropped through
                            ' Resume Next.
                            PrintLine(2, VB.Space(Val(TextBox1.Text)) & Stringa)
                        Else
                            ' The "(n)" suffix shows which rule chose the indent.
                            PrintLine(2, VB.Space(Val(TextBox1.Text)) & Stringa & "  ..  (1)   ")
                        End If
                        ' Remembered so that continuation lines at fine1 and fine2 can be placed
                        ' relative to it.
                        MultiRiga = Val(TextBox1.Text)
                        PrintLine(2, "")
                        GoTo ProssimoElemento
                    End If

                Else
                    GoTo fine
                End If

                '============== COMMENTO SINGOLO ==========
                '=== RIGA vuota = da eliminare
                If Len(Trim(Stringa)) = 0 Then
                    ' Blank lines are kept only when CheckBox1 is checked, and MultiRiga is left
                    ' unchanged.
                    If CheckBox1.Checked Then
                        PrintLine(2, Stringa)
                    End If
                ElseIf Mid(Trim(Stringa), 1, 1) = "'" Then
                    If Not TestNumeri.Checked Then
                        PrintLine(2, VB.Space(Val(TextBox2.Text)) & Stringa)
                    Else
                        PrintLine(2, VB.Space(Val(TextBox2.Text)) & Stringa & "  ..  (2)   ")
                    End If
                    MultiRiga = Val(TextBox2.Text)
                ElseIf Mid(Trim(Stringa), 1, 4) = "<!--" Then
                    If Not TestNumeri.Checked Then
                        PrintLine(2, VB.Space(Val(TextBox3.Text)) & Stringa)
                    Else
                        PrintLine(2, VB.Space(Val(TextBox3.Text)) & Stringa & "  ..  (3)     ")
                    End If
                    MultiRiga = Val(TextBox3.Text)

                ElseIf Mid(Trim(Stringa), 1, 2) = "//" Then
                    If Not TestNumeri.Checked Then
                        PrintLine(2, VB.Space(Val(TextBox4.Text)) & Stringa)
                    Else
                        PrintLine(2, VB.Space(Val(TextBox4.Text)) & Stringa & "  ..  (4)     ")
                    End If
                    MultiRiga = Val(TextBox4.Text)

                    '========== Commenti multiriga asp ==========
                    '========== Tipo 1 =====================
                ElseIf Mid(Trim(Stringa), 1, 2) = "/*" Or Mid(Trim(Stringa), 1, 2) = "*/" Then
                    If Not TestNumeri.Checked Then
                        PrintLine(2, VB.Space(Val(TextBox5.Text)) & Stringa)
                    Else
                        PrintLine(2, VB.Space(Val(TextBox5.Text)) & Stringa & "  ..  (5)     ")
                    End If
                    MultiRiga = Val(TextBox5.Text)

                Else

                    ' These are prefix tests, so a line such as "double = 1" also matches "do".
                    ' MultiRiga is not updated in this branch.
                    If Mid(LCase(Stringa), 1, 4) = "case" Or Mid(LCase(Stringa), 1, 3) = "dim" Or Mid(LCase(Stringa), 1, 2) = "do" Or Mid(LCase(Stringa), 1, 4) = "else" Or Mid(LCase(Stringa), 1, 7) = "else if" Or Mid(LCase(Stringa), 1, 12) = "end function" Or Mid(LCase(Stringa), 1, 6) = "end if" Or Mid(LCase(Stringa), 1, 7) = "end sub" Or Mid(LCase(Stringa), 1, 3) = "for" Or Mid(LCase(Stringa), 1, 8) = "function" Or Mid(LCase(Stringa), 1, 2) = "if" Or Mid(LCase(Stringa), 1, 4) = "loop" Or Mid(LCase(Stringa), 1, 4) = "next" Or Mid(LCase(Stringa), 1, 7) = "private" Or Mid(LCase(Stringa), 1, 6) = "public" Or Mid(LCase(Stringa), 1, 6) = "select" Or Mid(LCase(Stringa), 1, 3) = "sub" Then
                        If TestNumeri.Checked Then
                            PrintLine(2, VB.Space(Val(TextBox9.Text)) & Stringa & "     (9)     ")
                        Else
                            PrintLine(2, VB.Space(Val(TextBox9.Text)) & Stringa)
                        End If

                        '-----fine 9 per vb

                        '================ HTML inizio =================== 
                    ElseIf Mid(Trim(LCase(Stringa)), 1, 3) = "<tr" Or Mid(Trim(LCase(Stringa)), 1, 4) = "</tr" Then
                        If Not TestNumeri.Checked Then
                            PrintLine(2, VB.Space(Val(TextBox10.Text)) & Stringa)
                        Else
                            PrintLine(2, VB.Space(Val(TextBox10.Text)) & Stringa & "  ..  (10)     ")
                        End If
                        MultiRiga = Val(TextBox10.Text)
                    ElseIf Mid(Trim(LCase(Stringa)), 1, 3) = "<td" Or Mid(Trim(LCase(Stringa)), 1, 4) = "</td" Then
                        If Not TestNumeri.Checked Then
                            PrintLine(2, VB.Space(Val(TextBox11.Text)) & Stringa)
                        Else
                            PrintLine(2, VB.Space(Val(TextBox11.Text)) & Stringa & "  ..  (11)     ")
                        End If
                        MultiRiga = Val(TextBox11.Text)
                    ElseIf Mid(Trim(LCase(Stringa)), 1, 4) = "<!--" Or Mid(Trim(LCase(Stringa)), 1, 3) = "-->" Then
                        If Not TestNumeri.Checked Then
                            PrintLine(2, VB.Space(Val(TextBox12.Text)) & Stringa)
                        Else
                            PrintLine(2, VB.Space(Val(TextBox12.Text)) & Stringa & "  ..  (12)      ")
                        End If
                        MultiRiga = Val(TextBox12.Text)
                    Else

                        '***************
                        'Eliminazione TAB incondizionatamente ==> ogni tab viene eliminato
                        '***************
                        Stringa = Replace(Stringa, Chr(9), "")

                        ' Checked before the quote and tag tests, so this rule wins over 13 and
                        ' 15.
                        If MyFind(Stringa, "</") Or MyFind(Stringa, "%>") Then
                            If Not TestNumeri.Checked Then
                                PrintLine(2, VB.Space(Val(TextBox14.Text)) & Stringa)
                            Else
                                PrintLine(2, VB.Space(Val(TextBox14.Text)) & Stringa & "  ..  (14)      ")
                            End If
                            MultiRiga = Val(TextBox14.Text)
                        Else


                            ' Any double quote anywhere in the line selects rule 13.
                            I = InStr(Stringa, """")

                            If I > 0 Then
                                If Not TestNumeri.Checked Then
                                    PrintLine(2, VB.Space(Val(TextBox13.Text)) & Stringa)
                                Else
                                    PrintLine(2, VB.Space(Val(TextBox13.Text)) & Stringa & "  ..  (13)  ")
                                End If
                                MultiRiga = Val(TextBox13.Text)
                            Else
                                ' A line with no quote that holds both "<" and ">" is a complete
                                ' tag, and it takes TextBox15 without changing MultiRiga.
                                I = InStr(Stringa, "<")
                                If I > 0 Then
                                    PosizioneChiusura = InStr(Stringa, ">")
                                    If PosizioneChiusura > 0 Then
                                        If Not TestNumeri.Checked Then
                                            PrintLine(2, VB.Space(Val(TextBox15.Text)) & Stringa)
                                        Else
                                            PrintLine(2, VB.Space(Val(TextBox15.Text)) & Stringa & "  ..  (15)      ")
                                        End If
                                    Else
                                        ' A "<" with no ">" is treated as a tag continuing onto
                                        ' later lines.
                                        GoTo fine1
                                    End If
                                Else
                                    ' Lines with neither quotes nor "<" are treated as
                                    ' continuation text.
                                    GoTo fine2
                                End If
                            End If
                        End If
                    End If
                End If
                ' Goes back to read the next line, bypassing the fine labels.
                GoTo ProssimoElemento
fine1:
                If Not TestNumeri.Checked Then
                    ' For example, with MultiRiga 4 the line gets 9 spaces.
                    PrintLine(2, VB.Space(MultiRiga + 5) & Stringa)
                Else
                    PrintLine(2, VB.Space(MultiRiga + 5) & Stringa & "  ..  (16)     ")
                End If
                GoTo fine3
fine2:
                ' A line made only of tabs is empty after the tab removal above, so it is dropped
                ' here.
                If Len(Trim(Stringa)) > 0 Then
                    If Not TestNumeri.Checked Then
                        PrintLine(2, VB.Space(MultiRiga + 5) & Stringa)
                    Else
                        PrintLine(2, VB.Space(MultiRiga + 5) & Stringa & "  ..  (17)      ")
                    End If
                End If

' Falls through to Loop, which tests EOF again before reading.
fine3:
            Loop

fine:
            ' The total is written in HTML comment form, only when TestNumeri is checked.
            If TestNumeri.Checked Then
                PrintLine(2, "<!--=================================================== -->")
                PrintLine(2, "<!--        Totale Righe = " & k & "                          -->")
                PrintLine(2, "<!--=================================================== -->")
            End If

            ' Both numbers are reopened for the next file, so they must be closed here.
            FileClose(2)
            FileClose(1)
            ' Opens the finished copy in Notepad without waiting for it to close.
            Shell("Notepad.exe " & Dir1.Path & "\" & File1.Items.Item(IndiceFile) & "NEW.txt", AppWinStyle.NormalFocus)
            GoTo ProssimoFile
' Reached only from the input FileOpen, and Resume clears the error before moving to the next
' file.
NonAperto:
            MsgBox(Err.Description)
            Resume ProssimoFile
ProssimoFile:
        Next IndiceFile
        ' Hides and resets the bar and re-enables Button2 once every entry has been handled.
        Progress.Value = 0
        Progress.Visible = False
        Button2.Enabled = True

        ' Keeps normal completion from falling into the error handler.
        Exit Sub
Errore:
        MsgBox(Err.Description)
        ' If the output cannot be created, the reads and writes that follow also fail, and each
        ' one shows its own message.
        Resume Next

    End Sub

End Class
End Namespace
