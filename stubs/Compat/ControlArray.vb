' Stand-ins for the control arrays of the Visual Basic 6 compatibility library, which cannot be
' had here: each keeps the controls of one array by their index.
Imports System.ComponentModel

Namespace Microsoft.VisualBasic.Compatibility.VB6
    Public Class ControlArray(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly Controls As New Dictionary(Of Short, T)

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal Item As T, ByVal Index As Short)
            Controls(Index) = Item
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LabelArray
        Inherits ControlArray(Of Label)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits ControlArray(Of RadioButton)

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Module Support
        ''' <summary>The text that a list shows for its entry at Index.</summary>
        Public Function GetItemString(ByVal List As ListBox, ByVal Index As Integer) As String
            Return List.GetItemText(List.Items(Index))
        End Function
    End Module
End Namespace
