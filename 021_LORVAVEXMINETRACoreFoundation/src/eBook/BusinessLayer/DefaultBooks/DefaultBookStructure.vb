Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The structure of a default book whose fields are all header fields: the book (its header
    ''' table named as the book, a space as _, since the satellites' SQL names it unbracketed), and its
    ''' template with the fields stacked 20 apart in tab order.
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
            (CLS_SupplierInfo.FieldName.Email, "Correo electrónico", 300, False),
            (CLS_SupplierInfo.FieldName.Referencia, "Referencia", 250, False),
            ("RegimenFiscalReceptor", "Régimen fiscal", 10, False)}

        ''' <summary>The clients' book adds what a CFDI's receiver carries besides the party fields (the SAT import fills them).</summary>
        Friend ReadOnly ClientFields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = PartyFields.Concat({
            ("UsoCFDI", "Uso del CFDI", 10, False),
            ("NumRegIdTrib", "Núm. registro de identidad fiscal", 40, False),
            ("ResidenciaFiscal", "Residencia fiscal", 10, False)}).ToArray()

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

        ''' <summary>
        ''' The same, with each field's type (TEXTO, NUMERO, FECHA, CLAVE, CHECK). Nothing when no field
        ''' is known: the book engine creates no book with an empty template, and the installers skip Nothing.
        ''' </summary>
        Public Function Build(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal Version As String,
                              ByVal Folder As String, ByVal Fields As (Name As String, Caption As String, FieldType As String, Length As Integer, Mandatory As Boolean)()) As CLS_BookStructure
            If Fields.Length = 0 Then Return Nothing
            Dim BookData As New CLS_BookInfo With {
                .ActualFolio = 1,
                .InitialFolio = 1,
                .LastUser = LORVAVEX.EVRERA.[GLOBAL].gUsuario?.Login,
                .Name = BookName,
                .HeaderTableName = BookName.Replace(" "c, "_"c),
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

        ''' <summary>
        ''' The help of that name; while there is none and the book exists, one that lists the book's
        ''' key and description is created. 0 when the book does not exist.
        ''' </summary>
        Public Function GetOrCreateHelp(ByVal BookName As String, ByVal HelpName As String, ByVal KeyField As String, ByVal DescriptionField As String) As Integer
            Dim Help As New CLS_HELP
            Dim HelpId As Integer = Help.GetHelpId(HelpName)
            If HelpId > 0 Then Return HelpId
            Dim TableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(TableName) Then Return 0
            Return Help.Save(New CLS_TabEstInfo With {
                .Description = HelpName,
                .TableName = TableName,
                .Code = String.Format("SELECT [{0}], [{1}] FROM [{2}]", KeyField, DescriptionField, TableName),
                .Field1 = KeyField, .Header1 = KeyField,
                .Field2 = DescriptionField, .Header2 = DescriptionField})
        End Function

        ''' <summary>Gives the help to the header field of that name in the book's template, when both exist.</summary>
        Public Sub SetFieldHelp(ByVal BookName As String, ByVal FieldName As String, ByVal HelpId As Integer)
            If HelpId <= 0 Then Return
            Dim Field As CLS_Template_Fields = HeaderField(BookName, FieldName)
            If Field Is Nothing Then Return
            Field.HelpId = HelpId
            Field.Save()
        End Sub

        ''' <summary>Adds a header field to the book's template when the template lacks one of that name.</summary>
        Public Sub EnsureField(ByVal BookName As String, ByVal FieldName As String, ByVal Caption As String, ByVal FieldType As String, ByVal Length As Integer)
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            If Book Is Nothing OrElse HeaderField(BookName, FieldName) IsNot Nothing Then Return
            Call New CLS_Template_Fields With {.TemplateId = Book.TemplateId, .FieldName = FieldName, .Description = Caption, .Documentation = Caption,
                                               .FieldType = FieldType, .Length = Length, .Letter = String.Empty, .SectionType = "E"c}.Save()
        End Sub

        Private Function HeaderField(ByVal BookName As String, ByVal FieldName As String) As CLS_Template_Fields
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            If Book Is Nothing Then Return Nothing
            Dim Found As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = FieldName, .SectionType = "E"c, .TemplateId = Book.TemplateId})
            If Found Is Nothing OrElse Found.Count = 0 Then Return Nothing
            Return Found(0)
        End Function
    End Module
End Namespace
