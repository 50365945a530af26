' Reads the foreign-trade complement of an operation from three tables and builds it into a nested
' object graph. Each public query first asks CLS_MAESTRA, using this object's ConnectionString, to
' resolve a table name from one of the three BookName keys. It then formats that name and the ids
' into SQL, runs it through ExecuteDatatable and maps the rows. Mapping is recursive: each header
' row triggers a merchandise query keyed by the header Id, and each merchandise row triggers a
' description query keyed by its own Id. A header with two merchandise rows therefore costs four
' queries: one header, one merchandise and two description queries.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
''' <summary>
''' Clase que da acceso a la consulta de información del complemento de comercio exterior
''' </summary>
Public Class CLS_ComercioExteriorDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Key passed to CLS_MAESTRA.GetHeaderTableName to resolve the table holding complement header
    ''' rows; BookName2 and BookName3 play the same role for the merchandise and description tables.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return p.a(917231298)
        End Get
    End Property

    ''' <summary>
    ''' Returns the header table name through the guarded lookup below, so the result is an empty
    ''' string whenever that lookup cannot run.
    ''' </summary>
    Private Function GetTableName() As String
        Return GetHeaderTableName()
    End Function

    ''' <summary>
    ''' Key used by GetComplementoByOperationId2 to resolve the merchandise table.
    ''' </summary>
    Public Shared ReadOnly Property BookName2 As String
        Get
            Return p.a(917401129)
        End Get
    End Property

    ''' <summary>
    ''' Same as GetTableName, but resolves the merchandise table through BookName2.
    ''' </summary>
    Private Function GetTableName2() As String
        Return GetHeaderTableName2()
    End Function

    ''' <summary>
    ''' Key used by GetComplementoByOperationId3 to resolve the specific-description table.
    ''' </summary>
    Public Shared ReadOnly Property BookName3 As String
        Get
            Return p.a(917401097)
        End Get
    End Property

    ''' <summary>
    ''' Same as GetTableName, but resolves the description table through BookName3.
    ''' </summary>
    Private Function GetTableName3() As String
        Return GetHeaderTableName3()
    End Function

    ''' <summary>
    ''' Guarded lookup: stays an empty string unless the global configuration object exists and a
    ''' connection string is set, so callers must treat empty as no table.
    ''' </summary>
    Private Function GetHeaderTableName() As String
        Dim headerTableName As String = String.Empty

        If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(ConnectionString) Then

                ' A new CLS_MAESTRA is built on every call, so nothing is cached and each call
                ' repeats the lookup.
                headerTableName = New CLS_MAESTRA().GetHeaderTableName(BookName)

            End If
        End If

        Return headerTableName
    End Function

    ''' <summary>
    ''' Same guarded lookup as GetHeaderTableName, keyed by BookName2.
    ''' </summary>
    Private Function GetHeaderTableName2() As String
        Dim headerTableName As String = String.Empty

        If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(ConnectionString) Then

                headerTableName = New CLS_MAESTRA().GetHeaderTableName(BookName2)

            End If
        End If

        Return headerTableName
    End Function

    ''' <summary>
    ''' Same guarded lookup as GetHeaderTableName, keyed by BookName3.
    ''' </summary>
    Private Function GetHeaderTableName3() As String
        Dim headerTableName As String = String.Empty

        If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(ConnectionString) Then

                headerTableName = New CLS_MAESTRA().GetHeaderTableName(BookName3)

            End If
        End If

        Return headerTableName
    End Function

    ''' <summary>
    ''' Returns the complement whose header row matches GenericOperationId, or Nothing when no row
    ''' matches; if several rows match, only the first in query order is mapped.
    ''' </summary>
    Public Function GetComplementoByGenericId(ByVal GenericOperationId As Integer) As CLS_ComercioExteriorInfo
        Dim comercioExterior As CLS_ComercioExteriorInfo = Nothing
        Dim TablaComplemento As String = String.Empty
        Dim dtcomercioExterior As New DataTable
        Try
            Dim mDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            ' The lookup runs on this object's ConnectionString, so it must be set before calling.
            mDAO.ConnectionString = Me.ConnectionString
            TablaComplemento = mDAO.GetHeaderTableName(BookName)

            ' The format string receives the table name as {0} and the Integer id as {1}, which
            ' formats as plain digits.
            Dim sql As String = String.Format(p.a(917266554), TablaComplemento, GenericOperationId)
            dtcomercioExterior = ExecuteDatatable(sql, Nothing, Nothing)
            ' Exit Function returns the function's current value, which is still Nothing here, so
            ' a Nothing table gives the same result as an empty one.
            If dtcomercioExterior Is Nothing Then Exit Function
            If dtcomercioExterior.Rows.Count > 0 Then
                comercioExterior = FillComercioExteriorInfo(dtcomercioExterior.Rows(0))
            End If
            Return comercioExterior
        Catch ex As Exception
            ' Errors are not swallowed; every failure, including one from the nested mapping,
            ' reaches the caller.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns every complement recorded for the given operation and operation book, in query
    ''' order. The list is empty, never Nothing, when the table name is empty, the query returns
    ''' Nothing or no row matches.
    ''' </summary>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_ComercioExteriorInfo)
        Dim dtComercioExterior As DataTable
        Try
            Dim ListacomercioExterior As New List(Of CLS_ComercioExteriorInfo)
            Dim mDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            mDAO.ConnectionString = Me.ConnectionString
            Dim tableName As String = mDAO.GetHeaderTableName(BookName)

            If String.IsNullOrEmpty(tableName) Then Return ListacomercioExterior

            ' Arguments fill {0} table, {1} OperationId and {2} OperationBookId, an order that
            ' differs from the method's parameter order.
            Dim sql As String = String.Format(p.a(917393900), tableName, OperationId, OperationBookId)

            dtComercioExterior = ExecuteDatatable(sql, Nothing, Nothing)
            If dtComercioExterior Is Nothing Then Return ListacomercioExterior

            If dtComercioExterior.Rows.Count > 0 Then
                ' Each row goes through FillComercioExteriorInfo, which runs its own nested
                ' queries, so cost grows with the number of rows returned.
                For Each mRow As DataRow In dtComercioExterior.Rows
                    ListacomercioExterior.Add(FillComercioExteriorInfo(mRow))
                Next
            End If


            Return ListacomercioExterior
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Método que llena la entidad ComercioExterior
    ''' </summary>
    Private Function FillComercioExteriorInfo(ByVal row As DataRow) As CLS_ComercioExteriorInfo
        ' Maps one header row into a CLS_ComercioExteriorInfo with its emisor, propietario,
        ' receptor and destinatario parts, then loads its merchandise list. The result is Nothing
        ' only when row is Nothing.
        Dim comercioExterior As CLS_ComercioExteriorInfo = Nothing

        If Not row Is Nothing Then
            comercioExterior = New CLS_ComercioExteriorInfo()

            ' Id is read without a DBNull check, so a null Id raises an InvalidCastException; the
            ' merchandise lookup below depends on it.
            comercioExterior.Id = CInt(row(p.a(917077602)))
            ' Text columns follow one pattern: DBNull becomes an empty string and any other value
            ' is turned into text, so these properties are never Nothing. IIf evaluates both
            ' branches, and ToString on DBNull.Value returns an empty string, so the unused branch
            ' raises nothing.
            comercioExterior.Version = CStr(IIf(Not IsDBNull(row(p.a(917056441))), row(p.a(917056441)).ToString(), String.Empty))
            comercioExterior.MotivoTraslado = CStr(IIf(Not IsDBNull(row(p.a(917070810))), row(p.a(917070810)).ToString(), String.Empty))
            comercioExterior.TipoOperacion = CStr(IIf(Not IsDBNull(row(p.a(917091203))), row(p.a(917091203)).ToString(), String.Empty))
            comercioExterior.ClaveDePedimento = CStr(IIf(Not IsDBNull(row(p.a(917186748))), row(p.a(917186748)).ToString(), String.Empty))
            ' Integer columns are assigned only when present, so a null leaves whatever default
            ' CLS_ComercioExteriorInfo gives the property.
            If Not IsDBNull(row(p.a(917187565))) Then comercioExterior.CertificadoOrigen = Convert.ToInt32(row(p.a(917187565)))
            comercioExterior.NumCertificadoOrigen = CStr(IIf(Not IsDBNull(row(p.a(917187346))), row(p.a(917187346)).ToString(), String.Empty))
            comercioExterior.NumeroExportadorConfiable = CStr(IIf(Not IsDBNull(row(p.a(917187167))), row(p.a(917187167)).ToString(), String.Empty))
            comercioExterior.Incoterm = CStr(IIf(Not IsDBNull(row(p.a(917069902))), row(p.a(917069902)).ToString(), String.Empty))
            If Not IsDBNull(row(p.a(917187840))) Then comercioExterior.Subdivision = Convert.ToInt32(row(p.a(917187840)))
            comercioExterior.Observaciones = CStr(IIf(Not IsDBNull(row(p.a(917004775))), row(p.a(917004775)).ToString(), String.Empty))
            ' Decimal columns fall back to 0 when null, so callers cannot tell a missing exchange
            ' rate or total from a stored zero.
            comercioExterior.TipoCambioUSD = CDec(IIf(Not IsDBNull(row(p.a(917187614))), row(p.a(917187614)), 0))
            comercioExterior.TotalUSD = CDec(IIf(Not IsDBNull(row(p.a(917188421))), row(p.a(917188421)), 0))

            'Datos del emisor

            comercioExterior.Emisor = New CLS_Emisor()
            ' Emisor, Propietario, Receptor and Destinatario objects are created even when all
            ' their columns are null, so callers can walk into them without null checks.
            comercioExterior.Emisor.Curp = CStr(IIf(Not IsDBNull(row(p.a(917053257))), row(p.a(917053257)).ToString(), String.Empty))

            ' Address objects are filled from columns of the same header row, each party with its
            ' own set of columns.
            comercioExterior.Emisor.Domicilio = New CLS_Domicilio()
            comercioExterior.Emisor.Domicilio.Calle = CStr(IIf(Not IsDBNull(row(p.a(917182616))), row(p.a(917182616)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.NumeroExterior = CStr(IIf(Not IsDBNull(row(p.a(917182570))), row(p.a(917182570)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.NumeroInterior = CStr(IIf(Not IsDBNull(row(p.a(917182583))), row(p.a(917182583)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.Colonia = CStr(IIf(Not IsDBNull(row(p.a(917182544))), row(p.a(917182544)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.Localidad = CStr(IIf(Not IsDBNull(row(p.a(917182500))), row(p.a(917182500)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.Referencia = CStr(IIf(Not IsDBNull(row(p.a(917182474))), row(p.a(917182474)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.Municipio = CStr(IIf(Not IsDBNull(row(p.a(917182483))), row(p.a(917182483)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.Estado = CStr(IIf(Not IsDBNull(row(p.a(917183481))), row(p.a(917183481)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.Pais = CStr(IIf(Not IsDBNull(row(p.a(917183434))), row(p.a(917183434)).ToString(), String.Empty))
            comercioExterior.Emisor.Domicilio.CodigoPostal = CStr(IIf(Not IsDBNull(row(p.a(917183453))), row(p.a(917183453)).ToString(), String.Empty))

            'Datos del propietario

            comercioExterior.Propietario = New CLS_Propietario()
            ' These two fields skip ToString; CStr converts whichever value IIf chose, which works
            ' for a text column and for the empty-string default.
            comercioExterior.Propietario.NumRegIdTrib = CStr(IIf(Not IsDBNull(row(p.a(917183188))), row(p.a(917183188)), String.Empty))
            comercioExterior.Propietario.ResidenciaFiscal = CStr(IIf(Not IsDBNull(row(p.a(917068473))), row(p.a(917068473)), String.Empty))

            'Datos del receptor

            comercioExterior.Receptor = New CLS_Receptor()
            comercioExterior.Receptor.Curp = CStr(IIf(Not IsDBNull(row(p.a(917188253))), row(p.a(917188253)).ToString(), String.Empty))
            comercioExterior.Receptor.NumRegIdTrib = CStr(IIf(Not IsDBNull(row(p.a(917065182))), row(p.a(917065182)).ToString(), String.Empty))

            ' The receptor address reads its own columns and is a separate CLS_Domicilio from the
            ' emisor's.
            comercioExterior.Receptor.Domicilio = New CLS_Domicilio()
            comercioExterior.Receptor.Domicilio.Calle = CStr(IIf(Not IsDBNull(row(p.a(917183396))), row(p.a(917183396)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.NumeroExterior = CStr(IIf(Not IsDBNull(row(p.a(917183368))), row(p.a(917183368)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.NumeroInterior = CStr(IIf(Not IsDBNull(row(p.a(917183383))), row(p.a(917183383)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.Colonia = CStr(IIf(Not IsDBNull(row(p.a(917183346))), row(p.a(917183346)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.Localidad = CStr(IIf(Not IsDBNull(row(p.a(917183320))), row(p.a(917183320)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.Referencia = CStr(IIf(Not IsDBNull(row(p.a(917183264))), row(p.a(917183264)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.Municipio = CStr(IIf(Not IsDBNull(row(p.a(917183243))), row(p.a(917183243)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.Estado = CStr(IIf(Not IsDBNull(row(p.a(917183251))), row(p.a(917183251)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.Pais = CStr(IIf(Not IsDBNull(row(p.a(917183206))), row(p.a(917183206)).ToString(), String.Empty))
            comercioExterior.Receptor.Domicilio.CodigoPostal = CStr(IIf(Not IsDBNull(row(p.a(917183179))), row(p.a(917183179)).ToString(), String.Empty))

            'Datos del destinatario

            comercioExterior.Destinatario = New CLS_Destinatario()
            comercioExterior.Destinatario.NumRegIdTrib = CStr(IIf(Not IsDBNull(row(p.a(917180781))), row(p.a(917180781)).ToString(), String.Empty))
            comercioExterior.Destinatario.Rfc = CStr(IIf(Not IsDBNull(row(p.a(917075925))), row(p.a(917075925)).ToString(), String.Empty))
            comercioExterior.Destinatario.Curp = CStr(IIf(Not IsDBNull(row(p.a(917180482))), row(p.a(917180482)).ToString(), String.Empty))
            comercioExterior.Destinatario.Nombre = CStr(IIf(Not IsDBNull(row(p.a(917075893))), row(p.a(917075893)).ToString(), String.Empty))

            ' The destinatario address is likewise a separate instance, filled from its own
            ' columns.
            comercioExterior.Destinatario.Domicilio = New CLS_Domicilio()
            comercioExterior.Destinatario.Domicilio.Calle = CStr(IIf(Not IsDBNull(row(p.a(917074124))), row(p.a(917074124)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.NumeroExterior = CStr(IIf(Not IsDBNull(row(p.a(917032327))), row(p.a(917032327)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.NumeroInterior = CStr(IIf(Not IsDBNull(row(p.a(917032202))), row(p.a(917032202)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.Colonia = CStr(IIf(Not IsDBNull(row(p.a(917074106))), row(p.a(917074106)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.Localidad = CStr(IIf(Not IsDBNull(row(p.a(917074056))), row(p.a(917074056)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.Referencia = CStr(IIf(Not IsDBNull(row(p.a(917074199))), row(p.a(917074199)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.Municipio = CStr(IIf(Not IsDBNull(row(p.a(917074072))), row(p.a(917074072)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.Estado = CStr(IIf(Not IsDBNull(row(p.a(917074024))), row(p.a(917074024)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.Pais = CStr(IIf(Not IsDBNull(row(p.a(917074023))), row(p.a(917074023)).ToString(), String.Empty))
            comercioExterior.Destinatario.Domicilio.CodigoPostal = CStr(IIf(Not IsDBNull(row(p.a(917074032))), row(p.a(917074032)).ToString(), String.Empty))

            'Mercancias
            comercioExterior.Mercancias = New List(Of CLS_Mercancia)
            ' Passes "0" as NoIdent and the header Id as OperationId. GetComplementoByOperationId2
            ' compares NoIdent with its own key to choose the filtered or unfiltered query. The
            ' list created on the line above is replaced by the returned one.
            comercioExterior.Mercancias = GetComplementoByOperationId2(CStr(0), comercioExterior.Id)

            ' Link ids default to 0 when null, so callers cannot tell a null link from a stored 0.
            comercioExterior.OperacionId = CInt(IIf(Not IsDBNull(row(p.a(917096615))), row(p.a(917096615)), 0))
            comercioExterior.OperacionBookId = CInt(IIf(Not IsDBNull(row(p.a(917096989))), row(p.a(917096989)), 0))
            comercioExterior.OperacionGenericId = CInt(IIf(Not IsDBNull(row(p.a(917182641))), row(p.a(917182641)), 0))
        End If

        Return comercioExterior
    End Function

    ''' <summary>
    ''' Returns the merchandise rows of one complement, keyed by OperationId and optionally narrowed
    ''' to one identification number. The list is empty when the table name cannot be resolved or
    ''' the query returns Nothing.
    ''' </summary>
    Public Function GetComplementoByOperationId2(ByVal NoIdent As String, ByVal OperationId As Integer) As List(Of CLS_Mercancia)
        Dim dtComercioExterior As DataTable
        Try
            Dim ListacomercioExterior As New List(Of CLS_Mercancia)
            Dim mDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            mDAO.ConnectionString = Me.ConnectionString
            Dim tableName As String = mDAO.GetHeaderTableName(BookName2)

            If String.IsNullOrEmpty(tableName) Then Return ListacomercioExterior

            Dim sql As String
            ' When NoIdent differs from the p.a(917067077) value, the filtered query is used and
            ' single quotes in NoIdent are doubled first, so AB'C is written into the SQL as
            ' AB''C. Otherwise the query filters only by table and OperationId.
            If NoIdent <> p.a(917067077) Then sql = String.Format(p.a(917393803), tableName, OperationId, Replace(NoIdent, "'", "''")) Else sql = String.Format(p.a(917393751), tableName, OperationId)

            dtComercioExterior = ExecuteDatatable(sql, Nothing, Nothing)
            If dtComercioExterior Is Nothing Then Return ListacomercioExterior

            If dtComercioExterior.Rows.Count > 0 Then
                For Each mRow As DataRow In dtComercioExterior.Rows
                    ' Each merchandise row triggers its own description query inside
                    ' FillMercanciaInfo, so three merchandise rows add three more queries.
                    ListacomercioExterior.Add(FillMercanciaInfo(mRow))
                Next
            End If


            Return ListacomercioExterior
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps one merchandise row and loads its specific descriptions; the result is Nothing only
    ''' when row is Nothing.
    ''' </summary>
    Private Function FillMercanciaInfo(ByVal row As DataRow) As CLS_Mercancia
        Dim mercancia As CLS_Mercancia = Nothing

        If Not row Is Nothing Then
            mercancia = New CLS_Mercancia()

            ' Reads the same Id column as the header mapping, without a DBNull check; this Id keys
            ' the description lookup below.
            mercancia.Id = CInt(row(p.a(917077602)))
            mercancia.NoIdentificacion = CStr(IIf(Not IsDBNull(row(p.a(917178346))), row(p.a(917178346)), String.Empty))
            mercancia.FraccionArancelaria = CStr(IIf(Not IsDBNull(row(p.a(917070124))), row(p.a(917070124)), String.Empty))
            ' Quantities and values fall back to 0 when null; text fields fall back to an empty
            ' string.
            mercancia.CantidadAduana = CDec(IIf(Not IsDBNull(row(p.a(917177920))), row(p.a(917177920)), 0))
            mercancia.UnidadAduana = CStr(IIf(Not IsDBNull(row(p.a(917070641))), row(p.a(917070641)), String.Empty))
            mercancia.ValorUnitarioAduana = CDec(IIf(Not IsDBNull(row(p.a(917178644))), row(p.a(917178644)), 0))
            mercancia.ValorDolares = CDec(IIf(Not IsDBNull(row(p.a(917178487))), row(p.a(917178487)), 0))

            mercancia.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
            ' Descriptions are fetched by this merchandise row's Id, with OperationBookId fixed at
            ' 0; the Id is read from the row again and gives the same number as mercancia.Id.
            mercancia.DescripcionesEspecificas = GetComplementoByOperationId3(0, CInt(row(p.a(917077602))))
        End If

        Return mercancia
    End Function

    ''' <summary>
    ''' Returns the specific descriptions for one merchandise Id and operation book. The list is
    ''' created before the Try, so each early exit returns the same empty instance.
    ''' </summary>
    Public Function GetComplementoByOperationId3(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_DescripcionEspecifica)
        Dim dtComercioExterior As New DataTable
        Dim ListapropietarioExterior As New List(Of CLS_DescripcionEspecifica)
        Try
            Dim mDAO As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            mDAO.ConnectionString = Me.ConnectionString
            Dim tableName As String = mDAO.GetHeaderTableName(BookName3)
            If String.IsNullOrEmpty(tableName) Then Return ListapropietarioExterior

            ' Arguments fill {0} table, {1} OperationId and {2} OperationBookId, the same order
            ' used by GetComplementoByOperationId.
            Dim sql As String = String.Format(p.a(917393686), tableName, OperationId, OperationBookId)

            dtComercioExterior = ExecuteDatatable(sql, Nothing, Nothing)
            If dtComercioExterior Is Nothing Then Return ListapropietarioExterior

            If dtComercioExterior.Rows.Count > 0 Then
                For Each mRow As DataRow In dtComercioExterior.Rows
                    ListapropietarioExterior.Add(FillDescripcionEspecifica(mRow))
                Next
            End If

            Return ListapropietarioExterior
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps the four text fields of a description row, each falling back to an empty string. No Id
    ''' is read, so a description carries no key back to its merchandise, and the result is Nothing
    ''' only when row is Nothing.
    ''' </summary>
    Private Function FillDescripcionEspecifica(ByVal row As DataRow) As CLS_DescripcionEspecifica
        Dim descripcionEspecifica As CLS_DescripcionEspecifica = Nothing

        If Not row Is Nothing Then
            descripcionEspecifica = New CLS_DescripcionEspecifica()

            descripcionEspecifica.Marca = CStr(IIf(Not IsDBNull(row(p.a(917184243))), row(p.a(917184243)), String.Empty))
            descripcionEspecifica.Modelo = CStr(IIf(Not IsDBNull(row(p.a(917184141))), row(p.a(917184141)), String.Empty))
            descripcionEspecifica.SubModelo = CStr(IIf(Not IsDBNull(row(p.a(917184070))), row(p.a(917184070)), String.Empty))
            descripcionEspecifica.NumeroSerie = CStr(IIf(Not IsDBNull(row(p.a(917176809))), row(p.a(917176809)), String.Empty))
        End If

        Return descripcionEspecifica
    End Function
End Class
End Namespace
