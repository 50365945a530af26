Namespace Business
    ''' <summary>
    ''' Guardata's book of procedimientos de importación (gConf_Import_SP), which Guardata's installer creates. The first
    ''' commit lacks this class; written from its callers.
    ''' </summary>
    Public Class CLS_Conf_Import_SPBAL
        Public Const BookName As String = "gConf_Import_SP"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return MOD_BookStructures.FromFieldNames(AssemblyName, BookName, "Procedimientos de importación", GetType(Entity.CLS_Conf_Import_SPInfo.FieldNames))
        End Function
    End Class
End Namespace
