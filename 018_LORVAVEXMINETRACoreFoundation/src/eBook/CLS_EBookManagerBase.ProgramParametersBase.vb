Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook
    Partial Public Class CLS_EBookManagerBase


#Region " CLS_ProgramParametersBase "

#End Region

    End Class

End Namespace
