Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a folder of their own, a Notepad that writes down what it is given, the
''' program's window opened on that folder, and answers to its message boxes.
''' </summary>
Friend Class Harness
    Implements IDisposable

    Public Shared ReadOnly ProgramFolder As String = My.Application.Info.DirectoryPath
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "snap-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Notepad As String = Folder & ".notepad"
    Public Form As Snap.SnapOK
    Private Reply As DialogResult = DialogResult.OK
    Private ReadOnly Seen As New List(Of String)
    Private Watch As Timer

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Directory.CreateDirectory(Notepad)
        File.WriteAllText(Path.Combine(Notepad, "Notepad.exe"), "#!/bin/sh" & vbLf & "printf '%s\n' ""$*"" >> """ & Notepad & "/log""" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(Notepad, "Notepad.exe")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Notepad & ":" & Environment.GetEnvironmentVariable("PATH"))
        File.Delete(Path.Combine(ProgramFolder, "Default.ini"))
        File.Delete(Path.Combine(ProgramFolder, "INI", "Defaultdir.INI"))
    End Sub

    ''' <summary>Writes the files into the folder and opens the window there, as a double-click on the folder does.</summary>
    Public Function Open(ParamArray NamesAndTexts() As String) As Snap.SnapOK
        For I As Integer = 0 To NamesAndTexts.Length - 1 Step 2
            Write(NamesAndTexts(I), NamesAndTexts(I + 1))
        Next
        Start()
        Form.Dir1.Path = Folder
        Return Form
    End Function

    ''' <summary>Opens the window as the program does, answering from then on every message box it shows.</summary>
    Public Function Start() As Snap.SnapOK
        If Watch Is Nothing Then
            Watch = New Timer With {.Interval = 50}
            AddHandler Watch.Tick, AddressOf AnswerBoxes
            Watch.Start()
        End If
        Form = New Snap.SnapOK()
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    Public Sub Write(ByVal Name As String, ByVal Text As String)
        Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Folder, Name)))
        File.WriteAllText(Path.Combine(Folder, Name), Text)
    End Sub

    Public Function Lines(ByVal Name As String) As String()
        Return File.ReadAllLines(Path.Combine(Folder, Name))
    End Function

    ''' <summary>The File1 entries, as the list shows them.</summary>
    Public Function Entries() As String()
        Return Form.File1.Items.Cast(Of Object).Select(Function(Item) CStr(Item)).ToArray()
    End Function

    ''' <summary>Raises a control's event as the mouse does, e.g. Raise(List, "OnDoubleClick").</summary>
    Public Shared Sub Raise(ByVal Target As Control, ByVal Handler As String, Optional ByVal Args As EventArgs = Nothing)
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {If(Args, EventArgs.Empty)})
    End Sub

    Private Sub AnswerBoxes()
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Box.GetType().Name = "MessageBoxForm" AndAlso Box.DialogResult = DialogResult.None Then
                Seen.Add(Box.Text & ": " & Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box))
                Box.DialogResult = Reply
            End If
        Next
    End Sub

    ''' <summary>Runs Action, answering each message box it shows with Given; gives back "caption: text" of each.</summary>
    Public Function Answer(ByVal Given As DialogResult, ByVal Action As Action) As String()
        Reply = Given
        Action()
        Reply = DialogResult.OK
        Dim Boxes() As String = Seen.ToArray()
        Seen.Clear()
        Return Boxes
    End Function

    ''' <summary>What Notepad was given, one line a start in sorted order, once Count starts have come and a moment has passed for any more.</summary>
    Public Function NotepadGot(ByVal Count As Integer) As String()
        Dim Log As String = Path.Combine(Notepad, "log")
        Dim Waited As Integer = 0
        Do While Waited < 10000 And (Not File.Exists(Log) OrElse File.ReadAllLines(Log).Length < Count)
            Threading.Thread.Sleep(100)
            Waited += 100
        Loop
        Threading.Thread.Sleep(500)
        Return If(File.Exists(Log), File.ReadAllLines(Log).OrderBy(Function(Line) Line).ToArray(), New String() {})
    End Function

    ''' <summary>Cleans up; a message box that the test did not ask for fails it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Watch IsNot Nothing Then Watch.Dispose()
        If Form IsNot Nothing Then Form.Dispose()
        ChDir(ProgramFolder)
        Directory.Delete(Folder, True)
        Directory.Delete(Notepad, True)
        Assert.Empty(Seen)
    End Sub
End Class
