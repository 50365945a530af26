Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>
    ''' The contacts and employees who use the system (book eEmployeeUser); the contacts are
    ''' shared by every book that points at them.
    ''' </summary>
    Public Class CLS_EndUserEmployeeDAL
        Inherits CLS_BookDAL(Of CLS_EmployeeUserInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.DefaultBooks.CLS_EndUserEmployeeBAL.BookName
            End Get
        End Property

        Public Function GetContactInfo(ByVal Id As Integer) As CLS_EmployeeUserInfo
            Return GetById(Id)
        End Function

        Public Function GetContactInfo(ByVal ContactId As Integer, ByVal BookId As Integer) As CLS_EmployeeUserInfo
            Return GetById(ContactId)
        End Function

        Public Function GetContactInfo(ByVal UserName As String) As CLS_EmployeeUserInfo
            Return Record(Column("UserName") & " = @p0", UserName)
        End Function

        Public Function GetContactInfo(ByVal UserName As String, ByVal Password As String) As CLS_EmployeeUserInfo
            Return Record(String.Format("{0} = @p0 AND {1} = @p1", Column("UserName"), Column("Password")), UserName, Password)
        End Function

        Public Function GetContactInfoByClaveSupplier(ByVal ClaveSupplier As Integer) As CLS_EmployeeUserInfo
            Return Record(Column("ClaveCliente") & " = @p0", ClaveSupplier.ToString())
        End Function

        Public Function GetContactsList() As List(Of CLS_EmployeeUserInfo)
            Return GetAll()
        End Function

        Public Function FindBy(ByVal User As CLS_EmployeeUserInfo) As List(Of CLS_EmployeeUserInfo)
            Return Search(User)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return HelpTable("UserName", "Name", "Email", "Empresa")
        End Function

        ''' <summary>The contacts of one directory.</summary>
        Public Function GetSimpleHelpTable(ByVal DirectoryCode As String, ByVal BookId As Integer) As DataTable
            Dim Help As DataTable = HelpTable("UserName", "Name", "Email", "Empresa", "DirectoryCode")
            Help.DefaultView.RowFilter = String.Format("DirectoryCode = '{0}'", DirectoryCode.Replace("'", "''"))
            Return Help.DefaultView.ToTable()
        End Function

        ''' <summary>The contacts whose user name, name and company contain the given texts.</summary>
        Public Function GetReport(ByVal User As String, ByVal Name As String, ByVal Company As String) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) = 0 AND COALESCE({2}, '') LIKE @p0 AND COALESCE({3}, '') LIKE @p1 AND COALESCE({4}, '') LIKE @p2",
                                                            Table(), Functions.StatusField, Column("UserName"), Column("Name"), Column("Empresa")),
                            "%" & User & "%", "%" & Name & "%", "%" & Company & "%")
        End Function

        Public Function Insert(ByVal Contact As CLS_EmployeeUserInfo) As Integer
            Return InsertRecord(Contact)
        End Function

        Public Function Update(ByVal Contact As CLS_EmployeeUserInfo) As Integer
            UpdateRecord(Contact)
            Return Contact.Id
        End Function
    End Class
End Namespace
