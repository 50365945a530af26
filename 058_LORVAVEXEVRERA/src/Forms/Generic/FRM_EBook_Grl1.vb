' Holds two public Boolean flags, both starting True, and closes the form when the cancel button
' is clicked.
Namespace Forms.Generic
Public Class FRM_EBook_Grl1
    Public bInicio As Boolean = True
    Public bContinua As Boolean = True

#Region "Manejo de eventos"
    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub
#End Region

End Class
End Namespace
