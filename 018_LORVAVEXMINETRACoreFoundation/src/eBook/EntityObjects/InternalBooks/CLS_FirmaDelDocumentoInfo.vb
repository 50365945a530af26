' Holds one signature on a document: the signer's initials, signer group and group order, the date
' it was signed, and the encrypted signature text. It also records whether the signature was
' cancelled or returned, with dates for each. FieldName gives the column names, with Id mapped to
' "NUM_DOC". The Fields enum numbers the first six of those columns.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_FirmaDelDocumentoInfo

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const FechaFirmado As String = "FechaFirmado"
        Public Const Iniciales As String = "Iniciales"
        Public Const GrupoFirmante As String = "GrupoFirmante"
        Public Const docId As String = "IdDocumento"
        Public Const Ciclo As String = "IdCiclo"
        Public Const FirmaEncriptada As String = "FirmaEncriptada"
        Public Const Cancelada As String = "Cancelada"
        Public Const FechaCancelacion As String = "FechaCancelacion"
        Public Const GrupoOrden As String = "GrupoOrden"
        Public Const DocumentoBookId As String = "DocumentoBookId"
        Public Const Devuelto As String = "Devuelto"
        Public Const FechaDevolucion As String = "FechaDevolucion"
    End Class

    ''' <summary>The book's fields, in the order of FieldName (the template's BaseField).</summary>
    Public Enum Fields
        ''' <summary>
        ''' The values run Id = 0 through Ciclo = 5, so an index into a field list in FieldName
        ''' order lines up only for these six columns.
        ''' </summary>
        Id
        FechaFirmado
        Iniciales
        GrupoFirmante
        DocId
        Ciclo
    End Enum

    Public Property Id As Integer

    Public Property FechaFirmado As Date

    Public Property Iniciales As String

    Public Property GrupoFirmante As Integer

    Public Property DocId As Integer

    Public Property Ciclo As Integer

    Public Property FirmaEncriptada As String

    ''' <summary>
    ''' Cancelada is an Integer, while Devuelto is a Boolean, so the two flags are tested
    ''' differently.
    ''' </summary>
    Public Property Cancelada As Integer

    ''' <summary>
    ''' Date is not nullable, so an unset date here and in FechaFirmado or FechaDevolucion holds
    ''' Date.MinValue rather than Nothing.
    ''' </summary>
    Public Property FechaCancelacion As Date

    Public Property GrupoOrden As Integer

    Public Property DocumentoBookId As Integer

    Public Property Devuelto As Boolean

    Public Property FechaDevolucion As Date
End Class
End Namespace
