''' <summary>The rules that the jobs rest on: indenting, reading projects, finding logs.</summary>
Public Class RuleTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh harness, since xUnit builds a new instance of the class for every
    ''' test and calls Dispose after it.
    ''' </summary>
    Private ReadOnly Work As New Harness()

    Public Sub Dispose() Implements IDisposable.Dispose
        Work.Dispose()
    End Sub

    ''' <summary>
    ''' One line for each kind of line the indenter tells apart, so the output shows which rule each
    ''' kind falls under.
    ''' </summary>
    Private Shared ReadOnly Page() As String = {"<%", "' comment", "<!-- note", "// js", "/* c */", "", "If x Then", "<tr>", "<td>",
        "--> end", "<p>text</p>", "<a href=""x"">", "<br>", "<img", "plain text", "%>"}

    ''' <summary>Indents Page with Button2, each box n holding the width n.</summary>
    Private Function IndentPage(ByVal Numbered As Boolean, ByVal KeepBlank As Boolean) As String()
        Dim Form = Work.Open("page.asp", Join(Page, vbCrLf))
        ' Box N gets the width N, so an output line's indent names the box whose rule it matched:
        ' "If x Then" comes out with 9 spaces, so it used box 9.
        For N As Integer = 1 To 17
            Form.Panel1.Controls("TextBox" & N).Text = CStr(N)
        Next
        ' The numbered mode appends each line's rule number and adds a footer, and CheckBox1 keeps
        ' the blank input lines.
        Form.TestNumeri.Checked = Numbered
        Form.CheckBox1.Checked = KeepBlank
        Form.File1.Items.Add("page.asp")
        ' Button2 works on the selected entries of File1, so the file must be both listed and
        ' selected.
        Form.File1.SetSelected(0, True)
        Form.Button2.PerformClick()
        ' Each indented file is opened once in Notepad after being written to the name plus
        ' "NEW.txt".
        Work.NotepadGot(1)
        Return Work.Lines("page.aspNEW.txt")
    End Function

    <Fact>
    Public Sub EachLineTakesTheWidthOfItsRule()
        ' "<a href" and "<p>text</p>" take different widths (13 and 14), so tags are matched by
        ' kind and not just by their angle brackets; with KeepBlank off, the input blank line
        ' before "If x Then" is gone.
        Assert.Equal({" <%", "", "  ' comment", "   <!-- note", "    // js", "     /* c */", Space(9) & "If x Then", Space(10) & "<tr>",
            Space(11) & "<td>", Space(12) & "--> end", Space(14) & "<p>text</p>", Space(13) & "<a href=""x"">", Space(15) & "<br>",
            Space(18) & "<img", Space(18) & "plain text", " %>", ""}, IndentPage(False, False))
    End Sub

    <Fact>
    Public Sub NumberedTestTagsEachRuleKeepsBlankLinesAndCountsTheLines()
        ' The footer counts 16 lines, one for each entry in Page, and "If x Then" is tagged
        ' without the dots.
        Assert.Equal({" <%  ..  (1)   ", "", "  ' comment  ..  (2)   ", "   <!-- note  ..  (3)     ", "    // js  ..  (4)     ",
            "     /* c */  ..  (5)     ", "", Space(9) & "If x Then     (9)     ", Space(10) & "<tr>  ..  (10)     ",
            Space(11) & "<td>  ..  (11)     ", Space(12) & "--> end  ..  (12)      ", Space(14) & "<p>text</p>  ..  (14)      ",
            Space(13) & "<a href=""x"">  ..  (13)  ", Space(15) & "<br>  ..  (15)      ", Space(18) & "<img  ..  (16)     ",
            Space(18) & "plain text  ..  (17)      ", " %>  ..  (1)   ", "",
            "<!--=================================================== -->",
            "<!--        Totale Righe = 16                          -->",
            "<!--=================================================== -->"}, IndentPage(True, True))
    End Sub

    <Fact>
    Public Sub SecondMethodIndentsScriptsCommentsTagsAndCode()
        Dim Form = Work.Open("page.asp", Join({"<script>", "var a = 1;", "</script>", "' note", "If a <> b Then", "</div>", "<div>",
            "Dim x", "x = 1", "", vbTab & "<p>"}, vbCrLf))
        Form.File1.Items.Add("page.asp")

        ' Button4 writes the output with File1's item listed but not selected.
        Harness.Raise(Form.Button4, "OnClick")
        Assert.Equal({Space(10) & "<script>", Space(10) & "var a = 1;", Space(10) & "</script>", Space(16) & "' note",
            Space(6) & "If a <> b Then", Space(6) & "</div>", " <div>", Space(6) & "Dim x", Space(6) & "x = 1", " <p>"},
            Work.Lines("page.aspNEW.txt"))
        Form.TestNumeri.Checked = True
        Harness.Raise(Form.Button4, "OnClick")

        ' Numbering on the second method tags each line with a number after fixed padding, and the
        ' footer counts the 11 input lines, including the blank one dropped from the output.
        Assert.Equal({Space(10) & "<script>           (9)   ", Space(10) & "var a = 1;           (9)   ",
            Space(10) & "</script>           (7)   ", Space(16) & "' note     (5)     ", Space(6) & "If a <> b Then           (23)   ",
            Space(6) & "</div>           (21)   ", " <div>           (1)   ", Space(6) & "Dim x     (3)     ",
            Space(6) & "x = 1     (4)     ", " <p>           (1)   ",
            "<!--=================================================== -->",
            "<!--        Totale Righe = 11                          -->",
            "<!--=================================================== -->"}, Work.Lines("page.aspNEW.txt"))
        ' Each of the two Button4 clicks opened the result in Notepad.
        Work.NotepadGot(2)
    End Sub

    <Fact>
    Public Sub AVbprojListsItsCodeFilesAndAnyOtherFileItself()
        ' The project lists four Compile items, but only "Main.vb" and "Tools.vb" reach the file
        ' list below, so the designer file and the file under "My Project" are left out.
        Dim Form = Work.Open("app.vbproj", Join({"<Project>", "  <ItemGroup>", "    <Compile Include=""Main.vb"">",
            "    <Compile Include=""Main.Designer.vb"">", "    <Compile Include=""My Project\AssemblyInfo.vb"" />",
            "    <Compile Include=""Tools.vb"" />", "  </ItemGroup>", "</Project>"}, vbCrLf), "page.htm", "<p>Form=x</p>",
            "Main.vb", "Dim a", "Tools.vb", "Dim b")

        Form.File1Leggi.SelectedIndex = 0
        Harness.Raise(Form.File1Leggi, "OnClick")
        Assert.Equal({"Main.vb", "Tools.vb"}, Work.Entries())
        ' Picking an entry that is not a project adds that file itself to the list, sorted with
        ' the code files.
        Form.File1Leggi.SelectedIndex = 1
        Harness.Raise(Form.File1Leggi, "OnClick")

        Assert.Equal({"Main.vb", "page.htm", "Tools.vb"}, Work.Entries())
        Assert.Equal(3, Form.File1.SelectedItems.Count)
        Form.Button2.PerformClick()
        ' No width boxes are set here, so the 5 spaces come from the form's own starting values.
        Assert.Equal({Space(5) & "Dim b"}, Work.Lines("Tools.vbNEW.txt"))
        ' One Notepad call for each of the three selected files.
        Assert.Equal(3, Work.NotepadGot(3).Length)
    End Sub

    <Fact>
    Public Sub TheLogIsLookedForWithoutThenWithTheLastCharacter()
        ' Logs live under "appoggio" in the work folder; "none.asp" has no log there, and
        ' "empty.log" has no content.
        Dim Form = Work.Open("appoggio/page.log", "done", "appoggio/empty.log", "")
        Form.File1.Items.AddRange({"empty.asp", "none.asp", "page.asp"})

        Form.File1.SetSelected(2, True)
        Harness.Raise(Form.File1, "OnDoubleClick")
        ' A log with text is opened in Notepad by its full path.
        Assert.Equal({Work.Folder & "\appoggio\page.log"}, Work.NotepadGot(2))
        Form.File1.ClearSelected()
        Form.File1.SetSelected(0, True)
        ' An empty log shows a message instead of opening.
        Assert.Equal({"Snap: File vuoto"}, Work.Answer(DialogResult.OK, Sub() Harness.Raise(Form.File1, "OnDoubleClick")))
        Form.File1.ClearSelected()
        Form.File1.SetSelected(1, True)

        ' A missing log shows how to generate it first.
        Assert.Equal({"File non generato ancora ...: Dal menu UTILITY seleziona il primo o secondo menu" & vbCrLf & " per creare prima il file"},
            Work.Answer(DialogResult.OK, Sub() Harness.Raise(Form.File1, "OnDoubleClick")))
    End Sub
End Class
