Imports RenleMex.Core.Action.Errors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Backup
Imports RenleMex.Core.Action
Imports RenleMex.Core.Extensions

Namespace eBook
    Partial Public Class CLS_EBookManager


#Region "CLS_EbookManager_Backup_Field_Type"

#End Region

    End Class

End Namespace
