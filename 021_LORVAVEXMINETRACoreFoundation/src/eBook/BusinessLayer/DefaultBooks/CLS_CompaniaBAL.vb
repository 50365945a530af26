Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The issuing company's book (eFact_CompanyInfo, one record), as the satellites read it: its
    ''' structure and the company's data.
    ''' </summary>
    Public Class CLS_CompaniaBAL
        Public Const BookName As String = "eFact_CompanyInfo"
        Public Const TemplateVersion As String = "3.6.6.9"

        Public Property ConnectionString As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG?.SystemConnectionString

        ''' <summary>The book's columns, caption, length and whether each is mandatory.</summary>
        Private Shared ReadOnly Fields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = {
            ("registeredCode", "RFC", 13, True),
            ("registeredName", "Razón social", 250, True),
            ("partyAddressStreet", "Calle", 80, True),
            ("partyAddressNoExterior", "No. exterior", 30, True),
            ("partyAddressNoInterior", "No. interior", 30, False),
            ("partyAddressNeighborood", "Colonia", 80, True),
            ("partyAddressLocation", "Localidad", 60, False),
            ("partyAddresscounty", "Municipio", 60, True),
            ("partyAddressRegion", "Estado", 60, True),
            ("partyAddressCountry", "País", 60, True),
            ("partyAddressZipCode", "Código postal", 10, True),
            ("partyAddressReference", "Referencia", 60, False),
            ("telephone", "Teléfono", 20, False)}

        Public Function GetCompanyInfoBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Datos de la compañía contribuyente.", TemplateVersion, "companyImg", Fields)
        End Function

        ''' <summary>The company's record (the book's first document), or Nothing when there is none.</summary>
        Public Function GetCompaniaInfo() As CLS_CompaniaInfo
            Dim TableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim Table As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}] ORDER BY [{1}]", TableName, eBOOK.DataLayer.Functions.DocumentNumberField), ConnectionString)
            If Table Is Nothing OrElse Table.Rows.Count = 0 Then Return Nothing
            Dim Row As DataRow = Table.Rows(0)
            Dim Info As New CLS_CompaniaInfo With {
                .Id = CInt(Row(eBOOK.DataLayer.Functions.DocumentNumberField)),
                .Rfc = Row("registeredCode").ToString(),
                .RazonSocial = Row("registeredName").ToString(),
                .Telefono = Row("telephone").ToString()}
            With Info.DomicilioFical
                .Calle = Row("partyAddressStreet").ToString()
                .noExterior = Row("partyAddressNoExterior").ToString()
                .noInterior = Row("partyAddressNoInterior").ToString()
                .Colonia = Row("partyAddressNeighborood").ToString()
                .Localidad = Row("partyAddressLocation").ToString()
                .Municipio = Row("partyAddresscounty").ToString()
                .Estado = Row("partyAddressRegion").ToString()
                .Pais = Row("partyAddressCountry").ToString()
                .CodigoPostal = Row("partyAddressZipCode").ToString()
                .Referencia = Row("partyAddressReference").ToString()
            End With
            Return Info
        End Function
    End Class
End Namespace
