Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook
    Partial Public Class CLS_EBookManagerBase

#Region " Consult Enum "

#End Region

#Region " Operation Enum "

#End Region

    End Class
End Namespace
