' Runs a settings panel on the form. Two checkboxes choose which file patterns a file list shows
' for the folder picked in a directory control. Seventeen text boxes hold numeric print values.
' Those values can be reset to defaults kept in each box's Tag after a confirmation prompt, or
' saved one per line to Default.ini in the application folder. Both checkbox handlers run
' CheckControlla, which rebuilds the pattern from scratch each time so the list matches the
' current combination.
Imports System.IO
Imports Microsoft.VisualBasic.FileSystem
Namespace Snap
Partial Class SnapOK
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents TestNumeri As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Hands off to the menu item's handler, so the button and the menu run the same code.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        IdentazioneHTMLToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Empties File1; when the list is already empty the loop body never runs.
        For I = 0 To File1.Items.Count - 1
            File1.Items.Clear()
        Next
    End Sub

    Public Sub CheckControlla()
        ' Stringa is reset first so earlier selections never carry into the new pattern.
        Stringa = ""
        If CheckBox6.Checked Then Stringa = Stringa & CheckBox6.Text & ";"
        If CheckBox7.Checked Then Stringa = Stringa & CheckBox7.Text & ";"
        ' Each checked box appends its caption plus a separator. With boxes captioned A and B both
        ' checked the text is "A;B;", and Mid drops the last character to give "A;B". With nothing
        ' checked the text stays empty and the list is cleared instead.
        If Len(Trim(Stringa)) > 0 Then
            Stringa = Mid(Stringa, 1, Len(Stringa) - 1)
            ' Path is set before Pattern and Refresh so the list reloads from the folder currently
            ' chosen in Dir1.
            File1Leggi.Path = Dir1.Path
            File1Leggi.Pattern = Stringa
            File1Leggi.Refresh()
        Else
            For I = 0 To File1Leggi.Items.Count - 1
                File1Leggi.Items.Clear()
            Next
        End If
    End Sub

    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        CheckControlla()
    End Sub

    Private Sub CheckBox7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        CheckControlla()
    End Sub

    Private Sub TestNumeri_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Panel1 can be used only while TestNumeri is ticked.
        If TestNumeri.Checked Then
            Panel1.Enabled = True
        Else
            Panel1.Enabled = False
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Panel1.Visible = False
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' MsgBox returns the pressed button as a MsgBoxResult, held here as a number for the
        ' comparison.
        Dim Risposta As Long = MsgBox("Sei sicuro di voler ripristinare i dati di stampa di default?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Ripristino in corso")
        ' Answering No leaves every field unchanged.
        If Risposta = MsgBoxResult.Yes Then
            ' Each box's Tag holds its default, so copying Tag into Text restores it.
            TextBox1.Text = TextBox1.Tag
            TextBox2.Text = TextBox2.Tag
            TextBox3.Text = TextBox3.Tag
            TextBox4.Text = TextBox4.Tag
            TextBox5.Text = TextBox5.Tag
            TextBox6.Text = TextBox6.Tag
            TextBox7.Text = TextBox7.Tag
            TextBox8.Text = TextBox8.Tag
            TextBox9.Text = TextBox9.Tag
            TextBox10.Text = TextBox10.Tag
            TextBox11.Text = TextBox11.Tag
            TextBox12.Text = TextBox12.Tag
            TextBox13.Text = TextBox13.Tag
            TextBox14.Text = TextBox14.Tag
            TextBox15.Text = TextBox15.Tag
            TextBox16.Text = TextBox16.Tag
            TextBox17.Text = TextBox17.Tag
        End If
    End Sub

    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Writes the same seventeen lines as Button1_Click.
        FileOpen(10, My.Application.Info.DirectoryPath & "\Default.ini", OpenMode.Output)
        PrintLine(10, Val(TextBox1.Text))
        PrintLine(10, Val(TextBox2.Text))
        PrintLine(10, Val(TextBox3.Text))
        PrintLine(10, Val(TextBox4.Text))
        PrintLine(10, Val(TextBox5.Text))
        PrintLine(10, Val(TextBox6.Text))
        PrintLine(10, Val(TextBox7.Text))
        PrintLine(10, Val(TextBox8.Text))
        PrintLine(10, Val(TextBox9.Text))
        PrintLine(10, Val(TextBox10.Text))
        PrintLine(10, Val(TextBox11.Text))
        PrintLine(10, Val(TextBox12.Text))
        PrintLine(10, Val(TextBox13.Text))
        PrintLine(10, Val(TextBox14.Text))
        PrintLine(10, Val(TextBox15.Text))
        PrintLine(10, Val(TextBox16.Text))
        PrintLine(10, Val(TextBox17.Text))
        FileClose(10)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' OpenMode.Output creates or overwrites Default.ini, so each save replaces the whole file.
        FileOpen(10, My.Application.Info.DirectoryPath & "\Default.ini", OpenMode.Output)
        ' Val keeps only the leading number of each box, so "12abc" is written as 12 and
        ' non-numeric text as 0. Line order is the only link between a value and its box.
        PrintLine(10, Val(TextBox1.Text))
        PrintLine(10, Val(TextBox2.Text))
        PrintLine(10, Val(TextBox3.Text))
        PrintLine(10, Val(TextBox4.Text))
        PrintLine(10, Val(TextBox5.Text))
        PrintLine(10, Val(TextBox6.Text))
        PrintLine(10, Val(TextBox7.Text))
        PrintLine(10, Val(TextBox8.Text))
        PrintLine(10, Val(TextBox9.Text))
        PrintLine(10, Val(TextBox10.Text))
        PrintLine(10, Val(TextBox11.Text))
        PrintLine(10, Val(TextBox12.Text))
        PrintLine(10, Val(TextBox13.Text))
        PrintLine(10, Val(TextBox14.Text))
        PrintLine(10, Val(TextBox15.Text))
        PrintLine(10, Val(TextBox16.Text))
        PrintLine(10, Val(TextBox17.Text))
        ' Closing flushes the output and frees file number 10 so the next save can reopen it.
        FileClose(10)
    End Sub
End Class
End Namespace
