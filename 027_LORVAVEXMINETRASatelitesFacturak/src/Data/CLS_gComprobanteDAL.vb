' Converts comprobante header rows and their detail rows between database tables and the
' CLS_gComprobanteInfo and CLS_gComprobanteDetalleInfo entities, and runs a few schema tasks on
' the header table. Almost every operation first turns a book name into a physical table name
' through CLS_MAESTRA or Functions, keeps that name in the shared _bookTable field, and then fills
' a Common.QueryCommands template and runs it through SqlHelper. Reads go through
' GetEntityObjects(DataRow), which maps one header row and, when its Id is positive, loads the
' matching detail rows with a second query. Writes go the other way: entity properties are packed
' into one CLS_FieldValues list for the header and one list per detail line, then handed to
' Functions.InsertinBook or UpdateinBook, either on ConnectionString or inside a caller-supplied
' transaction. ConnectionString must hold a usable value before any data call, whether the
' constructor copies it from global configuration or the caller sets it.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess

Namespace Data
Partial Public Class CLS_gComprobanteDAL

    ''' <summary>
    ''' Book key for the header table. It is never a table name itself: each method passes it
    ''' through BookName to GetHeaderTableName, which returns the real table name, or an empty
    ''' result that makes the method skip its query.
    ''' </summary>
    Public Const m_BookName As String = "gComprobanteENC"
    ''' <summary>
    ''' Book key for the detail table. The private GetDetalleComprobante resolves it through
    ''' BookDetailName and GetDetailTableName.
    ''' </summary>
    Public Const m_BookDetailName As String = "gComprobanteDET"
    ''' <summary>
    ''' Scratch slot for the table name most recently resolved. Most methods overwrite it before
    ''' they query, and nested calls overwrite it too. Reading a header by Id stores the header
    ''' table here, then the detail load replaces it with the detail table. Code must never rely on
    ''' its value from an earlier call.
    ''' </summary>
    Private _bookTable As String = String.Empty
    ''' <summary>
    ''' Has no As clause, so the field is typed Object and holds a FieldNames instance. The
    ''' FieldName property converts it back on each read, and every column lookup in this class goes
    ''' through that property.
    ''' </summary>
    Private _fieldName = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames
    ''' <summary>
    ''' Column-name set for detail rows, declared as Object like _fieldName and exposed through
    ''' DetalleFieldName.
    ''' </summary>
    Private _DetalleFieldName = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo.FieldNames
    ''' <summary>
    ''' Backing store for ConnectionString. Several methods read _conn directly and others go
    ''' through the property, but both reach this same value.
    ''' </summary>
    Private _conn As String

    ''' <summary>
    ''' Copies the system connection string only when it has visible text. Otherwise _conn stays
    ''' Nothing and the caller must assign ConnectionString before using any data method.
    ''' </summary>
    Public Sub New()
        If Not String.IsNullOrWhiteSpace(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    Public Property ConnectionString() As String
        Get
            Return _conn
        End Get
        Set(ByVal value As String)
            _conn = value
        End Set
    End Property

#Region "Constructors"

    ''' <summary>
    ''' Overridable, so a derived class can supply a different detail column-name set. Every detail
    ''' mapper and every detail CLS_FieldValues list reads column names from this property.
    ''' </summary>
    Public Overridable ReadOnly Property DetalleFieldName() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo.FieldNames
        Get
            Return _DetalleFieldName
        End Get
    End Property

    ''' <summary>
    ''' Source of every header column name used by the readers, the writers and the index builders.
    ''' An override changes them all together.
    ''' </summary>
    Public Overridable ReadOnly Property FieldName() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames
        Get
            Return _fieldName
        End Get
    End Property
    ''' <summary>
    ''' Returns the header book key boxed as Object. It is passed to every header table-name lookup
    ''' here except in AltergComprobante, which uses m_BookName directly.
    ''' </summary>
    Public Overridable ReadOnly Property BookName() As Object
        Get
            Return m_BookName
        End Get
    End Property

    ''' <summary>
    ''' Boxed detail book key, used only by the private GetDetalleComprobante to resolve the detail
    ''' table.
    ''' </summary>
    Public Overridable ReadOnly Property BookDetailName() As Object
        Get
            Return m_BookDetailName
        End Get
    End Property

#End Region

#Region "Encabezado"
    ''' <summary>
    ''' Builds one header entity from a row that must contain every column named in FieldName. The
    ''' DataRow indexer throws when a column is missing, and the Catch below turns that into a plain
    ''' exception. When the row's Id is positive, this method also issues a database query for the
    ''' detail lines, so mapping a row is not a purely in-memory step.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Row As DataRow) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Try
            Dim gComprobanteInfo As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo

            With gComprobanteInfo

                ' The text columns from here through EmisorRFC, and the Receptor block further
                ' down, are set to String.Empty when the column is DBNull. Callers can therefore
                ' concatenate or compare them without null checks.
                If Not IsDBNull(Row(FieldName.CantidadConLetra)) Then
                    .CantidadConLetra = CType(Row(FieldName.CantidadConLetra), String)
                Else
                    .CantidadConLetra = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.CondicionesDePago)) Then
                    .CondicionesDePago = CType(Row(FieldName.CondicionesDePago), String)
                Else
                    .CondicionesDePago = String.Empty
                End If
                ' CType to Double needs the stored value to be numeric. A text value that cannot
                ' be converted raises an exception, which the Catch rewraps.
                If Not IsDBNull(Row(FieldName.Descuento)) Then
                    .Descuento = CType(Row(FieldName.Descuento), Double)
                Else
                    ' A null discount falls back to the shared default held in
                    ' Common.TypeDefaultValues.Double, not to a literal here.
                    .Descuento = CType(Common.TypeDefaultValues.Double, Double)
                End If
                If Not IsDBNull(Row(FieldName.EmisorCalle)) Then
                    .EmisorCalle = CType(Row(FieldName.EmisorCalle), String)
                Else
                    .EmisorCalle = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.EmisorCodigoPostal)) Then
                    .EmisorCodigoPostal = CType(Row(FieldName.EmisorCodigoPostal), String)
                Else
                    .EmisorCodigoPostal = Common.TypeDefaultValues.Double
                End If
                If Not IsDBNull(Row(FieldName.EmisorColonia)) Then
                    .EmisorColonia = CType(Row(FieldName.EmisorColonia), String)
                Else
                    .EmisorColonia = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.EmisorEstado)) Then
                    .EmisorEstado = CType(Row(FieldName.EmisorEstado), String)
                Else
                    .EmisorEstado = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.EmisorMunicipio)) Then
                    .EmisorMunicipio = CType(Row(FieldName.EmisorMunicipio), String)
                Else
                    .EmisorMunicipio = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.EmisorNoExterior)) Then
                    .EmisorNoExterior = CType(Row(FieldName.EmisorNoExterior), String)
                Else
                    .EmisorNoExterior = Common.TypeDefaultValues.Double
                End If
                If Not IsDBNull(Row(FieldName.EmisorPais)) Then
                    .EmisorPais = CType(Row(FieldName.EmisorPais), String)
                Else
                    .EmisorPais = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.EmisorRazonSocial)) Then
                    .EmisorRazonSocial = CType(Row(FieldName.EmisorRazonSocial), String)
                Else
                    .EmisorRazonSocial = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.EmisorRFC)) Then
                    .EmisorRFC = CType(Row(FieldName.EmisorRFC), String)
                Else
                    .EmisorRFC = String.Empty
                End If
                ' From FechaTimbrado through CfdiRelacionadoUUID, and again for SelloCFD through
                ' UUID, a DBNull column assigns nothing. Those properties keep whatever value a
                ' new CLS_gComprobanteInfo starts with, which may be Nothing for strings.
                If Not IsDBNull(Row(FieldName.FechaTimbrado)) Then
                    .FechaTimbrado = CType(Row(FieldName.FechaTimbrado), DateTime)
                End If
                If Not IsDBNull(Row(FieldName.Folio)) Then
                    .Folio = CType(Row(FieldName.Folio), String)
                End If
                If Not IsDBNull(Row(FieldName.FormaDePago)) Then
                    .FormaDePago = CType(Row(FieldName.FormaDePago), String)
                End If
                ' IdgMaestra links this header to its master record. GetEntityObject and
                ' GetEntityObject2 search on this column.
                If Not IsDBNull(Row(FieldName.IdgMaestra)) Then
                    .IdgMaestra = CType(Row(FieldName.IdgMaestra), Integer)
                End If
                If Not IsDBNull(Row(FieldName.Iva)) Then
                    .Iva = CType(Row(FieldName.Iva), Double)
                End If
                If Not IsDBNull(Row(FieldName.NoCertificadoSAT)) Then
                    .NoCertificadoSAT = CType(Row(FieldName.NoCertificadoSAT), String)
                End If
                If Not IsDBNull(Row(FieldName.Confirmacion)) Then
                    .Confirmacion = CType(Row(FieldName.Confirmacion), String)
                End If
                If Not IsDBNull(Row(FieldName.CfdiRelacionadoTipoRelacion)) Then
                    .CfdiRelacionadoTipoRelacion = CType(Row(FieldName.CfdiRelacionadoTipoRelacion), String)
                End If
                If Not IsDBNull(Row(FieldName.CfdiRelacionadoUUID)) Then
                    .CfdiRelacionadoUUID = CType(Row(FieldName.CfdiRelacionadoUUID), String)
                End If
                ' The receptor address and identity fields follow the same DBNull-to-String.Empty
                ' rule as the emisor block.
                If Not IsDBNull(Row(FieldName.ReceptorCalle)) Then
                    .ReceptorCalle = CType(Row(FieldName.ReceptorCalle), String)
                Else
                    .ReceptorCalle = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorCodigoPostal)) Then
                    .ReceptorCodigoPostal = CType(Row(FieldName.ReceptorCodigoPostal), String)
                Else
                    .ReceptorCodigoPostal = Common.TypeDefaultValues.Double
                End If
                If Not IsDBNull(Row(FieldName.ReceptorColonia)) Then
                    .ReceptorColonia = CType(Row(FieldName.ReceptorColonia), String)
                Else
                    .ReceptorColonia = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorEstado)) Then
                    .ReceptorEstado = CType(Row(FieldName.ReceptorEstado), String)
                Else
                    .ReceptorEstado = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorMunicipio)) Then
                    .ReceptorMunicipio = CType(Row(FieldName.ReceptorMunicipio), String)
                Else
                    .ReceptorMunicipio = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorNoExterior)) Then
                    .ReceptorNoExterior = CType(Row(FieldName.ReceptorNoExterior), String)
                Else
                    .ReceptorNoExterior = Common.TypeDefaultValues.Double
                End If
                If Not IsDBNull(Row(FieldName.ReceptorPais)) Then
                    .ReceptorPais = CType(Row(FieldName.ReceptorPais), String)
                Else
                    .ReceptorPais = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorRazonSocial)) Then
                    .ReceptorRazonSocial = CType(Row(FieldName.ReceptorRazonSocial), String)
                Else
                    .ReceptorRazonSocial = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorRFC)) Then
                    .ReceptorRFC = CType(Row(FieldName.ReceptorRFC), String)
                Else
                    .ReceptorRFC = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorResidenciafiscal)) Then
                    .ReceptorResidenciafiscal = CType(Row(FieldName.ReceptorResidenciafiscal), String)
                Else
                    .ReceptorResidenciafiscal = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorNumRegIdTrib)) Then
                    .ReceptorNumregidtrib = CType(Row(FieldName.ReceptorNumRegIdTrib), String)
                Else
                    .ReceptorNumregidtrib = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.ReceptorUsoCFDI)) Then
                    .ReceptorUsoCFDI = CType(Row(FieldName.ReceptorUsoCFDI), String)
                Else
                    .ReceptorUsoCFDI = String.Empty
                End If
                If Not IsDBNull(Row(FieldName.SelloCFD)) Then
                    .SelloCFD = CType(Row(FieldName.SelloCFD), String)
                End If
                If Not IsDBNull(Row(FieldName.SelloSAT)) Then
                    .SelloSAT = CType(Row(FieldName.SelloSAT), String)
                End If
                If Not IsDBNull(Row(FieldName.Serie)) Then
                    .Serie = CType(Row(FieldName.Serie), String)
                End If
                If Not IsDBNull(Row(FieldName.Subtotal)) Then
                    .Subtotal = CType(Row(FieldName.Subtotal), Double)
                End If
                If Not IsDBNull(Row(FieldName.Total)) Then
                    .Total = CType(Row(FieldName.Total), Double)
                End If
                If Not IsDBNull(Row(FieldName.UUID)) Then
                    .UUID = CType(Row(FieldName.UUID), String)
                End If

                ' Id is read last and only when positive, and only then is Detalle loaded.
                ' Example: Id 42 sets .Id to 42 and fills Detalle from the detail rows for
                ' comprobante 42. Id 0, a negative Id or DBNull leaves both Id and Detalle at
                ' their defaults. Detalle becomes Nothing, not an empty list, when no detail table
                ' or no detail row is found.
                If Not IsDBNull(Row(FieldName.Id)) Then
                    If CType(Row(FieldName.Id), Integer) > 0 Then
                        .Id = CType(Row(FieldName.Id), Integer)
                        .Detalle = GetDetalleComprobante(.Id)
                    End If
                End If
            End With

            Return gComprobanteInfo

        Catch ex As Exception
            ' Rethrows as a new System.Exception that carries only the message. Callers cannot
            ' catch by the original exception type and do not get the original stack trace.
            Throw New System.Exception(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Loads one header by its primary key on ConnectionString. It returns Nothing when the header
    ''' table cannot be resolved or no row matches.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Id As Integer) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo

        ' This local is never read or returned. The method returns a mapped row or Nothing.
        Dim gComprobante As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Dim oMaestra As New CLS_MAESTRA
        oMaestra.ConnectionString = _conn

        Try
            ' The table name comes from CLS_MAESTRA, which needs its own connection string. That
            ' is why _conn is copied into oMaestra just above.
            _bookTable = oMaestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(_bookTable) Then
                ' GenericSelect is filled with the table name as {0} and Id as {1}, so Id goes
                ' into the SQL text as a number, not as a parameter.
                Dim dtEncabezados As DataTable = SqlHelper.ExecuteDatatable(String.Format(Common.QueryCommands.GenericSelect, _bookTable, Id), ConnectionString, 0)
                If Not dtEncabezados Is Nothing Then
                    If dtEncabezados.Rows.Count > 0 Then
                        ' Only the first row is mapped. Any further rows that match the template
                        ' are ignored.
                        Return GetEntityObjects(dtEncabezados.Rows(0))
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs against the conn argument, not against ConnectionString. Both the table-name lookup and
    ''' the select use conn. The detail load inside GetEntityObjects(DataRow) still uses this
    ''' instance's ConnectionString, so the two must reach the same data for the details to match.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Filtro As String, ByVal conn As String) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo

        Dim gComprobante As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Dim oMaestra As New CLS_MAESTRA
        oMaestra.ConnectionString = _conn

        Try
            ' Uses the static Functions lookup with an explicit connection. The CLS_MAESTRA
            ' instance created above is not used for this.
            _bookTable = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, conn)
            If Not String.IsNullOrEmpty(_bookTable) Then
                ' Filtro is placed as {1} in GenericSelectKeyword exactly as given. The caller
                ' must pass text that forms valid SQL for that template.
                Dim dtEncabezados As DataTable = SqlHelper.ExecuteDatatable(String.Format(Common.QueryCommands.GenericSelectKeyword, _bookTable, Filtro), conn, 0)
                If Not dtEncabezados Is Nothing Then
                    If dtEncabezados.Rows.Count > 0 Then
                        ' With several matches, only the first row returned by the database is
                        ' used.
                        Return GetEntityObjects(dtEncabezados.Rows(0))
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the header whose IdgMaestra column equals the argument. It returns Nothing when none
    ''' is found. When several headers share the same IdgMaestra, only the first row is mapped.
    ''' </summary>
    Public Overridable Function GetEntityObject(ByVal IdgMaestra As Integer) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Dim oMaestra As New CLS_MAESTRA
        oMaestra.ConnectionString = _conn

        Dim entityObject As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo

        Try
            ' Resolves the table through the static Functions.GetHeaderTableName with no
            ' connection argument. GetEntityObject2 instead resolves it through the CLS_MAESTRA
            ' instance.
            _bookTable = Functions.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(_bookTable) Then

                ' GenericSelect2 takes the table as {0}, the column name as {1} and the value as
                ' {2}. Here the column is FieldName.IdgMaestra.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(Common.QueryCommands.GenericSelect2, _bookTable, FieldName.IdgMaestra, IdgMaestra), _conn)

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        Return GetEntityObjects(dt.Rows(0))
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Loads every header that the PanelGridView template selects, each with its details.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo)

        Try
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = _conn

            _bookTable = oMaestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(_bookTable) Then
                ' PanelGridView takes only the table name. Which rows and columns it returns
                ' depends on that template, and each returned row must still contain every
                ' FieldName column for the mapping to succeed.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(Common.QueryCommands.PanelGridView, _bookTable), ConnectionString)
                If Not dt Is Nothing Then
                    ' An empty result returns Nothing rather than an empty list. Callers must test
                    ' for Nothing before iterating.
                    If dt.Rows.Count > 0 Then
                        Dim gComprobanteInfoList As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo)
                        For Each dr As DataRow In dt.Rows
                            ' Each row with a positive Id triggers its own detail query. Loading n
                            ' headers therefore costs one header query plus up to n detail
                            ' queries.
                            gComprobanteInfoList.Add(GetEntityObjects(dr))
                        Next
                        Return gComprobanteInfoList
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Inserts a header together with all of its detail lines on ConnectionString. It returns the
    ''' Integer that Functions.InsertinBook produces, or 0 when the entity is Nothing or the header
    ''' table cannot be resolved.
    ''' </summary>
    Public Function Insert(ByVal gComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo) As Integer
        Try
            If Not gComprobanteInfo Is Nothing Then
                With gComprobanteInfo
                    'Encabezados
                    Dim headervalues As New List(Of CLS_FieldValues)
                    ' Each CLS_FieldValues pairs a column name from FieldName with the entity
                    ' value. The header list is rebuilt in the same order in InsertLayout and both
                    ' Update overloads, so a column added here must be added to all four.
                    headervalues.Add(New CLS_FieldValues(FieldName.CantidadConLetra, .CantidadConLetra))
                    headervalues.Add(New CLS_FieldValues(FieldName.CondicionesDePago, .CondicionesDePago))
                    ' Columns tagged ModEnums.FieldType.Numeric or DateTime carry that type to
                    ' Functions. Entries without a tag, such as Subtotal and Total below, use the
                    ' two-argument CLS_FieldValues constructor and its own default typing.
                    headervalues.Add(New CLS_FieldValues(FieldName.Descuento, .Descuento, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorCalle, .EmisorCalle))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorCodigoPostal, .EmisorCodigoPostal))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorColonia, .EmisorColonia))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorEstado, .EmisorEstado))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorMunicipio, .EmisorMunicipio))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorNoExterior, .EmisorNoExterior))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorPais, .EmisorPais))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorRazonSocial, .EmisorRazonSocial))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorRFC, .EmisorRFC))
                    ' FechaTimbrado is sent even when the reader left it unset, so a
                    ' never-assigned date goes out as the entity's default DateTime value.
                    headervalues.Add(New CLS_FieldValues(FieldName.FechaTimbrado, .FechaTimbrado, ModEnums.FieldType.DateTime))
                    headervalues.Add(New CLS_FieldValues(FieldName.Folio, .Folio))
                    headervalues.Add(New CLS_FieldValues(FieldName.FormaDePago, .FormaDePago))
                    headervalues.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.Iva, .Iva, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.NoCertificadoSAT, .NoCertificadoSAT))
                    headervalues.Add(New CLS_FieldValues(FieldName.Confirmacion, .Confirmacion))
                    headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoTipoRelacion, .CfdiRelacionadoTipoRelacion))
                    headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoUUID, .CfdiRelacionadoUUID))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCalle, .ReceptorCalle))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCodigoPostal, .ReceptorCodigoPostal))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorColonia, .ReceptorColonia))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorEstado, .ReceptorEstado))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorMunicipio, .ReceptorMunicipio))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNoExterior, .ReceptorNoExterior))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorPais, .ReceptorPais))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRazonSocial, .ReceptorRazonSocial))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRFC, .ReceptorRFC))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorResidenciafiscal, .ReceptorResidenciafiscal))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNumRegIdTrib, .ReceptorNumregidtrib))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorUsoCFDI, .ReceptorUsoCFDI))
                    headervalues.Add(New CLS_FieldValues(FieldName.SelloCFD, .SelloCFD))
                    headervalues.Add(New CLS_FieldValues(FieldName.SelloSAT, .SelloSAT))
                    headervalues.Add(New CLS_FieldValues(FieldName.Serie, .Serie))
                    headervalues.Add(New CLS_FieldValues(FieldName.Subtotal, .Subtotal))
                    headervalues.Add(New CLS_FieldValues(FieldName.Total, .Total))
                    headervalues.Add(New CLS_FieldValues(FieldName.UUID, .UUID))

                    Dim Detallevalues As New List(Of List(Of CLS_FieldValues))
                    ' Detalle must not be Nothing. For Each over Nothing raises an exception,
                    ' which the Catch rewraps. A header read whose detail query found no rows has
                    ' Detalle set to Nothing, so reloading and reinserting such a header fails
                    ' here unless Detalle is first set to a list.
                    For Each objDetalle As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo In .Detalle
                        Dim detvals As New List(Of CLS_FieldValues)
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Cantidad, objDetalle.Cantidad, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Descripcion, objDetalle.Descripcion))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Importe, objDetalle.Importe, ModEnums.FieldType.Numeric))
                        'Se agrega porque ya no se ocupará
                        If String.IsNullOrEmpty(objDetalle.NoIdentificacion) Then
                            ' The default "0" is written into the caller's detail object itself,
                            ' so the entity keeps "0" after Insert returns, whether the insert
                            ' succeeded or not.
                            objDetalle.NoIdentificacion = "0"
                        End If
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.NoIdentificacion, objDetalle.NoIdentificacion))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Unidad, objDetalle.Unidad))
                        ' The entity property is spelled valorUnitario while the column key is
                        ' ValorUnitario. VB names are not case-sensitive, so both refer to the
                        ' same members as in the readers.
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.ValorUnitario, objDetalle.valorUnitario, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.ClaveProdServ, objDetalle.ClaveProdServ))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.ClaveUnidad, objDetalle.ClaveUnidad))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.DescuentoC, objDetalle.DescuentoC, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Base, objDetalle.Tras_Base, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Impuesto, objDetalle.Tras_Impuesto))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_TipoFactor, objDetalle.Tras_TipoFactor))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_TasaoCuota, objDetalle.Tras_TasaoCuota, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Importe, objDetalle.Tras_Importe, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Iva, objDetalle.Tras_Iva, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_IEPS, objDetalle.Tras_IEPS, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Base, objDetalle.Ret_Base, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Impuesto, objDetalle.Ret_Impuesto))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_TipoFactor, objDetalle.Ret_TipoFactor))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_TasaoCuota, objDetalle.Ret_TasaoCuota, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Importe, objDetalle.Ret_Importe, ModEnums.FieldType.Numeric))
                        ' Each detail line becomes its own inner list. Functions.InsertinBook
                        ' receives the lines in the same order as the entity's Detalle collection.
                        Detallevalues.Add(detvals)
                    Next

                    Dim oMaestra As New CLS_MAESTRA
                    oMaestra.ConnectionString = _conn

                    ' The lookup result only decides whether to continue. InsertinBook receives
                    ' the book key, not the resolved name, and does its own resolution.
                    _bookTable = oMaestra.GetHeaderTableName(BookName)

                    ' Unlike the readers, which use IsNullOrEmpty, this check also rejects a table
                    ' name made only of spaces.
                    If Not String.IsNullOrWhiteSpace(_bookTable) Then
                        Return Functions.InsertinBook(BookName, headervalues, Detallevalues, ConnectionString)
                    End If
                End With

            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try

        ' Reached when the entity is Nothing or the table lookup returns blank. The caller cannot
        ' tell these cases apart from a zero returned by InsertinBook.
        Return 0
    End Function
    ''' <summary>
    ''' Transaction variant of Insert. It has no Try block, so lookup and insert exceptions reach
    ''' the caller unchanged, and the transaction's owner decides whether to roll back. When the
    ''' entity is Nothing or the table is not found, execution reaches End Function and VB returns
    ''' the Integer default, 0.
    ''' </summary>
    Public Function Insert(ByVal gComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo, ByRef Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer

        If Not gComprobanteInfo Is Nothing Then
            With gComprobanteInfo
                'Encabezados
                Dim headervalues As New List(Of CLS_FieldValues)
                headervalues.Add(New CLS_FieldValues(FieldName.CantidadConLetra, .CantidadConLetra))
                headervalues.Add(New CLS_FieldValues(FieldName.CondicionesDePago, .CondicionesDePago))
                headervalues.Add(New CLS_FieldValues(FieldName.Descuento, .Descuento, ModEnums.FieldType.Numeric))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorCalle, .EmisorCalle))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorCodigoPostal, .EmisorCodigoPostal))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorColonia, .EmisorColonia))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorEstado, .EmisorEstado))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorMunicipio, .EmisorMunicipio))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorNoExterior, .EmisorNoExterior))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorPais, .EmisorPais))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorRazonSocial, .EmisorRazonSocial))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorRFC, .EmisorRFC))
                headervalues.Add(New CLS_FieldValues(FieldName.FechaTimbrado, .FechaTimbrado, ModEnums.FieldType.DateTime))
                headervalues.Add(New CLS_FieldValues(FieldName.Folio, .Folio))
                headervalues.Add(New CLS_FieldValues(FieldName.FormaDePago, .FormaDePago))
                headervalues.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Numeric))
                headervalues.Add(New CLS_FieldValues(FieldName.Iva, .Iva, ModEnums.FieldType.Numeric))
                headervalues.Add(New CLS_FieldValues(FieldName.NoCertificadoSAT, .NoCertificadoSAT))
                headervalues.Add(New CLS_FieldValues(FieldName.Confirmacion, .Confirmacion))
                headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoTipoRelacion, .CfdiRelacionadoTipoRelacion))
                headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoUUID, .CfdiRelacionadoUUID))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCalle, .ReceptorCalle))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCodigoPostal, .ReceptorCodigoPostal))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorColonia, .ReceptorColonia))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorEstado, .ReceptorEstado))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorMunicipio, .ReceptorMunicipio))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNoExterior, .ReceptorNoExterior))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorPais, .ReceptorPais))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRazonSocial, .ReceptorRazonSocial))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRFC, .ReceptorRFC))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorResidenciafiscal, .ReceptorResidenciafiscal))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNumRegIdTrib, .ReceptorNumregidtrib))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorUsoCFDI, .ReceptorUsoCFDI))
                headervalues.Add(New CLS_FieldValues(FieldName.SelloCFD, .SelloCFD))
                headervalues.Add(New CLS_FieldValues(FieldName.SelloSAT, .SelloSAT))
                headervalues.Add(New CLS_FieldValues(FieldName.Serie, .Serie))
                headervalues.Add(New CLS_FieldValues(FieldName.Subtotal, .Subtotal))
                headervalues.Add(New CLS_FieldValues(FieldName.Total, .Total))
                headervalues.Add(New CLS_FieldValues(FieldName.UUID, .UUID))

                'Detalle
                Dim Detallevalues As New List(Of List(Of CLS_FieldValues))
                For Each objDetalle As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo In .Detalle
                    Dim detvals As New List(Of CLS_FieldValues)
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Cantidad, objDetalle.Cantidad, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Descripcion, objDetalle.Descripcion))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Importe, objDetalle.Importe, ModEnums.FieldType.Numeric))
                    'Se agrega porque ya no se ocupará
                    If String.IsNullOrEmpty(objDetalle.NoIdentificacion) Then
                        objDetalle.NoIdentificacion = "0"
                    End If
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.NoIdentificacion, objDetalle.NoIdentificacion))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Unidad, objDetalle.Unidad))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.ValorUnitario, objDetalle.valorUnitario, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.ClaveProdServ, objDetalle.ClaveProdServ))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.ClaveUnidad, objDetalle.ClaveUnidad))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.DescuentoC, objDetalle.DescuentoC, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Base, objDetalle.Tras_Base, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Impuesto, objDetalle.Tras_Impuesto))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_TipoFactor, objDetalle.Tras_TipoFactor))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_TasaoCuota, objDetalle.Tras_TasaoCuota, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Importe, objDetalle.Tras_Importe, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Iva, objDetalle.Tras_Iva, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_IEPS, objDetalle.Tras_IEPS, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Base, objDetalle.Ret_Base, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Impuesto, objDetalle.Ret_Impuesto))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_TipoFactor, objDetalle.Ret_TipoFactor))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_TasaoCuota, objDetalle.Ret_TasaoCuota, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Importe, objDetalle.Ret_Importe, ModEnums.FieldType.Numeric))
                    Detallevalues.Add(detvals)
                Next

                Dim oMaestra As New CLS_MAESTRA
                ' This CLS_MAESTRA gets no connection string. The table lookup runs through the
                ' passed transaction, so it sees uncommitted schema or data changes made inside
                ' that transaction.
                _bookTable = oMaestra.GetHeaderTableName(BookName, Transaction)

                If Not String.IsNullOrWhiteSpace(_bookTable) Then
                    ' The header and all detail lines are written through the same transaction, so
                    ' they commit or roll back together under the caller's control.
                    Return Functions.InsertinBook(BookName, headervalues, Detallevalues, Transaction)
                End If
            End With

        End If

    End Function
    ''' <summary>
    ''' Inserts only the header. It builds the same header list as Insert but no detail list, and so
    ''' does not read Detalle, which may be Nothing.
    ''' </summary>
    Public Function InsertLayout(ByVal gComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo) As Integer
        Try
            If Not gComprobanteInfo Is Nothing Then
                With gComprobanteInfo
                    'Encabezados
                    Dim headervalues As New List(Of CLS_FieldValues)
                    headervalues.Add(New CLS_FieldValues(FieldName.CantidadConLetra, .CantidadConLetra))
                    headervalues.Add(New CLS_FieldValues(FieldName.CondicionesDePago, .CondicionesDePago))
                    headervalues.Add(New CLS_FieldValues(FieldName.Descuento, .Descuento, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorCalle, .EmisorCalle))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorCodigoPostal, .EmisorCodigoPostal))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorColonia, .EmisorColonia))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorEstado, .EmisorEstado))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorMunicipio, .EmisorMunicipio))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorNoExterior, .EmisorNoExterior))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorPais, .EmisorPais))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorRazonSocial, .EmisorRazonSocial))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorRFC, .EmisorRFC))
                    headervalues.Add(New CLS_FieldValues(FieldName.FechaTimbrado, .FechaTimbrado, ModEnums.FieldType.DateTime))
                    headervalues.Add(New CLS_FieldValues(FieldName.Folio, .Folio))
                    headervalues.Add(New CLS_FieldValues(FieldName.FormaDePago, .FormaDePago))
                    headervalues.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.Iva, .Iva, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.NoCertificadoSAT, .NoCertificadoSAT))
                    headervalues.Add(New CLS_FieldValues(FieldName.Confirmacion, .Confirmacion))
                    headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoTipoRelacion, .CfdiRelacionadoTipoRelacion))
                    headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoUUID, .CfdiRelacionadoUUID))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCalle, .ReceptorCalle))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCodigoPostal, .ReceptorCodigoPostal))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorColonia, .ReceptorColonia))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorEstado, .ReceptorEstado))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorMunicipio, .ReceptorMunicipio))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNoExterior, .ReceptorNoExterior))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorPais, .ReceptorPais))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRazonSocial, .ReceptorRazonSocial))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRFC, .ReceptorRFC))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorResidenciafiscal, .ReceptorResidenciafiscal))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNumRegIdTrib, .ReceptorNumregidtrib))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorUsoCFDI, .ReceptorUsoCFDI))
                    headervalues.Add(New CLS_FieldValues(FieldName.SelloCFD, .SelloCFD))
                    headervalues.Add(New CLS_FieldValues(FieldName.SelloSAT, .SelloSAT))
                    headervalues.Add(New CLS_FieldValues(FieldName.Serie, .Serie))
                    headervalues.Add(New CLS_FieldValues(FieldName.Subtotal, .Subtotal))
                    headervalues.Add(New CLS_FieldValues(FieldName.Total, .Total))
                    headervalues.Add(New CLS_FieldValues(FieldName.UUID, .UUID))


                    Dim oMaestra As New CLS_MAESTRA
                    oMaestra.ConnectionString = _conn

                    _bookTable = oMaestra.GetHeaderTableName(BookName)

                    If Not String.IsNullOrWhiteSpace(_bookTable) Then
                        ' Passing Nothing as the detail list tells InsertinBook that there are no
                        ' detail lines to write.
                        Return Functions.InsertinBook(BookName, headervalues, Nothing, ConnectionString)
                    End If
                End With

            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try

        Return 0
    End Function
    ''' <summary>
    ''' Updates the header row identified by gComprobanteInfo.Id and its detail lines on
    ''' ConnectionString. It returns the result of Functions.UpdateinBook, or 0 when the entity is
    ''' Nothing or the table is not found.
    ''' </summary>
    Public Function Update(ByVal gComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo) As Integer
        Try
            If Not gComprobanteInfo Is Nothing Then
                With gComprobanteInfo
                    'Encabezados
                    Dim headervalues As New List(Of CLS_FieldValues)
                    headervalues.Add(New CLS_FieldValues(FieldName.CantidadConLetra, .CantidadConLetra))
                    headervalues.Add(New CLS_FieldValues(FieldName.CondicionesDePago, .CondicionesDePago))
                    headervalues.Add(New CLS_FieldValues(FieldName.Descuento, .Descuento, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorCalle, .EmisorCalle))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorCodigoPostal, .EmisorCodigoPostal))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorColonia, .EmisorColonia))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorEstado, .EmisorEstado))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorMunicipio, .EmisorMunicipio))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorNoExterior, .EmisorNoExterior))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorPais, .EmisorPais))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorRazonSocial, .EmisorRazonSocial))
                    headervalues.Add(New CLS_FieldValues(FieldName.EmisorRFC, .EmisorRFC))
                    headervalues.Add(New CLS_FieldValues(FieldName.FechaTimbrado, .FechaTimbrado, ModEnums.FieldType.DateTime))
                    headervalues.Add(New CLS_FieldValues(FieldName.Folio, .Folio))
                    headervalues.Add(New CLS_FieldValues(FieldName.FormaDePago, .FormaDePago))
                    headervalues.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.Iva, .Iva, ModEnums.FieldType.Numeric))
                    headervalues.Add(New CLS_FieldValues(FieldName.NoCertificadoSAT, .NoCertificadoSAT))
                    headervalues.Add(New CLS_FieldValues(FieldName.Confirmacion, .Confirmacion))
                    headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoTipoRelacion, .CfdiRelacionadoTipoRelacion))
                    headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoUUID, .CfdiRelacionadoUUID))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCalle, .ReceptorCalle))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCodigoPostal, .ReceptorCodigoPostal))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorColonia, .ReceptorColonia))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorEstado, .ReceptorEstado))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorMunicipio, .ReceptorMunicipio))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNoExterior, .ReceptorNoExterior))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorPais, .ReceptorPais))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRazonSocial, .ReceptorRazonSocial))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRFC, .ReceptorRFC))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorResidenciafiscal, .ReceptorResidenciafiscal))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNumRegIdTrib, .ReceptorNumregidtrib))
                    headervalues.Add(New CLS_FieldValues(FieldName.ReceptorUsoCFDI, .ReceptorUsoCFDI))
                    headervalues.Add(New CLS_FieldValues(FieldName.SelloCFD, .SelloCFD))
                    headervalues.Add(New CLS_FieldValues(FieldName.SelloSAT, .SelloSAT))
                    headervalues.Add(New CLS_FieldValues(FieldName.Serie, .Serie))
                    headervalues.Add(New CLS_FieldValues(FieldName.Subtotal, .Subtotal))
                    headervalues.Add(New CLS_FieldValues(FieldName.Total, .Total))
                    headervalues.Add(New CLS_FieldValues(FieldName.UUID, .UUID))

                    ' As in Insert, Detalle must be a list here, even an empty one. Nothing makes
                    ' For Each throw.
                    Dim Detallevalues As New List(Of List(Of CLS_FieldValues))
                    For Each objDetalle As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo In .Detalle
                        Dim detvals As New List(Of CLS_FieldValues)
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Cantidad, objDetalle.Cantidad, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Descripcion, objDetalle.Descripcion))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Importe, objDetalle.Importe, ModEnums.FieldType.Numeric))
                        ' This loop sends NoIdentificacion exactly as it is, with no "0" default.
                        ' An empty value reaches UpdateinBook as given and the caller's entity is
                        ' not changed.
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.NoIdentificacion, objDetalle.NoIdentificacion))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Unidad, objDetalle.Unidad))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.ValorUnitario, objDetalle.valorUnitario, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.ClaveProdServ, objDetalle.ClaveProdServ))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.ClaveUnidad, objDetalle.ClaveUnidad))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.DescuentoC, objDetalle.DescuentoC, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Base, objDetalle.Tras_Base, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Impuesto, objDetalle.Tras_Impuesto))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_TipoFactor, objDetalle.Tras_TipoFactor))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_TasaoCuota, objDetalle.Tras_TasaoCuota, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Importe, objDetalle.Tras_Importe, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Iva, objDetalle.Tras_Iva, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_IEPS, objDetalle.Tras_IEPS, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Base, objDetalle.Ret_Base, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Impuesto, objDetalle.Ret_Impuesto))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_TipoFactor, objDetalle.Ret_TipoFactor))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_TasaoCuota, objDetalle.Ret_TasaoCuota, ModEnums.FieldType.Numeric))
                        detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Importe, objDetalle.Ret_Importe, ModEnums.FieldType.Numeric))
                        Detallevalues.Add(detvals)
                    Next

                    Dim oMaestra As New CLS_MAESTRA
                    oMaestra.ConnectionString = _conn

                    _bookTable = oMaestra.GetHeaderTableName(BookName)

                    If Not String.IsNullOrWhiteSpace(_bookTable) Then
                        ' The Id from the entity selects the row to update. An entity that was
                        ' never loaded or inserted normally keeps its default Id.
                        Return Functions.UpdateinBook(BookName, headervalues, Detallevalues, gComprobanteInfo.Id, ConnectionString)
                    End If
                End With

            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Transaction counterpart of Update. The header and detail lists are built as in Insert,
    ''' including the "0" default for an empty NoIdentificacion. There is no Try block, and when
    ''' nothing is written the function returns the Integer default, 0.
    ''' </summary>
    Public Function Update(ByVal gComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo, ByRef Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As Integer

        If Not gComprobanteInfo Is Nothing Then
            With gComprobanteInfo
                'Encabezados
                Dim headervalues As New List(Of CLS_FieldValues)
                headervalues.Add(New CLS_FieldValues(FieldName.CantidadConLetra, .CantidadConLetra))
                headervalues.Add(New CLS_FieldValues(FieldName.CondicionesDePago, .CondicionesDePago))
                headervalues.Add(New CLS_FieldValues(FieldName.Descuento, .Descuento, ModEnums.FieldType.Numeric))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorCalle, .EmisorCalle))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorCodigoPostal, .EmisorCodigoPostal))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorColonia, .EmisorColonia))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorEstado, .EmisorEstado))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorMunicipio, .EmisorMunicipio))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorNoExterior, .EmisorNoExterior))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorPais, .EmisorPais))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorRazonSocial, .EmisorRazonSocial))
                headervalues.Add(New CLS_FieldValues(FieldName.EmisorRFC, .EmisorRFC))
                headervalues.Add(New CLS_FieldValues(FieldName.FechaTimbrado, .FechaTimbrado, ModEnums.FieldType.DateTime))
                headervalues.Add(New CLS_FieldValues(FieldName.Folio, .Folio))
                headervalues.Add(New CLS_FieldValues(FieldName.FormaDePago, .FormaDePago))
                headervalues.Add(New CLS_FieldValues(FieldName.IdgMaestra, .IdgMaestra, ModEnums.FieldType.Numeric))
                headervalues.Add(New CLS_FieldValues(FieldName.Iva, .Iva, ModEnums.FieldType.Numeric))
                headervalues.Add(New CLS_FieldValues(FieldName.NoCertificadoSAT, .NoCertificadoSAT))
                headervalues.Add(New CLS_FieldValues(FieldName.Confirmacion, .Confirmacion))
                headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoTipoRelacion, .CfdiRelacionadoTipoRelacion))
                headervalues.Add(New CLS_FieldValues(FieldName.CfdiRelacionadoUUID, .CfdiRelacionadoUUID))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCalle, .ReceptorCalle))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorCodigoPostal, .ReceptorCodigoPostal))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorColonia, .ReceptorColonia))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorEstado, .ReceptorEstado))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorMunicipio, .ReceptorMunicipio))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNoExterior, .ReceptorNoExterior))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorPais, .ReceptorPais))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRazonSocial, .ReceptorRazonSocial))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorRFC, .ReceptorRFC))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorResidenciafiscal, .ReceptorResidenciafiscal))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorNumRegIdTrib, .ReceptorNumregidtrib))
                headervalues.Add(New CLS_FieldValues(FieldName.ReceptorUsoCFDI, .ReceptorUsoCFDI))
                headervalues.Add(New CLS_FieldValues(FieldName.SelloCFD, .SelloCFD))
                headervalues.Add(New CLS_FieldValues(FieldName.SelloSAT, .SelloSAT))
                headervalues.Add(New CLS_FieldValues(FieldName.Serie, .Serie))
                headervalues.Add(New CLS_FieldValues(FieldName.Subtotal, .Subtotal))
                headervalues.Add(New CLS_FieldValues(FieldName.Total, .Total))
                headervalues.Add(New CLS_FieldValues(FieldName.UUID, .UUID))

                'Detalle
                Dim Detallevalues As New List(Of List(Of CLS_FieldValues))
                For Each objDetalle As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo In .Detalle
                    Dim detvals As New List(Of CLS_FieldValues)
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Cantidad, objDetalle.Cantidad, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Descripcion, objDetalle.Descripcion))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Importe, objDetalle.Importe, ModEnums.FieldType.Numeric))
                    'Se agrega porque ya no se ocupará
                    If String.IsNullOrEmpty(objDetalle.NoIdentificacion) Then
                        objDetalle.NoIdentificacion = "0"
                    End If
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.NoIdentificacion, objDetalle.NoIdentificacion))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Unidad, objDetalle.Unidad))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.ValorUnitario, objDetalle.valorUnitario, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.ClaveProdServ, objDetalle.ClaveProdServ))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.ClaveUnidad, objDetalle.ClaveUnidad))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.DescuentoC, objDetalle.DescuentoC, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Base, objDetalle.Tras_Base, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Impuesto, objDetalle.Tras_Impuesto))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_TipoFactor, objDetalle.Tras_TipoFactor))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_TasaoCuota, objDetalle.Tras_TasaoCuota, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Importe, objDetalle.Tras_Importe, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_Iva, objDetalle.Tras_Iva, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Tras_IEPS, objDetalle.Tras_IEPS, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Base, objDetalle.Ret_Base, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Impuesto, objDetalle.Ret_Impuesto))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_TipoFactor, objDetalle.Ret_TipoFactor))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_TasaoCuota, objDetalle.Ret_TasaoCuota, ModEnums.FieldType.Numeric))
                    detvals.Add(New CLS_FieldValues(DetalleFieldName.Ret_Importe, objDetalle.Ret_Importe, ModEnums.FieldType.Numeric))
                    Detallevalues.Add(detvals)
                Next

                Dim oMaestra As New CLS_MAESTRA
                oMaestra.ConnectionString = _conn

                ' The lookup runs inside the caller's transaction. The connection string copied
                ' onto oMaestra just above is the plain connection, which the transaction overload
                ' of GetHeaderTableName may not use.
                _bookTable = oMaestra.GetHeaderTableName(BookName, Transaction)

                If Not String.IsNullOrWhiteSpace(_bookTable) Then
                    Return Functions.InsertinBook(BookName, headervalues, Detallevalues, Transaction)
                End If
            End With

        End If

    End Function
    ''' <summary>
    ''' Deletes one header by Id through the GenericDelete template, with the table as {0} and Id as
    ''' {1}. It returns 0 when the table is not found.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Try
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = _conn

            _bookTable = oMaestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(_bookTable) Then
                ' ExecuteScalar's result is converted to the Integer return type. A Nothing result
                ' becomes 0, and a non-numeric value raises an exception that the Catch rewraps.
                Return SqlHelper.ExecuteScalar(String.Format(Common.QueryCommands.GenericDelete, _bookTable, Id), ConnectionString, 0)
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Resolves the detail table, the header table and the CLS_MAESTRA header table for the token
    ''' replacements below. It returns Nothing unless both the detail table and the header table are
    ''' found.
    ''' </summary>
    Public Overridable Function GetStoredProcedureScript() As String
        Dim strSQL As String = Nothing
        Try
            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = _conn

            ' The detail table name is looked up with the header book key BookName, while the
            ' private GetDetalleComprobante uses BookDetailName.
            Dim detailTable As String = oMaestra.GetDetailTableName(BookName)
            _bookTable = oMaestra.GetHeaderTableName(BookName)
            ' The literal "CLS_MAESTRA" is used as a book key so that the master header table name
            ' can replace its token.
            Dim maestraHeaderTable As String = oMaestra.GetHeaderTableName("CLS_MAESTRA")

            If Not String.IsNullOrEmpty(detailTable) Then
                If Not String.IsNullOrEmpty(_bookTable) Then
                    strSQL = String.Empty.Replace(Common.DBTokenConst.gComprobanteEnc, _bookTable).Replace(Common.DBTokenConst.gComprobanteDet, detailTable).Replace(Common.DBTokenConst.CLS_MAESTRA, maestraHeaderTable).ToString()
                End If
            End If
        Catch ex As Exception
            ' Rethrows the same exception object. The caller receives the original type and
            ' message.
            Throw ex
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Rebuilds a nonclustered index on the header table's IdgMaestra column. It returns True after
    ''' running the batch and throws when the header table cannot be found, so the method never
    ''' returns False.
    ''' </summary>
    Public Function CreateIdgMaestraIndex() As Boolean
        Dim entityObject As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Dim oMaestra As New CLS_MAESTRA
        oMaestra.ConnectionString = _conn

        ' The table comes from the static Functions lookup. The CLS_MAESTRA instance created above
        ' is not used.
        _bookTable = Functions.GetHeaderTableName(BookName)
        If Not String.IsNullOrEmpty(_bookTable) Then
            Dim SQL As New StringBuilder

            ' The drop comes before the create in the same batch, so running this again replaces
            ' the index instead of failing because it already exists. This depends on DropIndex
            ' tolerating an index that is absent.
            SQL.AppendLine(String.Format(Common.QueryCommands.DropIndex, _bookTable))
            SQL.AppendLine(String.Format(Common.QueryCommands.CreateNonClusteredIndex, _bookTable, FieldName.IdgMaestra))

            ' Both statements run as one text batch on ConnectionString. If the create fails after
            ' the drop succeeded, the table can be left with no such index.
            SqlHelper.ExecuteNonQuery(SQL.ToString(), ConnectionString, 900)

            Return True
        Else
            ' The message names the book key, not a table name, because the lookup returned
            ' nothing.
            Throw New System.Exception(String.Format(Common.MessageText.msgTableNotFound, BookName))
        End If
    End Function
    ''' <summary>
    ''' Same drop-then-create pattern as CreateIdgMaestraIndex, using the templates for an index
    ''' with included columns. It supports queries on related CFDI data.
    ''' </summary>
    Public Function CreateIndexComprobanteCFDIRelacionado() As Boolean
        Dim entityObject As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Dim oMaestra As New CLS_MAESTRA
        oMaestra.ConnectionString = _conn

        _bookTable = Functions.GetHeaderTableName(BookName)
        If Not String.IsNullOrEmpty(_bookTable) Then
            Dim SQL As New StringBuilder

            SQL.AppendLine(String.Format(Common.QueryCommands.DropIndexIncluding, _bookTable))
            ' The five column names fill placeholders {1} to {5} of
            ' CreateNonClusteredIndexIncluding in this exact order. Reordering the arguments
            ' changes which columns are keys and which are included.
            SQL.AppendLine(String.Format(Common.QueryCommands.CreateNonClusteredIndexIncluding, _bookTable, FieldName.CfdiRelacionadoTipoRelacion, FieldName.FechaTimbrado, FieldName.Id, FieldName.UUID, FieldName.CfdiRelacionadoUUID))

            SqlHelper.ExecuteNonQuery(SQL.ToString(), ConnectionString, 900)

            Return True
        Else
            Throw New System.Exception(String.Format(Common.MessageText.msgTableNotFound, BookName))
        End If
    End Function

