Namespace EntityObjects
    ''' <summary>
    ''' The purchase-order number that an imported receipt's addenda carries (book AddendaNumOrden), keyed by the
    ''' receipt's UUID. The first commit lacks this class; written from the Guardata program's imports.
    ''' </summary>
    Public Class CLS_AddendaNumOrden_Info
        Public Property Id As Integer
        Public Property numOrden As String
        Public Property UUID As String

        Public Class FieldNames
            Public Const Id As String = "NUM_DOC"
            Public Const numOrden As String = "NumOrden"
            Public Const UUID As String = "UUID"
        End Class
    End Class
End Namespace
