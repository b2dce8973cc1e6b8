' Stand-in for the DirListBox of the Visual Basic 6 compatibility library, which cannot be had
' here: the folders above the current one and its subfolders, of this machine's file system.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class DirListBox
        Inherits ListBox

        ''' <summary>Raised when Path changes.</summary>
        Public Event Change As EventHandler

        Private CurrentPath As String = Environment.CurrentDirectory
        Private Filling As Boolean
        Private Opening As String

        Public Sub New()
            Fill()
        End Sub

        ''' <summary>
        ''' The current folder. Setting it lists that folder, selects it and raises Change; a folder
        ''' that cannot be read throws, and the list stays as it was. The list raises
        ''' SelectedIndexChanged before Change.
        ''' </summary>
        Public Property Path As String
            Get
                Return CurrentPath
            End Get
            Set(ByVal Value As String)
                Dim OldPath As String = CurrentPath
                CurrentPath = IO.Path.GetFullPath(Value)
                Try
                    Fill()
                Catch
                    CurrentPath = OldPath
                    Throw
                End Try
                MyBase.OnSelectedIndexChanged(EventArgs.Empty)
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        Public Overrides Sub Refresh()
            Fill()
            MyBase.Refresh()
        End Sub

        Private Sub Fill()
            Dim Subfolders() As String = IO.Directory.GetDirectories(CurrentPath)
            Array.Sort(Subfolders, StringComparer.OrdinalIgnoreCase)
            Dim Above As New List(Of String)
            Dim Folder As String = CurrentPath
            Do While Folder IsNot Nothing
                Above.Insert(0, Folder)
                Folder = IO.Path.GetDirectoryName(Folder)
            Loop
            Filling = True
            BeginUpdate()
            Items.Clear()
            For Each Folder In Above
                Items.Add(New FolderEntry(Folder, Items.Count))
            Next
            For Each Folder In Subfolders
                Items.Add(New FolderEntry(Folder, Above.Count))
            Next
            EndUpdate()
            SelectedIndex = Above.Count - 1
            Filling = False
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            If Not Filling Then MyBase.OnSelectedIndexChanged(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If SelectedItem IsNot Nothing Then Opening = DirectCast(SelectedItem, FolderEntry).FullPath
        End Sub

        ''' <summary>
        ''' Mono's list raises DoubleClick from its mouse-up handling and then takes the same mouse-up
        ''' as an item click; the folder opens once that is over, so Change comes last.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim Folder As String = Opening
            Opening = Nothing
            If Folder IsNot Nothing Then Path = Folder
        End Sub

        ''' <summary>One folder of the list, shown by its name, indented by its depth.</summary>
        Private Class FolderEntry
            Public ReadOnly FullPath As String
            Private ReadOnly Depth As Integer

            Public Sub New(ByVal FullPath As String, ByVal Depth As Integer)
                Me.FullPath = FullPath
                Me.Depth = Depth
            End Sub

            Public Overrides Function ToString() As String
                Dim Name As String = IO.Path.GetFileName(FullPath)
                If Name = "" Then Name = FullPath
                Return Space(2 * Depth) & Name
            End Function
        End Class
    End Class
End Namespace
