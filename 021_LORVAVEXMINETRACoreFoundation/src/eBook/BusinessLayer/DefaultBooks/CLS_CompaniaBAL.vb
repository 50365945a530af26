Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The issuer's tax record (book eFact_CompanyInfo), read as the satellites call it: the
    ''' record of the first row of the book's header table, the same columns Facturak's CLS_CompaniaDAO reads.
    ''' </summary>
    Public Class CLS_CompaniaBAL
        Public Const BookName As String = "eFact_CompanyInfo"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>The record of the first row; Nothing when the book has none.</summary>
        Public Function GetCompaniaInfo() As CLS_CompaniaInfo
            Try
                Dim TableName As String = New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim oTable As DataTable = EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", TableName), ConnectionString)
                If oTable Is Nothing OrElse oTable.Rows.Count = 0 Then Return Nothing

                Dim dr As DataRow = oTable.Rows(0)
                Dim CompaniaInfo As New CLS_CompaniaInfo
                CompaniaInfo.Id = dr("CompanyInfoId")
                CompaniaInfo.Rfc = dr("registeredCode").ToString()
                CompaniaInfo.RazonSocial = dr("registeredName").ToString()
                CompaniaInfo.DomicilioFical.Calle = dr("partyAddressStreet").ToString()
                CompaniaInfo.DomicilioFical.noExterior = dr("partyAddressNoExterior").ToString()
                CompaniaInfo.DomicilioFical.noInterior = dr("partyAddressNoInterior").ToString()
                CompaniaInfo.DomicilioFical.Colonia = dr("partyAddressNeighborood").ToString()
                CompaniaInfo.DomicilioFical.Localidad = dr("partyAddressLocation").ToString()
                CompaniaInfo.DomicilioFical.Municipio = dr("partyAddresscounty").ToString()
                CompaniaInfo.DomicilioFical.Estado = dr("partyAddressRegion").ToString()
                CompaniaInfo.DomicilioFical.Pais = dr("partyAddressCountry").ToString()
                CompaniaInfo.DomicilioFical.CodigoPostal = dr("partyAddressZipCode").ToString()
                CompaniaInfo.DomicilioFical.Referencia = dr("partyAddressReference").ToString()
                CompaniaInfo.Telefono = dr("telephone").ToString()
                Return CompaniaInfo
            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo obtener la información del emisor : ex {0}", ex.Message))
            End Try
        End Function
    End Class
End Namespace
