Namespace Business
    ''' <summary>
    ''' Guardata's book of tipos de documento (gTipoDocumento), which Guardata's installer creates. The first
    ''' commit lacks this class; written from its callers.
    ''' </summary>
    Public Class CLS_gTipoDocumentoBAL
        Public Const BookName As String = "gTipoDocumento"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return MOD_BookStructures.FromFieldNames(AssemblyName, BookName, "Tipos de documento", GetType(Entities.Guardata.CLS_gTipoDocumentoInfo.FieldName))
        End Function

        ''' <summary>The default records of the book; none stand in the repository, so there is nothing to add.</summary>
        Public Sub InsertDefaultRegisters()
        End Sub
    End Class
End Namespace
