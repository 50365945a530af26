Namespace Business
    ''' <summary>
    ''' Guardata's book of tipos de comprobante (gTipoComprobante), which Guardata's installer creates. The first
    ''' commit lacks this class; written from its callers.
    ''' </summary>
    Public Class CLS_gTipoComprobante
        Public Const BookName As String = "gTipoComprobante"
        ''' <summary>The entities whose books Guardata's installer refers to by name.</summary>
        Public Enum Entities
            Comprobante
        End Enum

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return MOD_BookStructures.FromFields(AssemblyName, BookName, "Tipos de comprobante", "Nombre", "Descripcion")
        End Function

        ''' <summary>The help that lists the tipos de comprobante by Nombre and Descripcion (the reports' @TIPO question): created once, 0 while the book does not exist.</summary>
        Public Function GetOrCreateHelp() As Integer
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.GetOrCreateHelp(BookName, "Ayuda de " & BookName, "Nombre", "Descripcion")
        End Function

        ''' <summary>The default records of the book; none stand in the repository, so there is nothing to add.</summary>
        Public Sub FillDefaulDataBase()
        End Sub
    End Class
End Namespace
