Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' The sections under which the interfaces' documents keep their attachments in the books.
    ''' </summary>
    Public NotInheritable Class DefaultDBMAP
        Private Sub New()
        End Sub

        ''' <summary>The invoices' section.</summary>
        Public Const Facturas As String = "Facturas"
    End Class
End Namespace
