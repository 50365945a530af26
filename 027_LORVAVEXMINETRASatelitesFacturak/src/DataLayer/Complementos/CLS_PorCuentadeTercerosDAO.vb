' Reads third-party-account complements for an operation. Each table's real name comes from asking
' CLS_MAESTRA about a logical book name. The entry points query the "Concepto" table by operation
' and book, then map each row. That mapping loads more data: taxes and "Parte" rows are keyed by
' the concept row's Id, and customs rows are keyed by each Parte's Id. Every query runs through
' the inherited ExecuteDatatable using the inherited ConnectionString, so that must be set before
' any call. Every statement built here is a SELECT.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
Public Class CLS_PorCuentadeTercerosDAO
    Inherits CLS_BaseDataObject

#Region "Properties"

    ''' <summary>
    ''' Shared, so callers can refer to the logical book name without an instance. It is the key
    ''' passed to GetHeaderTableName for the main concept table.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return "Concepto"
        End Get
    End Property

    ''' <summary>
    ''' Each read runs GetTableName again, creating a new CLS_MAESTRA and doing a fresh lookup. It
    ''' yields an empty string while configuration or the connection string is missing.
    ''' </summary>
    Private ReadOnly Property TABLE_NAME() As String
        Get
            Return GetTableName()
        End Get
    End Property

    Public Shared ReadOnly Property BookName2() As String
        Get
            Return "Parte"
        End Get
    End Property
    Private ReadOnly Property TABLE_NAME2() As String
        Get
            Return GetTableName2()
        End Get
    End Property

    Public Shared ReadOnly Property BookName3() As String
        Get
            Return "Impuesto"
        End Get
    End Property
    Private ReadOnly Property TABLE_NAME3() As String
        Get
            Return GetTableName3()
        End Get
    End Property

    Public Shared ReadOnly Property BookName4() As String
        Get
            Return "InformacionAduanera"
        End Get
    End Property
    Private ReadOnly Property TABLE_NAME4() As String
        Get
            Return GetTableName4()
        End Get
    End Property

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' All four GetTableName variants follow one pattern and differ only in which BookName they
    ''' pass. Value stays String.Empty unless both guards pass, so callers receive an empty string
    ''' rather than Nothing.
    ''' </summary>
    Private Function GetTableName() As String
        Dim Value As String = String.Empty
        ' Both the global configuration and this object's own connection string must exist before
        ' a lookup is tried. Otherwise the method returns the empty default.
        If LORVAVEX.EVRERA.Global.Config IsNot Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                Value = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
            End If
        End If
        Return Value
    End Function
    Private Function GetTableName2() As String
        Dim Value As String = String.Empty
        If LORVAVEX.EVRERA.Global.Config IsNot Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                Value = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName2)
            End If
        End If
        Return Value
    End Function

    Private Function GetTableName3() As String
        Dim Value As String = String.Empty
        If LORVAVEX.EVRERA.Global.Config IsNot Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                Value = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName3)
            End If
        End If
        Return Value
    End Function
    Private Function GetTableName4() As String
        Dim Value As String = String.Empty
        If LORVAVEX.EVRERA.Global.Config IsNot Nothing Then
            If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                Value = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName4)
            End If
        End If
        Return Value
    End Function

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns every concept complement for one operation, with nested taxes, Partes and customs
    ''' data already filled in. It returns Nothing, not an empty list, when the query yields no
    ''' table or no rows, so callers must test for Nothing.
    ''' </summary>
    Public Function GetComplementsByOperacionId(ByVal OperacionBookId As Integer, ByVal OperacionId As Integer) As List(Of CLS_PorCuentadeTercerosInfo)
        Try
            Dim ComplementosData As New DataTable
            Dim CLS_MAESTRA As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            ' The helper gets this object's connection string so the lookup reaches the same
            ' database as the later query.
            CLS_MAESTRA.ConnectionString = Me.ConnectionString
            Dim ComplementosList As New List(Of CLS_PorCuentadeTercerosInfo)
            Dim TableName As String = CLS_MAESTRA.GetHeaderTableName(BookName)

            ' Only Integer values and the resolved name go into the statement. Note the argument
            ' order: OperacionId goes into {1} and OperacionBookId into {2}. For example, book 5,
            ' operation 42 and table T give "SELECT * FROM T WHERE OperacionId = 42 AND BookId =
            ' 5".
            Dim Command As String = String.Format("SELECT * FROM {0} WHERE OperacionId = {1} AND BookId = {2}", TableName, OperacionId, OperacionBookId)
            ComplementosData = Me.ExecuteDatatable(Command, Nothing, Nothing)

            If ComplementosData IsNot Nothing Then
                If ComplementosData.Rows.Count > 0 Then
                    ' Each MapFullObject call starts its own child queries: two in
                    ' GetComplementoByOperationId2, one in GetComplementoByOperationId3, plus one
                    ' per Parte for customs data. Three concept rows with two Partes each
                    ' therefore cost 1 + 3×3 + 6 = 16 round trips.
                    For Each Row As DataRow In ComplementosData.Rows
                        ComplementosList.Add(MapFullObject(Row))
                    Next
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
            Return ComplementosList
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Fetches the single complement for one concept within an operation. Any of three outcomes
    ''' gives Nothing: an empty table name, a null result, or zero rows.
    ''' </summary>
    Public Function GetComplementByConceptId(ByVal OperacionBookId As Integer, ByVal OperacionId As Integer, ByVal ConceptoId As Integer) As CLS_PorCuentadeTercerosInfo
        Try
            Dim ComplementosData As New DataTable
            Dim TableName As String = (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(BookName)
            Dim sql As String = Nothing
            If Not String.IsNullOrEmpty(TableName) Then
                ' The same filter as GetComplementsByOperacionId, narrowed by ConceptoId.
                sql = String.Format("SELECT * FROM {0} WHERE OperacionId = {1} AND BookId = {2} AND ConceptoId = {3}", TableName, OperacionId, OperacionBookId, ConceptoId)
                ComplementosData = Me.ExecuteDatatable(sql, Nothing, Nothing)
                If ComplementosData IsNot Nothing Then
                    If ComplementosData.Rows.Count > 0 Then
                        ' Only the first row is mapped. Any extra rows that match the same three
                        ' keys are ignored.
                        Return MapFullObject(ComplementosData.Rows(0))
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Turns one concept row into a complement and pulls its child collections. A null row yields
    ''' Nothing without querying anything. Each column is copied only when it is not DBNull, so
    ''' missing columns leave the object's defaults in place.
    ''' </summary>
    Private Function MapFullObject(ByVal row As DataRow) As CLS_PorCuentadeTercerosInfo
        Try
            Dim IpObject As CLS_PorCuentadeTercerosInfo = Nothing
            If row IsNot Nothing Then
                IpObject = New CLS_PorCuentadeTercerosInfo

                If Not IsDBNull(row("Id")) Then
                    IpObject.Id = CInt(row("Id"))
                End If

                If Not IsDBNull(row("Version")) Then
                    IpObject.Version = row("Version").ToString
                End If

                If Not IsDBNull(row("RFC")) Then
                    IpObject.RFC = row("RFC").ToString
                End If

                If Not IsDBNull(row("NombreTercero")) Then
                    IpObject.Nombre = row("NombreTercero").ToString
                End If

                ' The whole InformacionTercero block depends on Calle alone. For example, if Calle
                ' is blank, or holds only spaces, and CodigoPostal is "01000", InformacionTercero
                ' stays Nothing and the postal code is dropped.
                If Not IsDBNull(row("Calle")) Then
                    If Not String.IsNullOrEmpty(row("Calle").ToString.Trim) Then
                        IpObject.InformacionTercero = New CLS_InformacionFiscalTercero

                        If Not IsDBNull(row("Calle")) Then
                            IpObject.InformacionTercero.Calle = row("Calle").ToString
                        End If
                        If Not IsDBNull(row("CodigoPostal")) Then
                            IpObject.InformacionTercero.CodigoPostal = row("CodigoPostal").ToString
                        End If
                        If Not IsDBNull(row("Colonia")) Then
                            IpObject.InformacionTercero.Colonia = row("Colonia").ToString
                        End If
                        If Not IsDBNull(row("Estado")) Then
                            IpObject.InformacionTercero.Estado = row("Estado").ToString
                        End If
                        If Not IsDBNull(row("Localidad")) Then
                            IpObject.InformacionTercero.Localidad = row("Localidad").ToString
                        End If
                        If Not IsDBNull(row("Municipio")) Then
                            IpObject.InformacionTercero.Municipio = row("Municipio").ToString
                        End If
                        If Not IsDBNull(row("NoExterior")) Then
                            IpObject.InformacionTercero.NoExterior = row("NoExterior").ToString
                        End If
                        If Not IsDBNull(row("NoInterior")) Then
                            IpObject.InformacionTercero.NoInterior = row("NoInterior").ToString
                        End If
                        If Not IsDBNull(row("Pais")) Then
                            IpObject.InformacionTercero.Pais = row("Pais").ToString
                        End If
                        If Not IsDBNull(row("Referencia")) Then
                            IpObject.InformacionTercero.Referencia = row("Referencia").ToString
                        End If
                    End If
                End If

                ' CuentaPredial is created only when NumeroPredial holds non-blank text. Otherwise
                ' it is left unset.
                If Not IsDBNull(row("NumeroPredial")) Then
                    If Not String.IsNullOrEmpty(row("NumeroPredial").ToString.Trim) Then
                        IpObject.CuentaPredial = New CLS_CuentaPredial
                        IpObject.CuentaPredial.NumeroPredial = row("NumeroPredial").ToString
                    End If
                End If

                ' These three IDs pass through ToString before Convert.ToInt32. The column text
                ' must therefore parse as a whole number.
                If Not IsDBNull(row("OperacionId")) Then
                    IpObject.OperacionId = Convert.ToInt32(row("OperacionId").ToString)
                End If

                If Not IsDBNull(row("BookId")) Then
                    IpObject.OperacionBookId = Convert.ToInt32(row("BookId").ToString)
                End If

                If Not IsDBNull(row("ConceptoId")) Then
                    IpObject.ConceptoId = Convert.ToInt32(row("ConceptoId").ToString)
                End If

                ' Customs data on the concept row depends only on NumeroPedimento. Aduana and
                ' Fecha are read only once that number is present and non-blank.
                If Not IsDBNull(row("NumeroPedimento")) Then
                    If Not String.IsNullOrEmpty(row("NumeroPedimento").ToString.Trim) Then
                        IpObject.Aduana = New CLS_InformacionAduanera
                        If Not IsDBNull(row("NumeroPedimento")) Then
                            IpObject.Aduana.Numero = row("NumeroPedimento").ToString
                        End If
                        If Not IsDBNull(row("Aduana")) Then
                            IpObject.Aduana.Aduana = row("Aduana").ToString
                        End If
                        If Not IsDBNull(row("Fecha")) Then
                            ' Fecha is turned into text and parsed back, so the result depends on
                            ' the current culture's date format.
                            IpObject.Aduana.Fecha = Convert.ToDateTime(row("Fecha").ToString)
                        End If
                    End If
                End If

                ' The concept row's own Id, not OperacionId, is passed as the OperationId filter
                ' for the Impuesto and Parte tables. If Id was DBNull, the object's default Id is
                ' used for both lookups.
                IpObject.Impuestos = GetComplementoByOperationId2(IpObject.Id)
                IpObject.Parte = GetComplementoByOperationId3(IpObject.Id)

            End If
            Return IpObject
        Catch ex As Exception
            ' Any failure inside, including those raised by the child loaders, is rethrown as a
            ' new Exception. Only the original message is kept in its text.
            Throw New Exception(String.Format("Error al obtener el complmento 'Parte de cuenta de terceros', {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds the tax holder for one concept Id and always returns a non-null
    ''' CLS_ImpuestosTerceros. If the Impuesto table name resolves to empty, no query runs and the
    ''' holder comes back without lists assigned by this method.
    ''' </summary>
    Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As CLS_ImpuestosTerceros
        Dim Data As New DataTable

        Dim ipTerceros = New CLS_ImpuestosTerceros

        Try
            Dim CLS_MAESTRA As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString}
            Dim TableName As String
            TableName = CLS_MAESTRA.GetHeaderTableName(BookName3)

            Dim sql As String
            If Not String.IsNullOrEmpty(TableName) Then
                ' The child tables filter on a column named OperationId, spelled differently from
                ' the concept table's OperacionId.
                sql = String.Format("SELECT * FROM {0} WHERE OperationId = {1}", TableName, OperationId)
                Data = Me.ExecuteDatatable(sql, Nothing, Nothing)
                If Data IsNot Nothing AndAlso Data.Rows.Count > 0 Then
                    ' Retenciones is assigned only when rows come back. Otherwise it keeps
                    ' whatever the CLS_ImpuestosTerceros constructor gave it.
                    ipTerceros.Retenciones = New List(Of CLS_RetencionTerceros)
                    For Each row As DataRow In Data.Rows
                        ipTerceros.Retenciones.Add(MapFullObjectRetencionesTerceros(row))
                    Next
                End If
                Data = Nothing

                ' The same statement runs again against the same table, and each returned row is
                ' mapped a second time, now as a traslado. Traslados is likewise assigned only
                ' when there are rows.
                sql = String.Format("SELECT * FROM {0} WHERE OperationId = {1}", TableName, OperationId)
                Data = Me.ExecuteDatatable(sql, Nothing, Nothing)
                If Data IsNot Nothing AndAlso Data.Rows.Count > 0 Then
                    ipTerceros.Traslados = New List(Of CLS_TrasladoTerceros)
                    For Each row As DataRow In Data.Rows
                        ipTerceros.Traslados.Add(MapFullObjectTrasladosTerceros(row))
                    Next
                End If
            End If

            Return ipTerceros
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener importes de retenciones y traslados, {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps a tax row into a retention. A DBNull Importe or IDPagoTercero leaves the object's
    ''' default in place. Conversion errors are rewrapped with a retention-specific message.
    ''' </summary>
    Private Function MapFullObjectRetencionesTerceros(ByVal row As DataRow) As CLS_RetencionTerceros
        Try
            Dim IpObject As CLS_RetencionTerceros = Nothing
            If row IsNot Nothing Then
                IpObject = New CLS_RetencionTerceros
                If Not IsDBNull(row("Id")) Then
                    ' Convert.ToInt32 is used on the raw value with no ToString step, so a numeric
                    ' column with a fractional part is rounded.
                    IpObject.Id = Convert.ToInt32(row("Id"))
                End If
                If Not IsDBNull(row("IDPagoTercero")) Then
                    IpObject.IDPagoTercero = Convert.ToInt32(row("IDPagoTercero"))
                End If
                If Not IsDBNull(row("Importe")) Then
                    IpObject.Importe = Convert.ToDecimal(row("Importe"))
                End If
                If Not IsDBNull(row("Tipo_Impuesto")) Then
                    IpObject.Impuesto = row("Tipo_Impuesto").ToString
                End If
            End If
            Return IpObject
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener las retenciones, {0}", ex.Message))
        End Try
    End Function

    'TrasladosTerceros
    Private Function MapFullObjectTrasladosTerceros(ByVal row As DataRow) As CLS_TrasladoTerceros
        Try
            Dim IpObject As CLS_TrasladoTerceros = Nothing
            If row IsNot Nothing Then
                IpObject = New CLS_TrasladoTerceros
                If Not IsDBNull(row("Id")) Then
                    IpObject.Id = Convert.ToInt32(row("Id"))
                End If
                If Not IsDBNull(row("IDPagoTercero")) Then
                    IpObject.IDPagoTercero = Convert.ToInt32(row("IDPagoTercero"))
                End If
                If Not IsDBNull(row("Importe")) Then
                    IpObject.Importe = Convert.ToDecimal(row("Importe"))
                End If
                If Not IsDBNull(row("Tipo_Impuesto")) Then
                    IpObject.Impuesto = row("Tipo_Impuesto").ToString
                End If
                ' Tasa is the only column the traslado mapping reads that the retention mapping
                ' does not.
                If Not IsDBNull(row("Tasa")) Then
                    IpObject.Tasa = Convert.ToDecimal(row("Tasa"))
                End If
            End If
            Return IpObject
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener los traslados, {0}", ex.Message))
        End Try
    End Function

    'Parte InformacionAduanera

    Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_Parte)
        ' IpList is created up front so the method returns an empty list, never Nothing, when the
        ' name is empty or no rows match.
        Dim Data As New DataTable
        Dim IpList As New List(Of CLS_Parte)
        Try
            Dim CLS_MAESTRA As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = CLS_MAESTRA.GetHeaderTableName(BookName2)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim sql As String = String.Format("SELECT * FROM {0} WHERE OperationId = {1}", TableName, OperationId)
                Data = Me.ExecuteDatatable(sql, Nothing, Nothing)
                If Data IsNot Nothing Then
                    If Data.Rows.Count > 0 Then
                        For Each row As DataRow In Data.Rows
                            IpList.Add(MapFullObject3(row))
                        Next
                    End If
                End If
            End If
            Return IpList
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la Parte, {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Maps one Parte row and then loads its customs entries. Errors from that nested load are
    ''' caught here as well and rewrapped.
    ''' </summary>
    Private Function MapFullObject3(ByVal row As DataRow) As CLS_Parte
        Try
            Dim IpObject As CLS_Parte = Nothing
            If row IsNot Nothing Then
                IpObject = New CLS_Parte

                If Not IsDBNull(row("Id")) Then
                    ' Going through Decimal lets this accept numeric database types with a scale.
                    ' Convert.ToInt32(Decimal) rounds half to even, so 2.5 becomes 2 and 3.5
                    ' becomes 4.
                    IpObject.Id = Convert.ToInt32(Convert.ToDecimal(row("Id")))
                End If

                If Not IsDBNull(row("Cantidad")) Then
                    IpObject.Cantidad = Convert.ToDecimal(row("Cantidad"))
                End If

                If Not IsDBNull(row("Descripcion")) Then
                    IpObject.Descripcion = row("Descripcion").ToString
                End If

                If Not IsDBNull(row("Importe")) Then
                    IpObject.Importe = Convert.ToDecimal(row("Importe"))
                End If

                If Not IsDBNull(row("NumeroIdentificacion")) Then
                    IpObject.NoIdentificacion = row("NumeroIdentificacion").ToString
                End If

                If Not IsDBNull(row("Unidad")) Then
                    IpObject.Unidad = row("Unidad").ToString
                End If

                If Not IsDBNull(row("ValorUnitario")) Then
                    IpObject.ValorUnitario = Convert.ToDecimal(row("ValorUnitario"))
                End If

                If Not IsDBNull(row("IDPagoTercero")) Then
                    IpObject.IDPagoTercero = Convert.ToInt32(Convert.ToDecimal(row("IDPagoTercero")))
                End If

                ' The Parte's own Id is passed as the OperationId filter for the customs table.
                ' This is the deepest level of the nested load.
                IpObject.InformacionAduanera = GetComplementoByOperationId4(IpObject.Id)
            End If
            Return IpObject
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la informacion aduanera (Parte), {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Returns the customs entries whose OperationId equals the given Parte Id. The result is an
    ''' empty list when the name is empty or no rows match.
    ''' </summary>
    Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_InformacionAduanera)
        Dim Data As New DataTable
        Dim IPList As New List(Of CLS_InformacionAduanera)
        Try
            Dim CLS_MAESTRA As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = CLS_MAESTRA.GetHeaderTableName(BookName4)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim sql As String = String.Format("SELECT * FROM {0} WHERE OperationId = {1}", TableName, OperationId)
                Data = Me.ExecuteDatatable(sql, Nothing, Nothing)
                If Data IsNot Nothing Then
                    If Data.Rows.Count > 0 Then
                        For Each row As DataRow In Data.Rows
                            IPList.Add(MapFullObjectComplementoIP4(row))
                        Next
                    End If
                End If
            End If
            ' Unlike GetComplementsByOperacionId, an empty result here is an empty list, so
            ' callers may iterate it without a null check.
            Return IPList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Has no Try block, so conversion errors reach the caller's handler in MapFullObject3 and come
    ''' back with its customs-data message.
    ''' </summary>
    Private Function MapFullObjectComplementoIP4(ByVal row As DataRow) As CLS_InformacionAduanera
        Dim IpObject As CLS_InformacionAduanera = Nothing
        If row IsNot Nothing Then
            IpObject = New CLS_InformacionAduanera

            If Not IsDBNull(row("Id")) Then
                IpObject.Id = CInt(row("Id"))
            End If
            If Not IsDBNull(row("IDParte")) Then
                ' IDParte is converted from its text form with CInt. Text holding a fraction is
                ' rounded rather than rejected.
                IpObject.IdParte = CInt(row("IDParte").ToString)
            End If

            If Not IsDBNull(row("Fecha")) Then
                ' Fecha is converted straight from the stored value, not from its text as in
                ' MapFullObject, so a DateTime column needs no culture-dependent parsing here.
                IpObject.Fecha = Convert.ToDateTime(row("Fecha"))
            End If

            If Not IsDBNull(row("NumeroPedimento")) Then
                IpObject.Numero = row("NumeroPedimento").ToString
            End If
            If Not IsDBNull(row("Aduana")) Then
                IpObject.Aduana = row("Aduana").ToString
            End If
        End If
        Return IpObject
    End Function

#End Region
End Class
End Namespace
