Namespace Business
    ''' <summary>
    ''' Guardata's book of bitácora de importación (gBitacoraImportacion), which Guardata's installer creates. The first
    ''' commit lacks this class; written from its callers.
    ''' </summary>
    Public Class CLS_BitacoraImportacion_BAL
        Public Const BookName As String = "gBitacoraImportacion"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return MOD_BookStructures.FromFieldNames(AssemblyName, BookName, "Bitácora de importación", GetType(Entities.Guardata.CLS_BitacoraImportacion_Info.FieldName))
        End Function
    End Class
End Namespace
