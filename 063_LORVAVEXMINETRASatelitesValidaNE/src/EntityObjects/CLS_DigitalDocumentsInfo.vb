Namespace EntityObjects

    ''' <summary>
    ''' One row of the Digital_Documentos book: a scanned document filed under its owner, control
    ''' number, order, remission and parent document. Text values start empty, so a new instance
    ''' filters nothing in CLS_DigitalDocumentsDAL.FindBy.
    ''' </summary>
    Public Class CLS_DigitalDocumentsInfo
        Public Property Id As Integer
        Public Property ClavePropietario As String = String.Empty
        Public Property NoControl As String = String.Empty
        Public Property NoOrden As String = String.Empty
        Public Property NoRemision As String = String.Empty
        Public Property ClavePadre As String = String.Empty
        Public Property ClaveDocto As String = String.Empty
        Public Property FileFullName As String = String.Empty
        Public Property Observaciones As String = String.Empty
    End Class

End Namespace