#End Region

#Region "Modificaciones"

    ''' <summary>
    ''' Applies the AlterForCfdR statement to the header table, giving it the header table name and
    ''' the ReceptorRFC column name.
    ''' </summary>
    Public Overridable Sub AltergComprobante()
        Try
            Dim _tableName As String

            ' The lookup object takes this instance's connection string through an object
            ' initializer, the same effect as the separate assignment used in other methods.
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}

            ' Resolves the name from the constant m_BookName rather than from BookName, so a
            ' derived class that overrides BookName still alters the table for the constant key
            ' here.
            _tableName = oMaestra.GetHeaderTableName(m_BookName)

            If Not String.IsNullOrEmpty(_tableName) Then
                ' Nothing runs when the table is not found. The statement formats {0} as the table
                ' and {1} as the ReceptorRFC column name.
                SqlHelper.ExecuteNonQuery(String.Format(Common.QueryCommandsETL.AlterForCfdR, _tableName, FieldName.ReceptorRFC), ConnectionString, 99)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same search as GetEntityObject, the first header whose IdgMaestra equals the argument, but
    ''' the table name comes from the CLS_MAESTRA instance on _conn instead of the static Functions
    ''' lookup.
    ''' </summary>
    Public Overridable Function GetEntityObject2(ByVal IdgMaestra As Integer) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Dim gComprobanteInfo As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo
        Dim oMaestra As New CLS_MAESTRA
        oMaestra.ConnectionString = _conn

        Try
            _bookTable = oMaestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(_bookTable) Then
                Dim dtEncabezados As DataTable = SqlHelper.ExecuteDatatable(String.Format(Common.QueryCommands.GenericSelect2, _bookTable, FieldName.IdgMaestra, IdgMaestra), _conn)
                If Not dtEncabezados Is Nothing Then
                    If dtEncabezados.Rows.Count > 0 Then
                        Return GetEntityObjects(dtEncabezados.Rows(0))
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
        Return Nothing
    End Function

#End Region

#Region "Detalle"

    ''' <summary>
    ''' Maps one detail row into an entity. Every column named here must exist in the row, but Clave
    ''' is not read, so this mapper also works for detail tables that have no Clave column.
    ''' </summary>
    Private Function GetEntityObjectDetalle(ByVal Row As DataRow) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo
        Try
            Dim gComprobanteDetalleInfo As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo

            With gComprobanteDetalleInfo

                ' A DBNull column assigns nothing in this mapper, so that property keeps the new
                ' entity's default. Unlike the header reader, no string here is forced to
                ' String.Empty.
                If Not IsDBNull(Row(DetalleFieldName.Cantidad)) Then
                    .Cantidad = CType(Row(DetalleFieldName.Cantidad), Double)
                End If
                If Not IsDBNull(Row(DetalleFieldName.ComprobanteId)) Then
                    ' ComprobanteId holds the header Id this line belongs to, the same value
                    ' GenericSelectDetail filters on.
                    .ComprobanteId = CType(Row(DetalleFieldName.ComprobanteId), Integer)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Descripcion)) Then
                    .Descripcion = CType(Row(DetalleFieldName.Descripcion), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Id)) Then
                    .Id = CType(Row(DetalleFieldName.Id), Integer)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Importe)) Then
                    .Importe = CType(Row(DetalleFieldName.Importe), Double)
                End If
                If Not IsDBNull(Row(DetalleFieldName.NoIdentificacion)) Then
                    .NoIdentificacion = CType(Row(DetalleFieldName.NoIdentificacion), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Unidad)) Then
                    .Unidad = CType(Row(DetalleFieldName.Unidad), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.ValorUnitario)) Then
                    .valorUnitario = CType(Row(DetalleFieldName.ValorUnitario), Double)
                End If
                If Not IsDBNull(Row(DetalleFieldName.ClaveProdServ)) Then
                    .ClaveProdServ = CType(Row(DetalleFieldName.ClaveProdServ), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.ClaveUnidad)) Then
                    .ClaveUnidad = CType(Row(DetalleFieldName.ClaveUnidad), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.DescuentoC)) Then
                    ' DescuentoC and the tax amounts below are cast to Decimal, while Cantidad,
                    ' Importe and valorUnitario are cast to Double. The stored values must convert
                    ' to those types.
                    .DescuentoC = CType(Row(DetalleFieldName.DescuentoC), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_Base)) Then
                    .Tras_Base = CType(Row(DetalleFieldName.Tras_Base), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_Impuesto)) Then
                    .Tras_Impuesto = CType(Row(DetalleFieldName.Tras_Impuesto), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_TipoFactor)) Then
                    .Tras_TipoFactor = CType(Row(DetalleFieldName.Tras_TipoFactor), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_TasaoCuota)) Then
                    .Tras_TasaoCuota = CType(Row(DetalleFieldName.Tras_TasaoCuota), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_Importe)) Then
                    .Tras_Importe = CType(Row(DetalleFieldName.Tras_Importe), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_Base)) Then
                    .Ret_Base = CType(Row(DetalleFieldName.Ret_Base), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_Impuesto)) Then
                    .Ret_Impuesto = CType(Row(DetalleFieldName.Ret_Impuesto), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_TipoFactor)) Then
                    .Ret_TipoFactor = CType(Row(DetalleFieldName.Ret_TipoFactor), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_TasaoCuota)) Then
                    .Ret_TasaoCuota = CType(Row(DetalleFieldName.Ret_TasaoCuota), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_Importe)) Then
                    .Ret_Importe = CType(Row(DetalleFieldName.Ret_Importe), Decimal)
                End If

            End With

            Return gComprobanteDetalleInfo

        Catch ex As Exception
            ' Rethrows the same exception object, unlike the header reader, which wraps only the
            ' message.
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Loads the detail lines of one header from the table resolved for BookDetailName. Only
    ''' GetEntityObjects(DataRow) calls it.
    ''' </summary>
    Private Function GetDetalleComprobante(ByVal gComprobanteId As Integer) As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo)
        Try

            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = _conn

            ' Overwrites _bookTable with the detail table name. This is why _bookTable no longer
            ' holds the header table after a header read.
            _bookTable = oMaestra.GetDetailTableName(BookDetailName)
            If Not String.IsNullOrEmpty(_bookTable) Then

                ' A zero or negative Id skips the query. The caller already checks for a positive
                ' Id, so this is a second guard.
                If gComprobanteId > 0 Then
                    ' GenericSelectDetail takes the table as {0} and the header Id as {1}, and
                    ' returns the rows whose ComprobanteId refers to that header.
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(Common.QueryCommands.GenericSelectDetail, _bookTable, gComprobanteId), ConnectionString)
                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            Dim Detalle As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo)
                            For Each dr As DataRow In dt.Rows
                                Detalle.Add(GetEntityObjectDetalle(dr))
                            Next
                            ' The lines keep the row order returned by the query. Any ordering
                            ' depends on the GenericSelectDetail template.
                            Return Detalle
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
        ' No table, a non-positive Id or zero rows all return Nothing rather than an empty list.
        ' That Nothing ends up in Detalle, which Insert and Update then cannot iterate.
        Return Nothing
    End Function

    ''' <summary>
    ''' Public variant that takes the detail book key from the caller and maps rows with
    ''' GetEntityObjectDetalleConClave. The resolved table must therefore have a Clave column,
    ''' otherwise the row indexer throws.
    ''' </summary>
    Public Function GetDetalleComprobante(ByVal gComprobanteId As Integer, ByVal NombreTablaeFacts As String) As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo)
        Try

            Dim oMaestra As New CLS_MAESTRA
            oMaestra.ConnectionString = _conn

            ' NombreTablaeFacts is a book key passed to GetDetailTableName, not a table name. A
            ' key the lookup does not know makes the method return Nothing.
            _bookTable = oMaestra.GetDetailTableName(NombreTablaeFacts)
            If Not String.IsNullOrEmpty(_bookTable) Then

                If gComprobanteId > 0 Then
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format(Common.QueryCommands.GenericSelectDetail, _bookTable, gComprobanteId), ConnectionString)
                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            Dim Detalle As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo)
                            For Each dr As DataRow In dt.Rows
                                ' Each line is mapped with the Clave-aware mapper, so its Clave
                                ' property is filled when the column is not DBNull.
                                Detalle.Add(GetEntityObjectDetalleConClave(dr))
                            Next
                            Return Detalle
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same mapping as GetEntityObjectDetalle plus the Clave column. Any column added to one detail
    ''' mapper must be added to the other for the two read paths to match.
    ''' </summary>
    Private Function GetEntityObjectDetalleConClave(ByVal Row As DataRow) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo
        Try
            Dim gComprobanteDetalleInfo As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo

            With gComprobanteDetalleInfo

                If Not IsDBNull(Row(DetalleFieldName.Cantidad)) Then
                    .Cantidad = CType(Row(DetalleFieldName.Cantidad), Double)
                End If
                If Not IsDBNull(Row(DetalleFieldName.ComprobanteId)) Then
                    .ComprobanteId = CType(Row(DetalleFieldName.ComprobanteId), Integer)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Descripcion)) Then
                    .Descripcion = CType(Row(DetalleFieldName.Descripcion), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Id)) Then
                    .Id = CType(Row(DetalleFieldName.Id), Integer)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Importe)) Then
                    .Importe = CType(Row(DetalleFieldName.Importe), Double)
                End If
                If Not IsDBNull(Row(DetalleFieldName.NoIdentificacion)) Then
                    .NoIdentificacion = CType(Row(DetalleFieldName.NoIdentificacion), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Unidad)) Then
                    .Unidad = CType(Row(DetalleFieldName.Unidad), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.ValorUnitario)) Then
                    .valorUnitario = CType(Row(DetalleFieldName.ValorUnitario), Double)
                End If
                ' Reading Clave is the only difference from GetEntityObjectDetalle. A missing
                ' Clave column throws before any later field is set.
                If Not IsDBNull(Row(DetalleFieldName.Clave)) Then
                    .Clave = CType(Row(DetalleFieldName.Clave), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.ClaveProdServ)) Then
                    .ClaveProdServ = CType(Row(DetalleFieldName.ClaveProdServ), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.ClaveUnidad)) Then
                    .ClaveUnidad = CType(Row(DetalleFieldName.ClaveUnidad), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.DescuentoC)) Then
                    .DescuentoC = CType(Row(DetalleFieldName.DescuentoC), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_Base)) Then
                    .Tras_Base = CType(Row(DetalleFieldName.Tras_Base), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_Impuesto)) Then
                    .Tras_Impuesto = CType(Row(DetalleFieldName.Tras_Impuesto), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_TipoFactor)) Then
                    .Tras_TipoFactor = CType(Row(DetalleFieldName.Tras_TipoFactor), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_TasaoCuota)) Then
                    .Tras_TasaoCuota = CType(Row(DetalleFieldName.Tras_TasaoCuota), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Tras_Importe)) Then
                    .Tras_Importe = CType(Row(DetalleFieldName.Tras_Importe), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_Base)) Then
                    .Ret_Base = CType(Row(DetalleFieldName.Ret_Base), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_Impuesto)) Then
                    .Ret_Impuesto = CType(Row(DetalleFieldName.Ret_Impuesto), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_TipoFactor)) Then
                    .Ret_TipoFactor = CType(Row(DetalleFieldName.Ret_TipoFactor), String)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_TasaoCuota)) Then
                    .Ret_TasaoCuota = CType(Row(DetalleFieldName.Ret_TasaoCuota), Decimal)
                End If
                If Not IsDBNull(Row(DetalleFieldName.Ret_Importe)) Then
                    .Ret_Importe = CType(Row(DetalleFieldName.Ret_Importe), Decimal)
                End If

            End With

            Return gComprobanteDetalleInfo

        Catch ex As Exception
            ' Rethrows the original exception object to the public GetDetalleComprobante, which
            ' rethrows it again unchanged.
            Throw ex
        End Try

    End Function

#End Region
End Class
End Namespace
