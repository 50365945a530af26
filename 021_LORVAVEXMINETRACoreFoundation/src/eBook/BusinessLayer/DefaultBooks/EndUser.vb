Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The end-user book: the contacts of the clients (CLS_ContactUserInfo), which the employee
    ''' users extend.
    ''' </summary>
    Public Class EndUser
        Public Const BookName As String = "eEndUser"
        Public Const TemplateVersion As String = "4.2.0.2"

        Private ReadOnly m_DataLayer As New CLS_EndUserDAL

        ''' <summary>Field name, caption, length and whether it is mandatory, in tab order (the e-mail is laid out by each book).</summary>
        Private Shared ReadOnly Fields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = {
            (CLS_ContactUserInfo.FieldName.Name, "Nombre", 150, True),
            (CLS_ContactUserInfo.FieldName.UserName, "Usuario", 50, True),
            (CLS_ContactUserInfo.FieldName.Password, "Contraseña", 50, True),
            (CLS_ContactUserInfo.FieldName.Empresa, "Empresa", 150, False),
            (CLS_ContactUserInfo.FieldName.Position, "Puesto", 100, False),
            (CLS_ContactUserInfo.FieldName.Telephone, "Teléfono", 30, False),
            (CLS_ContactUserInfo.FieldName.Telephone2, "Teléfono 2", 30, False),
            (CLS_ContactUserInfo.FieldName.Extension, "Extensión", 10, False),
            (CLS_ContactUserInfo.FieldName.Fax, "Fax", 30, False),
            (CLS_ContactUserInfo.FieldName.FaxExtension, "Extensión de fax", 10, False),
            (CLS_ContactUserInfo.FieldName.Street, "Calle", 150, False),
            (CLS_ContactUserInfo.FieldName.District, "Colonia", 100, False),
            (CLS_ContactUserInfo.FieldName.City, "Ciudad", 100, False),
            (CLS_ContactUserInfo.FieldName.StateId, "Estado", 10, False),
            (CLS_ContactUserInfo.FieldName.PostCode, "Código postal", 10, False),
            (CLS_ContactUserInfo.FieldName.ClientId, "Cliente", 10, False),
            (CLS_ContactUserInfo.FieldName.ClaveCliente, "Clave de cliente", 20, False),
            (CLS_ContactUserInfo.FieldName.DirectoryCode, "Directorio", 20, False),
            (CLS_ContactUserInfo.FieldName.IsActive, "Activo", 1, False),
            (CLS_ContactUserInfo.FieldName.IsWhoDecides, "Decide", 1, False),
            (CLS_ContactUserInfo.FieldName.AdminUser, "Administrador", 1, False),
            (CLS_ContactUserInfo.FieldName.EnvioAutomatico, "Envío automático", 1, False),
            (CLS_ContactUserInfo.FieldName.Notas, "Notas", 500, False)}

        ''' <summary>
        ''' A new collection on every call: one header text field per contact column except the
        ''' e-mail, stacked at X 450, 20 apart, with TabIndex 20, 24, …
        ''' </summary>
        Public Shared Function EndUserFieldCollection() As CLS_Template_Field_Collection
            Dim Collection As New CLS_Template_Field_Collection
            For i As Integer = 0 To Fields.Length - 1
                Collection.Add(New CLS_Template_Fields With {
                    .FieldName = Fields(i).Name,
                    .Description = Fields(i).Caption,
                    .FieldType = CLS_EndUserEmployeeDAL.BOOK_CHAR,
                    .Length = Fields(i).Length,
                    .isMandatory = Fields(i).Mandatory,
                    .isPassword = Fields(i).Name = CLS_ContactUserInfo.FieldName.Password,
                    .Letter = String.Empty,
                    .SectionType = "E"c,
                    .Coord_X = 450,
                    .Coord_Y = 20 * i,
                    .TabIndex = 20 + 4 * i})
            Next
            Return Collection
        End Function

        ''' <summary>The book (its header table is named as the book), template and icon, registered under that assembly.</summary>
        Public Function GetEndUserBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim BookData As New CLS_BookInfo With {
                .ActualFolio = 1,
                .InitialFolio = 1,
                .LastUser = LORVAVEX.EVRERA.[GLOBAL].gUsuario?.Login,
                .Name = BookName,
                .HeaderTableName = BookName,
                .Description = "Contactos de los clientes",
                .Status = CLS_BookInfo.eStatus.Active,
                .IsInternalBook = True}

            Dim TemplateFields As CLS_Template_Field_Collection = EndUserFieldCollection()
            TemplateFields.Add(New CLS_Template_Fields With {
                .FieldName = CLS_ContactUserInfo.FieldName.Email, .Description = "Correo electrónico", .Documentation = "Correo electrónico",
                .FieldType = CLS_EndUserEmployeeDAL.BOOK_CHAR, .isMandatory = True, .Length = 300, .Letter = String.Empty,
                .SectionType = "E"c, .Coord_X = 0, .Coord_Y = 0, .TabIndex = 0, .Width = 437})

            Dim TemplateData As New CLS_Template With {
                .Description = BookName,
                .Fields = TemplateFields,
                .Version = TemplateVersion,
                .TemplateType = CLS_TemplateInfo.eType.EndUserTable}

            Return New CLS_BookStructure(AssemblyName, BookData, "enduserImg", TemplateData)
        End Function

        ''' <summary>The contact with that client key, or Nothing.</summary>
        Public Function GetContactInfoByClaveCliente(ByVal ClaveCliente As Integer) As CLS_ContactUserInfo
            Return m_DataLayer.GetContactInfoByClaveCliente(ClaveCliente)
        End Function
    End Class
End Namespace
