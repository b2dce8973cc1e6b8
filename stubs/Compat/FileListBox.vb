' Stand-in for the FileListBox of the Visual Basic 6 compatibility library, which cannot be had
' here: the files of one folder of this machine whose names fit Pattern.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class FileListBox
        Inherits ListBox

        Private FolderPath As String = Environment.CurrentDirectory
        Private FilePattern As String = "*.*"

        ''' <summary>The folder listed; setting it lists the folder again.</summary>
        Public Property Path As String
            Get
                Return FolderPath
            End Get
            Set(ByVal Value As String)
                FolderPath = Value
                Refresh()
            End Set
        End Property

        ''' <summary>
        ''' The file names to list, matched as on Windows: several patterns split on ";", spaces
        ''' ignored, letters in either case. Setting it lists the folder again.
        ''' </summary>
        Public Property Pattern As String
            Get
                Return FilePattern
            End Get
            Set(ByVal Value As String)
                FilePattern = Value
                Refresh()
            End Set
        End Property

        Public Overrides Sub Refresh()
            Dim Patterns() As String = Split(LCase(Replace(FilePattern, " ", "")), ";")
            Dim Names As New List(Of String)
            For Each File As String In IO.Directory.GetFiles(FolderPath)
                Dim Name As String = IO.Path.GetFileName(File)
                For Each Wanted As String In Patterns
                    If Wanted <> "" AndAlso LCase(Name) Like Wanted Then
                        Names.Add(Name)
                        Exit For
                    End If
                Next
            Next
            Names.Sort(StringComparer.OrdinalIgnoreCase)
            BeginUpdate()
            Items.Clear()
            Items.AddRange(Names.ToArray())
            EndUpdate()
            MyBase.Refresh()
        End Sub
    End Class
End Namespace
