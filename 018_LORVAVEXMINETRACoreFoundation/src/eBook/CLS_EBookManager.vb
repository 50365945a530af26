Namespace eBook
    Partial Public Class CLS_EBookManager


#Region " CLS_EbookManager_Backup_Field_Type "

#End Region

    End Class

End Namespace
