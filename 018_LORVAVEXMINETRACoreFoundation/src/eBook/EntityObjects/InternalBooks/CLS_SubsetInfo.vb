Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' A subset: a read-only or editable view over a source (a book, a log book or a report),
    ''' kept under a unique code, with the buttons and filter it shows.
    ''' </summary>
    Public Class CLS_SubsetInfo
        ''' <summary>What the subset reads its rows from (SourceId is that source's Id).</summary>
        Public Enum eSubSetSourceType
            Reporte = 1
            Bitacora = 2
        End Enum

        ''' <summary>Whether a file is generated from the subset.</summary>
        Public Enum eSubSetGenerateFile
            No_Generar = 0
        End Enum

        Public Property Id As Integer
        Public Property Code As String
        Public Property Title As String
        Public Property SourceType As eSubSetSourceType
        Public Property SourceId As Integer
        Public Property AllowNew As Boolean
        Public Property AllowEdit As Boolean
        Public Property AllowDelete As Boolean
        Public Property AllowEditOnGrid As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property DisplayExcelButton As Boolean
        Public Property MultiSelect As Boolean
        Public Property DisplayPreviewButton As Boolean
        Public Property DisplayEmailButton As Boolean
        Public Property GenerateFile As eSubSetGenerateFile
        Public Property FilterId As Integer
        Public Property Processes As List(Of CLS_SubsetProcessInfo)
    End Class

    ''' <summary>A process run from a subset.</summary>
    Public Class CLS_SubsetProcessInfo
    End Class
End Namespace
