' Loads and saves the issuer company record kept in an eBOOK header book named by
' m_BookNamePrefix. GetCompaniaInfoAsTable resolves the physical table name and reads every row,
' and GetCompaniaInfo maps the first row onto a CLS_CompaniaInfo. Insert and Update go the other
' way: they flatten a CLS_CompaniaInfo into a list of column/value pairs and hand it to the eBOOK
' insert and update helpers. The same column names appear in the reader, Insert and Update, so all
' three must change together.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.CFDI

Public Class CLS_CompaniaDAO
    Inherits CLS_BaseDataObject
	''' <summary>
	''' Every member of the DAO uses this prefix to find the same book, both when resolving the
	''' header table name and when inserting or updating.
	''' </summary>
	Public Const m_BookNamePrefix As String = "eFact_CompanyInfo"

	''' <summary>
	''' Returns Nothing when the table is missing or has no rows. Any failure, including a failed
	''' column conversion, comes back as one new exception whose text carries only the original
	''' message.
	''' </summary>
	Public Function GetCompaniaInfo() As CLS_CompaniaInfo

		Dim CompaniaInfo As CLS_CompaniaInfo = Nothing

		Try
			Dim oTable As DataTable = GetCompaniaInfoAsTable()

			If Not oTable Is Nothing Then
				If oTable.Rows.Count > 0 Then
					' Only the first row is mapped; any further rows in the header table are
					' ignored.
					Dim drCompaniaInfo As DataRow = oTable.Rows(0)
					CompaniaInfo = New CLS_CompaniaInfo

					' This is an implicit conversion to Integer, so a DBNull id throws an
					' InvalidCastException, which the Catch below wraps.
					CompaniaInfo.Id = drCompaniaInfo("CompanyInfoId")
					' The string columns use ToString, so a DBNull value becomes an empty string
					' rather than an error.
					CompaniaInfo.Rfc = drCompaniaInfo("registeredCode").ToString()
                    CompaniaInfo.RazonSocial = drCompaniaInfo("registeredName").ToString()

                    ' DomicilioFical already holds an instance created by CLS_CompaniaInfo, so the
                    ' address parts can be assigned without a null check.
                    CompaniaInfo.DomicilioFical.Calle = drCompaniaInfo("partyAddressStreet").ToString()
                    CompaniaInfo.DomicilioFical.noExterior = drCompaniaInfo("partyAddressNoExterior").ToString()
                    CompaniaInfo.DomicilioFical.noInterior = drCompaniaInfo("partyAddressNoInterior").ToString()
                    CompaniaInfo.DomicilioFical.Colonia = drCompaniaInfo("partyAddressNeighborood").ToString()
                    CompaniaInfo.DomicilioFical.Localidad = drCompaniaInfo("partyAddressLocation").ToString()
                    CompaniaInfo.DomicilioFical.Municipio = drCompaniaInfo("partyAddresscounty").ToString()
                    CompaniaInfo.DomicilioFical.Estado = drCompaniaInfo("partyAddressRegion").ToString()
                    CompaniaInfo.DomicilioFical.Pais = drCompaniaInfo("partyAddressCountry").ToString()
                    CompaniaInfo.DomicilioFical.CodigoPostal = drCompaniaInfo("partyAddressZipCode").ToString()
                    CompaniaInfo.DomicilioFical.Referencia = drCompaniaInfo("partyAddressReference").ToString()

                    CompaniaInfo.Telefono = drCompaniaInfo("telephone").ToString()

                End If
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo obtener la información del emisor : ex {0}", ex.Message))
        End Try

        Return CompaniaInfo
    End Function

    ''' <summary>
    ''' Reads the whole header table; the column list therefore depends on the book's schema, and it
    ''' must include every name that GetCompaniaInfo reads.
    ''' </summary>
    Public Function GetCompaniaInfoAsTable() As DataTable
        Dim oTable As DataTable = Nothing

        Try
            ' CLS_MAESTRA maps the logical book prefix to the real table name through the same
            ' connection string that runs the query.
            Dim oBook As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim Sql As String
            Dim TableName As String

            TableName = oBook.GetHeaderTableName(m_BookNamePrefix)
            Sql = String.Format("SELECT * FROM {0}", TableName)

            oTable = EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

        Return oTable
    End Function

    ''' <summary>
    ''' Delegates to MOD_Funciones with the same prefix, so the schema returned matches the book
    ''' that the other methods read and write.
    ''' </summary>
    Public Function GetCompaniaTableSchema() As DataTable
        Return MOD_Funciones.GetHeaderTableSchema(m_BookNamePrefix)
    End Function

    ''' <summary>
    ''' Returns the stored companyCode as it is, without adding anything to it, or 0 when no usable
    ''' value exists.
    ''' </summary>
    Public Function GetDocumentNumber() As Integer
        Dim oBook As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim Sql As String
        Dim TableName As String
        Dim result As Object
        Dim NextNumber As Integer

        TableName = oBook.GetHeaderTableName(m_BookNamePrefix)

        ' Ordering by companyInfoId descending picks the most recently created row, not the row
        ' that GetCompaniaInfo maps.
        Sql = String.Format("SELECT TOP 1 companyCode FROM {0} ORDER BY companyInfoId DESC", TableName)

        result = EVRERA.DataAccess.SqlHelper.ExecuteScalar(Sql, ConnectionString)

        ' A companyCode of 7 returns 7. A null, a non-numeric value such as "abc", 0 or -3 leaves
        ' NextNumber at its default of 0.
        If result Is Nothing = False AndAlso IsNumeric(result) AndAlso CInt(result) > 0 Then
            NextNumber = CInt(result)
        End If

        Return NextNumber
    End Function

    ''' <summary>
    ''' Builds the column/value pairs from the object and creates a new record in the book. It
    ''' returns whatever number InsertinBook reports for the new document.
    ''' </summary>
    Public Function Insert(ByVal CompaniaInfo As CLS_CompaniaInfo) As Integer
        Try
            Dim ListFieldValues As New List(Of Common.DataLayer.CLS_FieldValues)

            With CompaniaInfo
                ' These column names, including the spellings partyAddressNeighborood and
                ' partyAddresscounty, must stay identical to those read in GetCompaniaInfo and
                ' written in Update, or a value saved under one name will not be read back.
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("registeredCode", .Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("registeredName", .RazonSocial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))

                ' If DomicilioFical was set to Nothing, this line throws a NullReferenceException,
                ' which is rethrown to the caller.
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressStreet", .DomicilioFical.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressNoExterior", .DomicilioFical.noExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressNoInterior", .DomicilioFical.noInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressNeighborood", .DomicilioFical.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressLocation", .DomicilioFical.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddresscounty", .DomicilioFical.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressRegion", .DomicilioFical.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressCountry", .DomicilioFical.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressZipCode", .DomicilioFical.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressReference", .DomicilioFical.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))

                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("telephone", .Telefono, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
            End With

            Dim NewDocumentNumber As Integer = 0

            NewDocumentNumber = eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, ListFieldValues, Nothing)

            Return NewDocumentNumber

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends the same set of columns as Insert, so every mapped field is overwritten, including any
    ''' left empty on the object.
    ''' </summary>
    Public Function Update(ByVal CompaniaInfo As CLS_CompaniaInfo) As Integer
        Try
            Dim ListFieldValues As New List(Of Common.DataLayer.CLS_FieldValues)

            With CompaniaInfo
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("registeredCode", .Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("registeredName", .RazonSocial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))

                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressStreet", .DomicilioFical.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressNoExterior", .DomicilioFical.noExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressNoInterior", .DomicilioFical.noInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressNeighborood", .DomicilioFical.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressLocation", .DomicilioFical.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddresscounty", .DomicilioFical.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressRegion", .DomicilioFical.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressCountry", .DomicilioFical.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressZipCode", .DomicilioFical.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("partyAddressReference", .DomicilioFical.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))

                ListFieldValues.Add(New Common.DataLayer.CLS_FieldValues("telephone", .Telefono, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Normal))
            End With

            Dim UpdatedDocumentNumber As Integer = 0

            ' The record is located by CompaniaInfo.Id, so the object must carry the id that
            ' GetCompaniaInfo loaded; with the default Id of 0, the helper receives 0 as the key.
            UpdatedDocumentNumber = eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, ListFieldValues, Nothing, CompaniaInfo.Id)

            Return UpdatedDocumentNumber
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class

''' <summary>
''' Carries the issuer company's identity, fiscal address and phone between the DAO and its callers.
''' Each string starts empty rather than Nothing.
''' </summary>
Public Class CLS_CompaniaInfo

    Private m_Id As Integer = 0
    Private m_Rfc As String = String.Empty
    Private m_NombreComercial As String = String.Empty
    Private m_RazonSocial As String = String.Empty

    ''' <summary>
    ''' Creating the address object at construction time lets the DAO fill and read the address
    ''' parts directly after New.
    ''' </summary>
    Private m_DomicilioFical As CLS_DomicilioInfo = New CLS_DomicilioInfo
    Private m_telefono As String = String.Empty

    Property Id As Integer
        Get
            Return m_Id
        End Get
        Set(value As Integer)
            m_Id = value
        End Set
    End Property

    Property Rfc As String
        Get
            ' The getter returns the stored value passed through ParseRfcString, so reading Rfc
            ' may not give back exactly what was set; Insert and Update save this processed form.
            Return ParseRfcString(m_Rfc)
        End Get
        Set(value As String)
            m_Rfc = value
        End Set
    End Property

    Property NombreComercial As String
        Get
            Return m_NombreComercial
        End Get
        Set(value As String)
            m_NombreComercial = value
        End Set
    End Property

    Property RazonSocial As String
        Get
            Return m_RazonSocial
        End Get
        Set(value As String)
            m_RazonSocial = value
        End Set
    End Property

    Property DomicilioFical As CLS_DomicilioInfo
        Get
            Return m_DomicilioFical
        End Get
        Set(value As CLS_DomicilioInfo)
            ' Assigning Nothing here makes the DAO's Insert and Update fail when they read the
            ' address parts.
            m_DomicilioFical = value
        End Set
    End Property
    Property Telefono As String
        Get
            Return m_telefono
        End Get
        Set(value As String)
            m_telefono = value
        End Set
    End Property

End Class
