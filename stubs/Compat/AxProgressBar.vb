' Stand-in for the ActiveX progress bar of Windows' common controls (AxComctlLib), which cannot
' be had here: a Windows Forms progress bar under the ActiveX names.
Imports System.ComponentModel

Namespace AxComctlLib
    Public Class AxProgressBar
        Inherits ProgressBar
        Implements ISupportInitialize

        ''' <summary>The ActiveX control's saved state; nothing here reads it.</summary>
        Public Property OcxState As AxHost.State

        Public Property Max As Integer
            Get
                Return Maximum
            End Get
            Set(ByVal Value As Integer)
                Maximum = Value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
