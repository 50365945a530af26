' Builds T-SQL report scripts as strings for sales and purchases, grouped by party or by product.
' Nothing here opens a connection or runs the text. Each method first picks its table names from
' whether Satellite is 1, using CLS_MAESTRA.GetHeaderTableName or, in the product reports, a
' literal GM or GL name. It then splices column names from the FieldNames objects into fixed SQL
' with String.Format. The caller must bind @Origen, @Tipo, @FechaIni and @FechaFin before running
' the text. The party reports return one result set; the product reports fill table variables in
' order and return several result sets in a fixed sequence.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
    Partial Public Class CLS_gMaestraDAL

#Region " Get Reporte "
        Public Function GetReporteGetVentasCliente_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As String

            Dim sb As StringBuilder
            ' The table names are held as Object and reach the SQL through String.Format, which
            ' writes them with ToString.
            Dim objHeaderName As Object
            Dim MasterTable As CLS_MAESTRA
            Dim objMasterName As Object
            Try
                MasterTable = New CLS_MAESTRA()
                objHeaderName = String.Empty
                objMasterName = String.Empty
                ' Only a Satellite value of exactly 1 takes this branch; 0, negative and any other
                ' value use the else branch.
                If Satellite = 1 Then
                    ' Siempre va a mandar a llamar la tabla de GM (General o Global de Modulo) 
                    ' para generar el nombre de la tabla mas la Url de la Empresa.
                    objHeaderName = MasterTable.GetHeaderTableName(String.Format("[{0}].", String.Empty))
                    ' The second name becomes the joined table, and it is matched to the header on
                    ' the IdgMaestra column.
                    objMasterName = MasterTable.GetHeaderTableName("GM")
                Else
                    ' Siepre Manda a llamar de GL (General o Global) 
                    ' para generar el nombre de la tabla sin ninguna Url
                    objHeaderName = MasterTable.GetHeaderTableName(String.Empty)
                    objMasterName = MasterTable.GetHeaderTableName("GL")
                End If
                ' Every fragment below ends with a line break, so the returned text is one
                ' multi-line statement ready to be run as is.
                sb = New StringBuilder
                sb.AppendLine(String.Format("select "))
                sb.AppendLine(String.Format("    idgMaestra"))
                sb.AppendLine(String.Format("    ,Folio = fol_comprobante"))
                sb.AppendLine(String.Format("    ,Serie = ser_comprobante"))
                sb.AppendLine(String.Format("    ,Cliente = nom_clienteReceptor"))
                sb.AppendLine(String.Format("    ,[UUID] = uid_timbreFiscal"))
                sb.AppendLine(String.Format("    ,Fecha = fec_comprobante"))
                sb.AppendLine(String.Format("    ,Estatus = sta_comprobante"))
                ' Field names are inserted unquoted, so a name holding spaces or reserved words
                ' would have to carry its own brackets.
                sb.AppendLine(String.Format("    ,RFC = {0}", FieldsMaestra.RFCReceptor))
                sb.AppendLine(String.Format("    ,Nombre = {0}", FieldsMaestra.RazonSocialReceptor))
                sb.AppendLine(String.Format("    ,"))
                ' When the rate is above 1 the amount is multiplied by it: Iva 16 at rate 20 gives
                ' 320. At rate 1, 0.5 or null, the CASE falls to ELSE and returns 16 unchanged.
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} * {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Iva))
                sb.AppendLine(String.Format("    as {0}", FieldsComprobante.Iva))
                ' IvaRet, Isr and IEPS are passed through with no rate conversion, unlike Iva,
                ' Subtotal and Total.
                sb.AppendLine(String.Format("    ,IvaRet"))
                sb.AppendLine(String.Format("    ,"))
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} * {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Subtotal))
                sb.AppendLine(String.Format("    as {0}", FieldsComprobante.Subtotal))
                sb.AppendLine(String.Format("    ,Isr"))
                sb.AppendLine(String.Format("    ,"))
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} * {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Total))
                sb.AppendLine(String.Format("    as {0}", FieldsComprobante.Total))
                sb.AppendLine(String.Format("    ,IEPS"))
                sb.AppendLine(String.Format("from {0}", objHeaderName))
                ' Inner join: header rows without a matching master row are dropped.
                sb.AppendLine(String.Format("    inner join {0} on {0}.{1} = {2}.{1}", objMasterName, FieldsComprobante.IdgMaestra, objHeaderName))
                ' Because this sits in the ON clause of an inner join, it removes rows with no
                ' receptor RFC just as a WHERE test would.
                sb.AppendLine(String.Format("    and {0} is not null", FieldsMaestra.RFCReceptor))
                sb.AppendLine(String.Format("where"))
                sb.AppendLine(String.Format("    {0} = @Origen", FieldsMaestra.Origen))
                sb.AppendLine(String.Format("    and {0} = @Tipo", FieldsMaestra.TipoComprobante))
                ' The test is an equality with 0, so rows whose Cancelado is null are excluded as
                ' well as cancelled ones.
                sb.AppendLine(String.Format("    and {0} = 0", FieldsMaestra.Cancelado))
                ' BETWEEN includes both ends. If the column holds times, a @FechaFin at midnight
                ' leaves out the rest of that day.
                sb.AppendLine(String.Format("    and {1}.{0} between @FechaIni and @FechaFin", FieldsMaestra.FechaFacturacion, objHeaderName))
                ' UNION ALL keeps duplicate rows from both branches. The result takes its column
                ' names from the first select, so the _Ext and _Dlls aliases below never appear in
                ' the output.
                sb.AppendLine(String.Format("union all"))
                sb.AppendLine(String.Format("select "))
                sb.AppendLine(String.Format("    idgMaestra"))
                sb.AppendLine(String.Format("    ,Folio = fol_comprobante"))
                sb.AppendLine(String.Format("    ,Serie = ser_comprobante"))
                sb.AppendLine(String.Format("    ,Cliente = nom_clienteReceptor"))
                sb.AppendLine(String.Format("    ,[UUID] = uid_timbreFiscal"))
                sb.AppendLine(String.Format("    ,Fecha = fec_comprobante"))
                sb.AppendLine(String.Format("    ,Estatus = sta_comprobante"))
                sb.AppendLine(String.Format("    ,RFC = {0}", FieldsMaestra.RFCReceptor))
                sb.AppendLine(String.Format("    ,Nombre = {0}", FieldsMaestra.RazonSocialReceptor))
                sb.AppendLine(String.Format("    ,"))
                ' This branch divides instead: Iva 320 at rate 20 gives 16. Rates of 1 or less,
                ' and null, leave the amount unchanged.
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} / {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Iva))
                sb.AppendLine(String.Format("    as {0}_Ext", FieldsComprobante.Iva))
                sb.AppendLine(String.Format("    ,IvaRet"))
                sb.AppendLine(String.Format("    ,"))
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} / {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Subtotal))
                sb.AppendLine(String.Format("    as {0}_Dlls", FieldsComprobante.Subtotal))
                sb.AppendLine(String.Format("    ,Isr"))
                sb.AppendLine(String.Format("    ,"))
                ' Total is multiplied by the rate with no above-1 check. Total 100 at rate 0.5
                ' gives 50, at rate 20 gives 2000, and with a null rate stays 100.
                sb.AppendLine(String.Format("    {1} * isnull({0}, 1)", FieldsMaestra.TipoDeCambio, FieldsComprobante.Total))
                sb.AppendLine(String.Format("    as {0}_Dlls", FieldsComprobante.Total))
                sb.AppendLine(String.Format("    ,IEPS"))
                ' NOLOCK applies only to this branch's header table; reads here take no shared
                ' locks and can see uncommitted rows.
                sb.AppendLine(String.Format("from {0} with (nolock)", objHeaderName))
                sb.AppendLine(String.Format("    inner join {0} on {0}.{1} = {2}.{1}", objMasterName, FieldsComprobante.IdgMaestra, objHeaderName))
                sb.AppendLine(String.Format("    and {0} is not null", FieldsMaestra.RFCReceptor))
                sb.AppendLine(String.Format("where"))
                sb.AppendLine(String.Format("    {0} = @Origen", FieldsMaestra.Origen))
                ' The complement of the first branch's type test. Rows with a null TipoComprobante
                ' fail both = and <>, so they appear in neither branch.
                sb.AppendLine(String.Format("    and {0} <> @Tipo", FieldsMaestra.TipoComprobante))
                sb.AppendLine(String.Format("    and {0} = 0", FieldsMaestra.Cancelado))
                ' The column is not qualified here; the extra objHeaderName argument has no
                ' placeholder and is ignored by String.Format.
                sb.AppendLine(String.Format("    and {0} between @FechaIni and @FechaFin", FieldsMaestra.FechaFacturacion, objHeaderName))
                ' This GROUP BY belongs only to the second select. It collapses identical rows in
                ' that branch, while the first branch keeps its duplicates.
                sb.AppendLine(String.Format("group by"))
                sb.AppendLine(String.Format("    idgMaestra, fol_comprobante, ser_comprobante, nom_clienteReceptor"))
                sb.AppendLine(String.Format("    ,uid_timbreFiscal, fec_comprobante, sta_comprobante"))
                sb.AppendLine(String.Format("    ,{0}, {1}, {2}, {3}, IvaRet, {4}, Isr, {5}, IEPS", FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, FieldsMaestra.TipoDeCambio, FieldsComprobante.Iva, FieldsComprobante.Subtotal, FieldsComprobante.Total))
                ' Every group holds at least one row, so this condition keeps every group.
                sb.AppendLine(String.Format("having count(*) > 0"))
                ' The final ORDER BY sorts the combined output of both branches by date, then
                ' series, then folio.
                sb.AppendLine(String.Format("order by"))
                sb.AppendLine(String.Format("    fec_comprobante"))
                sb.AppendLine(String.Format("    ,ser_comprobante"))
                sb.AppendLine(String.Format("    ,fol_comprobante"))

                Return sb.ToString()
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Builds the purchase counterpart of the sales report. Party columns come from the emisor
        ''' side instead of the receptor side. The amounts are converted the same way, except that
        ''' the second branch's Total uses the same CASE division as Iva and Subtotal.
        ''' </summary>
        Public Function GetReporteGetComprasProveedor_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As String

            Dim sb As StringBuilder
            Dim objHeaderName As Object
            Dim MasterTable As CLS_MAESTRA
            Dim objMasterName As Object
            Try
                MasterTable = New CLS_MAESTRA()
                objHeaderName = String.Empty
                objMasterName = String.Empty
                If Satellite = 1 Then
                    ' Siempre va a mandar a llamar la tabla de GM (General o Global de Modulo) 
                    ' para generar el nombre de la tabla mas la Url de la Empresa.
                    objHeaderName = MasterTable.GetHeaderTableName(String.Format("[{0}].", String.Empty))
                    objMasterName = MasterTable.GetHeaderTableName("GM")
                Else
                    ' Siepre Manda a llamar de GL (General o Global) 
                    ' para generar el nombre de la tabla sin ninguna Url
                    objHeaderName = MasterTable.GetHeaderTableName(String.Empty)
                    objMasterName = MasterTable.GetHeaderTableName("GL")
                End If

                sb = New StringBuilder
                sb.AppendLine(String.Format("select "))
                sb.AppendLine(String.Format("    idgMaestra"))
                sb.AppendLine(String.Format("    ,Folio = fol_comprobante"))
                sb.AppendLine(String.Format("    ,Serie = ser_comprobante"))
                sb.AppendLine(String.Format("    ,Cliente = nom_clienteReceptor"))
                sb.AppendLine(String.Format("    ,[UUID] = uid_timbreFiscal"))
                sb.AppendLine(String.Format("    ,Fecha = fec_comprobante"))
                sb.AppendLine(String.Format("    ,Estatus = sta_comprobante"))
                ' RFC and Nombre are taken from the emisor columns, while the Cliente column still
                ' reads nom_clienteReceptor.
                sb.AppendLine(String.Format("    ,RFC = {0}", FieldsMaestra.RFCEmisor))
                sb.AppendLine(String.Format("    ,Nombre = {0}", FieldsMaestra.RazonSocialEmisor))
                sb.AppendLine(String.Format("    ,"))
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} * {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Iva))
                sb.AppendLine(String.Format("    as {0}", FieldsComprobante.Iva))
                sb.AppendLine(String.Format("    ,IvaRet"))
                sb.AppendLine(String.Format("    ,"))
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} * {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Subtotal))
                sb.AppendLine(String.Format("    as {0}", FieldsComprobante.Subtotal))
                sb.AppendLine(String.Format("    ,Isr"))
                sb.AppendLine(String.Format("    ,"))
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} * {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Total))
                sb.AppendLine(String.Format("    as {0}", FieldsComprobante.Total))
                sb.AppendLine(String.Format("    ,IEPS"))
                sb.AppendLine(String.Format("from {0}", objHeaderName))
                ' Unlike the sales report, the join adds no non-null RFC condition, so documents
                ' lacking an emisor RFC are kept.
                sb.AppendLine(String.Format("    inner join {0} on {0}.{1} = {2}.{1}", objMasterName, FieldsComprobante.IdgMaestra, objHeaderName))
                sb.AppendLine(String.Format("where"))
                ' A single scalar parameter inside IN behaves as an equality test; a
                ' comma-separated string bound to @Origen is compared as one value.
                sb.AppendLine(String.Format("    {0} in (@Origen)", FieldsMaestra.Origen))
                sb.AppendLine(String.Format("    and {0} = @Tipo", FieldsMaestra.TipoComprobante))
                sb.AppendLine(String.Format("    and {0} = 0", FieldsMaestra.Cancelado))
                ' Unqualified date column, so it must exist in only one of the joined tables or
                ' SQL Server reports it as ambiguous.
                sb.AppendLine(String.Format("    and {0} between @FechaIni and @FechaFin", FieldsMaestra.FechaFacturacion, objHeaderName))
                sb.AppendLine(String.Format("union all"))
                sb.AppendLine(String.Format("select "))
                sb.AppendLine(String.Format("    idgMaestra"))
                sb.AppendLine(String.Format("    ,Folio = fol_comprobante"))
                sb.AppendLine(String.Format("    ,Serie = ser_comprobante"))
                sb.AppendLine(String.Format("    ,Cliente = nom_clienteReceptor"))
                sb.AppendLine(String.Format("    ,[UUID] = uid_timbreFiscal"))
                sb.AppendLine(String.Format("    ,Fecha = fec_comprobante"))
                sb.AppendLine(String.Format("    ,Estatus = sta_comprobante"))
                sb.AppendLine(String.Format("    ,RFC = {0}", FieldsMaestra.RFCEmisor))
                sb.AppendLine(String.Format("    ,Nombre = {0}", FieldsMaestra.RazonSocialEmisor))
                sb.AppendLine(String.Format("    ,"))
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} / {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Iva))
                sb.AppendLine(String.Format("    as {0}_Ext", FieldsComprobante.Iva))
                sb.AppendLine(String.Format("    ,IvaRet"))
                sb.AppendLine(String.Format("    ,"))
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} / {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Subtotal))
                sb.AppendLine(String.Format("    as {0}_Dlls", FieldsComprobante.Subtotal))
                sb.AppendLine(String.Format("    ,Isr"))
                sb.AppendLine(String.Format("    ,"))
                ' Total 2000 at rate 20 gives 100; at rate 1 or below, or null, Total stays as
                ' stored.
                sb.AppendLine(String.Format("    case when {0} > 1 then {1} / {0} else {1} end", FieldsMaestra.TipoDeCambio, FieldsComprobante.Total))
                sb.AppendLine(String.Format("    as {0}_Dlls", FieldsComprobante.Total))
                sb.AppendLine(String.Format("    ,IEPS"))
                ' Only this branch reads the header table without locks.
                sb.AppendLine(String.Format("from {0} with (nolock)", objHeaderName))
                sb.AppendLine(String.Format("    inner join {0} on {0}.{1} = {2}.{1}", objMasterName, FieldsComprobante.IdgMaestra, objHeaderName))
                sb.AppendLine(String.Format("where"))
                sb.AppendLine(String.Format("    {0} in (@Origen)", FieldsMaestra.Origen))
                sb.AppendLine(String.Format("    and {0} <> @Tipo", FieldsMaestra.TipoComprobante))
                sb.AppendLine(String.Format("    and {0} = 0", FieldsMaestra.Cancelado))
                sb.AppendLine(String.Format("    and {0} between @FechaIni and @FechaFin", FieldsMaestra.FechaFacturacion, objHeaderName))
                ' The grouping also lists nom_clienteEmisor and nom_clienteReceptor, so rows
                ' differing only in those names stay separate. There is no HAVING here.
                sb.AppendLine(String.Format("group by idgMaestra, fol_comprobante, ser_comprobante, nom_clienteEmisor"))
                sb.AppendLine(String.Format("    ,fec_comprobante, sta_comprobante, uid_timbreFiscal"))
                sb.AppendLine(String.Format("    ,nom_clienteReceptor, {0}, {1}, {2}, {3}, IvaRet, {4}, Isr, {5}, IEPS", FieldsMaestra.RFCEmisor, FieldsMaestra.RazonSocialEmisor, FieldsMaestra.TipoDeCambio, FieldsComprobante.Iva, FieldsComprobante.Subtotal, FieldsComprobante.Total))
                ' The sort applies to the whole union, ordering by date, series and folio.
                sb.AppendLine(String.Format("order by"))
                sb.AppendLine(String.Format("    fec_comprobante"))
                sb.AppendLine(String.Format("    ,ser_comprobante"))
                sb.AppendLine(String.Format("    ,fol_comprobante"))

                Return sb.ToString()
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Returns a batch that declares table variables, fills them in a fixed order and then
        ''' emits four result sets: purchased products, the detail rows, tax rows and payment rows.
        ''' The caller must read the sets in that order.
        ''' </summary>
        Public Function GetReporteGetComprasProducto_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As String

            Dim sb As StringBuilder
            Dim objHeaderName As Object
            Dim MasterTable As CLS_MAESTRA
            Dim objMasterName As Object
            Try
                MasterTable = New CLS_MAESTRA()
                objHeaderName = String.Empty
                objMasterName = String.Empty
                If Satellite = 1 Then
                    ' Siempre va a mandar a llamar la tabla de GM (General o Global de Modulo) 
                    ' para generar el nombre de la tabla mas la Url de la Empresa.
                    objHeaderName = MasterTable.GetHeaderTableName(String.Format("[{0}].", String.Empty))
                    ' Here the master name is the bare literal rather than a value from
                    ' GetHeaderTableName; it is used only as the source table for import
                    ' identifiers.
                    objMasterName = "GM"
                Else
                    ' Siepre Manda a llamar de GL (General o Global) 
                    ' para generar el nombre de la tabla sin ninguna Url
                    objHeaderName = MasterTable.GetHeaderTableName(String.Empty)
                    objMasterName = "GL"
                End If

                sb = New StringBuilder
                ' Table variables live only for the batch, so the whole string must run as one
                ' command for the later selects to see them.
                sb.AppendLine(String.Format("declare @prodserv as table (delm varchar(50))"))
                sb.AppendLine(String.Format("declare @ident_impt_docto_ae as table (ident_impt_docto_ae varchar(40))"))
                ' Collects each distinct product code once. The isnull test drops both null and
                ' empty codes.
                sb.AppendLine(String.Format("insert into @prodserv"))
                sb.AppendLine(String.Format("select distinct"))
                sb.AppendLine(String.Format("    cod_prodserv"))
                sb.AppendLine(String.Format("from pr00"))
                sb.AppendLine(String.Format("where isnull(cod_prodserv, '') <> ''"))
                sb.AppendLine(String.Format("declare @tabla as table "))
                sb.AppendLine(String.Format("(idg_detalle int, ident_impt_docto_ae varchar(40), valr_unitr_docto_ae varchar(255), can_fisic_docto varchar(15), nom_reno_docto varchar(120))"))
                ' Copies every import identifier from the GM or GL table; @tabla is later limited
                ' to these identifiers.
                sb.AppendLine(String.Format("insert into @ident_impt_docto_ae select ident_impt_docto_ae from {0}", objMasterName))
                sb.AppendLine(String.Format("insert into @tabla"))
                sb.AppendLine(String.Format("select"))
                sb.AppendLine(String.Format("    idg_detalle, ident_impt_docto_ae, valr_unitr_docto_ae, can_fisic_docto, nom_reno_docto"))
                sb.AppendLine(String.Format("from tb00"))
                ' Only tb00 rows whose identifier appears in the copied list enter @tabla. Its
                ' idg_detalle values later filter the product rows.
                sb.AppendLine(String.Format("where ident_impt_docto_ae in (select ident_impt_docto_ae from @ident_impt_docto_ae)"))
                ' First result set: products from documents whose type equals @Tipo, with the unit
                ' price from prc_unitr_prodserv.
                sb.AppendLine(String.Format("select delm"))
                sb.AppendLine(String.Format("    ,nom_prodserv"))
                sb.AppendLine(String.Format("    ,cantidad = can_fisic_prodserv"))
                sb.AppendLine(String.Format("    ,prc_unitr_prodserv"))
                sb.AppendLine(String.Format("    ,{0}", FieldsMaestra.RFCEmisor))
                ' Converts the unit price with the rate, defaulting a null rate to 1: price 10 at
                ' rate 18.5 gives 185, and with a null rate stays 10.
                sb.AppendLine(String.Format("    ,prc_unitr_prodserv * isnull({0}, 1) as prc_unitr_mn", FieldsMaestra.TipoDeCambio))
                ' Products join the header on the emisor RFC, so each product row repeats once for
                ' every header row of that emisor.
                sb.AppendLine(String.Format("from @prodserv inner join pr00 on pr00.cod_prodserv = [@prodserv].delm inner join {0} on {0}.{1} = pr00.rfc_emisor", objHeaderName, FieldsMaestra.RFCEmisor))
                sb.AppendLine(String.Format("where {0} = @Origen and {1} = @Tipo", FieldsMaestra.Origen, FieldsMaestra.TipoComprobante))
                ' Two inclusive comparisons, equivalent to BETWEEN on both bounds.
                sb.AppendLine(String.Format("    and {0} >= @FechaIni and {0} <= @FechaFin", FieldsMaestra.FechaFacturacion))
                ' Here a null cancelado counts as not cancelled, unlike the party reports, where a
                ' null Cancelado row is excluded.
                sb.AppendLine(String.Format("    and isnull(cancelado, 0) = 0"))
                ' The IdgMaestra value must appear in @tabla's idg_detalle list and be positive; a
                ' null value fails both tests.
                sb.AppendLine(String.Format("    and {0} in (select idg_detalle from @tabla)", FieldsComprobante.IdgMaestra))
                sb.AppendLine(String.Format("    and isnull({0}, 0) > 0", FieldsComprobante.IdgMaestra))
                ' Comparing with <> also drops null RFCs, because a null comparison is never true.
                sb.AppendLine(String.Format("    and {0} <> ''", FieldsMaestra.RFCEmisor))
                ' UNION ALL appends the other-type rows with duplicates kept. The price column
                ' keeps the first branch's name prc_unitr_prodserv.
                sb.AppendLine(String.Format("union all"))
                sb.AppendLine(String.Format("select delm"))
                sb.AppendLine(String.Format("    ,nom_prodserv"))
                sb.AppendLine(String.Format("    ,cantidad = can_fisic_prodserv"))
                ' For types other than @Tipo the price comes from prc_unitr_servcprofe, converted
                ' the same way below.
                sb.AppendLine(String.Format("    ,prc_unitr_servcprofe"))
                sb.AppendLine(String.Format("    ,{0}", FieldsMaestra.RFCEmisor))
                sb.AppendLine(String.Format("    ,prc_unitr_servcprofe * isnull({0}, 1) as prc_unitr_mn", FieldsMaestra.TipoDeCambio))
                sb.AppendLine(String.Format("from @prodserv inner join pr00 on pr00.cod_prodserv = [@prodserv].delm inner join {0} on {0}.{1} = pr00.rfc_emisor", objHeaderName, FieldsMaestra.RFCEmisor))
                sb.AppendLine(String.Format("where {0} = @Origen and {1} <> @Tipo", FieldsMaestra.Origen, FieldsMaestra.TipoComprobante))
                sb.AppendLine(String.Format("    and {0} >= @FechaIni and {0} <= @FechaFin", FieldsMaestra.FechaFacturacion))
                sb.AppendLine(String.Format("    and isnull(cancelado, 0) = 0"))
                sb.AppendLine(String.Format("    and {0} in (select idg_detalle from @tabla)", FieldsComprobante.IdgMaestra))
                sb.AppendLine(String.Format("    and isnull({0}, 0) > 0", FieldsComprobante.IdgMaestra))
                sb.AppendLine(String.Format("    and {0} <> ''", FieldsMaestra.RFCEmisor))
                ' Second result set: the collected detail rows, sorted by idg_detalle so the
                ' caller can match them by id.
                sb.AppendLine(String.Format("select idg_detalle, valr_unitr_docto_ae, can_fisic_docto from @tabla"))
                sb.AppendLine(String.Format("order by idg_detalle"))
                ' Third result set: tax name, factor type and rate. UNION removes duplicate rows
                ' across both branches.
                sb.AppendLine(String.Format("select nm_impue, tip_factr, ta_impue from tb00"))
                sb.AppendLine(String.Format("union"))
                sb.AppendLine(String.Format("select nm_impue, tip_factr, ta_impue from tb00"))
                sb.AppendLine(String.Format("where ident_impt_docto_ae in (select ident_impt_docto_ae from @tabla)"))
                sb.AppendLine(String.Format("    and tip_factr = 'Tasa'"))
                sb.AppendLine(String.Format("order by nm_impue"))
                ' Fourth result set: grouping by all three selected columns returns each distinct
                ' payment form, type and amount once.
                sb.AppendLine(String.Format("select forma_de_pagoo, tipo_de_pag, monto"))
                sb.AppendLine(String.Format("from tb00 group by forma_de_pagoo, tipo_de_pag, monto"))

                Return sb.ToString()
            Catch ex As Exception
                Throw ex
            End Try

        End Function
        Public Function GetReporteGetVentasProducto_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames) As String

            Dim sb As StringBuilder
            Dim objHeaderName As Object
            Dim MasterTable As CLS_MAESTRA
            Dim objMasterName As Object
            Try
                MasterTable = New CLS_MAESTRA()
                objHeaderName = String.Empty
                objMasterName = String.Empty
                If Satellite = 1 Then
                    ' Siempre va a mandar a llamar la tabla de GM (General o Global de Modulo) 
                    ' para generar el nombre de la tabla mas la Url de la Empresa.
                    objHeaderName = MasterTable.GetHeaderTableName(String.Format("[{0}].", String.Empty))
                    ' The literal name is the table that ter_prodserv_reno values are read from.
                    objMasterName = "GM"
                Else
                    ' Siepre Manda a llamar de GL (General o Global) 
                    ' para generar el nombre de la tabla sin ninguna Url
                    objHeaderName = MasterTable.GetHeaderTableName(String.Empty)
                    objMasterName = "GL"
                End If

                sb = New StringBuilder
                ' The column is declared as reglones, and the later join refers to it by that
                ' exact name.
                sb.AppendLine(String.Format("declare @renglones table (reglones int)"))
                sb.AppendLine(String.Format("declare @ident_impt_docto_ae table (ident_impt_docto_ae varchar(40))"))
                sb.AppendLine(String.Format("declare @prodserv table (delm varchar(50))"))
                sb.AppendLine(String.Format("declare @tabla as table "))
                sb.AppendLine(String.Format("(idg_detalle int, ident_impt_docto_ae varchar(40), valr_unitr_docto_ae varchar(255), can_fisic_docto varchar(15), nom_reno_docto varchar(120))"))
                sb.AppendLine(String.Format("insert into @renglones"))
                ' Loads every row identifier from the GM or GL table with no filter; the joins
                ' below use it as a membership list.
                sb.AppendLine(String.Format("select ter_prodserv_reno as reglon from {0}", objMasterName))
                sb.AppendLine(String.Format("insert into @tabla (idg_detalle, ident_impt_docto_ae, valr_unitr_docto_ae, can_fisic_docto, nom_reno_docto)"))
                sb.AppendLine(String.Format("select idg_detalle, ident_impt_docto_ae, valr_unitr_docto_ae, can_fisic_docto, nom_reno_docto"))
                ' Detail rows enter @tabla only if their import identifier matches a header row
                ' whose exchange rate is not null.
                sb.AppendLine(String.Format("from baef00"))
                sb.AppendLine(String.Format("    inner join {1} on {1}.ident_impt_docto_ae = baef00.ident_impt_docto_ae and {0} is not null", FieldsMaestra.TipoDeCambio, objHeaderName))
                ' Maps the currency flag to a label: '1' gives Moneda Nacional and '2' gives
                ' Moneda Extranjera. Any other value, including null, yields null because the CASE
                ' has no ELSE.
                sb.AppendLine(String.Format("select cod_model_prodserv, tipo = case when mode_idnco = '1' then 'Moneda Nacional' when mode_idnco = '2' then 'Moneda Extranjera' end"))
                sb.AppendLine(String.Format("from {0} inner join @renglones on ter_prodserv_reno = [@renglones].reglones", objHeaderName))
                ' A header row repeats once for each matching @renglones row and each matching
                ' @tabla row.
                sb.AppendLine(String.Format("    inner join @tabla on [@tabla].idg_detalle = ter_prodserv_reno"))
                sb.AppendLine(String.Format("where {0} = @Origen and {1} = @Tipo and {2} = 0", FieldsMaestra.Origen, FieldsMaestra.TipoComprobante, FieldsMaestra.Cancelado))
                ' This result set filters by both date bounds.
                sb.AppendLine(String.Format("    and {0} >= @FechaIni and {0} <= @FechaFin", FieldsMaestra.FechaFacturacion))
                ' From here on the batch changes @tabla. The first result set has already been
                ' emitted, so only later statements see the change.
                sb.AppendLine(String.Format("delete from @tabla where can_fisic_docto is null"))
                ' Runs after the delete, so the rows added here are kept even when can_fisic_docto
                ' is null. The value is multiplied by the rate or by 1: 100 at rate 20 gives 2000,
                ' and with a null rate stays 100.
                sb.AppendLine(String.Format("insert into @tabla select idg_detalle, ident_impt_docto_ae, valr_unitr_docto_ae * isnull({0}, 1), can_fisic_docto, nom_reno_docto from {1}", FieldsMaestra.TipoDeCambio, objHeaderName))
                ' Second result set: the same model listing for types other than @Tipo, joined
                ' against @tabla as modified above.
                sb.AppendLine(String.Format("select cod_model_prodserv, tipo = case when mode_idnco = '1' then 'Moneda Nacional' when mode_idnco = '2' then 'Moneda Extranjera' end"))
                sb.AppendLine(String.Format("from {0} inner join @renglones on ter_prodserv_reno = [@renglones].reglones", objHeaderName))
                sb.AppendLine(String.Format("    inner join @tabla on [@tabla].idg_detalle = ter_prodserv_reno"))
                sb.AppendLine(String.Format("where {0} = @Origen and {1} <> @Tipo and {2} = 0", FieldsMaestra.Origen, FieldsMaestra.TipoComprobante, FieldsMaestra.Cancelado))
                ' This result set filters by both date bounds.
                sb.AppendLine(String.Format("    and {0} >= @FechaIni and {0} <= @FechaFin", FieldsMaestra.FechaFacturacion))
                ' Third result set: every identifier loaded from the GM or GL table, in no set
                ' order.
                sb.AppendLine(String.Format("select * from @renglones"))
                ' Fourth result set: distinct tax rows, with the second branch limited to
                ' identifiers in the current @tabla and to exempt factors.
                sb.AppendLine(String.Format("select nm_impue, tip_factr, ta_impue from tb00"))
                sb.AppendLine(String.Format("union"))
                sb.AppendLine(String.Format("select nm_impue, tip_factr, ta_impue from tb00"))
                sb.AppendLine(String.Format("where ident_impt_docto_ae in (select ident_impt_docto_ae from @tabla)"))
                sb.AppendLine(String.Format("    and tip_factr = 'Exento'"))
                ' Ordering by rate rather than by name, unlike the purchase-product report.
                sb.AppendLine(String.Format("order by ta_impue"))
                ' Fifth result set: each distinct combination of payment form, type and amount.
                sb.AppendLine(String.Format("select forma_de_pagoo, tipo_de_pag, monto"))
                sb.AppendLine(String.Format("from tb00 group by forma_de_pagoo, tipo_de_pag, monto"))

                Return sb.ToString()
            Catch ex As Exception
                Throw ex
            End Try

        End Function
#End Region

    End Class


End Namespace
