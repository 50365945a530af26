Namespace Business
    ''' <summary>
    ''' Guardata's book of configuración de los servicios web (gConfiguracionWS), which Guardata's installer creates. The first
    ''' commit lacks this class; written from its callers.
    ''' </summary>
    Public Class CLS_gConfiguracionWS_BAL
        Public Const BookName As String = "gConfiguracionWS"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return MOD_BookStructures.FromFieldNames(AssemblyName, BookName, "Configuración de los servicios web", GetType(Entities.Guardata.CLS_gConfiguracionWS_Info.FieldName))
        End Function

        ''' <summary>The default records of the book; none stand in the repository, so there is nothing to add.</summary>
        Public Sub InsertDefaultRegisters()
        End Sub
    End Class
End Namespace
