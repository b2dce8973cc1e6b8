Namespace Snap
Partial Friend Class SnapOK
    Inherits System.Windows.Forms.Form

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The errore handler shows the message and resumes at the statement after the failing one,
        ' so one failure does not end the run.
        On Error GoTo errore
        ' The button waits until this run has finished, so a second click cannot start another.
        Button4.Enabled = False
        Progress.Visible = True
        Progress.Value = 0
        ' Value rises by one per file, so it stops at the file count, two below Max.
        Progress.Max = File1.Items.Count + 2
        For indiceFile As Long = 0 To File1.Items.Count - 1
            System.Windows.Forms.Application.DoEvents()
            Progress.Value = Progress.Value + 1
            Dim min As Long = 5  'minime righe bianche
            Dim riga As Long = 0
            Dim vajo As Boolean = False
            Dim ininizio As Long = 0
            Dim linea As Long
            ' The title bar shows which file is in progress.
            Me.Text = Dir1.Path & "\" & File1.Items.Item(indiceFile) & " ....in lavorazione "
            ' A file that cannot be opened shows its message and is skipped.
            On Error GoTo nonaperto
            FileOpen(1, Dir1.Path & "\" & File1.Items.Item(indiceFile), OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
            ' Restores the general handler so that later errors no longer skip the file.
            On Error GoTo errore
            ' The output name is the input name with NEW.txt appended, e.g. page.htm becomes
            ' page.htmNEW.txt in the same folder; Output mode replaces an existing copy.
            FileOpen(2, Dir1.Path & "\" & File1.Items.Item(indiceFile) & "NEW.txt", OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)

            ' linea is the base indent and stays 1 throughout, so the indents written are 1, 6, 10
            ' or 16 spaces.
            linea = 1
            ' Label 7 is where every GoTo 7 lands after a line is written; it falls into the inner
            ' loop's EOF test, and Exit Do leaves once that loop ends.
            Do Until EOF(1)
7:              System.Windows.Forms.Application.DoEvents()
                Do While EOF(1) = False
                    riga = riga + 1
                    ' riga counts every line read, script lines included, for the footer total.
                    Stringa = LineInput(1)
                    Stringa = Trim(Stringa)
                    ' Tabs are removed anywhere in the line, not only at its ends.
                    Stringa = Replace(Stringa, vbTab, "")
                    ' A script block is copied line by line with fixed indent 10, bypassing the
                    ' other rules, until a line containing "</script>", in any case, or the end of
                    ' the file is found.
                    If Mid(LCase(Stringa), 1, 7) = "<script" Then  ' togliere javascript
8:                      I = InStr(LCase(Stringa), "</script>")
                        If I = 0 Then
                            If TestNumeri.Checked Then
                                PrintLine(2, Space(10) + Trim(Stringa) + "           (9)   ")
                            Else
                                PrintLine(2, Space(10) & Stringa)
                            End If
                        Else
                            If TestNumeri.Checked Then
                                PrintLine(2, Space(10) + Trim(Stringa) + "           (7)   ")
                            Else
                                PrintLine(2, Space(10) & Stringa)
                            End If

                            Stringa = ""
                            GoTo 7
                        End If
                        ' A script block left open at end of file ends the processing of that
                        ' file.
                        If EOF(1) Then GoTo 7
                        Stringa = LineInput(1)
                        Stringa = Trim(Stringa)
                        Stringa = Replace(Stringa, vbTab, "")
                        riga = riga + 1
                        GoTo 8
                    End If
                    ' A blank line never enters this body, so blank lines are dropped from the
                    ' output. Every branch empties Stringa, so the body runs once per line.
                    While Len(Trim(Stringa)) > 0
                        System.Windows.Forms.Application.DoEvents()
                        ' A line starting with an apostrophe gets the deepest indent, linea+15 =
                        ' 16 spaces.
                        If Mid(LCase(Trim(Stringa)), 1, 1) = "'" Then

                            If TestNumeri.Checked Then
                                PrintLine(2, Space(linea + 15) & Stringa & "     (5)     ")
                            Else
                                PrintLine(2, Space(linea + 15) & Stringa)
                            End If
                            Stringa = ""

                            GoTo 7
                        End If
                        ' The check for "<>" comes before the one for "<", so a line holding that
                        ' operator is not indented as a tag and gets 6 spaces.
                        I = InStr(LCase(Stringa), "<>")
                        If Len(Trim(Stringa)) > 0 Then
                            If I > 0 Then

                                If TestNumeri.Checked Then
                                    PrintLine(2, Space(linea + 5) & Stringa & "           (23)   ")
                                Else
                                    PrintLine(2, Space(linea + 5) & Stringa)
                                End If
                                Stringa = ""
                                GoTo 7
                            End If
                        End If
                        ' Any line containing "</" gets 6 spaces, e.g. "</td>" or "<td>x</td>".
                        I = InStr(LCase(Stringa), "</")
                        If Len(Trim(Stringa)) > 0 Then
                            If I > 0 Then

                                If TestNumeri.Checked Then
                                    PrintLine(2, Space(linea + 5) & Stringa & "           (21)   ")
                                Else
                                    PrintLine(2, Space(linea + 5) & Stringa)
                                End If
                                Stringa = ""
                                GoTo 7
                            End If
                        End If
                        ' Other lines containing "<", such as "<td>", get a single space.
                        I = InStr(LCase(Stringa), "<")
                        If I > 0 Then
                            If TestNumeri.Checked Then
                                PrintLine(2, Space(linea) & Stringa & "           (1)   ")
                            Else
                                PrintLine(2, Space(linea) & Stringa)
                            End If
                            Stringa = ""

                        Else
                            If Len(Trim(Stringa)) > 0 Then
                                ' Keywords are matched as leading letters of the lowercased line,
                                ' e.g. "If x Then" becomes six spaces plus the line, marked (3);
                                ' unmatched lines also get 6 spaces but are marked (4).
                                If Mid(LCase(Stringa), 1, 4) = "case" Or Mid(LCase(Stringa), 1, 3) = "dim" Or Mid(LCase(Stringa), 1, 2) = "do" _
                                Or Mid(LCase(Stringa), 1, 4) = "else" Or Mid(LCase(Stringa), 1, 7) = "else if" Or Mid(LCase(Stringa), 1, 12) = "end function" _
                                Or Mid(LCase(Stringa), 1, 6) = "end if" Or Mid(LCase(Stringa), 1, 7) = "end sub" Or Mid(LCase(Stringa), 1, 3) = "for" _
                                 Or Mid(LCase(Stringa), 1, 8) = "function" Or Mid(LCase(Stringa), 1, 2) = "if" Or Mid(LCase(Stringa), 1, 4) = "loop" _
                                 Or Mid(LCase(Stringa), 1, 4) = "next" Or Mid(LCase(Stringa), 1, 7) = "private" _
                                 Or Mid(LCase(Stringa), 1, 6) = "public" Or Mid(LCase(Stringa), 1, 6) = "select" _
                                 Or Mid(LCase(Stringa), 1, 3) = "sub" Then

                                    If TestNumeri.Checked Then
                                        PrintLine(2, Space(linea + 5) & Stringa & "     (3)     ")

                                    Else
                                        PrintLine(2, Space(linea + 5) & Stringa)
                                    End If
                                Else
                                    If Mid(LCase(Trim(Stringa)), 1, 1) = "'" Then
                                        If TestNumeri.Checked Then
                                            PrintLine(2, Space(linea + 15) & Stringa & "     (5)     ")
                                        Else
                                            PrintLine(2, Space(linea + 15) & Stringa)
                                        End If
                                    Else
                                        If TestNumeri.Checked Then
                                            PrintLine(2, Space(linea + 5) & Stringa & "     (4)     ")
                                        Else
                                            PrintLine(2, Space(linea + 5) & Stringa)

                                        End If
                                    End If

                                End If
                                Stringa = ""
                            End If
                        End If
                    End While
                Loop
                Exit Do
            Loop
            ' The footer is written as HTML comments and reports riga.
            If TestNumeri.Checked = True Then
                PrintLine(2, "<!--=================================================== -->")
                PrintLine(2, "<!--        Totale Righe = " & riga & "                          -->")
                PrintLine(2, "<!--=================================================== -->")
            End If
            FileClose(2)

            FileClose(1)
            ' Shell starts Notepad on the finished copy without waiting for it to close.
            Shell("Notepad.exe " & Dir1.Path & "\" & File1.Items.Item(indiceFile) & "NEW.txt", AppWinStyle.NormalFocus)
            GoTo prossimofile
' Resume prossimofile clears the error and moves on to the next file.
nonaperto:
            MsgBox(Err.Description)
            Resume prossimofile
prossimofile:
        Next indiceFile
        ' After the last file, the handles are closed and the button and progress bar are
        ' restored.
        FileClose(2)
        FileClose(1)
        Progress.Value = 0
        Progress.Visible = False
        Button4.Enabled = True
        Exit Sub
' Shows the message, then continues with the statement after the one that failed.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
End Namespace
