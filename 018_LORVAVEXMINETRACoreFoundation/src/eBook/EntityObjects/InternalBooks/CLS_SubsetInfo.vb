Namespace eBook.EntityObjects.InternalBooks

    ''' <summary>
    ''' A subset: a list screen over a source (a report, a view or a log book), kept under a unique
    ''' code, with its buttons, filter and the processes it can start on the selected rows.
    ''' </summary>
    <Serializable()>
    Public Class CLS_SubsetInfo

        ''' <summary>What the subset reads its rows from (SourceId is that source's Id).</summary>
        Public Enum eSubSetSourceType
            FomratoCrystalReports = 0
            Reporte = 1
            Bitacora = 2
            ' Members the callers name that this enumeration lacked.
            Book = 3
            eTable = 4
            GuardataView = 5
            Interno = 6
            Report = 7
            View = 8
            ''' <summary>A subset over a book's template view (its header fields as columns).</summary>
            BookTemplateView = 9
            Query
        End Enum

        ''' <summary>Whether a file is generated from the subset.</summary>
        Public Enum eSubSetGenerateFile
            No_Generar = 0
        End Enum

        Public Property Id As Integer
        Public Property Code As String = String.Empty
        Public Property Title As String = String.Empty
        Public Property SourceId As Integer
        Public Property SourceType As eSubSetSourceType
        Public Property SourceDetail As Boolean
        Public Property SourceIdDetail As Integer
        Public Property SourceTypeDetail As eSubSetSourceType
        ''' <summary>The signature cycle whose documents the subset shows (0: none).</summary>
        Public Property IdCicloDeFirmas As Integer
        Public Property RelationShipFieldEnc As String = String.Empty
        Public Property RelationShipFieldDet As String = String.Empty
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
        Public Property Processes As New List(Of CLS_SubsetProcessInfo)

    End Class

    ''' <summary>A process a subset starts: a program with its parameters.</summary>
    <Serializable()>
    Public Class CLS_SubsetProcessInfo
        Public Property ProcessName As String = String.Empty
        Public Property FullPath As String = String.Empty
        Public Property Parameters As String = String.Empty
        Public Property UpdateAfterExecution As Boolean
        Public Property Visible As Boolean
    End Class

End Namespace
