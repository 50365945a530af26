Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The end-user part of a contact (the columns of CLS_EmployeeUserInfo other than the employee
    ''' number and the e-mail, which CLS_EndUserEmployeeBAL lays out itself).
    ''' </summary>
    Public NotInheritable Class EndUser
        Private Sub New()
        End Sub

        ''' <summary>Field name, caption, length and whether it is mandatory, in tab order.</summary>
        Private Shared ReadOnly Fields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = {
            (CLS_EmployeeUserInfo.FieldName.Name, "Nombre", 150, True),
            (CLS_EmployeeUserInfo.FieldName.UserName, "Usuario", 50, True),
            (CLS_EmployeeUserInfo.FieldName.Password, "Contraseña", 50, True),
            (CLS_EmployeeUserInfo.FieldName.RFC, "RFC", 13, False),
            (CLS_EmployeeUserInfo.FieldName.Empresa, "Empresa", 150, False),
            (CLS_EmployeeUserInfo.FieldName.Position, "Puesto", 100, False),
            (CLS_EmployeeUserInfo.FieldName.Telephone, "Teléfono", 30, False),
            (CLS_EmployeeUserInfo.FieldName.Telephone2, "Teléfono 2", 30, False),
            (CLS_EmployeeUserInfo.FieldName.Extension, "Extensión", 10, False),
            (CLS_EmployeeUserInfo.FieldName.Fax, "Fax", 30, False),
            (CLS_EmployeeUserInfo.FieldName.FaxExtension, "Extensión de fax", 10, False),
            (CLS_EmployeeUserInfo.FieldName.Street, "Calle", 150, False),
            (CLS_EmployeeUserInfo.FieldName.District, "Colonia", 100, False),
            (CLS_EmployeeUserInfo.FieldName.City, "Ciudad", 100, False),
            (CLS_EmployeeUserInfo.FieldName.StateId, "Estado", 10, False),
            (CLS_EmployeeUserInfo.FieldName.PostCode, "Código postal", 10, False),
            (CLS_EmployeeUserInfo.FieldName.ClientId, "Cliente", 10, False),
            (CLS_EmployeeUserInfo.FieldName.ClaveCliente, "Clave de cliente", 20, False),
            (CLS_EmployeeUserInfo.FieldName.DirectoryCode, "Directorio", 20, False),
            (CLS_EmployeeUserInfo.FieldName.IsActive, "Activo", 1, False),
            (CLS_EmployeeUserInfo.FieldName.IsWhoDecides, "Decide", 1, False),
            (CLS_EmployeeUserInfo.FieldName.AdminUser, "Administrador", 1, False),
            (CLS_EmployeeUserInfo.FieldName.EnvioAutomatico, "Envío automático", 1, False),
            (CLS_EmployeeUserInfo.FieldName.Notas, "Notas", 500, False)}

        ''' <summary>
        ''' A new collection on every call: one header text field per end-user column, stacked in a
        ''' second column at X 450, 20 apart, with TabIndex following the employee fields (20, 24, …).
        ''' </summary>
        Public Shared Function EndUserFieldCollection() As CLS_Template_Field_Collection
            Dim Collection As New CLS_Template_Field_Collection
            For i As Integer = 0 To Fields.Length - 1
                Collection.Add(New CLS_Template_Fields With {
                    .FieldName = Fields(i).Name,
                    .Description = Fields(i).Caption,
                    .FieldType = eBOOK.DataLayer.DefaultBooks.CLS_EndUserEmployeeDAL.BOOK_CHAR,
                    .Length = Fields(i).Length,
                    .isMandatory = Fields(i).Mandatory,
                    .isPassword = Fields(i).Name = CLS_EmployeeUserInfo.FieldName.Password,
                    .Letter = String.Empty,
                    .SectionType = "E"c,
                    .Coord_X = 450,
                    .Coord_Y = 20 * i,
                    .TabIndex = 20 + 4 * i})
            Next
            Return Collection
        End Function
    End Class
End Namespace
