' Stand-in for the DriveListBox of the Visual Basic 6 compatibility library, which cannot be had
' here: a drop-down list of this machine's drives.
Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            Items.AddRange(IO.Directory.GetLogicalDrives())
            Drive = Environment.CurrentDirectory
        End Sub

        ''' <summary>
        ''' The chosen drive. Setting it chooses the drive that holds the given path, or the system
        ''' drive when none does (as "C:" does on a machine without one); the list then raises
        ''' SelectedIndexChanged.
        ''' </summary>
        Public Property Drive As String
            Get
                Return CStr(SelectedItem)
            End Get
            Set(ByVal Value As String)
                Dim Chosen As String = IO.Path.GetPathRoot(GetType(Object).Assembly.Location)
                For Each Name As String In Items
                    If Value.StartsWith(Name, StringComparison.OrdinalIgnoreCase) And Name.Length > Len(Chosen) Then Chosen = Name
                Next
                SelectedIndex = Items.IndexOf(Chosen)
            End Set
        End Property
    End Class
End Namespace
