Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>
    ''' The contacts and employees who use the system (book eEmployeeUser); the contacts are
    ''' shared by every book that points at them.
    ''' </summary>
    Public Class CLS_EndUserEmployeeDAL
        Inherits CLS_BookDAL(Of CLS_EmployeeUserInfo)

#Region " Field names, placeholders and messages of the employee-user book "
        ' Field names and field kind
        Public Const NO_EMPLEADO As String = CLS_EmployeeUserInfo.FieldName.NumEmpleado
        Public Const BOOK_EMAIL As String = CLS_EmployeeUserInfo.FieldName.Email
        Public Const CONTACT_FIELD As String = CLS_EmployeeUserInfo.FieldName.UserName
        Public Const BOOK_CHAR As String = "CHAR"
        Public Const BOOK_ONLY_UNDERCORE As String = "Solo letras, números y guion bajo"
        ' Placeholders of the welcome e-mail (BOOK_EMAIL is also the e-mail's placeholder)
        Public Const BOOK_NUMBER As String = "#NUMERO#"
        Public Const BOOK_FAX As String = "#FAX#"
        Public Const BOOK_NAME As String = "#NOMBRE#"
        Public Const BOOK_PASSWORD As String = "#CONTRASENA#"
        Public Const BOOK_TELEPHONE As String = "#TELEFONO#"
        Public Const BOOK_USERNAME As String = "#USUARIO#"
        ' The default welcome e-mail template and help
        Public Const BOOK_WELCOME_EMAIL As String = "Correo de bienvenida"
        Public Const BOOK_STD_SENDER As String = "Minetra"
        Public Const BOOK_STD_SUBJECT As String = "Bienvenido"
        Public Const BOOK_STD_BODY As String = "Estimado(a) #NOMBRE#:" & vbCrLf & vbCrLf &
            "Se ha creado su acceso. Usuario: #USUARIO#  Contraseña: #CONTRASENA#" & vbCrLf &
            "Correo: Email  Teléfono: #TELEFONO#  Fax: #FAX#  Cliente: #NUMERO#"
        Public Const BOOK_STD_ENDUSER As String = "Usuarios finales"
        Public Const BOOK_PW_ENDUSER As String = "Usuarios finales y empleados con acceso al sistema"
        Public Const BOOK_DEFAULT_HELP_FIELD1 As String = CLS_EmployeeUserInfo.FieldName.UserName
        Public Const BOOK_DEFAULT_HELP_CODE As String = "_{0}"
        ' Messages
        Public Const NO_ENTITY As String = "No se recibió el contacto."
        Public Const NO_CONTACT_EMAIL As String = "El contacto no tiene correo electrónico."
        Public Const NO_CONTACT_NAME As String = "El contacto no tiene nombre."
        Public Const NO_CONTACT_PASSWORD As String = "El contacto no tiene contraseña."
        Public Const NO_CONTACT_USERNAME As String = "El contacto no tiene usuario."
        Public Const NO_CONTACT_VALID_SETUP As String = "La configuración del contacto no es válida: "
        Public Const BOOK_USER_OBLIGATORY As String = "El usuario es obligatorio."
        Public Const BOOK_ERROR As String = "Error en el libro de usuarios: "
        Public Const DAL_CONNECTION_ERROR As String = "Error al guardar el contacto: {0}"
        Public Const DEFAULT_EMAIL_ERROR As String = "Error al enviar el correo de bienvenida: "
        Public Const BOOK_PASSWORD_ERROR As String = "Error al cambiar la contraseña: {0}"
        Public Const BOOK_EMAILTEMPLATE_CREATION As String = "Error al crear la plantilla de correo de bienvenida: {0}"
        Public Const BOOK_HELP_CREATEORGET_ERROR As String = "Error al obtener la ayuda de usuarios: {0}"
        Public Const BOOK_FIELD_UPDATE As String = "Error al actualizar el campo de contacto: {0}"
        Public Const BOOKSTRUCTURE_EXCEPTION_LOADING_FIELDS As String = "Error al cargar los campos del libro: {0}"
#End Region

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
