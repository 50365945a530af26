' Exposes the form's lbmensaje label through GetMessageLabel so other code can reach it, and
' disposes the form when cmdok is clicked.
Option Explicit On
Option Strict On

Public NotInheritable Class MainForm3

    Private bPrimeraEntrada As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub cmdfin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdok.Click
        MyBase.Dispose()
    End Sub

    Public Function GetMessageLabel() As Label
        Return lbmensaje
    End Function

    Private Sub frmaviso_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    End Sub
End Class
