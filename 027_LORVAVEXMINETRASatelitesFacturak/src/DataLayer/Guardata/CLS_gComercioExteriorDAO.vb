' Reads and writes foreign-trade complement data kept in three books: a header book, a goods book
' and a specific-description book. The readers resolve a book's physical table through
' CLS_MAESTRA.GetHeaderTableName, run a SELECT with ExecuteDatatable and map each row. Mapping a
' header row calls GetComplementoByOperationId2 for its goods, and mapping each goods row calls
' GetComplementoByOperationId3 for its descriptions, so one header read fans out into nested
' queries linked by Num_Doc. The Insert_ methods flatten one entity into a column/value list and
' pass it to InsertinBook for the matching book, and only do so when that book's header table name
' resolves. ConnectionString, filled from CONFIG at construction, and the FieldNames objects that
' supply column names are the state all of these share.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.GLOBAL

Namespace DataLayer.Guardata

    Public Class CLS_gComercioExteriorDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Each book name is used in two ways: it is passed to CLS_MAESTRA.GetHeaderTableName to
        ''' find the physical table to query, and it is passed to InsertinBook as the target of an
        ''' insert. The readers and inserts use these constants directly, not the overridable
        ''' BookName properties, so overriding a property in a subclass does not redirect any query
        ''' or insert.
        ''' </summary>
        Public Const m_BookName As String = "gComercioExterior"
        ''' <summary>
        ''' Goods book; its rows are linked to a header row when their OperacionId column equals
        ''' that header row's Num_Doc.
        ''' </summary>
        Public Const m_BookName2 As String = "gComercioExteriorMercancia"
        ''' <summary>
        ''' Specific-description book; its rows are linked to a goods row when their OperacionId
        ''' column equals that goods row's Num_Doc.
        ''' </summary>
        Public Const m_BookName3 As String = "gMercanciaDescripcionEspecifica"

        ''' <summary>
        ''' These fields have no As clause, so they are typed Object, which is why each FieldName
        ''' property casts back with CType. They are public and writable, so assigning an object of
        ''' another type makes the matching property throw on its next read. m_FieldName also
        ''' supplies the OperacionId column name used by all three inserts.
        ''' </summary>
        Public m_FieldName = New CLS_ComercioExteriorInfo.FieldNames
        Public m_FieldName2 = New CLS_Mercancia.FieldNames
        Public m_FieldName3 = New CLS_DescripcionEspecifica.FieldNames
        ''' <summary>
        ''' FieldName4 through FieldName10 supply the column names for the emisor, propietario,
        ''' receptor, destinatario and the three domicilio groups, all of which
        ''' Insert_ComercioExterior writes into the header book.
        ''' </summary>
        Public m_FieldName4 = New CLS_Emisor.FieldNames
        Public m_FieldName5 = New CLS_Propietario.FieldNames
        Public m_FieldName6 = New CLS_Receptor.FieldNames
        Public m_FieldName7 = New CLS_Destinatario.FieldNames
        Public m_FieldName8 = New CLS_DomicilioEmisor.FieldNames
        Public m_FieldName9 = New CLS_DomicilioReceptor.FieldNames
        Public m_FieldName10 = New CLS_DomicilioDestinatario.FieldNames

        ''' <summary>
        ''' Stays Nothing unless the constructor found a non-blank configured value or a caller sets
        ''' it. Readers hand it to CLS_MAESTRA and inserts hand it to InsertinBook, and
        ''' GetHeaderTableName returns an empty name while it is empty.
        ''' </summary>
        Private m_ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Takes the system connection string from CONFIG only when it is not blank; otherwise
        ''' ConnectionString keeps its previous value, Nothing on a new instance, and a caller must
        ''' set it before any insert can pass its table-name check.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) Then
                ConnectionString = CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Returns the constant m_BookName; overriding it changes only what callers of this
        ''' property see.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return CLS_gComercioExteriorDAO.m_BookName

            End Get
        End Property
        Private Function GetBookHeaderTableName() As String
            Return GetHeaderTableName()
        End Function

        ''' <summary>
        ''' Exposes m_FieldName as its declared type so its members can be read without late
        ''' binding.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName() As CLS_ComercioExteriorInfo.FieldNames
            Get
                Return CType(m_FieldName, CLS_ComercioExteriorInfo.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property BookName2() As String
            Get
                Return CLS_gComercioExteriorDAO.m_BookName2

            End Get
        End Property
        Private Function GetBookHeaderTableName2() As String
            Return GetHeaderTableName2()
        End Function

        Public Overridable ReadOnly Property FieldName2() As CLS_Mercancia.FieldNames
            Get
                Return CType(m_FieldName2, CLS_Mercancia.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property BookName3() As String
            Get
                Return CLS_gComercioExteriorDAO.m_BookName3

            End Get
        End Property
        Private Function GetBookHeaderTableName3() As String
            Return GetHeaderTableName3()
        End Function

        Public Overridable ReadOnly Property FieldName3() As CLS_DescripcionEspecifica.FieldNames
            Get
                Return CType(m_FieldName3, CLS_DescripcionEspecifica.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName4() As CLS_Emisor.FieldNames
            Get
                Return CType(m_FieldName4, CLS_Emisor.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName5() As CLS_Propietario.FieldNames
            Get
                Return CType(m_FieldName5, CLS_Propietario.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName6() As CLS_Receptor.FieldNames
            Get
                Return CType(m_FieldName6, CLS_Receptor.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName7() As CLS_Destinatario.FieldNames
            Get
                Return CType(m_FieldName7, CLS_Destinatario.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName8() As CLS_DomicilioEmisor.FieldNames
            Get
                Return CType(m_FieldName8, CLS_DomicilioEmisor.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName9() As CLS_DomicilioReceptor.FieldNames
            Get
                Return CType(m_FieldName9, CLS_DomicilioReceptor.FieldNames)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName10() As CLS_DomicilioDestinatario.FieldNames
            Get
                Return CType(m_FieldName10, CLS_DomicilioDestinatario.FieldNames)
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string unless CONFIG is set and ConnectionString is non-empty; only
        ''' then does it ask a new CLS_MAESTRA for the header book's table. The
        ''' Insert_ComercioExterior check relies on this, so a DAO built with blank configuration
        ''' and no ConnectionString gets "" here and inserts nothing.
        ''' </summary>
        Public Function GetHeaderTableName() As String
            Dim HeaderTableName As String = String.Empty

            If CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim clsMaestraDAO = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                    ' The looked-up name is returned as is; a book with no registered table yields
                    ' whatever CLS_MAESTRA returns for it.
                    HeaderTableName = clsMaestraDAO.GetHeaderTableName(CLS_gComercioExteriorDAO.m_BookName)
                End If
            End If

            Return HeaderTableName
        End Function

        ''' <summary>
        ''' Same rule as GetHeaderTableName, applied to the goods book; Insert_Mercancia uses it as
        ''' its check before inserting.
        ''' </summary>
        Public Function GetHeaderTableName2() As String
            Dim HeaderTableName2 As String = String.Empty

            If CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim clsMaestraDAO = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                    HeaderTableName2 = clsMaestraDAO.GetHeaderTableName(CLS_gComercioExteriorDAO.m_BookName2)
                End If
            End If

            Return HeaderTableName2
        End Function

        ''' <summary>
        ''' Same rule as GetHeaderTableName, applied to the specific-description book;
        ''' Insert_DescripcionEspecifica uses it as its check.
        ''' </summary>
        Public Function GetHeaderTableName3() As String
            Dim HeaderTableName3 As String = String.Empty

            If CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim clsMaestraDAO = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                    HeaderTableName3 = clsMaestraDAO.GetHeaderTableName(CLS_gComercioExteriorDAO.m_BookName3)
                End If
            End If

            Return HeaderTableName3
        End Function

        ''' <summary>
        ''' Returns only the newest header row for a general id, or Nothing when the table name does
        ''' not resolve or no row matches. For example, id 15 builds "SELECT 0 as Id, * FROM
        ''' &lt;table&gt; Where [Operacion.GeneralId] = 15 Order By Pos Desc", and because of the
        ''' descending sort row 0 is the one with the highest Pos. Mapping that row runs further
        ''' queries for its goods and their descriptions.
        ''' </summary>
        Public Function GetComplementoByGenericId(GenericOperationId As Integer) As Entity.CLS_ComercioExteriorInfo
            Dim dt As DataTable = New DataTable
            Dim res As Entity.CLS_ComercioExteriorInfo = Nothing

            Try
                ' The CLS_MAESTRA instance gets this DAO's connection string; an empty table name
                ' skips the query and leaves the result Nothing.
                Dim HeaderTableName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(m_BookName)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The integer id is formatted straight into the SQL text; the constant 0 is
                ' projected as the Id column that the mapper reads.
                Dim strSql As String = String.Format("SELECT 0 as Id, * FROM {0} Where [Operacion.GeneralId] = {1} Order By Pos Desc", HeaderTableName, GenericOperationId)

                dt = ExecuteDatatable(strSql, Nothing, Nothing)

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        ' Only the first row is mapped, so older rows for the same general id are
                        ' ignored.
                        res = LlenaListadoComercioExterior(dt.Rows(0))
                    End If
                End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return res
        End Function

        ''' <summary>
        ''' Returns every header row for an operation, newest Pos first, or an empty list, never
        ''' Nothing, when the table name does not resolve or nothing matches. For OperationBookId 7
        ''' and OperationId 42 the filter reads "[Operacion.Id] = 42 and [Operacion.BookId] = 7";
        ''' note the argument order differs from the placeholder order.
        ''' </summary>
        Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of Entity.CLS_ComercioExteriorInfo)
            Dim dt As DataTable = New DataTable
            Dim Lista As List(Of Entity.CLS_ComercioExteriorInfo) = New List(Of Entity.CLS_ComercioExteriorInfo)

            Try
                Dim HeaderTableName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(m_BookName)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' OperationId fills {1} and OperationBookId fills {2}, so swapping the
                    ' arguments in the call changes which column each value filters.
                    Dim strSql As String = String.Format("SELECT 0 as Id, * FROM {0} Where [Operacion.Id] = {1} and [Operacion.BookId] = {2} Order By Pos Desc",
                                                         HeaderTableName, OperationId, OperationBookId)

                    dt = ExecuteDatatable(strSql, Nothing, Nothing)

                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then
                            ' Each header row triggers its own goods query, and each goods row its
                            ' own description query. N headers with M goods each therefore run 1 +
                            ' N + N×M selects, each preceded by a table-name lookup.
                            For Each dr As DataRow In dt.Rows
                                Dim comercioExterior = LlenaListadoComercioExterior(dr)
                                Lista.Add(comercioExterior)
                            Next
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return Lista
        End Function

        ''' <summary>
        ''' Maps one header row into a ComercioExterior entity, with nested Emisor, Propietario,
        ''' Receptor and Destinatario objects and their Domicilio objects, and then loads its goods.
        ''' Every column named here must exist in the row, because the DataRow indexer throws on an
        ''' unknown column name. Unsuffixed address columns belong to the emisor, the "1" suffix to
        ''' the receptor and the "3" suffix to the destinatario. Text columns fall back to an empty
        ''' string and numeric columns to 0 when they hold DBNull.
        ''' </summary>
        Private Function LlenaListadoComercioExterior(dt As DataRow) As Entity.CLS_ComercioExteriorInfo
            Dim res As Entity.CLS_ComercioExteriorInfo = Nothing

            If dt IsNot Nothing Then
                res = New Entity.CLS_ComercioExteriorInfo()
                ' The readers project a constant 0 as Id, so entities built from these queries
                ' carry Id 0.
                res.Id = dt("Id")
                ' IIf evaluates both branches before choosing, which works here because ToString
                ' on DBNull returns an empty string rather than throwing.
                res.Version = IIf(Not IsDBNull(dt("Version")), dt("Version").ToString(), String.Empty)
                res.MotivoTraslado = IIf(Not IsDBNull(dt("MotivoTraslado")), dt("MotivoTraslado").ToString(), String.Empty)
                res.TipoOperacion = IIf(Not IsDBNull(dt("TipoOperacion")), dt("TipoOperacion").ToString(), String.Empty)
                res.ClaveDePedimento = IIf(Not IsDBNull(dt("ClaveDePedimento")), dt("ClaveDePedimento").ToString(), String.Empty)

                ' When the column is null the property keeps the default the entity gives it.
                ' Convert.ToInt32 rounds a fractional value to the nearest even integer, so 2.5
                ' becomes 2.
                If Not IsDBNull(dt("CertificadoOrigen")) Then
                    res.CertificadoOrigen = Convert.ToInt32(dt("CertificadoOrigen"))
                End If

                res.NumCertificadoOrigen = IIf(Not IsDBNull(dt("NumCertificadoOrigen")), dt("NumCertificadoOrigen").ToString(), String.Empty)
                res.NumeroExportadorConfiable = IIf(Not IsDBNull(dt("NumeroExportadorConfiable")), dt("NumeroExportadorConfiable").ToString(), String.Empty)
                res.Incoterm = IIf(Not IsDBNull(dt("Incoterm")), dt("Incoterm").ToString(), String.Empty)

                If Not IsDBNull(dt("Subdivision")) Then
                    res.Subdivision = Convert.ToInt32(dt("Subdivision"))
                End If

                res.Observaciones = IIf(Not IsDBNull(dt("Observaciones")), dt("Observaciones").ToString(), String.Empty)
                ' No ToString here, so the raw column value is converted implicitly to the
                ' property's type; a null column gives 0.
                res.TipoCambioUSD = IIf(Not IsDBNull(dt("TipoCambioUSD")), dt("TipoCambioUSD"), 0)
                res.TotalUSD = IIf(Not IsDBNull(dt("TotalUSD")), dt("TotalUSD"), 0)

                'Emisor
                res.Emisor = New EntityObjects.Complementos.CLS_Emisor()
                ' The emisor's CURP comes from the lowercase curp column; the address fields that
                ' follow use the unsuffixed column names.
                res.Emisor.Curp = IIf(Not IsDBNull(dt("curp")), dt("curp").ToString(), String.Empty)
                'Domicilio del Emisor
                res.Emisor.Domicilio = New EntityObjects.Complementos.CLS_Domicilio()
                res.Emisor.Domicilio.Calle = IIf(Not IsDBNull(dt("Calle")), dt("Calle").ToString(), String.Empty)
                res.Emisor.Domicilio.NumeroExterior = IIf(Not IsDBNull(dt("NumeroExterior")), dt("NumeroExterior").ToString(), String.Empty)
                res.Emisor.Domicilio.NumeroInterior = IIf(Not IsDBNull(dt("NumeroInterior")), dt("NumeroInterior").ToString(), String.Empty)
                res.Emisor.Domicilio.Colonia = IIf(Not IsDBNull(dt("Colonia")), dt("Colonia").ToString(), String.Empty)
                res.Emisor.Domicilio.Localidad = IIf(Not IsDBNull(dt("Localidad")), dt("Localidad").ToString(), String.Empty)
                res.Emisor.Domicilio.Referencia = IIf(Not IsDBNull(dt("Referencia")), dt("Referencia").ToString(), String.Empty)
                res.Emisor.Domicilio.Municipio = IIf(Not IsDBNull(dt("Municipio")), dt("Municipio").ToString(), String.Empty)
                res.Emisor.Domicilio.Estado = IIf(Not IsDBNull(dt("Estado")), dt("Estado").ToString(), String.Empty)
                res.Emisor.Domicilio.Pais = IIf(Not IsDBNull(dt("Pais")), dt("Pais").ToString(), String.Empty)
                res.Emisor.Domicilio.CodigoPostal = IIf(Not IsDBNull(dt("CodigoPostal")), dt("CodigoPostal").ToString(), String.Empty)

                res.Propietario = New EntityObjects.Complementos.CLS_Propietario()
                ' Propietario's two properties are read from CLAVE_DEL_ELEMENTO and IDENTIFICADOR,
                ' not from columns named after the properties.
                res.Propietario.NumRegIdTrib = IIf(Not IsDBNull(dt("CLAVE_DEL_ELEMENTO")), dt("CLAVE_DEL_ELEMENTO"), String.Empty)
                res.Propietario.ResidenciaFiscal = IIf(Not IsDBNull(dt("IDENTIFICADOR")), dt("IDENTIFICADOR"), String.Empty)

                'Receptor del comercio exterior
                res.Receptor = New EntityObjects.Complementos.CLS_Receptor()
                res.Receptor.Curp = IIf(Not IsDBNull(dt("CLAVE_PAIS")), dt("CLAVE_PAIS").ToString(), String.Empty)
                res.Receptor.NumRegIdTrib = IIf(Not IsDBNull(dt("NumRegIdTrib")), dt("NumRegIdTrib").ToString(), String.Empty)

                'Domicilio del Receptor
                res.Receptor.Domicilio = New EntityObjects.Complementos.CLS_Domicilio()
                ' The "1" suffix separates the receptor's address columns from the emisor's
                ' identically named columns in the same row.
                res.Receptor.Domicilio.Calle = IIf(Not IsDBNull(dt("Calle1")), dt("Calle1").ToString(), String.Empty)
                res.Receptor.Domicilio.NumeroExterior = IIf(Not IsDBNull(dt("NumeroExterior1")), dt("NumeroExterior1").ToString(), String.Empty)
                res.Receptor.Domicilio.NumeroInterior = IIf(Not IsDBNull(dt("NumeroInterior1")), dt("NumeroInterior1").ToString(), String.Empty)
                res.Receptor.Domicilio.Colonia = IIf(Not IsDBNull(dt("Colonia1")), dt("Colonia1").ToString(), String.Empty)
                res.Receptor.Domicilio.Localidad = IIf(Not IsDBNull(dt("Localidad1")), dt("Localidad1").ToString(), String.Empty)
                res.Receptor.Domicilio.Referencia = IIf(Not IsDBNull(dt("Referencia1")), dt("Referencia1").ToString(), String.Empty)
                res.Receptor.Domicilio.Municipio = IIf(Not IsDBNull(dt("Municipio1")), dt("Municipio1").ToString(), String.Empty)
                res.Receptor.Domicilio.Estado = IIf(Not IsDBNull(dt("Estado1")), dt("Estado1").ToString(), String.Empty)
                res.Receptor.Domicilio.Pais = IIf(Not IsDBNull(dt("Pais1")), dt("Pais1").ToString(), String.Empty)
                res.Receptor.Domicilio.CodigoPostal = IIf(Not IsDBNull(dt("CodigoPostal1")), dt("CodigoPostal1").ToString(), String.Empty)

                'Destinatario del comercio exterior
                res.Destinatario = New CLS_Destinatario()
                ' The "3" suffix marks the destinatario's identity columns and, below, its address
                ' columns.
                res.Destinatario.NumRegIdTrib = IIf(Not IsDBNull(dt("NumRegIdTrib3")), dt("NumRegIdTrib3").ToString(), String.Empty)
                res.Destinatario.Rfc = IIf(Not IsDBNull(dt("rfc3")), dt("rfc3").ToString(), String.Empty)
                res.Destinatario.Curp = IIf(Not IsDBNull(dt("Curp3")), dt("Curp3").ToString(), String.Empty)
                res.Destinatario.Nombre = IIf(Not IsDBNull(dt("razonsocial3")), dt("razonsocial3").ToString(), String.Empty)

                'Domicilio del Destinatario
                res.Destinatario.Domicilio = New EntityObjects.Complementos.CLS_Domicilio()
                res.Destinatario.Domicilio.Calle = IIf(Not IsDBNull(dt("Calle3")), dt("Calle3").ToString(), String.Empty)
                res.Destinatario.Domicilio.NumeroExterior = IIf(Not IsDBNull(dt("NumeroExterior3")), dt("NumeroExterior3").ToString(), String.Empty)
                res.Destinatario.Domicilio.NumeroInterior = IIf(Not IsDBNull(dt("NumeroInterior3")), dt("NumeroInterior3").ToString(), String.Empty)
                res.Destinatario.Domicilio.Colonia = IIf(Not IsDBNull(dt("Colonia3")), dt("Colonia3").ToString(), String.Empty)
                res.Destinatario.Domicilio.Localidad = IIf(Not IsDBNull(dt("Localidad3")), dt("Localidad3").ToString(), String.Empty)
                res.Destinatario.Domicilio.Referencia = IIf(Not IsDBNull(dt("Referencia3")), dt("Referencia3").ToString(), String.Empty)
                res.Destinatario.Domicilio.Municipio = IIf(Not IsDBNull(dt("Municipio3")), dt("Municipio3").ToString(), String.Empty)
                res.Destinatario.Domicilio.Estado = IIf(Not IsDBNull(dt("Estado3")), dt("Estado3").ToString(), String.Empty)
                res.Destinatario.Domicilio.Pais = IIf(Not IsDBNull(dt("Pais3")), dt("Pais3").ToString(), String.Empty)
                res.Destinatario.Domicilio.CodigoPostal = IIf(Not IsDBNull(dt("CodigoPostal3")), dt("CodigoPostal3").ToString(), String.Empty)


                res.Mercancias = New List(Of EntityObjects.Complementos.CLS_Mercancia)
                ' Num_Doc is converted implicitly to the Integer parameter, so it must be non-null
                ' and numeric or the conversion throws. The empty NoIdent means no
                ' NoIdentificacion filter, so every goods row whose OperacionId equals this
                ' Num_Doc is loaded; for example, Num_Doc 120 loads goods stored with OperacionId
                ' 120.
                res.Mercancias = GetComplementoByOperationId2("", dt("Num_Doc"))
                'Relacion del comercio exterior con la operacion (OPERACION.ID)
                res.OperacionId = IIf(Not IsDBNull(dt("Operacion.Id")), dt("Operacion.Id"), 0)
                'Relacion del comercio exterior con la operacion (OPERACION.BOOKID)
                res.OperacionBookId = IIf(Not IsDBNull(dt("Operacion.BookId")), dt("Operacion.BookId"), 0)
                'Relacion de comercio exterior con el documento via GeneralId
                'GeneralId = [Operacion.GeneralId]
                res.OperacionGenericId = IIf(Not IsDBNull(dt("Operacion.GeneralId")), dt("Operacion.GeneralId"), 0)
            End If

            Return res
        End Function

        ''' <summary>
        ''' Flattens one header entity into a list of column name, string value and type tag entries
        ''' and inserts it into the header book. It returns the new id, or 0 when the entity is
        ''' Nothing, the table name does not resolve or InsertinBook returns 0. Propietario, Emisor,
        ''' Receptor and Destinatario, and each of their Domicilio objects, must be set, because
        ''' every one of them is dereferenced. Mercancias are not written here; each goods item
        ''' needs its own Insert_Mercancia call.
        ''' </summary>
        Public Function Insert_ComercioExterior(ComercioExterior As CLS_ComercioExteriorInfo) As Integer

            Dim _Id As Integer
            Dim fields As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            Try
                If ComercioExterior IsNot Nothing Then
                    With ComercioExterior
                        fields = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)()


                        ' Text properties are passed as they are and carry the int tag, while
                        ' numeric properties are turned into strings with CStr and carry the num
                        ' tag.
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Version, .Version, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoOperacion, .TipoOperacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.ClaveDePedimento, .ClaveDePedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.NumCertificadoOrigen, .NumCertificadoOrigen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.NumeroExportadorConfiable, .NumeroExportadorConfiable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Incoterm, .Incoterm, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.MotivoTraslado, .MotivoTraslado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        ' CStr turns the numeric property into text, so a CertificadoOrigen of 1
                        ' is sent as "1".
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.CertificadoOrigen, CStr(.CertificadoOrigen), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Subdivision, CStr(.Subdivision), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TipoCambioUSD, CStr(.TipoCambioUSD), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.TotalUSD, CStr(.TotalUSD), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Observaciones, .Observaciones, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        ' Propietario's two values go to the column names supplied by FieldName5.
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName5.PropietarioNumRegIdTrib, .Propietario.NumRegIdTrib, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName5.ResidenciaFiscal, .Propietario.ResidenciaFiscal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))

                        'DomicilioEmisor
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName4.Curp, .Emisor.Curp, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.Calle, .Emisor.Domicilio.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.NumeroExterior, .Emisor.Domicilio.NumeroExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.NumeroInterior, .Emisor.Domicilio.NumeroInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.Colonia, .Emisor.Domicilio.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.Localidad, .Emisor.Domicilio.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.Referencia, .Emisor.Domicilio.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.Municipio, .Emisor.Domicilio.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.Estado, .Emisor.Domicilio.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.Pais, .Emisor.Domicilio.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName8.CodigoPostal, .Emisor.Domicilio.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))

                        'DomicilioReceptor
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName6.Curp, .Receptor.Curp, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName6.NumRegIdTrib, .Receptor.NumRegIdTrib, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.Calle, .Receptor.Domicilio.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.NumeroExterior, .Receptor.Domicilio.NumeroExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.NumeroInterior, .Receptor.Domicilio.NumeroInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.Colonia, .Receptor.Domicilio.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.Localidad, .Receptor.Domicilio.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.Referencia, .Receptor.Domicilio.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.Municipio, .Receptor.Domicilio.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.Estado, .Receptor.Domicilio.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.Pais, .Receptor.Domicilio.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName9.CodigoPostal, .Receptor.Domicilio.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))

                        'DomicilioDestinatario
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName7.Curp, .Destinatario.Curp, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName7.NumRegIdTrib, .Destinatario.NumRegIdTrib, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName7.Rfc, .Destinatario.Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName7.Nombre, .Destinatario.Nombre, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.Calle, .Destinatario.Domicilio.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.NumeroExterior, .Destinatario.Domicilio.NumeroExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.NumeroInterior, .Destinatario.Domicilio.NumeroInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.Colonia, .Destinatario.Domicilio.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.Localidad, .Destinatario.Domicilio.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.Referencia, .Destinatario.Domicilio.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.Municipio, .Destinatario.Domicilio.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.Estado, .Destinatario.Domicilio.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.Pais, .Destinatario.Domicilio.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName10.CodigoPostal, .Destinatario.Domicilio.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))

                        'Relacion del comercio exterior con la operacion (OPERACION.ID)
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.OperacionId, CStr(.OperacionId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))

                        'No insertar si no estan estos datos ya que provienen del programa facturak
                        If String.IsNullOrWhiteSpace(GetHeaderTableName()) Then
                            ' In this Integer function, Nothing becomes 0, so the caller receives
                            ' the same value as when InsertinBook returns 0. The field list has
                            ' already been built by this point, so a missing nested object fails
                            ' before this check is reached.
                            Return Nothing
                        End If

                        ' InsertinBook receives the book name, not the table name resolved by the
                        ' check above.
                        Dim headerId = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_gComercioExteriorDAO.m_BookName, fields, Nothing, ConnectionString)

                        ' A returned 0 is treated as no insert, leaving _Id at its default of 0.
                        If Not (headerId = 0) Then
                            _Id = headerId
                        End If

                    End With
                End If
            Catch ex As Exception

            End Try

            Return _Id
        End Function

        ''' <summary>
        ''' Inserts one goods row: six goods values plus OperacionId, whose column name comes from
        ''' the header's m_FieldName. The result follows the same rule as the header insert: the new
        ''' id, or 0. For the header reader to find the row later, OperacionId must equal the
        ''' Num_Doc of the header row it belongs to, because GetComplementoByOperationId2 filters
        ''' [OperacionId] by that value.
        ''' </summary>
        Public Function Insert_Mercancia(Mercancia As EntityObjects.Complementos.CLS_Mercancia) As Integer

            Dim _Id As Integer
            Dim fields As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            Try
                If Mercancia IsNot Nothing Then
                    With Mercancia
                        fields = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)()


                        ' NoIdentificacion is what GetComplementoByOperationId2 can filter on when
                        ' it is given a non-empty NoIdent.
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName2.NoIdentificacion, .NoIdentificacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName2.FraccionArancelaria, .FraccionArancelaria, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName2.UnidadAduana, .UnidadAduana, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        ' The three numeric goods values are sent as CStr text with the num tag;
                        ' the identifying text values above carry the int tag.
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName2.CantidadAduana, CStr(.CantidadAduana), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName2.ValorUnitarioAduana, CStr(.ValorUnitarioAduana), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName2.ValorDolares, CStr(.ValorDolares), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))

                        'Relacion del comercio exterior con la operacion (OPERACION.ID)
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.OperacionId, CStr(.OperacionId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))

                        'No insertar si no estan estos datos ya que provienen del programa facturak
                        If String.IsNullOrWhiteSpace(GetHeaderTableName2()) Then
                            ' Returns 0 to the caller when the goods book's table name does not
                            ' resolve.
                            Return Nothing
                        End If

                        ' Inserts into the goods book by its name, using the DAO's connection
                        ' string.
                        Dim headerId = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_gComercioExteriorDAO.m_BookName2, fields, Nothing, ConnectionString)

                        If Not (headerId = 0) Then
                            _Id = headerId
                        End If

                    End With
                End If
            Catch ex As Exception

            End Try

            Return _Id
        End Function

        ''' <summary>
        ''' Inserts one specific-description row: brand, model, submodel, serial number and
        ''' OperacionId. It returns the new id or 0, like the other inserts. OperacionId must equal
        ''' the Num_Doc of the goods row it describes, because LlenaListadoMercancia loads
        ''' descriptions by that number.
        ''' </summary>
        Public Function Insert_DescripcionEspecifica(DescripcionEspecifica As CLS_DescripcionEspecifica) As Integer

            Dim _Id As Integer
            Dim fields As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            Try
                If DescripcionEspecifica IsNot Nothing Then
                    With DescripcionEspecifica
                        fields = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)()


                        ' All four description values are plain text and carry the int tag.
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName3.Marca, .Marca, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName3.Modelo, .Modelo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName3.SubModelo, .SubModelo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName3.NumeroSerie, .NumeroSerie, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.int))

                        'Relacion del comercio exterior con la operacion (OPERACION.ID)
                        fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.OperacionId, CStr(.OperacionId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.num))

                        'No insertar si no estan estos datos ya que provienen del programa facturak
                        If String.IsNullOrWhiteSpace(GetHeaderTableName3()) Then
                            ' Returns 0 to the caller when the specific-description book's table
                            ' name does not resolve.
                            Return Nothing
                        End If

                        ' Inserts into the specific-description book by its name.
                        Dim headerId = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_gComercioExteriorDAO.m_BookName3, fields, Nothing, ConnectionString)

                        If Not (headerId = 0) Then
                            _Id = headerId
                        End If

                    End With
                End If
            Catch ex As Exception

            End Try

            Return _Id
        End Function

        ''' <summary>
        ''' Returns the goods rows whose OperacionId equals OperationId, newest Pos first, with each
        ''' row's descriptions loaded. It returns an empty list when the table name does not resolve
        ''' or nothing matches. A non-empty NoIdent narrows the result to one NoIdentificacion.
        ''' </summary>
        Public Function GetComplementoByOperationId2(NoIdent As String, OperationId As Integer) As List(Of EntityObjects.Complementos.CLS_Mercancia)
            Dim dt As DataTable = New DataTable
            Dim strSql As String
            Dim Lista As List(Of EntityObjects.Complementos.CLS_Mercancia) = New List(Of EntityObjects.Complementos.CLS_Mercancia)

            Try
                ' Resolves the goods book's table with this DAO's connection string; an empty name
                ' skips the query entirely.
                Dim HeaderTableName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(m_BookName2)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' An empty string, the value LlenaListadoComercioExterior passes, selects
                    ' every goods row of the operation.
                    If NoIdent = "" Then
                        strSql = String.Format("SELECT 0 as Id, * FROM {0} Where [OperacionId] = {1} Order By Pos Desc",
                                                             HeaderTableName, OperationId)
                    Else
                        ' Single quotes in NoIdent are doubled before it is placed inside the
                        ' quoted literal, so AB'1 becomes 'AB''1'.
                        strSql = String.Format("SELECT 0 as Id, * FROM {0} Where [OperacionId] = {1} and [NoIdentificacion] = '{2}' Order By Pos Desc",
                                                             HeaderTableName, OperationId, NoIdent.Replace("'", "''"))
                    End If

                    ' The SQL text is run with ExecuteDatatable, with both of the other arguments
                    ' passed as Nothing.
                    dt = ExecuteDatatable(strSql, Nothing, Nothing)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            ' Mapping each goods row runs one more query for that row's
                            ' descriptions.
                            Dim Mercancia As EntityObjects.Complementos.CLS_Mercancia = LlenaListadoMercancia(dr)
                            Lista.Add(Mercancia)
                        Next
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return Lista
        End Function

        ''' <summary>
        ''' Maps one goods row into a Mercancia and then loads its descriptions. Text columns fall
        ''' back to an empty string and numeric columns to 0 when null, and Id is the projected
        ''' constant 0.
        ''' </summary>
        Private Function LlenaListadoMercancia(dt As DataRow) As EntityObjects.Complementos.CLS_Mercancia
            Dim res As EntityObjects.Complementos.CLS_Mercancia = Nothing

            If dt IsNot Nothing Then
                res = New EntityObjects.Complementos.CLS_Mercancia()
                res.Id = dt("Id")
                ' Raw column values are assigned without ToString and rely on implicit conversion
                ' to each property's type.
                res.NoIdentificacion = IIf(Not IsDBNull(dt("NoIdentificacion")), dt("NoIdentificacion"), String.Empty)
                res.FraccionArancelaria = IIf(Not IsDBNull(dt("FraccionArancelaria")), dt("FraccionArancelaria"), String.Empty)
                ' A null quantity becomes 0, as do the unit value and dollar value below.
                res.CantidadAduana = IIf(Not IsDBNull(dt("CantidadAduana")), dt("CantidadAduana"), 0)
                res.UnidadAduana = IIf(Not IsDBNull(dt("UnidadAduana")), dt("UnidadAduana"), String.Empty)
                res.ValorUnitarioAduana = IIf(Not IsDBNull(dt("ValorUnitarioAduana")), dt("ValorUnitarioAduana"), 0)
                res.ValorDolares = IIf(Not IsDBNull(dt("ValorDolares")), dt("ValorDolares"), 0)

                res.DescripcionesEspecificas = New List(Of Entity.CLS_DescripcionEspecifica)
                ' Each goods row queries its own specific descriptions, keyed by the document
                ' number of this row.
                res.DescripcionesEspecificas = GetComplementoByOperationId3(0, dt("Num_Doc"))
            End If

            Return res
        End Function

        ''' <summary>
        ''' Returns the description rows whose OperacionId equals OperationId, newest Pos first, or
        ''' an empty list when the table name does not resolve or nothing matches. The filter uses
        ''' only OperacionId, so for example OperationId 77 selects every description row stored
        ''' with OperacionId 77.
        ''' </summary>
        Public Function GetComplementoByOperationId3(OperationBookId As Integer, OperationId As Integer) As List(Of Entity.CLS_DescripcionEspecifica)
            Dim dt As DataTable = New DataTable
            Dim Lista As List(Of Entity.CLS_DescripcionEspecifica) = New List(Of Entity.CLS_DescripcionEspecifica)

            Try
                Dim HeaderTableName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(m_BookName3)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' The SQL text has placeholders only for the table name and OperationId.
                    Dim strSql As String = String.Format("SELECT 0 as Id, * FROM {0} Where [OperacionId] = {1} Order By Pos Desc",
                                                         HeaderTableName, OperationId, OperationBookId)

                    dt = ExecuteDatatable(strSql, Nothing, Nothing)

                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then
                            For Each dr As DataRow In dt.Rows
                                ' Each row is mapped independently; descriptions have no nested
                                ' data, so no further query runs.
                                Dim descripcionEspecifica = LlenaListadoDescripcionEspecifica(dr)
                                Lista.Add(descripcionEspecifica)
                            Next
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return Lista
        End Function

        ''' <summary>
        ''' Maps only the four text columns of a description row, turning DBNull into an empty
        ''' string; no Id is read from the row.
        ''' </summary>
        Private Function LlenaListadoDescripcionEspecifica(dt As DataRow) As Entity.CLS_DescripcionEspecifica
            Dim res As Entity.CLS_DescripcionEspecifica = Nothing

            If dt IsNot Nothing Then
                res = New Entity.CLS_DescripcionEspecifica()
                ' Raw values are assigned without ToString, so non-text columns are converted
                ' implicitly to the property's type.
                res.Marca = IIf(Not IsDBNull(dt("Marca")), dt("Marca"), String.Empty)
                res.Modelo = IIf(Not IsDBNull(dt("Modelo")), dt("Modelo"), String.Empty)
                res.SubModelo = IIf(Not IsDBNull(dt("SubModelo")), dt("SubModelo"), String.Empty)
                res.NumeroSerie = IIf(Not IsDBNull(dt("NumeroSerie")), dt("NumeroSerie"), String.Empty)
            End If

            ' Returns Nothing only when given a Nothing row; the reader above always passes rows
            ' from a DataTable.
            Return res
        End Function

    End Class

End Namespace
