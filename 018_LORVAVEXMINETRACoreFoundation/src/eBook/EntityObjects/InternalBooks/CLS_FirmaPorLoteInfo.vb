' Holds the header of a batch signing: key, description, folio, signing cycle id, step and date.
' Detalle carries the batch's detail rows.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_FirmaPorLoteInfo

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const ClaveLote As String = "ClaveLote"
        Public Const DescripcionLote As String = "DescripcionLote"
        Public Const FechaFirmado As String = "FechaFirmado"
        Public Const FolioLote As String = "FolioLote"
        Public Const CicloFirmaId As String = "CicloFirmaId"
        Public Const Paso As String = "Paso"
    End Class

    Public Property Id As Integer

    Public Property ClaveLote As String = String.Empty

    Public Property DescripcionLote As String = String.Empty

    ''' <summary>
    ''' The default is taken when each instance is constructed, not when it is saved.
    ''' </summary>
    Public Property FechaFirmado As Date = Date.Now

    Public Property FolioLote As Integer

    Public Property CicloFirmaId As Integer

    Public Property Paso As Integer

    ''' <summary>
    ''' No initializer, so Detalle is Nothing until a caller assigns a list.
    ''' </summary>
    Public Property Detalle As List(Of CLS_FirmasPorLoteDETInfo)

End Class
End Namespace
