Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>The books that the extension assemblies (satellites) install in a project.</summary>
    Public Class CLS_AppExtAssemblyBookConfig
        Public Const m_BookName As String = "iAppExtAssemblyBookConfig"

        ''' <summary>Records that the assembly installed the structure's book (kept once per assembly and book).</summary>
        Public Shared Sub RegisterBookStruct(ByVal AssemblyName As String, ByVal BookId As Integer, ByVal BookStructure As CLS_BookStructure)
            Dim DAL As New CLS_AppExtAssemblyBookConfigDAL
            Dim Info As CLS_AppExtAssemblyBookConfigInfo = If(DAL.GetEntityObject(AssemblyName, BookStructure.Book.Name),
                                                              New CLS_AppExtAssemblyBookConfigInfo With {.AssemblyName = AssemblyName, .BookName = BookStructure.Book.Name})
            Info.BookId = BookId
            If Info.Id = 0 Then DAL.InsertRecord(Info) Else DAL.UpdateRecord(Info)
        End Sub

        ''' <summary>True once the satellite (assembly) has installed a book.</summary>
        Public Function SatelliteIsInstalled(ByVal AssemblyName As String) As Boolean
            Return New CLS_AppExtAssemblyBookConfigDAL().GetEntityObjects(AssemblyName).Count > 0
        End Function

        ''' <summary>The satellites (assemblies) that have installed books in the project of the configuration.</summary>
        Public Shared Function GetInstalledAssemblies(ByVal Config As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99) As List(Of String)
            Dim DAL As New CLS_AppExtAssemblyBookConfigDAL With {.ConnectionString = Config.SystemConnectionString}
            Return DAL.GetAll().Select(Function(Info) Info.AssemblyName).Distinct().ToList()
        End Function
    End Class
End Namespace
