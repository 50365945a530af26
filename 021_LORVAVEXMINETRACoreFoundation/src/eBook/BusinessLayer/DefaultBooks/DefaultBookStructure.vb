Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The structure of a default book whose fields are all header fields: the book (its header
    ''' table named as the book), and its template with the fields stacked 20 apart in tab order.
    ''' The satellites build their own books' structures through it too.
    ''' </summary>
    Public Module DefaultBookStructure
        ''' <summary>The fields of the clients' and the suppliers' books (both name them alike).</summary>
        Friend ReadOnly PartyFields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = {
            (CLS_SupplierInfo.FieldName.Clave, "Clave", 20, True),
            (CLS_SupplierInfo.FieldName.RFC, "RFC", 13, True),
            (CLS_SupplierInfo.FieldName.RazonSocial, "Razón social", 250, True),
            (CLS_SupplierInfo.FieldName.NombreComercial, "Nombre comercial", 250, False),
            (CLS_SupplierInfo.FieldName.Calle, "Calle", 150, False),
            (CLS_SupplierInfo.FieldName.NoExterior, "No. exterior", 30, False),
            (CLS_SupplierInfo.FieldName.NoInterior, "No. interior", 30, False),
            (CLS_SupplierInfo.FieldName.Colonia, "Colonia", 100, False),
            (CLS_SupplierInfo.FieldName.Localidad, "Localidad", 100, False),
            (CLS_SupplierInfo.FieldName.Municipio, "Municipio", 100, False),
            (CLS_SupplierInfo.FieldName.Estado, "Estado", 100, False),
            (CLS_SupplierInfo.FieldName.Pais, "País", 100, False),
            (CLS_SupplierInfo.FieldName.CodigoPostal, "Código postal", 10, False),
            (CLS_SupplierInfo.FieldName.Telefono, "Teléfono", 30, False),
            (CLS_SupplierInfo.FieldName.Email, "Correo electrónico", 300, False)}

        ''' <summary>
        ''' The integrator configuration with this key; when there is none and the book exists, one
        ''' is created on the book. Nothing when the book does not exist.
        ''' </summary>
        Friend Function GetOrCreateIntegrador(ByVal Clave As String, ByVal BookName As String, ByVal Nombre As String, ByVal Descripcion As String) As CLS_IntegradorConfigInfo
            Dim IntegradorBAL As New CLS_IntegradorConfigBAL
            Dim Info As CLS_IntegradorConfigInfo = IntegradorBAL.GetEntityObject(Clave)
            If Info IsNot Nothing AndAlso Info.Id > 0 Then Return Info
            Dim BookId As Integer = New CLS_Book().GetId(BookName)
            If BookId <= 0 Then Return Nothing
            Info = New CLS_IntegradorConfigInfo With {.BookId = BookId, .Clave = Clave, .Nombre = Nombre, .Descripcion = Descripcion}
            Info.Id = IntegradorBAL.Save(Info)
            Return Info
        End Function

        Friend Function Build(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal Version As String,
                              ByVal Folder As String, ByVal Fields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)()) As CLS_BookStructure
            Return Build(AssemblyName, BookName, Description, Version, Folder,
                         Fields.Select(Function(f) (f.Name, f.Caption, CLS_InternalBook.m_FDString, f.Length, f.Mandatory)).ToArray())
        End Function

        ''' <summary>The same, with each field's type (TEXTO, NUMERO, FECHA, CLAVE, CHECK).</summary>
        Public Function Build(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal Version As String,
                              ByVal Folder As String, ByVal Fields As (Name As String, Caption As String, FieldType As String, Length As Integer, Mandatory As Boolean)()) As CLS_BookStructure
            Dim BookData As New CLS_BookInfo With {
                .ActualFolio = 1,
                .InitialFolio = 1,
                .LastUser = LORVAVEX.EVRERA.[GLOBAL].gUsuario?.Login,
                .Name = BookName,
                .HeaderTableName = BookName,
                .Description = Description,
                .Status = CLS_BookInfo.eStatus.Active}

            Dim TemplateFields As New CLS_Template_Field_Collection
            For i As Integer = 0 To Fields.Length - 1
                TemplateFields.Add(New CLS_Template_Fields With {
                    .FieldName = Fields(i).Name,
                    .Description = Fields(i).Caption,
                    .Documentation = Fields(i).Caption,
                    .FieldType = Fields(i).FieldType,
                    .Length = Fields(i).Length,
                    .isMandatory = Fields(i).Mandatory,
                    .Letter = String.Empty,
                    .SectionType = "E"c,
                    .Coord_X = 5,
                    .Coord_Y = 5 + 20 * i,
                    .TabIndex = 5 * i})
            Next

            Dim TemplateData As New CLS_Template With {.Description = BookName, .Fields = TemplateFields, .Version = Version}
            Return New CLS_BookStructure(AssemblyName, BookData, Folder, TemplateData)
        End Function
    End Module
End Namespace
