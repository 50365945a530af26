Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Field names, field kinds, captions and messages of the fixed header fields, the contact
    ''' directories and the end-user book.
    ''' </summary>
    Public NotInheritable Class Constants
        Private Sub New()
        End Sub

        ' Field kinds (eFieldTypes plus the time kind)
        Public Const type_Text As String = "TEXTO"
        Public Const Data_Fieldtype As String = "TEXTO"
        Public Const User_Fieldtype As String = "TEXTO"
        Public Const Time_Fieldtype As String = eBOOK.DataLayer.Functions.Constant_FieldTime
        Public Const Type_Table As String = "CLAVE"
        Public Const Type_FreeNum_Par As String = "CLAVE"
        ''' <summary>Key letter of the user logins.</summary>
        Public Const UserLogin_Code As String = "U"

        ' Fixed header fields
        Public Const Document_Id_Fieldname As String = "Documento_Id"
        Public Const Document_Id_Desc As String = "Documento"
        Public Const Current_User_Fieldname As String = "Usuario_Actual"
        Public Const Current_User_Desc As String = "Usuario"
        Public Const Current_Date_Fieldname As String = "Fecha_Actual"
        Public Const Current_Date_Desc As String = "Fecha"
        Public Const Current_Time_Fieldname As String = "Hora_Actual"
        Public Const Current_Time_Desc As String = "Hora"
        Public Const State_Code_Fieldname As String = "Estado_Id"
        Public Const State_Code_Desc As String = "Estado"
        Public Const Book_Code_Fieldname As String = "Libro_Id"
        Public Const Book_Code_Desc As String = "Libro"
        Public Const Book_Name_Fieldname As String = "Libro_Nombre"
        Public Const Book_Name_Desc As String = "Nombre del libro"
        Public Const Document_Type_Fieldname As String = "Tipo_Documento"
        Public Const Document_Type_Desc As String = "Tipo de documento"
        Public Const Session_Idenftifier_Fieldname As String = "Sesion_Id"
        Public Const Session_Idenftifier_Desc As String = "Sesión"

        ' Contact directories (book iDirectoryConfig)
        Public Const DirectoryConfig_Code As String = CLS_ContactDirectoryConfigInfo.FieldName.Code
        Public Const SimpleText As String = CLS_ContactDirectoryConfigInfo.FieldName.Name
        Public Const DirectoryConfig_Description As String = CLS_ContactDirectoryConfigInfo.FieldName.Description
        Public Const DirectoryConfig_Login As String = "Login"
        Public Const Name_Msg_DirectoryCode As String = "Código del directorio"
        Public Const Name_Msg_DirectoryName As String = "Nombre del directorio"
        Public Const Name_Msg_DirectoryDesc As String = "Descripción del directorio"
        Public Const Name_Msg_DirectoryLogin As String = "Usuario de acceso"
        Public Const Name_Msg_ErrorDirectoryConfigProp As String = "Error al guardar el directorio de contactos: {0}"
        Public Const Name_Msg_ErrorSystemDirectory As String = "No fue posible instalar el directorio de contactos del sistema."

        ' The system directory: the end-user book and the directory of its contacts share the code
        Public Const Name_Directory_Code As String = DefaultBooks.EndUser.BookName
        Public Const Name_Directory_Name As String = "Contactos"
        Public Const Name_Directory_Desc As String = "Directorio de contactos del sistema"
        ''' <summary>The assembly the system directory's book is registered under.</summary>
        Public Const Name_Book2 As String = "LORVAVEX.MINETRA.CoreFoundation"
    End Class
End Namespace
