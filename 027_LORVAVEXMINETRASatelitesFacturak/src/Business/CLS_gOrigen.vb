Namespace Business
    ''' <summary>
    ''' Guardata's book of orígenes de los comprobantes (gOrigen), which Guardata's installer creates. The first
    ''' commit lacks this class; written from its callers.
    ''' </summary>
    Public Class CLS_gOrigen
        Public Const BookName As String = "gOrigen"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return MOD_BookStructures.FromFields(AssemblyName, BookName, "Orígenes de los comprobantes", "Clave", "Descripcion")
        End Function

        ''' <summary>The help that lists the origins (key and description), created once.</summary>
        Public Function GetOrCreateHelp() As Integer
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.GetOrCreateHelp(BookName, "Ayuda Origen", "Clave", "Descripcion")
        End Function

        ''' <summary>The default records of the book; none stand in the repository, so there is nothing to add.</summary>
        Public Sub FillDefaulDataBase()
        End Sub
    End Class
End Namespace
