' Shows and hides a parameters panel on the SnapOK form through a menu toggle and three close
' gestures, and tests whether one string contains another. Panel1's Visible flag is the only
' shared state the handlers read or change.
Imports System.IO.File
Imports System.Drawing.Printing
Imports System.Drawing.Image
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports System.Globalization.CultureInfo
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows
Imports System.Data.OleDb
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Net.NetworkInformation

Namespace Snap
Partial Friend Class SnapOK
    Inherits System.Windows.Forms.Form

    Private Sub Button5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Panel1.Visible = False

    End Sub

    ''' <summary>
    ''' When the panel opens, its position and size are set again each time, so it always reappears
    ''' at 217,84 with a size of 941 by 622.
    ''' </summary>
    Private Sub ParametriDiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParametriDiToolStripMenuItem.Click

        If Panel1.Visible = False Then

            Panel1.Top = 84
            Panel1.Left = 217
            Panel1.Width = 941
            Panel1.Height = 622

            Panel1.Visible = True
        Else
            Panel1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the panel or its picture closes it, just as Button5 does.
    ''' </summary>
    Private Sub Panel1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.DoubleClick

        Panel1.Visible = False

    End Sub


    Private Sub PictureBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        Panel1.Visible = False
    End Sub
    ''' <summary>
    ''' InStr gives the 1-based position of Cerca in MyFrase, or 0 when it is absent. For example,
    ''' "abc" searched for "b" gives 2, so the result is True.
    ''' </summary>
    Public Function MyFind(ByVal MyFrase As String, ByVal Cerca As String) As Boolean

        Dim Posizione As Long = 0L

        Dim Trovato As Boolean = False


        Posizione = InStr(MyFrase, Cerca)

        If Posizione > 0 Then

            Trovato = True
        Else

            Trovato = False

        End If

        Return Trovato

    End Function
End Class
End Namespace
