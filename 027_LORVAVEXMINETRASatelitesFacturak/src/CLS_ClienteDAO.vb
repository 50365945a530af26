' Reads and writes client records of the eClient book and keeps related setup data in place. Each
' query method first resolves the physical header table through
' CLS_MAESTRA.GetHeaderTableName("eClient"), builds its SQL text with escaped values, and runs it
' either through the inherited ExecuteDatatable or through SqlHelper with an explicit connection
' string. The single-client lookups map only row 0 into a CLS_ClienteInfo, FindBy maps every row
' through getDatarowinfo, and GetCatalogoDeClientes hands back the raw DataTable. Writes pass
' lists of CLS_FieldValues to Functions.InsertinBook and UpdateinBook, using the default or a
' remote connection depending on whether a connection string was given. The remaining members seed
' two default clients, make sure a lookup help entry exists for the book, and backfill the
' accounting key column.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

''' <summary>
''' Clase para el acceso a Datos de los Clientes 
''' </summary>
Public Class CLS_ClienteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' The methods here pass the literal "eClient" rather than this constant, so changing its value
    ''' does not change the book they query.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eClient"

    ''' <summary>
    ''' Permite obtener el listado de clientes registrados en base instalada
    ''' </summary>
    Public Function GetCatalogoDeClientes() As DataTable
        ' Returns the raw DataTable instead of mapped CLS_ClienteInfo objects, so callers see the
        ' table's own column names and untrimmed values; getDatarowinfo is not applied to this
        ' result.
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            Dim Registros As DataTable
            ' The table name comes from a new CLS_MAESTRA whose ConnectionString is not set, while
            ' the query itself runs through this object's inherited ExecuteDatatable.
            TablaDatos = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' Rows are sorted by razonsocial. The table name is placed into the SQL text exactly
            ' as GetHeaderTableName returns it, so that value must be a usable table identifier.
            SQL = String.Format("SELECT * FROM {0} ORDER BY razonsocial ",
                                Tabla)
            ' Whatever ExecuteDatatable returns, including Nothing, is handed back unchanged; no
            ' row count or column check is done here.
            Registros = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            Return Registros
        Catch ex As Exception
            ' Throw ex hands the same exception object to the caller; in .NET its stack trace then
            ' starts from this method. Most methods in this class end with this same Catch.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Permite actualizar el correo electronico de un cliente en base instalada
    ''' </summary>
    ''' <param name="Id">Identificador del cliente</param>
    ''' <param name="Email">Correo electronico de un cliente</param>
    Public Function UpdateClientEmail(ByVal Id As Integer, ByVal Email As String)
        ' The function declares no return type and has no Return statement, so it returns Object
        ' and a caller always receives Nothing; success shows only as the absence of an exception.
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            ' Like the catalog query, the table name is resolved with a CLS_MAESTRA that has no
            ' ConnectionString set.
            TablaDatos = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' Single quotes in Email are doubled, so an address containing an apostrophe stays one
            ' literal. Id is an Integer and goes in unquoted.
            SQL = String.Format("UPDATE {0} set email='{1}' WHERE idCliente = {2}",
                                Tabla, Replace(Email, "'", "''"), Id)
            ' The affected-row count is not used, so an Id that matches no idCliente changes
            ' nothing and is not reported back to the caller.
            Me.ExecuteNonQuery(SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds a WHERE clause from every property that differs from a freshly constructed
    ''' CLS_ClienteInfo, so a property left at its default adds no filter. With no differences at
    ''' all, every row is returned. The result is Nothing, never an empty list, when ClientInfo is
    ''' Nothing, the table comes back Nothing, or no row matches.
    ''' </summary>
    Public Function FindBy(ByVal ClientInfo As CLS_ClienteInfo) As List(Of CLS_ClienteInfo)
        Dim Clientes As List(Of CLS_ClienteInfo) = Nothing
        Try
            If ClientInfo IsNot Nothing Then
                ' defaultInfo is the reference for "unset": a property whose value, after Trim and
                ' upper-casing, equals that of a new CLS_ClienteInfo adds no criterion. For
                ' example, a probe with only Rfc set to ABC yields the clause  0 = 0   AND RFC =
                ' 'ABC'.
                Dim defaultInfo As New CLS_ClienteInfo
                ' The always-true 0 = 0 seed lets every criterion below start with AND. Without it
                ' the first criterion would leave a leading AND and a malformed WHERE.
                Dim SQL As New StringBuilder(" 0 = 0  ")
                ' The With block only scopes the code; every test below still names ClientInfo
                ' explicitly, so removing the With would not change behaviour.
                With ClientInfo
                    ' Id is the only criterion written unquoted; leaving it at the default of a
                    ' new CLS_ClienteInfo means any id.
                    If ClientInfo.Id <> defaultInfo.Id Then
                        ' Example: Id 42 appends  AND idCliente = 42. The column names in all
                        ' these appends are literals in this method and are not taken from
                        ' CLS_ClienteInfo.
                        SQL.Append(String.Format(" AND {0} = {1}", "idCliente", ClientInfo.Id))
                    End If
                    ' Trimming and upper-casing apply only to the "is it set" test; the filter
                    ' receives the raw property, escaped. Every string property compared in this
                    ' block must be non-Nothing on both objects, or Trim throws.
                    If ClientInfo.DomicilioFical.Calle.Trim.ToUpper <> defaultInfo.DomicilioFical.Calle.Trim.ToUpper Then
                        ' Each text criterion is an exact quoted equality after sqlEscape; no LIKE
                        ' or partial matching is done, so a probe of Calle 5 does not find a row
                        ' holding Calle 5 Sur.
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioCalle", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Calle)))
                    End If

                    ' This criterion filters the ClaveCliente column, whereas getDatarowinfo fills
                    ' the ClaveCliente property from idCliente, so a key read from a FindBy result
                    ' and fed back as a probe is compared with a different column than it came
                    ' from.
                    If ClientInfo.ClaveCliente.Trim.ToUpper <> defaultInfo.ClaveCliente.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "ClaveCliente", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.ClaveCliente)))
                    End If

                    ' The postal code is compared as quoted text, so the probe value must match
                    ' the stored text form, not just the same number.
                    If ClientInfo.DomicilioFical.CodigoPostal.Trim.ToUpper <> defaultInfo.DomicilioFical.CodigoPostal.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioCodigoPostal", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.CodigoPostal)))
                    End If
                    If ClientInfo.DomicilioFical.Colonia.Trim.ToUpper <> defaultInfo.DomicilioFical.Colonia.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioColonia", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Colonia)))
                    End If
                    If ClientInfo.DomicilioFical.Estado.Trim.ToUpper <> defaultInfo.DomicilioFical.Estado.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioEstado", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Estado)))
                    End If
                    ' Criteria are appended in a fixed order, but since all are joined with AND
                    ' the order has no effect on which rows match.
                    If ClientInfo.DomicilioFical.Localidad.Trim.ToUpper <> defaultInfo.DomicilioFical.Localidad.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioLocalidad", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Localidad)))
                    End If
                    If ClientInfo.DomicilioFical.Municipio.Trim.ToUpper <> defaultInfo.DomicilioFical.Municipio.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioMunicipio", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Municipio)))
                    End If
                    If ClientInfo.DomicilioFical.noExterior.Trim.ToUpper <> defaultInfo.DomicilioFical.noExterior.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioNumeroExterior", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.noExterior)))
                    End If
                    If ClientInfo.DomicilioFical.noInterior.Trim.ToUpper <> defaultInfo.DomicilioFical.noInterior.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioNumeroInterior", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.noInterior)))
                    End If
                    ' NombreComercial and RazonSocial are separate criteria; supplying both
                    ' narrows the result to rows that hold both values at once.
                    If ClientInfo.NombreComercial.Trim.ToUpper <> defaultInfo.NombreComercial.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "NombreComercial", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.NombreComercial)))
                    End If
                    If ClientInfo.DomicilioFical.Pais.Trim.ToUpper <> defaultInfo.DomicilioFical.Pais.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioPais", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Pais)))
                    End If
                    If ClientInfo.RazonSocial.Trim.ToUpper <> defaultInfo.RazonSocial.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "RazonSocial", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.RazonSocial)))
                    End If
                    ' The Referencia property maps to the DomicilioReferencias column, the same
                    ' column GetClienteByReferencia searches on its own.
                    If ClientInfo.DomicilioFical.Referencia.Trim.ToUpper <> defaultInfo.DomicilioFical.Referencia.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "DomicilioReferencias", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Referencia)))
                    End If
                    ' Rfc is the last criterion. FindBy has no ORDER BY, so the list comes back in
                    ' whatever order the database returns the rows.
                    If ClientInfo.Rfc.Trim.ToUpper <> defaultInfo.Rfc.Trim.ToUpper Then
                        SQL.Append(String.Format(" AND {0} = '{1}'", "RFC", LORVAVEX.EVRERA.Funciones.sqlEscape(ClientInfo.Rfc)))
                    End If
                End With
                ' The table name is resolved with this object's ConnectionString, while the SELECT
                ' on the next line runs on the global SystemConnectionString.
                Dim HeaderTable As String = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName("eClient")
                ' SqlHelper receives the whole statement, e.g. SELECT * FROM the header table
                ' WHERE  0 = 0   AND RFC = 'ABC', together with the connection string; the
                ' inherited ExecuteDatatable is not used in this method.
                Dim Registros As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}", HeaderTable, SQL.ToString), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                If Registros Is Nothing Then
                    Return Clientes
                End If
                If Registros.Rows.Count > 0 Then
                    Dim Lista As New List(Of CLS_ClienteInfo)
                    Dim Registro As DataRow
                    ' Each row goes through getDatarowinfo, so the result inherits that method's
                    ' column requirements.
                    For Each Registro In Registros.Rows
                        ' getDatarowinfo throws on the first row it cannot map, and that exception
                        ' leaves FindBy through the rethrow below, so a partly built list is never
                        ' returned.
                        Lista.Add(getDatarowinfo(Registro))
                    Next
                    Clientes = Lista
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Clientes
    End Function
    ''' <summary>
    ''' Maps one eClient row. Every column read here must exist in the row, or the indexer throws.
    ''' Id takes the raw value, so a DBNull idCliente fails conversion.
    ''' </summary>
    Private Function getDatarowinfo(ByVal Registro As DataRow) As CLS_ClienteInfo
        ' A new CLS_ClienteInfo is built for every row, so no value carries over between rows of a
        ' FindBy result.
        Try
            Dim CliInfo As New CLS_ClienteInfo
            CliInfo.Id = Registro("idCliente")
            ' ToString on a DBNull column value gives an empty string, so NULL text columns come
            ' back as empty strings after Trim instead of failing.
            CliInfo.Rfc = Registro("RFC").ToString.Trim
            CliInfo.RazonSocial = Registro("RazonSocial").ToString.Trim
            CliInfo.NombreComercial = Registro("NombreComercial").ToString.Trim
            CliInfo.DomicilioFical.Calle = Registro("DomicilioCalle").ToString.Trim
            CliInfo.DomicilioFical.noExterior = Registro("DomicilioNumeroExterior").ToString.Trim
            CliInfo.DomicilioFical.noInterior = Registro("DomicilioNumeroInterior").ToString.Trim
            CliInfo.DomicilioFical.Referencia = Registro("DomicilioReferencias").ToString.Trim
            CliInfo.DomicilioFical.Colonia = Registro("DomicilioColonia").ToString.Trim
            CliInfo.DomicilioFical.Localidad = Registro("DomicilioLocalidad").ToString.Trim
            CliInfo.DomicilioFical.Municipio = Registro("DomicilioMunicipio").ToString.Trim
            CliInfo.DomicilioFical.Estado = Registro("DomicilioEstado").ToString.Trim
            CliInfo.DomicilioFical.Pais = Registro("DomicilioPais").ToString.Trim
            CliInfo.DomicilioFical.CodigoPostal = Registro("DomicilioCodigoPostal").ToString.Trim
            ' Telefono, Fax, Email and Web are mapped here but are not FindBy criteria, so they
            ' cannot be used to filter through FindBy.
            CliInfo.Telefono = Registro("Telefono").ToString.Trim
            CliInfo.Fax = Registro("Fax").ToString.Trim
            CliInfo.Email = Registro("Email").ToString.Trim
            CliInfo.Web = Registro("Web").ToString.Trim
            ' Observaciones is required here, unlike GetClienteByReferencia, which reads it only
            ' when the column exists.
            CliInfo.Observaciones = Registro("Observaciones").ToString.Trim
            ' ClaveCliente is filled from idCliente, and ControlInterno from the ClaveCliente
            ' column. GetClienteByRfc(String) uses the same pairing.
            CliInfo.ClaveCliente = Registro("idCliente").ToString.Trim
            ' NumRegIdTrib, ResidenciaFiscal and UsoCFDI are read without column checks, so FindBy
            ' fails on a table that lacks any one of them.
            CliInfo.NumRegIdTrib = Registro("NumRegIdTrib").ToString.Trim
            CliInfo.ResidenciaFiscal = Registro("ResidenciaFiscal").ToString.Trim
            CliInfo.ControlInterno = Registro("ClaveCliente").ToString.Trim
            CliInfo.UsoCFDI = Registro("UsoCFDI").ToString.Trim
            ' CopiasFactura, CveCtaContable and ClaveProveedor are never read here, so FindBy
            ' results keep the values a new CLS_ClienteInfo starts with for those properties.
            Return CliInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Inserts into the eClient book and returns whatever InsertinBook returns. Every field is
    ''' passed as text.
    ''' </summary>
    Public Function Insert(ByVal ClienteInfo As CLS_ClienteInfo, Optional ByVal remoteConnection As String = "") As Integer
        ' ClienteInfo must not be Nothing: the first property read throws a
        ' NullReferenceException, which the Catch below passes on.
        Try
            ' Each CLS_FieldValues pairs a column name, a value and a field type; InsertinBook
            ' receives only the book name and this list, so the INSERT statement is built outside
            ' this class.
            Dim lista As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            ' Values go in as they are, with no Trim or quote-doubling in this method, unlike the
            ' lookups that build their SQL text here.
            lista.Add(New CLS_FieldValues("RFC", ClienteInfo.Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("RazonSocial", ClienteInfo.RazonSocial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("NombreComercial", ClienteInfo.NombreComercial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioCalle", ClienteInfo.DomicilioFical.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioNumeroExterior", ClienteInfo.DomicilioFical.noExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioNumeroInterior", ClienteInfo.DomicilioFical.noInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioReferencias", ClienteInfo.DomicilioFical.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioColonia", ClienteInfo.DomicilioFical.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioLocalidad", ClienteInfo.DomicilioFical.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioMunicipio", ClienteInfo.DomicilioFical.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioEstado", ClienteInfo.DomicilioFical.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioPais", ClienteInfo.DomicilioFical.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioCodigoPostal", ClienteInfo.DomicilioFical.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("Telefono", ClienteInfo.Telefono, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("Fax", ClienteInfo.Fax, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            ' The email column is named in lower case here and in Update, while getDatarowinfo
            ' reads Email; DataRow lookup by column name falls back to a case-insensitive match
            ' when there is no exact one.
            lista.Add(New CLS_FieldValues("email", ClienteInfo.Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("Web", ClienteInfo.Web, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("Observaciones", ClienteInfo.Observaciones, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            ' ClaveProveedor is written here although getDatarowinfo never reads it back;
            ' GetClienteByClave and GetClienteByReferencia do read it.
            lista.Add(New CLS_FieldValues("ClaveProveedor", ClienteInfo.ClaveProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            ' ControlInterno and ClaveCliente are each written to the column of the same name; the
            ' local lookups fill these two properties from other columns, as noted there.
            lista.Add(New CLS_FieldValues("ControlInterno", ClienteInfo.ControlInterno, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("ClaveCliente", ClienteInfo.ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            ' The column name comes from the CLS_ClienteInfo.FieldName.CveCtaContable constant,
            ' the same one the lookups and VerifyValidaCtaContable use.
            lista.Add(New CLS_FieldValues(CLS_ClienteInfo.FieldName.CveCtaContable, ClienteInfo.CveCtaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

            ' An empty remoteConnection inserts through the default connection. Any other value
            ' inserts into that database instead.
            If remoteConnection = String.Empty Then
                Return Functions.InsertinBook("eClient", lista, Nothing)
            Else
                Return Functions.InsertinBook("eClient", lista, Nothing, remoteConnection)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Inserts a contact into eCOM_Contact. The Catch is empty, so any failure ends with the method
    ''' returning 0, the default of intResult. That includes the exception thrown for a Nothing
    ''' contact.
    ''' </summary>
    Public Function InsertEndUser(ByVal Contact As CLS_ContactUserInfo, Optional ByVal remoteConnection As String = "") As Integer
        Dim intResult As Integer
        ' The target is the fixed table name eCOM_Contact, not a book name resolved through
        ' GetHeaderTableName as in the client methods.
        Dim TableName As String = "eCOM_Contact"
        Try

            If Contact IsNot Nothing Then
                Dim lista As New List(Of CLS_FieldValues)

                With Contact
                    lista.Add(New CLS_FieldValues("CalleNumero", .City, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' ClientId, StateId and the two flags are sent as Numeric; every other contact
                    ' field goes as Text.
                    lista.Add(New CLS_FieldValues("clientId", .ClientId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    lista.Add(New CLS_FieldValues("Colonia", .District, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("email", .Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("extension", .Extension, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("FAX", .Fax, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("faxExtension", .FaxExtension, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' Booleans are stored as 1 or 0 in numeric columns.
                    lista.Add(New CLS_FieldValues("isActive", IIf(.IsActive, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    ' IIf evaluates both branches and returns Object; here it yields 1 when
                    ' IsWhoDecides is True and 0 otherwise.
                    lista.Add(New CLS_FieldValues("isWhoDecides", IIf(.IsWhoDecides, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    lista.Add(New CLS_FieldValues("Name", .Name, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("password", .Password, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("Puesto", .Position, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("Direccion", .Position, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("StateId", .StateId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    lista.Add(New CLS_FieldValues("CalleNumero", .Street, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("Telefono", .Telephone, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("telefonoAlt", .Telephone2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    lista.Add(New CLS_FieldValues("userName", .UserName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

                End With

                'Se agrega el remoteConnection para poder cargar el cliente 
                'en la base de datos del proveedor
                intResult = Functions.InsertinBook(TableName, lista, Nothing, remoteConnection)


            Else
                Throw New Exception("No Contact ??")
            End If
        Catch ex As Exception

        End Try

        Return intResult

    End Function
    ''' <summary>
    ''' Updates the row whose id is ClienteInfo.Id. Observaciones is not in this list, so, unlike
    ''' Insert, this method leaves the stored value as it was.
    ''' </summary>
    Public Function Update(ByVal ClienteInfo As CLS_ClienteInfo, Optional ByVal remoteConnection As String = "") As Integer
        ' ClienteInfo must not be Nothing; it is read for every field and again for Id when the
        ' update is sent.
        Try
            ' Apart from Observaciones, the columns and their order match the list Insert builds.
            Dim lista As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            lista.Add(New CLS_FieldValues("RFC", ClienteInfo.Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("RazonSocial", ClienteInfo.RazonSocial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("NombreComercial", ClienteInfo.NombreComercial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioCalle", ClienteInfo.DomicilioFical.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioNumeroExterior", ClienteInfo.DomicilioFical.noExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioNumeroInterior", ClienteInfo.DomicilioFical.noInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioReferencias", ClienteInfo.DomicilioFical.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioColonia", ClienteInfo.DomicilioFical.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioLocalidad", ClienteInfo.DomicilioFical.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioMunicipio", ClienteInfo.DomicilioFical.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioEstado", ClienteInfo.DomicilioFical.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioPais", ClienteInfo.DomicilioFical.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("DomicilioCodigoPostal", ClienteInfo.DomicilioFical.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("Telefono", ClienteInfo.Telefono, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("Fax", ClienteInfo.Fax, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("email", ClienteInfo.Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("Web", ClienteInfo.Web, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("ClaveProveedor", ClienteInfo.ClaveProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("ControlInterno", ClienteInfo.ControlInterno, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues("ClaveCliente", ClienteInfo.ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            lista.Add(New CLS_FieldValues(CLS_ClienteInfo.FieldName.CveCtaContable, ClienteInfo.CveCtaContable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

            ' An empty remoteConnection selects the overload that uses the default connection. Any
            ' other value sends the update to that database.
            If remoteConnection = String.Empty Then
                ' The row is chosen by ClienteInfo.Id alone; an Id of 0, or one with no row, is
                ' passed on as it is, and the outcome is whatever UpdateinBook does with it.
                Return Functions.UpdateinBook("eClient", lista, Nothing, ClienteInfo.Id)
            Else
                Return Functions.UpdateinBook("eClient", lista, Nothing, ClienteInfo.Id, remoteConnection)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The value is compared with idCliente and quoted as text. Returns the first matching row,
    ''' mapped, or Nothing.
    ''' </summary>
    Public Function GetClienteByClave(ByVal ClaveCliente As String) As CLS_ClienteInfo
        ' The empty table created here is overwritten by the query result before any row is read.
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            ' The table name is resolved with a CLS_MAESTRA that has no ConnectionString set; the
            ' query then runs through the inherited ExecuteDatatable.
            TablaDatos = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' Single quotes in the value are doubled so it stays one literal inside the quotes.
            SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND  idCliente = '{1}' ",
                                Tabla, Replace(ClaveCliente, "'", "''"))
            resultados = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If resultados IsNot Nothing Then
                ' Only row 0 is mapped. There is no ORDER BY, so when several rows match, which
                ' one comes first is up to the database.
                If resultados.Rows.Count > 0 Then
                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    ' Id takes the raw column value, so a DBNull idCliente makes this assignment
                    ' throw.
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    ' This lookup reads email in lower case and, unlike GetClienteByRfc(String),
                    ' takes ClaveCliente from its own column rather than from idCliente.
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim
                    Cliente.ClaveCliente = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    ' ClaveProveedor is required here; a table without that column makes the
                    ' indexer throw, and the exception is rethrown.
                    Cliente.ClaveProveedor = resultados.Rows(0)("ClaveProveedor").ToString.Trim
                    ' ControlInterno is filled only when the table has a CveCtaContable column, and
                    ' then from ClaveCliente. CveCtaContable is not read in this method.
                    If resultados.Columns.Contains(CLS_ClienteInfo.FieldName.CveCtaContable) = True Then
                        Cliente.ControlInterno = resultados.Rows(0)("ClaveCliente").ToString.Trim

                    End If

                    ' CopiasFactura is optional. Val reads the leading number and gives 0 for
                    ' empty or non-numeric text, e.g. "3" gives 3 and "" gives 0.
                    If resultados.Columns.Contains("CopiasFactura") Then
                        Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    End If

                End If
            End If
            ' NumRegIdTrib, ResidenciaFiscal, UsoCFDI and CveCtaContable are not read by this
            ' lookup, so they keep the values a new CLS_ClienteInfo starts with.
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Local lookup by RFC; the table name comes from a new CLS_MAESTRA without a ConnectionString.
    ''' NumRegIdTrib, ResidenciaFiscal and UsoCFDI are required columns here, while CopiasFactura
    ''' and CveCtaContable are optional.
    ''' </summary>
    Public Function GetClienteByRfc(ByVal Rfc As String) As CLS_ClienteInfo
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            TablaDatos = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' The ORDER BY qualifies the column as eClient.ClaveCliente, so the query only
            ' resolves when GetHeaderTableName returns eClient. When several rows share the RFC,
            ' only the first row after this descending sort is mapped.
            SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND RFC = '{1}' order by eClient.ClaveCliente desc",
                                Tabla, Replace(Rfc, "'", "''"))
            ' The query runs through the inherited ExecuteDatatable, the same path as
            ' GetClienteByClave.
            resultados = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If resultados IsNot Nothing Then
                ' Example: two rows with RFC ABC and ClaveCliente A1 and B2; the descending sort
                ' puts B2 first, so the B2 row is the one returned.
                If resultados.Rows.Count > 0 Then
                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    ' Id is taken straight from the column, before any Trim; a DBNull here throws
                    ' and the Catch passes it on.
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim
                    ' ClaveCliente comes from idCliente and ControlInterno from the ClaveCliente
                    ' column, the same pairing as in getDatarowinfo.
                    Cliente.ClaveCliente = resultados.Rows(0)("idCliente").ToString.Trim
                    Cliente.NumRegIdTrib = resultados.Rows(0)("NumRegIdTrib").ToString.Trim
                    Cliente.ResidenciaFiscal = resultados.Rows(0)("ResidenciaFiscal").ToString.Trim
                    Cliente.ControlInterno = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    If resultados.Columns.Contains("CopiasFactura") Then
                        ' Val reads the leading number of the text, so 2 gives 2, while a
                        ' non-numeric text gives 0 rather than an error.
                        Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    End If

                    If resultados.Columns.Contains(CLS_ClienteInfo.FieldName.CveCtaContable) Then
                        Cliente.CveCtaContable = resultados.Rows(0).Item(CLS_ClienteInfo.FieldName.CveCtaContable).ToString.Trim
                    End If
                    ' UsoCFDI is read last and is required; a missing column throws after every
                    ' other property is set, but the half-filled object is not returned.
                    Cliente.UsoCFDI = resultados.Rows(0)("UsoCFDI").ToString.Trim
                End If
            End If
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up by RFC in the database behind remoteConnection; both the table-name lookup and the
    ''' query use that connection. IDCliente 0 means no id filter. Unlike the local lookups,
    ''' ControlInterno and ClaveCliente come from their own columns. NumRegIdTrib, ResidenciaFiscal
    ''' and UsoCFDI are not read here.
    ''' </summary>
    Public Function GetClienteByRfc_Concentrador(ByVal Rfc As String, ByVal remoteConnection As String, Optional ByVal IDCliente As Integer = 0) As CLS_ClienteInfo
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String

            TablaDatos = New CLS_MAESTRA With {.ConnectionString = remoteConnection}.GetHeaderTableName("eClient")
            Tabla = TablaDatos

            ' The same eClient.ClaveCliente qualification applies here, so the remote
            ' GetHeaderTableName must also return eClient for the query to resolve.
            SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND RFC = '{1}' order by eClient.ClaveCliente desc",
                           Tabla, Replace(Rfc, "'", "''"))

            ' Any non-zero IDCliente adds the id condition, negative values included.
            If IDCliente <> 0 Then
                ' The id is placed inside quotes, e.g. IDCliente 42 gives idCliente = '42', so the
                ' database compares the column with a text literal.
                SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND RFC = '{1}' AND idCliente = '{2}' order by eClient.ClaveCliente desc",
                          Tabla, Replace(Rfc, "'", "''"), IDCliente)
            End If

            ' The query goes through SqlHelper with remoteConnection, so this object's own
            ' connection plays no part.
            resultados = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SQL, remoteConnection)
            If resultados IsNot Nothing Then
                If resultados.Rows.Count > 0 Then

                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    ' Row 0 after the descending ClaveCliente sort is mapped, as in the local RFC
                    ' lookup.
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    ' Observaciones is read without a column check, so the remote table must have
                    ' it.
                    Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim


                    ' CopiasFactura is optional; when the remote table has no such column the
                    ' property keeps its initial value.
                    If resultados.Columns.Contains("CopiasFactura") Then
                        Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    End If

                    ' The ControlInterno and ClaveCliente columns must exist in the remote table,
                    ' since no column check guards them.
                    Cliente.ControlInterno = resultados.Rows(0)("ControlInterno").ToString.Trim
                    Cliente.ClaveCliente = resultados.Rows(0)("ClaveCliente").ToString.Trim

                    ' CveCtaContable is the only other optional column; it is read through the
                    ' same FieldName constant Insert and Update write with.
                    If resultados.Columns.Contains(CLS_ClienteInfo.FieldName.CveCtaContable) Then
                        Cliente.CveCtaContable = resultados.Rows(0).Item(CLS_ClienteInfo.FieldName.CveCtaContable).ToString.Trim
                    End If


                End If
            End If
            ' NumRegIdTrib, ResidenciaFiscal and UsoCFDI are never read in this method, so they
            ' keep their initial values.
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Matches RFC and the ControlInterno column in the remote database. The row is mapped the same
    ''' way as in GetClienteByRfc_Concentrador.
    ''' </summary>
    Public Function GetClienteBy_RfcControlInterno_Concentrador(ByVal Rfc As String, ByVal CveCliente As String, ByVal remoteConnection As String) As CLS_ClienteInfo
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim Tabla As String
            Dim TablaDatos As String

            ' Both the table-name lookup and the query use remoteConnection; this object's
            ' ConnectionString plays no part in this method.
            TablaDatos = New CLS_MAESTRA With {.ConnectionString = remoteConnection}.GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' Both the RFC and the key have their single quotes doubled before being placed
            ' between quotes.
            resultados = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE 1=1 AND RFC = '{1}' AND ControlInterno = '{2}' order by eClient.ClaveCliente desc",
                                Tabla, Replace(Rfc, "'", "''"), Replace(CveCliente, "'", "''")), remoteConnection)
            If resultados IsNot Nothing Then
                ' When several rows share the RFC and ControlInterno values, the descending
                ' ClaveCliente sort decides which row is returned.
                If resultados.Rows.Count > 0 Then

                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    ' Id takes the raw column value, so a DBNull idCliente in the remote row makes
                    ' this assignment throw.
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim


                    If resultados.Columns.Contains("CopiasFactura") Then
                        Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    End If

                    ' The CveCliente parameter is matched against the ControlInterno column, not
                    ' ClaveCliente; the ClaveCliente property is filled from its own column on the
                    ' next line.
                    Cliente.ControlInterno = resultados.Rows(0)("ControlInterno").ToString.Trim
                    Cliente.ClaveCliente = resultados.Rows(0)("ClaveCliente").ToString.Trim

                    If resultados.Columns.Contains(CLS_ClienteInfo.FieldName.CveCtaContable) Then
                        Cliente.CveCtaContable = resultados.Rows(0).Item(CLS_ClienteInfo.FieldName.CveCtaContable).ToString.Trim
                    End If
                End If
            End If
            ' Returns Nothing when the result is Nothing or empty, since Cliente is only assigned
            ' once a row exists.
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Matches RFC plus the ClaveCliente column against NumeroDocumento. Passing an Integer instead
    ''' selects the overload that matches idCliente.
    ''' </summary>
    Public Function GetClienteByRfc(ByVal Rfc As String, ByVal NumeroDocumento As String) As CLS_ClienteInfo
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            ' Like FindBy and GetClienteByReferencia, this lookup resolves the table name with
            ' this object's ConnectionString.
            TablaDatos = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' NumeroDocumento is matched against the ClaveCliente column; both values have their
            ' single quotes doubled, e.g. A'B becomes A''B.
            SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND RFC = '{1}' AND ClaveCliente = '{2}' order by eClient.ClaveCliente desc",
                                Tabla, Replace(Rfc, "'", "''"), Replace(NumeroDocumento, "'", "''"))
            resultados = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If resultados IsNot Nothing Then
                ' The ORDER BY only matters when more than one row shares both the RFC and the
                ' ClaveCliente value.
                If resultados.Rows.Count > 0 Then

                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim
                    ' Here both ClaveCliente and ControlInterno are filled from the ClaveCliente
                    ' column, unlike GetClienteByRfc(String), which fills ClaveCliente from
                    ' idCliente.
                    Cliente.ClaveCliente = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    Cliente.ControlInterno = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    If resultados.Columns.Contains("CopiasFactura") Then
                        Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    End If

                    If resultados.Columns.Contains(CLS_ClienteInfo.FieldName.CveCtaContable) Then
                        Cliente.CveCtaContable = resultados.Rows(0).Item(CLS_ClienteInfo.FieldName.CveCtaContable).ToString.Trim
                    End If


                End If
            End If
            ' NumRegIdTrib, ResidenciaFiscal and UsoCFDI are not read in this overload, so they
            ' keep their initial values.
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Finds a client by DomicilioReferencias and returns Nothing when no row matches.
    ''' </summary>
    Public Function GetClienteByReferencia(ByVal Referencia As String) As CLS_ClienteInfo
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            ' The table name is resolved with this object's ConnectionString, and the query then
            ' runs through the inherited ExecuteDatatable.
            TablaDatos = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' There is no ORDER BY, so when several clients share a reference, the mapped row is
            ' whichever the database returns first.
            SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND DomicilioReferencias = '{1}' ",
                                Tabla, Replace(Referencia, "'", "''"))
            resultados = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            'SE IMPLEMENTA LA BUSQUEDA DE CLIENTES
            If resultados IsNot Nothing Then
                If resultados.Rows.Count > 0 Then
                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    ' Id takes the raw column value, so a DBNull idCliente makes this assignment
                    ' throw.
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    ' ClaveCliente, ClaveProveedor and ControlInterno each come from their own
                    ' columns, and all three are required here.
                    Cliente.ClaveCliente = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    Cliente.ClaveProveedor = resultados.Rows(0)("ClaveProveedor").ToString.Trim
                    Cliente.ControlInterno = resultados.Rows(0)("ControlInterno").ToString.Trim
                    ' Here CopiasFactura is read without a column check, so the column must exist.
                    ' Observaciones, by contrast, is optional in this method.
                    Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    If (resultados.Columns.Contains("Observaciones")) Then
                        Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim
                    End If
                End If
            End If
            ' CveCtaContable, NumRegIdTrib, ResidenciaFiscal and UsoCFDI are not read by this
            ' lookup.
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Makes sure the lookup help entry for the client book exists, with idCliente as its fourth
    ''' column. The result is 0 when the book id is not positive, and the existing Id when nothing
    ''' needs changing. Otherwise it is whatever Update or Insert returns.
    ''' </summary>
    Public Function GetClientHelp() As Int32

        Try
            ' The book id is looked up through a CLS_Conf_Bloq bound to this object's
            ' ConnectionString.
            Dim conf As New CLS_Conf_Bloq()
            conf.ConnectionString = Me.ConnectionString
            ' For example, a book id of 0 or -1 ends the method at the check below.
            Dim clientId As Integer = conf.GetBookId("eClient")
            ' Exit Try leaves the block and the function ends without a Return, so the Integer
            ' result is 0.
            If clientId <= 0 Then
                Exit Try
            End If

            ' CLS_TAB_EST's FindBy receives a CLS_TabEstInfo with only Description set; which
            ' properties it filters on is decided inside CLS_TAB_EST.
            Dim tabestDa As New CLS_TAB_EST
            Dim tabestInfo As New CLS_TabEstInfo
            With tabestInfo
                .Description = "nombre de delegacion"
            End With

            ' Searches by Description and uses only the first match. The same tabestInfo, carrying
            ' this Description, is reused for the Update or Insert below, so the stored
            ' description stays "nombre de delegacion".
            Dim tabestList As List(Of CLS_TabEstInfo) = tabestDa.FindBy(tabestInfo)

            ' Nothing and an empty list both lead to the Insert branch, so a help entry is created
            ' whenever the search finds none.
            If tabestList IsNot Nothing AndAlso tabestList.Count > 0 Then

                ' An existing entry is extended only when both Field4 and Header4 are empty. An
                ' entry that already holds either one is returned unchanged.
                If (String.IsNullOrEmpty(tabestList(0).Field4) AndAlso _
                    String.IsNullOrEmpty(tabestList(0).Header4)) Then

                    ' All existing fields are copied first, so Update rewrites the entry with the
                    ' same values plus the fourth column instead of blanking them.
                    tabestInfo.Field1 = tabestList(0).Field1
                    tabestInfo.Field2 = tabestList(0).Field2
                    tabestInfo.Field3 = tabestList(0).Field3
                    tabestInfo.Field4 = "idCliente"
                    tabestInfo.Code = tabestList(0).Code
                    tabestInfo.Header1 = tabestList(0).Header1
                    tabestInfo.Header2 = tabestList(0).Header2
                    tabestInfo.Header3 = tabestList(0).Header3
                    tabestInfo.Header4 = "Clave Cliente"
                    tabestInfo.TableName = tabestList(0).TableName
                    ' Id is copied last so that Update targets the existing entry instead of the
                    ' Id a new CLS_TabEstInfo starts with.
                    tabestInfo.Id = tabestList(0).Id

                    Return tabestDa.Update(tabestInfo)

                Else
                    Return tabestList(0).Id
                End If
            Else
                ' In this branch the entry is built from scratch: RFC, NombreComercial,
                ' RazonSocial and idCliente as the four fields, each with a readable header.
                Dim man As New CLS_MAESTRA

                tabestInfo.Field1 = "RFC"
                tabestInfo.Field2 = "NombreComercial"
                tabestInfo.Field3 = "RazonSocial"
                tabestInfo.Field4 = "idCliente"
                ' Code is an underscore followed by the book id, e.g. book id 12 gives "_12".
                tabestInfo.Code = "_" & clientId

                tabestInfo.Header1 = "RFC"
                tabestInfo.Header2 = "Nombre Comercial"
                tabestInfo.Header3 = "Razon Social"
                tabestInfo.Header4 = "Clave Cliente"
                ' man has no ConnectionString set, unlike conf above.
                tabestInfo.TableName = man.GetHeaderTableName("eClient")

                ' The stored TableName is the value GetHeaderTableName returns at this moment, so
                ' the entry records the physical table rather than the book name.
                Return tabestDa.Insert(tabestInfo)

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Resolves the binding id for a field of the eClient book through CLS_TAB_EST.
    ''' </summary>
    Public Shared Function GetBindingClient(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
        ' Shared, so it needs no instance; the CLS_TAB_EST it creates gets no ConnectionString set
        ' here.
        Dim da As New CLS_TAB_EST
        ' The book name is the literal eClient; FieldName and FieldDescription pass straight
        ' through to GetBindingId.
        Return da.GetBindingId("eClient", FieldName, FieldDescription)
    End Function

    'Se crea este metodo para verificar el valor por defecto de cliente
    Public Shared Sub VerifyDefaultClients()
        ' Shared, so it works through CLS_ClientDAL from the DefaultBooks layer rather than this
        ' class's own queries; each of the two default clients is searched for by its fixed RFC
        ' and inserted only when the search finds nothing.
        Try

            ' Only RFC is set on the probe, so the match depends on how CLS_ClientDAL.Search
            ' treats the other, unset properties.
            Dim ckienf As New CLS_ClientInfo
            ckienf.RFC = "XAXX010101000"
            Dim ck As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL
            Dim lista As List(Of CLS_ClientInfo) = ck.Search(ckienf)
            ' Nothing and an empty list both count as absent; a record that is found is not
            ' compared or updated, so an existing entry keeps whatever names it already has.
            If lista Is Nothing OrElse lista.Count <= 0 Then
                Dim info As New CLS_ClientInfo
                info.Calle = "N/A"
                ' The seeded client gets a placeholder address: "N/A" in every text field and 0 as
                ' postal code.
                info.CodigoPostal = 0
                info.Colonia = "N/A"
                info.Estado = "N/A"
                info.Localidad = "N/A"
                info.Municipio = "N/A"
                info.NoExterior = "N/A"
                info.NoInterior = "N/A"
                ' NombreComercial and RazonSocial receive the same text for this client.
                info.NombreComercial = "PÚBLICO EN GENERAL"
                info.Pais = "N/A"
                info.RazonSocial = "PÚBLICO EN GENERAL"
                info.Referencia = "N/A"
                info.RFC = "XAXX010101000"

                ' InsertRecord's return value is ignored, so a failed insert shows up only if it
                ' throws.
                ck.InsertRecord(info)
            End If

            ' The second client is checked on its own and is inserted even when the first already
            ' existed. It is not reached if the first step threw.
            Dim ckienf2 As New CLS_ClientInfo
            ckienf2.RFC = "XEXX010101000"
            ' The lista variable is reused for the second search; the result of the first search
            ' is simply replaced.
            lista = ck.Search(ckienf2)
            If lista Is Nothing OrElse lista.Count <= 0 Then
                Dim info As New CLS_ClientInfo
                info.Calle = "N/A"
                info.CodigoPostal = 0
                info.Colonia = "N/A"
                info.Estado = "N/A"
                info.Localidad = "N/A"
                info.Municipio = "N/A"
                info.NoExterior = "N/A"
                info.NoInterior = "N/A"
                info.NombreComercial = "EXTRANJERO"
                info.Pais = "N/A"
                info.RazonSocial = "EXTRANJERO"
                info.Referencia = "N/A"
                info.RFC = "XEXX010101000"

                ' As with the first client, the insert is not checked beyond the absence of an
                ' exception.
                ck.InsertRecord(info)
            End If

        Catch ex As Exception
            ' The error is written to the console and rethrown as a new Exception. The new
            ' exception carries only the message text; the original is not attached as inner
            ' exception.
            Dim strError As String = String.Format("Error: Instalando Catalogo de Clientes [{0}]", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub

    ''' <summary>
    ''' Backfills CveCtaContable with ClaveCliente for every row whose CveCtaContable is the empty string.
    ''' Rows where it is NULL do not satisfy = '' and are left as they are. Rows that already hold a
    ''' value are not touched, so running it again changes nothing further.
    ''' </summary>
    Public Sub VerifyValidaCtaContable()
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            ' The table name comes from a CLS_MAESTRA with no ConnectionString, and the UPDATE
            ' then runs through the inherited ExecuteNonQuery.
            TablaDatos = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' Example: a row with ClaveCliente C-17 that satisfies the WHERE ends with
            ' CveCtaContable C-17. The column name is inserted twice from the FieldName constant.
            SQL = String.Format("UPDATE {0} SET {1} =ClaveCliente WHERE {1} = '' ", Tabla, CLS_ClienteInfo.FieldName.CveCtaContable)
            ' The affected-row count is not used, so the caller cannot tell how many rows were
            ' filled.
            ExecuteNonQuery(SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' This overload takes an Integer and matches idCliente, while the same-named overload with a
    ''' String matches ClaveCliente. The id is written inside quotes, e.g. idCliente = '42'.
    ''' </summary>
    Public Function GetClienteByRfc(ByVal Rfc As String, ByVal IDCliente As Integer) As CLS_ClienteInfo
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            TablaDatos = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' Rfc has its single quotes doubled; the Integer needs none and is written with its
            ' default string form.
            SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND RFC = '{1}' AND idCliente = '{2}' order by eClient.ClaveCliente desc",
                                Tabla, Replace(Rfc, "'", "''"), IDCliente)
            resultados = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If resultados IsNot Nothing Then
                If resultados.Rows.Count > 0 Then

                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    ' Id takes the raw column value, so a DBNull idCliente makes this assignment
                    ' throw.
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim
                    ' Unlike GetClienteByRfc(String), ClaveCliente comes from its own column here,
                    ' and ControlInterno from that same column.
                    Cliente.ClaveCliente = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    Cliente.NumRegIdTrib = resultados.Rows(0)("NumRegIdTrib").ToString.Trim
                    Cliente.ResidenciaFiscal = resultados.Rows(0)("ResidenciaFiscal").ToString.Trim
                    Cliente.ControlInterno = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    If resultados.Columns.Contains("CopiasFactura") Then
                        Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    End If

                    If resultados.Columns.Contains(CLS_ClienteInfo.FieldName.CveCtaContable) Then
                        Cliente.CveCtaContable = resultados.Rows(0).Item(CLS_ClienteInfo.FieldName.CveCtaContable).ToString.Trim
                    End If
                    ' UsoCFDI is required; a table without it makes this last assignment throw,
                    ' and the partly filled object is discarded.
                    Cliente.UsoCFDI = resultados.Rows(0)("UsoCFDI").ToString.Trim
                End If
            End If
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ' OBTIENE EL CLIENTE COMPARANDO TAMBIEN EL CAMPO CLAVE DEL CLIENTE
    Public Function GetClienteByRfcClave(ByVal Rfc As String, ByVal ClaveCliente As String) As CLS_ClienteInfo
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            ' The table name is resolved with a CLS_MAESTRA that has no ConnectionString set.
            TablaDatos = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' The SQL text is the same as in GetClienteByRfc(String, String); the differences are
            ' the CLS_MAESTRA without ConnectionString and the set of fields mapped.
            SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND RFC = '{1}' AND ClaveCliente = '{2}' order by eClient.ClaveCliente desc",
                                Tabla, Replace(Rfc, "'", "''"), Replace(ClaveCliente, "'", "''"))
            resultados = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If resultados IsNot Nothing Then
                If resultados.Rows.Count > 0 Then

                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim
                    Cliente.ClaveCliente = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    ' This overload also reads NumRegIdTrib, ResidenciaFiscal and UsoCFDI, all
                    ' required, which GetClienteByRfc(String, String) does not read.
                    Cliente.NumRegIdTrib = resultados.Rows(0)("NumRegIdTrib").ToString.Trim
                    Cliente.ResidenciaFiscal = resultados.Rows(0)("ResidenciaFiscal").ToString.Trim
                    Cliente.ControlInterno = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    If resultados.Columns.Contains("CopiasFactura") Then
                        Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    End If

                    If resultados.Columns.Contains(CLS_ClienteInfo.FieldName.CveCtaContable) Then
                        Cliente.CveCtaContable = resultados.Rows(0).Item(CLS_ClienteInfo.FieldName.CveCtaContable).ToString.Trim
                    End If
                    Cliente.UsoCFDI = resultados.Rows(0)("UsoCFDI").ToString.Trim
                End If
            End If
            ' Returns Nothing when the result is Nothing or has no rows, since Cliente is only
            ' assigned once a row exists.
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ' OBTIENE EL CLIENTE COMPARANDO TAMBIEN EL CAMPO CLAVE DEL CLIENTE
    Public Function GetClienteByRfcClave(ByVal Rfc As String, ByVal ClaveCliente As Integer) As CLS_ClienteInfo
        Dim resultados As New DataTable
        Dim Cliente As CLS_ClienteInfo = Nothing
        Try
            Dim SQL As String
            Dim Tabla As String
            Dim TablaDatos As String
            TablaDatos = New CLS_MAESTRA().GetHeaderTableName("eClient")
            Tabla = TablaDatos
            ' Despite the parameter name, the Integer is compared with idCliente, written in
            ' quotes; the SQL is identical to that of GetClienteByRfc(String, Integer).
            SQL = String.Format("SELECT * FROM {0} WHERE 1=1 AND RFC = '{1}' AND idCliente = '{2}' order by eClient.ClaveCliente desc",
                                Tabla, Replace(Rfc, "'", "''"), ClaveCliente)
            resultados = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If resultados IsNot Nothing Then
                If resultados.Rows.Count > 0 Then

                    Dim clienteInfo As New CLS_ClienteInfo
                    Cliente = clienteInfo
                    ' Id takes the raw column value, so a DBNull idCliente makes this assignment
                    ' throw.
                    Cliente.Id = resultados.Rows(0)("idCliente")
                    Cliente.Rfc = resultados.Rows(0)("RFC").ToString.Trim
                    Cliente.RazonSocial = resultados.Rows(0)("RazonSocial").ToString.Trim
                    Cliente.NombreComercial = resultados.Rows(0)("NombreComercial").ToString.Trim
                    Cliente.DomicilioFical.Calle = resultados.Rows(0)("DomicilioCalle").ToString.Trim
                    Cliente.DomicilioFical.noExterior = resultados.Rows(0)("DomicilioNumeroExterior").ToString.Trim
                    Cliente.DomicilioFical.noInterior = resultados.Rows(0)("DomicilioNumeroInterior").ToString.Trim
                    Cliente.DomicilioFical.Referencia = resultados.Rows(0)("DomicilioReferencias").ToString.Trim
                    Cliente.DomicilioFical.Colonia = resultados.Rows(0)("DomicilioColonia").ToString.Trim
                    Cliente.DomicilioFical.Localidad = resultados.Rows(0)("DomicilioLocalidad").ToString.Trim
                    Cliente.DomicilioFical.Municipio = resultados.Rows(0)("DomicilioMunicipio").ToString.Trim
                    Cliente.DomicilioFical.Estado = resultados.Rows(0)("DomicilioEstado").ToString.Trim
                    Cliente.DomicilioFical.Pais = resultados.Rows(0)("DomicilioPais").ToString.Trim
                    Cliente.DomicilioFical.CodigoPostal = resultados.Rows(0)("DomicilioCodigoPostal").ToString.Trim
                    Cliente.Telefono = resultados.Rows(0)("Telefono").ToString.Trim
                    Cliente.Fax = resultados.Rows(0)("Fax").ToString.Trim
                    Cliente.Email = resultados.Rows(0)("email").ToString.Trim
                    Cliente.Web = resultados.Rows(0)("Web").ToString.Trim
                    Cliente.Observaciones = resultados.Rows(0)("Observaciones").ToString.Trim
                    Cliente.ClaveCliente = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    Cliente.NumRegIdTrib = resultados.Rows(0)("NumRegIdTrib").ToString.Trim
                    Cliente.ResidenciaFiscal = resultados.Rows(0)("ResidenciaFiscal").ToString.Trim
                    ' ControlInterno is filled from the ClaveCliente column, the same value as the
                    ' ClaveCliente property above.
                    Cliente.ControlInterno = resultados.Rows(0)("ClaveCliente").ToString.Trim
                    If resultados.Columns.Contains("CopiasFactura") Then
                        Cliente.CopiasFactura = Val(resultados.Rows(0).Item("CopiasFactura").ToString.Trim)
                    End If

                    If resultados.Columns.Contains(CLS_ClienteInfo.FieldName.CveCtaContable) Then
                        Cliente.CveCtaContable = resultados.Rows(0).Item(CLS_ClienteInfo.FieldName.CveCtaContable).ToString.Trim
                    End If
                    ' UsoCFDI is required; a table without it makes this last assignment throw,
                    ' and the exception is rethrown below.
                    Cliente.UsoCFDI = resultados.Rows(0)("UsoCFDI").ToString.Trim
                End If
            End If
            Return Cliente
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
