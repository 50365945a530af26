Namespace Business
    ''' <summary>
    ''' Guardata's book of configuración multiempresa (gConfigMultiempresa), which Guardata's installer creates. The first
    ''' commit lacks this class; written from its callers.
    ''' </summary>
    Public Class CLS_gConfigMultiempresa_BAL
        Public Const BookName As String = "gConfigMultiempresa"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return MOD_BookStructures.FromFieldNames(AssemblyName, BookName, "Configuración multiempresa", GetType(Entities.Guardata.CLS_gConfigMultiempresa_Info.FieldName))
        End Function
    End Class
End Namespace
