Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

''' <summary>
''' Returned documents of the signature cycles: a returned document keeps its signatures in the
''' document-signature book, whose default triggers maintain them.
''' </summary>
Public Class CLS_CicloDocDevueltoBAL

    ''' <summary>
    ''' Installs the two default triggers of the document-signature book when they are missing.
    ''' </summary>
    Public Sub VerifyDefaultTrigger()
        Dim signatures As New CLS_FirmaDelDocumentoBAL()
        signatures.CreateDefaultTrigger_A(0)
        signatures.CreateDefaultTrigger_A(1)
    End Sub

    ''' <summary>
    ''' Fields that earlier versions kept for returned documents and that the signature book no
    ''' longer holds. The repository names none, so there is nothing to remove.
    ''' </summary>
    Public Sub DeleteFieldsIfExists()
    End Sub

End Class
