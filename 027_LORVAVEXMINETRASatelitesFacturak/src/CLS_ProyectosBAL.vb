''' <summary>
''' The projects' book (SistemaProyectos, the e-Book table the interfaces name): the help that lists
''' the projects and the book that fields bound to a project take their values from. The first
''' commit lacks this class; written from its callers (CLS_AlmacenaBAL).
''' </summary>
Public Class CLS_ProyectosBAL
    Public Const BookName As String = "SistemaProyectos"

    ''' <summary>The help that lists the projects by ID_Proyecto and Nombre (created once; 0 while their book does not exist).</summary>
    Public Function GetHelp_Proyectos() As Integer
        Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.GetOrCreateHelp(BookName, "Ayuda de " & BookName, "ID_Proyecto", "Nombre")
    End Function

    ''' <summary>The book a field bound to the projects takes its values from: their book.</summary>
    Public Function GetBinding(ByVal BindingField As String, ByVal Description As String) As Integer
        Return New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetId(BookName)
    End Function
End Class
