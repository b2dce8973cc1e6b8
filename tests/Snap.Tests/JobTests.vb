''' <summary>One test for each job of the window, driven through its own controls.</summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new Harness: its own temporary folder, a fake Notepad first on PATH that
    ''' appends its arguments to a log, and no Default.ini or Defaultdir.INI in the program folder.
    ''' </summary>
    Private ReadOnly Work As New Harness()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Harness.Dispose asserts that no message box was seen outside Answer, so a stray box
        ' fails the test after cleanup.
        Work.Dispose()
    End Sub

    ''' <summary>
    ''' Parallel runs are disabled for the assembly, so the shared INI files and PATH are used by
    ''' one test at a time.
    ''' </summary>
    <Fact>
    Public Sub StartRestoresTheWidthsAndTheSavedFolder()
        ' Range(21, 17) writes 21 through 37, one per line, so TextBox1 expects 21 and TextBox17
        ' expects 37, in the same order Button1_Click writes them.
        File.WriteAllLines(Path.Combine(Harness.ProgramFolder, "Default.ini"), Enumerable.Range(21, 17).Select(Function(N) CStr(N)))
        File.WriteAllText(Path.Combine(Harness.ProgramFolder, "INI", "Defaultdir.INI"), Work.Folder & vbCrLf)
        Work.Write("a.asp", "") : Work.Write("b.htm", "") : Work.Write("c.txt", "")

        Dim Form = Work.Start()

        Assert.Equal("21", Form.TextBox1.Text)
        Assert.Equal("37", Form.TextBox17.Text)
        Assert.Equal(Work.Folder, Form.Dir1.Path)
        ' FileListBox.Refresh sorts names ignoring case, which fixes the expected order.
        Assert.Equal({"a.asp", "b.htm", "c.txt"}, Form.File1Leggi.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub StartSkipsASavedFolderThatIsGone()
        ' The "-gone" folder is never created.
        File.WriteAllText(Path.Combine(Harness.ProgramFolder, "INI", "Defaultdir.INI"), Work.Folder & "-gone" & vbCrLf)

        Dim Form = Work.Start()

        Assert.NotEqual(Work.Folder & "-gone", Form.Dir1.Path)
        ' "10" is TextBox1's default, the value its Tag restores in RestoringDefaultsAsksFirst.
        Assert.Equal("10", Form.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub OpeningAFolderListsItsFilesAndSavesIt()
        ' d.vb is expected to stay out of File1Leggi while e.vbproj is listed.
        Work.Write("sub/a.vbp", "") : Work.Write("sub/b.HTML", "") : Work.Write("sub/c.txt", "") : Work.Write("sub/d.vb", "")
        Work.Write("sub/e.vbproj", "")
        Dim Form = Work.Open()
        ' A stale entry checks that opening a folder empties File1.
        Form.File1.Items.Add("old.asp")

        ' Fill lists the folders above first and sorted subfolders after, so the last row is the
        ' only subfolder, "sub".
        Dim Spot = Form.Dir1.GetItemRectangle(Form.Dir1.Items.Count - 1)
        For Each Clicks As Integer In {1, 2}
            ' A press with one click and then a press with two lets the list raise DoubleClick;
            ' DirListBox.OnMouseUp then opens the folder once the mouse-up is handled.
            Dim Mouse As New MouseEventArgs(MouseButtons.Left, Clicks, Spot.X + 5, Spot.Y + 5, 0)
            Harness.Raise(Form.Dir1, "OnMouseDown", Mouse)
            Harness.Raise(Form.Dir1, "OnMouseUp", Mouse)
        Next

        Assert.Equal(Path.Combine(Work.Folder, "sub"), Form.Dir1.Path)
        Assert.Equal({"a.vbp", "b.HTML", "c.txt", "e.vbproj"}, Form.File1Leggi.Items.Cast(Of String))
        Assert.Empty(Form.File1.Items)
        Assert.Equal(Path.Combine(Work.Folder, "sub"), File.ReadAllLines(Path.Combine(Harness.ProgramFolder, "INI", "Defaultdir.INI"))(0))
    End Sub

    <Fact>
    Public Sub ADriveThatDoesNotAnswerFallsBackToTheSystemDrive()
        Dim Form = Work.Open()
        ' This entry names a folder that does not exist, so choosing it is expected to show one
        ' message box.
        Form.Drive1.Items.Add(Work.Folder & "-gone")

        Dim Seen = Work.Answer(DialogResult.OK, Sub() Form.Drive1.SelectedIndex = Form.Drive1.Items.Count - 1)

        Assert.Equal({"Driver Vuoto (?): Verificare il Driver .. non risponde"}, Seen)
        ' Both lists are expected to fall back to the root of Work.Folder.
        Assert.Equal(Path.GetPathRoot(Work.Folder), Form.Drive1.Drive)
        Assert.Equal(Path.GetPathRoot(Work.Folder), Form.Dir1.Path)
    End Sub

    <Fact>
    Public Sub TypeBoxesChooseTheFilesListed()
        ' Open takes name/text pairs; these three files are empty.
        Dim Form = Work.Open("a.html", "", "b.ASP", "", "c.htm", "")

        Form.CheckBox7.Checked = False
        ' Refresh lowercases names before matching, so b.ASP is expected to return once CheckBox7
        ' is checked; c.htm is expected to match neither caption.
        Assert.Equal({"a.html"}, Form.File1Leggi.Items.Cast(Of String))
        Form.CheckBox7.Checked = True
        Assert.Equal({"a.html", "b.ASP"}, Form.File1Leggi.Items.Cast(Of String))
        Form.CheckBox6.Checked = False
        ' With both boxes unchecked, CheckControlla takes its else branch and empties the list.
        Form.CheckBox7.Checked = False
        Assert.Empty(Form.File1Leggi.Items)
    End Sub

    <Fact>
    Public Sub ClickingAProjectListsItsFilesSelected()
        Dim Form = Work.Open("app.vbp", "Type=Exe" & vbCrLf & "Form=Main.frm" & vbCrLf & "Module=Tools; Tools.bas" & vbCrLf & "Class=Item; Item.cls" & vbCrLf)
        ' A click with nothing selected is expected to add nothing.
        Harness.Raise(Form.File1Leggi, "OnClick")
        Assert.Empty(Form.File1.Items)

        Form.File1Leggi.SelectedIndex = 0
        Harness.Raise(Form.File1Leggi, "OnClick")

        ' The expected entries are the file names from the Form, Module and Class lines, taking
        ' the part after "; " where there is one; they are sorted, and each is selected.
        Assert.Equal({"Item.cls", "Main.frm", "Tools.bas"}, Work.Entries())
        Assert.Equal(3, Form.File1.SelectedItems.Count)
    End Sub

    <Fact>
    Public Sub SelectAllTogglesEveryEntry()
        Dim Form = Work.Open()
        Form.File1.Items.AddRange({"a.asp", "b.asp"})

        ' Each click flips the selection and the menu caption between the two texts.
        Form.mnuSeleziona.PerformClick()
        Assert.Equal(2, Form.File1.SelectedItems.Count)
        Assert.Equal("DeSeleziona tutto", Form.mnuSeleziona.Text)
        Form.mnuSeleziona.PerformClick()
        Assert.Empty(Form.File1.SelectedItems)
        Assert.Equal("Seleziona tutto", Form.mnuSeleziona.Text)
    End Sub

    <Fact>
    Public Sub TheRedButtonEmptiesTheList()
        Dim Form = Work.Open()
        Form.File1.Items.AddRange({"a.asp", "b.asp"})

        ' Button3's loop empties the list on its first pass.
        Form.Button3.PerformClick()

        Assert.Empty(Form.File1.Items)
    End Sub

    <Fact>
    Public Sub IndentWritesAndShowsACopyOfEachSelectedFile()
        Dim Form = Work.Open("a.html", "<tr>" & vbCrLf, "b.asp", "<td>" & vbCrLf, "c.asp", "<tr>" & vbCrLf)
        ' gone.asp is selected but has no file, and c.asp exists but is not selected.
        Form.File1.Items.AddRange({"a.html", "gone.asp", "b.asp", "c.asp"})
        For Each Name As String In {"a.html", "gone.asp", "b.asp"}
            Form.File1.SetSelected(Form.File1.Items.IndexOf(Name), True)
        Next

        Dim Seen = Work.Answer(DialogResult.OK, Sub() Form.Button2.PerformClick())

        Assert.Contains("gone.asp", Assert.Single(Seen))
        Assert.False(File.Exists(Path.Combine(Work.Folder, "gone.aspNEW.txt")))
        ' Each selected file gets a copy named with "NEW.txt" appended; <tr> is expected to be
        ' indented 12 spaces and <td> 16.
        Assert.Equal({Space(12) & "<tr>"}, Work.Lines("a.htmlNEW.txt"))
        Assert.Equal({Space(16) & "<td>"}, Work.Lines("b.aspNEW.txt"))
        Assert.False(File.Exists(Path.Combine(Work.Folder, "c.aspNEW.txt")))
        ' NotepadGot waits for two starts and sorts the log lines; the paths keep the backslash
        ' the code joins with.
        Assert.Equal({Work.Folder & "\a.htmlNEW.txt", Work.Folder & "\b.aspNEW.txt"}, Work.NotepadGot(2))
    End Sub

    <Fact>
    Public Sub SecondMethodWritesAndShowsACopyOfEveryFile()
        Dim Form = Work.Open("a.html", "<tr>" & vbCrLf, "b.asp", "Dim x" & vbCrLf,
            "c.asp", Join({"<SCRIPT>", "x", "</SCRIPT>", "<p>"}, vbCrLf), "d.asp", "<script>" & vbCrLf & "var a;")
        Form.File1.Items.AddRange({"a.html", "gone.asp", "b.asp", "c.asp", "d.asp"})

        ' Button4 is expected to handle every listed file, selected or not.
        Dim Seen = Work.Answer(DialogResult.OK, Sub() Harness.Raise(Form.Button4, "OnClick"))

        Assert.Contains("gone.asp", Assert.Single(Seen))
        Assert.Equal({" <tr>"}, Work.Lines("a.htmlNEW.txt"))
        Assert.Equal({Space(6) & "Dim x"}, Work.Lines("b.aspNEW.txt"))
        ' Lines from <SCRIPT> to </SCRIPT> are expected to get 10 spaces, and the <p> after them
        ' 1.
        Assert.Equal({Space(10) & "<SCRIPT>", Space(10) & "x", Space(10) & "</SCRIPT>", " <p>"}, Work.Lines("c.aspNEW.txt"))
        ' The script tag is matched in either case, and an unclosed block keeps the 10-space
        ' indent to the end.
        Assert.Equal({Space(10) & "<script>", Space(10) & "var a;"}, Work.Lines("d.aspNEW.txt"))
        Assert.Equal({"a.html", "b.asp", "c.asp", "d.asp"}.Select(Function(Name) Work.Folder & "\" & Name & "NEW.txt"), Work.NotepadGot(4))
    End Sub

    <Fact>
    Public Sub TheParametersPanelShowsAndHides()
        Dim Form = Work.Open()

        ' The menu item toggles the panel; Button5 and a double-click on the panel or its picture
        ' are each expected to hide it.
        Form.ParametriDiToolStripMenuItem.PerformClick()
        Assert.True(Form.Panel1.Visible)
        Form.ParametriDiToolStripMenuItem.PerformClick()
        Assert.False(Form.Panel1.Visible)
        Form.ParametriDiToolStripMenuItem.PerformClick()
        Form.Button5.PerformClick()
        Assert.False(Form.Panel1.Visible)
        Form.ParametriDiToolStripMenuItem.PerformClick()
        Harness.Raise(Form.Panel1, "OnDoubleClick")
        Assert.False(Form.Panel1.Visible)
        Form.ParametriDiToolStripMenuItem.PerformClick()
        Harness.Raise(Form.PictureBox1, "OnDoubleClick")
        Assert.False(Form.Panel1.Visible)
    End Sub

    <Fact>
    Public Sub SavedDefaultsComeBackAtTheNextStart()
        Dim Form = Work.Open()
        Form.TextBox1.Text = "7"
        ' Val saves "12.5mm" as 12.5; TextBox2 is expected back as its untouched default, 1.
        Form.TextBox17.Text = "12.5mm"
        Form.ParametriDiToolStripMenuItem.PerformClick()

        Form.Button1.PerformClick()
        Form.Dispose()
        Form = Work.Start()

        Assert.Equal(7, Val(Form.TextBox1.Text))
        Assert.Equal(1, Val(Form.TextBox2.Text))
        Assert.Equal(12.5, Val(Form.TextBox17.Text))
    End Sub

    <Fact>
    Public Sub RestoringDefaultsAsksFirst()
        Dim Form = Work.Open()
        Form.TextBox1.Text = "7"
        Form.TextBox15.Text = "8"
        Form.ParametriDiToolStripMenuItem.PerformClick()

        ' Answering No shows a single box and keeps the typed values; Yes restores each box from
        ' its Tag.
        Assert.Single(Work.Answer(DialogResult.No, Sub() Form.Button6.PerformClick()))
        Assert.Equal("7", Form.TextBox1.Text)
        Dim Seen = Work.Answer(DialogResult.Yes, Sub() Form.Button6.PerformClick())

        Assert.Equal({"Ripristino in corso: Sei sicuro di voler ripristinare i dati di stampa di default?"}, Seen)
        Assert.Equal("10", Form.TextBox1.Text)
        Assert.Equal("15", Form.TextBox15.Text)
    End Sub

    <Fact>
    Public Sub DoubleClickShowsTheFilesLog()
        ' For "abc1.asp" the dot is at 5, and 5-2=3 gives "abc.log". "Makefile" has no dot, so
        ' InStr finds the one appended at 9, and 9-2=7 gives "makefil.log".
        Dim Form = Work.Open("appoggio/abc.log", "done", "appoggio/makefil.log", "done")
        Form.File1.Items.AddRange({"abc1.asp", "Makefile"})
        Form.File1.SetSelected(0, True)
        Form.File1.SetSelected(1, True)

        Harness.Raise(Form.File1, "OnDoubleClick")

        Assert.Equal({Work.Folder & "\appoggio\abc.log", Work.Folder & "\appoggio\makefil.log"}, Work.NotepadGot(2))
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Dim Form = Work.Open()

        ' The exit menu item is expected to close and dispose the form.
        Form.mnuend.PerformClick()

        Assert.True(Form.IsDisposed)
    End Sub
End Class
