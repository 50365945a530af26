Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Connections to the databases the books and the satellites' interfaces read from (internal book
    ''' eDatabaseConnection_Sist), each registered for a program and one of its sections.
    ''' </summary>
    Public Class CLS_DatabaseConnection
        Inherits Common.DataLayer.CLS_BookDAL(Of CLS_DatabaseConnectionInfo)

        Public Const m_BookName As String = "eDatabaseConnection_Sist"

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>The SQL Server connection string of the connection's server, database and login.</summary>
        Public Function GetConnectionString(ByVal Info As CLS_DatabaseConnectionInfo) As String
            Return New SqlConnectionStringBuilder With {.DataSource = Info.Server, .InitialCatalog = Info.Database, .UserID = Info.UserName, .Password = Info.Password}.ConnectionString
        End Function

        ''' <summary>The connection registered for the program and section, or Nothing.</summary>
        Public Function GetEntityObject(ByVal ProgramName As String, ByVal ProgramSectionName As String) As CLS_DatabaseConnectionInfo
            Return FindBy(New CLS_DatabaseConnectionInfo With {.ProgramName = ProgramName, .ProgramSectionName = ProgramSectionName}).FirstOrDefault()
        End Function

        ''' <summary>The connections whose set fields match the filter's.</summary>
        Public Function FindBy(ByVal Filter As CLS_DatabaseConnectionInfo) As List(Of CLS_DatabaseConnectionInfo)
            Return Search(Filter)
        End Function
    End Class
End Namespace
