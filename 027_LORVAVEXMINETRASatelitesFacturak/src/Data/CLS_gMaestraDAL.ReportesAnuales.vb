' Generates the SQL Server stored procedures behind the duplicate-invoice report and the annual
' sales and purchase reports over the master invoice table. Each public method first resolves
' table names for the given satellite, using CLS_MAESTRA.GetHeaderTableName and the class's prefix
' fields. It then writes T-SQL into a StringBuilder, taking column names from the FieldNames
' structures. The duplicate report returns its CREATE PROCEDURE text to the caller, while the two
' annual methods run theirs immediately on ConnectionString and return a cost-center table name.
' ExisteColumna checks the comprobante table for a GrupoCFDI column, and the annual scripts use
' the answer to label their header comment.
Imports MinetraDAL
Imports MinetraEntity
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
Partial Public Class CLS_gMaestraDAL

    ''' <summary>Nothing sets it: ExisteColumna queries through ConnectionString, the database the procedures are created in.</summary>
    Private oConn As String
    Private _Numero As Integer

    ''' <summary>
    ''' Returns the text of a CREATE PROCEDURE for spgReportesGetFacturasDuplicadas without
    ''' executing it, so the caller must run it. The procedure yields two result sets: first a
    ''' grouped list of duplicates split into issued and received, then a row-level detail of every
    ''' repeated invoice.
    ''' </summary>
    Public Function GetReporteGetFacturasDuplicadas(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames) As String
        Try
            Dim maestra As New CLS_MAESTRA
            Dim tableMaestra As Object = String.Empty

            ' The Satellite value is compared against the minetra member of MinetraSatellites to
            ' choose which form of the header-table naming call is made.
            If Satellite = MinetraEnum.MinetraSatellites.minetra Then
                tableMaestra = maestra.GetHeaderTableName(String.Format("{0}", _PrefixTable))
            Else
                tableMaestra = maestra.GetHeaderTableName(_PrefixTable)
            End If

            Dim strSQL As New StringBuilder


            ' String.Format is applied even to literal lines, so any brace added to a literal must
            ' be doubled or building the script throws a FormatException.
            strSQL.AppendLine(String.Format("CREATE PROCEDURE [dbo].[spgReportesGetFacturasDuplicadas]"))
            strSQL.AppendLine(String.Format("AS"))
            ' First branch: issued invoices (Origen = 'GENERADA'), identified by the receiver's
            ' RFC and name.
            strSQL.AppendLine(String.Format("SELECT [{0}] AS [Versión],", FieldsMaestra.VersionCFDI))
            strSQL.AppendLine(String.Format("   [{0}] AS [RFC],", FieldsMaestra.RFCReceptor))
            strSQL.AppendLine(String.Format("   'Sin Lugar' AS [Lugar],"))
            strSQL.AppendLine(String.Format("   'Sin Grupo Fiscal' AS [Grupo Fiscal],"))
            strSQL.AppendLine(String.Format("   [{0}] AS [Razón Social],", FieldsMaestra.RazonSocialReceptor))
            ' Importe takes MAX of Total because Total is not in the GROUP BY; rows in one group
            ' may differ in Total, and only the largest is shown.
            strSQL.AppendLine(String.Format("   MAX([{0}]) AS [Importe],", FieldsMaestra.Total))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.FechaTimbrado))
            ' Cliente joins RFC, Folio, Serie and the max Total with ' - '. Folio and Serie are
            ' cast to nvarchar(200) so '+' concatenates instead of adding numbers. Under default
            ' settings a NULL in any part makes the whole value NULL.
            strSQL.AppendLine(String.Format("   [{0}]", FieldsMaestra.RFCReceptor))
            strSQL.AppendLine(String.Format("   + ' - ' + CAST([{0}] AS nvarchar(200))", FieldsMaestra.Folio))
            strSQL.AppendLine(String.Format("   + ' - ' + CAST([{0}] AS nvarchar(200))", FieldsMaestra.Serie))
            strSQL.AppendLine(String.Format("   + ' - ' + CAST(MAX([{0}]) AS nvarchar(200)) AS [Cliente],", FieldsMaestra.Total))
            strSQL.AppendLine(String.Format("   'EMITIDA' AS [Tipo], 'Vigente' AS [CFDI]"))
            strSQL.AppendLine(String.Format("FROM [{0}]", tableMaestra))
            ' Only non-cancelled rows count; the string 'False' is implicitly converted when
            ' Cancelado is a bit column.
            strSQL.AppendLine(String.Format("WHERE [{0}] = 'GENERADA'", FieldsMaestra.Origen))
            strSQL.AppendLine(String.Format("   AND [{0}] = 'False'", FieldsMaestra.Cancelado))
            strSQL.AppendLine(String.Format("GROUP BY"))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.VersionCFDI))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.RFCReceptor))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.RazonSocialReceptor))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Folio))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Serie))
            strSQL.AppendLine(String.Format("   [{0}]", FieldsMaestra.FechaTimbrado))
            ' Keeps only combinations of version, RFC, name, folio, serie and stamp date that
            ' occur at least twice. For example, two identical non-cancelled rows give one output
            ' row, and a single row gives none.
            strSQL.AppendLine(String.Format("HAVING COUNT(*) > 1"))
            ' UNION ALL takes its column names from the first SELECT, so the received rows'
            ' concatenation appears under Cliente, not Proveedor. Both branches must keep the same
            ' column count and order.
            strSQL.AppendLine(String.Format("UNION ALL"))
            strSQL.AppendLine(String.Format("SELECT [{0}] AS [Versión],", FieldsMaestra.VersionCFDI))
            strSQL.AppendLine(String.Format("   [{0}] AS [RFC],", FieldsMaestra.RFCEmisor))
            strSQL.AppendLine(String.Format("   'Sin Lugar' AS [Lugar],"))
            strSQL.AppendLine(String.Format("   'Sin Grupo Fiscal' AS [Grupo Fiscal],"))
            strSQL.AppendLine(String.Format("   [{0}] AS [Razón Social],", FieldsMaestra.RazonSocialEmisor))
            strSQL.AppendLine(String.Format("   MAX([{0}]) AS [Importe],", FieldsMaestra.Total))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.FechaTimbrado))
            strSQL.AppendLine(String.Format("   [{0}]", FieldsMaestra.RFCEmisor))
            strSQL.AppendLine(String.Format("   + ' - ' + CAST([{0}] AS nvarchar(200))", FieldsMaestra.Folio))
            strSQL.AppendLine(String.Format("   + ' - ' + CAST([{0}] AS nvarchar(200))", FieldsMaestra.Serie))
            strSQL.AppendLine(String.Format("   + ' - ' + CAST(MAX([{0}]) AS nvarchar(200)) AS [Proveedor],", FieldsMaestra.Total))
            strSQL.AppendLine(String.Format("   'RECIBIDA' AS [Tipo], 'Vigente' AS [CFDI]"))
            strSQL.AppendLine(String.Format("FROM [{0}]", tableMaestra))
            ' The received side takes every Origen other than 'GENERADA'. Rows whose Origen is
            ' NULL fail both this test and the equality test above, so they appear in neither
            ' branch.
            strSQL.AppendLine(String.Format("WHERE [{0}] <> 'GENERADA'", FieldsMaestra.Origen))
            strSQL.AppendLine(String.Format("   AND [{0}] = 'False'", FieldsMaestra.Cancelado))
            strSQL.AppendLine(String.Format("GROUP BY "))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.VersionCFDI))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.RFCEmisor))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.RazonSocialEmisor))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Folio))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Serie))
            strSQL.AppendLine(String.Format("   [{0}] ", FieldsMaestra.FechaTimbrado))
            strSQL.AppendLine(String.Format("HAVING COUNT(*) > 1 "))
            ' This ORDER BY sorts the whole union, using the first SELECT's aliases Tipo and RFC.
            strSQL.AppendLine(String.Format("ORDER BY [Tipo], [RFC]"))
            ' The leading semicolon ends the previous SELECT, which T-SQL requires before a WITH
            ' clause. The CTE query becomes a second statement in the same procedure body and
            ' returns a second result set.
            strSQL.AppendLine(String.Format(";WITH [Detalle] AS ("))
            strSQL.AppendLine(String.Format("   SELECT"))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.Origen))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.RFCEmisor))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.RazonSocialEmisor))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.RFCReceptor))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.RazonSocialReceptor))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.uuid))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.VersionCFDI))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.Serie))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.Folio))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.Subtotal))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.Descuento))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.Iva))
            strSQL.AppendLine(String.Format("      [{0}] AS [Total],", FieldsMaestra.Total))
            strSQL.AppendLine(String.Format("      [{0}],", FieldsMaestra.Cancelado))
            strSQL.AppendLine(String.Format("      [{0}]", FieldsMaestra.FechaTimbrado))
            ' Repeticiones counts, for each row, how many rows share EmisorRFC, ReceptorRFC,
            ' Serie, Folio and Total. Unlike the grouped part, it ignores Origen, Cancelado and
            ' the stamp date. Example: three rows with the same emisor, receptor, serie, folio and
            ' total each get 3.
            strSQL.AppendLine(String.Format("      , COUNT(*) OVER (PARTITION BY"))
            ' The partition and the filter below use fixed column names, so the header table must
            ' have EmisorRFC, ReceptorRFC, Serie, Folio, Total and TipoComprobante columns
            ' whatever names FieldsMaestra holds.
            strSQL.AppendLine(String.Format("         [EmisorRFC], [ReceptorRFC],"))
            strSQL.AppendLine(String.Format("         [Serie], [Folio],"))
            strSQL.AppendLine(String.Format("         [Total]) AS [Repeticiones]"))
            strSQL.AppendLine(String.Format("   FROM [{0}]", tableMaestra))
            strSQL.AppendLine(String.Format("   WHERE"))
            strSQL.AppendLine(String.Format("      [TipoComprobante] IN ('I','E')"))
            strSQL.AppendLine(String.Format("      AND [EmisorRFC] IS NOT NULL"))
            strSQL.AppendLine(String.Format("      AND [ReceptorRFC] IS NOT NULL"))
            strSQL.AppendLine(String.Format("      AND [{0}] IS NOT NULL", FieldsMaestra.FechaTimbrado))
            strSQL.AppendLine(String.Format(")"))
            strSQL.AppendLine(String.Format("SELECT"))
            strSQL.AppendLine(String.Format("   [Repeticiones] AS [Veces],"))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Origen))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.RFCEmisor))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.RazonSocialEmisor))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.RFCReceptor))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.RazonSocialReceptor))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.uuid))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.VersionCFDI))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Serie))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Folio))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Subtotal))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Descuento))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Iva))
            strSQL.AppendLine(String.Format("   [Total],"))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.Cancelado))
            strSQL.AppendLine(String.Format("   [{0}],", FieldsMaestra.FechaTimbrado))
            strSQL.AppendLine(String.Format("   'Duplicada' AS [Estado]"))
            strSQL.AppendLine(String.Format("FROM [Detalle]"))
            ' Each repeated row is listed individually, so a triplicate shows three rows, each
            ' with Veces 3 and Estado 'Duplicada'.
            strSQL.AppendLine(String.Format("WHERE [Repeticiones] > 1"))
            ' Sorting by emisor, date, serie, folio and total places the members of a duplicate
            ' set next to each other only when they also share a stamp date.
            strSQL.AppendLine(String.Format("ORDER BY [{0}], [{1}],", FieldsMaestra.RFCEmisor, FieldsMaestra.FechaTimbrado))
            strSQL.AppendLine(String.Format("   [Serie],"))
            strSQL.AppendLine(String.Format("   [Folio],"))
            strSQL.AppendLine(String.Format("   [Total]"))
            strSQL.AppendLine(String.Format(""))

            Return strSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GerReporteVentasAnualScript(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames) As String
        Try
            Dim maestra As New CLS_MAESTRA
            Dim tableMaestra As Object = String.Empty
            Dim tableComprobante As String = String.Empty
            Dim tableRelComprobante As Object = String.Empty
            Dim tableRelMaestra As String = String.Empty
            Dim tableCentroCostos As String = String.Empty

            ' The minetra satellite uses fixed base names. Other satellites use the class's prefix
            ' fields, passing the rel tables through GetHeaderTableName and using the comprobante
            ' and cost-center names as they are.
            If Satellite = MinetraEnum.MinetraSatellites.minetra Then
                tableMaestra = maestra.GetHeaderTableName(String.Format("{0}", _PrefixTable))
                tableComprobante = "Comprobante"
                tableRelComprobante = maestra.GetHeaderTableName("rel_Comprobante")
                tableRelMaestra = maestra.GetHeaderTableName("rel_Maestra")
                tableCentroCostos = "Comp_FReporte_CentroCostos"
            Else
                tableMaestra = maestra.GetHeaderTableName(_PrefixTable)
                tableComprobante = _PrefixComprobante
                tableRelComprobante = maestra.GetHeaderTableName(_PrefixRelComprobante)
                tableRelMaestra = maestra.GetHeaderTableName(_PrefixRelMaestra)
                tableCentroCostos = _PrefixReporte_CentroCostos
            End If

            Dim groupCFDI As String = String.Empty
            ' groupCFDI only labels the first SQL comment line; the SELECT is the same whether or
            ' not GrupoCFDI exists. ExisteColumna receives the comprobante table name without a
            ' schema.
            If Not ExisteColumna(tableComprobante) Then
                groupCFDI = "Sin Grupo"
            Else
                groupCFDI = "GrupoCFDI"
            End If

            Dim strSQL As New StringBuilder
            ' Only comment lines come before CREATE PROCEDURE, which SQL Server requires to be the
            ' first statement of its batch. Putting any real statement here would make execution
            ' fail.
            strSQL.AppendLine(String.Format("-- {0} [{1}]", groupCFDI, tableComprobante))
            strSQL.AppendLine("-- Reporte anual")
            strSQL.AppendLine("--")
            strSQL.AppendLine("")
            strSQL.AppendLine("CREATE PROCEDURE")
            strSQL.AppendLine("   [dbo].[spgReportesGetVentasAnualesReportAddIn]")
            ' The procedure has no year filter: @MONTH = 3 returns March rows from every year
            ' present, and a value outside 1 to 12 returns no rows.
            strSQL.AppendLine("@MONTH int")
            strSQL.AppendLine("AS")
            strSQL.AppendLine(String.Format("-- [{0}]", tableRelMaestra))
            strSQL.AppendLine("SELECT")
            ' Fecha falls back to FechaFacturacion when the stamp date is NULL, matching the month
            ' filter below. Año and Mes use the stamp date alone, so they are NULL for such rows.
            strSQL.AppendLine(String.Format("   COALESCE([{0}], [{1}]) AS [Fecha],", FieldMaestra.FechaTimbrado, FieldMaestra.FechaFacturacion))
            strSQL.AppendLine("   YEAR([FechaTimbrado]) AS [Año],")
            strSQL.AppendLine(String.Format("   CASE MONTH([{0}])", FieldMaestra.FechaTimbrado))
            strSQL.AppendLine("      WHEN 1 THEN 'Enero'")
            strSQL.AppendLine("      WHEN 2 THEN 'Febrero'")
            strSQL.AppendLine("      WHEN 3 THEN 'Marzo'")
            strSQL.AppendLine("      WHEN 4 THEN 'Abril'")
            strSQL.AppendLine("      WHEN 5 THEN 'Mayo'")
            strSQL.AppendLine("      WHEN 6 THEN 'Junio'")
            strSQL.AppendLine("      WHEN 7 THEN 'Julio'")
            strSQL.AppendLine("      WHEN 8 THEN 'Agosto'")
            strSQL.AppendLine("      WHEN 9 THEN 'Septiembre'")
            strSQL.AppendLine("      WHEN 10 THEN 'Octubre'")
            strSQL.AppendLine("      WHEN 11 THEN 'Noviembre'")
            strSQL.AppendLine("      WHEN 12 THEN 'Diciembre'")
            strSQL.AppendLine("   END AS [Mes],")
            strSQL.AppendLine("   -- Mes de facturación")
            strSQL.AppendLine(String.Format("   CASE MONTH([{0}])", FieldMaestra.FechaFacturacion))
            strSQL.AppendLine("      WHEN 1 THEN 'Enero'")
            strSQL.AppendLine("      WHEN 2 THEN 'Febrero'")
            strSQL.AppendLine("      WHEN 3 THEN 'Marzo'")
            strSQL.AppendLine("      WHEN 4 THEN 'Abril'")
            strSQL.AppendLine("      WHEN 5 THEN 'Mayo'")
            strSQL.AppendLine("      WHEN 6 THEN 'Junio'")
            strSQL.AppendLine("      WHEN 7 THEN 'Julio'")
            strSQL.AppendLine("      WHEN 8 THEN 'Agosto'")
            strSQL.AppendLine("      WHEN 9 THEN 'Septiembre'")
            strSQL.AppendLine("      WHEN 10 THEN 'Octubre'")
            strSQL.AppendLine("      WHEN 11 THEN 'Noviembre'")
            strSQL.AppendLine("      WHEN 12 THEN 'Diciembre'")
            strSQL.AppendLine("   END AS [MesFacturacion],")
            strSQL.AppendLine("   [ReceptorRFC] AS [RFC], [ReceptorRazonSocial] AS [RazonSocial],")
            ' Each amount is converted and signed per row, then summed: a NULL TipoDeCambio counts
            ' as 1 and type E rows are negated. Example: Iva 10.555 at rate 17.5 gives 184.7125,
            ' rounded to 184.71; an E row of 50 with no rate gives -50. The sum, 134.71, is
            ' truncated to 2 decimals by ROUND's third argument, cast to numeric(24,2), and a NULL
            ' sum becomes 0.
            strSQL.AppendLine(String.Format("   ISNULL(CAST(ROUND(SUM(ROUND(COALESCE([{0}], 1) * CASE [{1}] WHEN 'E' THEN -1 ELSE 1 END * [{2}], 2)), 2, 1)", FieldMaestra.TipoDeCambio, FieldMaestra.TipoComprobante, FieldComprobante.Iva))
            strSQL.AppendLine(String.Format("   AS numeric(24, 2)), 0) AS [{0}],", FieldComprobante.Iva))
            strSQL.AppendLine("   -- Subtotal")
            strSQL.AppendLine(String.Format("   ISNULL(CAST(ROUND(SUM(ROUND(COALESCE([{0}], 1) * CASE [{1}] WHEN 'E' THEN -1 ELSE 1 END * [{2}], 2)), 2, 1)", FieldMaestra.TipoDeCambio, FieldMaestra.TipoComprobante, FieldComprobante.Subtotal))
            strSQL.AppendLine(String.Format("   AS numeric(24, 2)), 0) AS [{0}],", FieldComprobante.Subtotal))
            strSQL.AppendLine("   -- Total")
            strSQL.AppendLine(String.Format("   ISNULL(CAST(ROUND(SUM(ROUND(COALESCE([{0}], 1) * CASE [{1}] WHEN 'E' THEN -1 ELSE 1 END * [{2}], 2)), 2, 1)", FieldMaestra.TipoDeCambio, FieldMaestra.TipoComprobante, FieldComprobante.Total))
            strSQL.AppendLine(String.Format("   AS numeric(24, 2)), 0) AS [{0}]", FieldComprobante.Total))
            strSQL.AppendLine("FROM")
            strSQL.AppendLine(String.Format("   [{0}]", tableMaestra))
            ' The LEFT JOIN keeps headers that have no rel_Comprobante row. Their amounts are
            ' NULL, which SUM ignores, and a group made only of such rows gives 0 through ISNULL.
            ' A header with several rel rows adds each one to the sum.
            strSQL.AppendLine(String.Format("   LEFT JOIN [{0}] ON [{0}].[{1}] = [{2}]", tableRelComprobante, FieldComprobante.IdgMaestra, FieldMaestra.ID))
            ' This procedure takes Origen 'RECIBIDA' and groups by the receiver's RFC and name,
            ' while the purchases procedure below takes 'GENERADA' and groups by the emisor.
            strSQL.AppendLine(String.Format("WHERE [{0}] = 'RECIBIDA'", FieldMaestra.Origen))
            strSQL.AppendLine(String.Format("   AND [{0}] = 'False'", FieldMaestra.Cancelado))
            strSQL.AppendLine(String.Format("   AND [{0}] IS NOT NULL AND [{1}] IS NOT NULL", FieldMaestra.Año, FieldMaestra.ID))
            strSQL.AppendLine("   AND [TipoComprobante] IN ('I','E')")
            ' The month test uses the same COALESCE as Fecha, so a row with no stamp date is
            ' placed by its invoicing month.
            strSQL.AppendLine("   AND MONTH(COALESCE([FechaTimbrado], [FechaFacturacion])) = @MONTH")
            ' Grouping includes both full dates, so only rows with the same receiver and identical
            ' timestamps are summed together, such as the several rel rows joined to one header.
            strSQL.AppendLine("GROUP BY")
            strSQL.AppendLine("   [ReceptorRFC],")
            strSQL.AppendLine("   [ReceptorRazonSocial],")
            strSQL.AppendLine("   [FechaTimbrado],")
            strSQL.AppendLine("   [FechaFacturacion]")
            strSQL.AppendLine("ORDER BY")
            strSQL.AppendLine("   [RFC], [RazonSocial]")
            strSQL.AppendLine("")
            ' The procedure is created immediately on ConnectionString. If a procedure with that
            ' name already exists, SQL Server rejects CREATE and the error propagates to the
            ' caller.
            SqlHelper.ExecuteNonQuery(strSQL.ToString, Me.ConnectionString)
            ' The returned cost-center table name is not referenced in the generated SQL; it only
            ' reflects the branch chosen above.
            Return tableCentroCostos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GerReporteComprasAnualScript(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames) As String
        Try
            Dim maestra As New CLS_MAESTRA
            Dim tableMaestra As Object = String.Empty
            Dim tableComprobante As String = String.Empty
            Dim tableRelComprobante As Object = String.Empty
            Dim tableRelMaestra As String = String.Empty
            Dim tableCentroCostos As String = String.Empty

            If Satellite = MinetraEnum.MinetraSatellites.minetra Then
                tableMaestra = maestra.GetHeaderTableName(String.Format("{0}", _PrefixTable))
                tableComprobante = "Comprobante"
                tableRelComprobante = maestra.GetHeaderTableName("rel_Comprobante")
                tableRelMaestra = maestra.GetHeaderTableName("rel_Maestra")
                tableCentroCostos = "Comp_FReporte_CentroCostos"
            Else
                tableMaestra = maestra.GetHeaderTableName(_PrefixTable)
                tableComprobante = _PrefixComprobante
                tableRelComprobante = maestra.GetHeaderTableName(_PrefixRelComprobante)
                tableRelMaestra = maestra.GetHeaderTableName(_PrefixRelMaestra)
                tableCentroCostos = _PrefixReporte_CentroCostos
            End If

            Dim groupCFDI As String = String.Empty
            If Not ExisteColumna(tableComprobante) Then
                groupCFDI = "Sin Grupo"
            Else
                groupCFDI = "GrupoCFDI"
            End If

            Dim strSQL As New StringBuilder
            strSQL.AppendLine(String.Format("-- {0} [{1}]", groupCFDI, tableComprobante))
            strSQL.AppendLine("-- Reporte anual")
            strSQL.AppendLine("--")
            strSQL.AppendLine("")
            strSQL.AppendLine("CREATE PROCEDURE")
            strSQL.AppendLine("   [dbo].[spgReportesGetComprasAnualesReportAddIn]")
            strSQL.AppendLine("   -- Comprobantes recibidos")
            strSQL.AppendLine("@MONTH int")
            strSQL.AppendLine("AS")
            strSQL.AppendLine(String.Format("-- Relación [{0}]", tableRelMaestra))
            strSQL.AppendLine("SELECT")
            ' Unlike the sales procedure, Fecha, Año and the month filter all use only
            ' FechaTimbrado, with no fallback to the invoicing date.
            strSQL.AppendLine("   [FechaTimbrado] AS [Fecha], YEAR([FechaTimbrado]) AS [Año],")
            strSQL.AppendLine(String.Format("   CASE MONTH([{0}])", FieldMaestra.FechaTimbrado))
            strSQL.AppendLine("      WHEN 1 THEN 'Enero'")
            strSQL.AppendLine("      WHEN 2 THEN 'Febrero'")
            strSQL.AppendLine("      WHEN 3 THEN 'Marzo'")
            strSQL.AppendLine("      WHEN 4 THEN 'Abril'")
            strSQL.AppendLine("      WHEN 5 THEN 'Mayo'")
            strSQL.AppendLine("      WHEN 6 THEN 'Junio'")
            strSQL.AppendLine("      WHEN 7 THEN 'Julio'")
            strSQL.AppendLine("      WHEN 8 THEN 'Agosto'")
            strSQL.AppendLine("      WHEN 9 THEN 'Septiembre'")
            strSQL.AppendLine("      WHEN 10 THEN 'Octubre'")
            strSQL.AppendLine("      WHEN 11 THEN 'Noviembre'")
            strSQL.AppendLine("      WHEN 12 THEN 'Diciembre'")
            strSQL.AppendLine("   END AS [Mes],")
            strSQL.AppendLine("   -- Mes de facturación")
            strSQL.AppendLine(String.Format("   CASE MONTH([{0}])", FieldMaestra.FechaFacturacion))
            strSQL.AppendLine("      WHEN 1 THEN 'Enero'")
            strSQL.AppendLine("      WHEN 2 THEN 'Febrero'")
            strSQL.AppendLine("      WHEN 3 THEN 'Marzo'")
            strSQL.AppendLine("      WHEN 4 THEN 'Abril'")
            strSQL.AppendLine("      WHEN 5 THEN 'Mayo'")
            strSQL.AppendLine("      WHEN 6 THEN 'Junio'")
            strSQL.AppendLine("      WHEN 7 THEN 'Julio'")
            strSQL.AppendLine("      WHEN 8 THEN 'Agosto'")
            strSQL.AppendLine("      WHEN 9 THEN 'Septiembre'")
            strSQL.AppendLine("      WHEN 10 THEN 'Octubre'")
            strSQL.AppendLine("      WHEN 11 THEN 'Noviembre'")
            strSQL.AppendLine("      WHEN 12 THEN 'Diciembre'")
            strSQL.AppendLine("   END AS [MesFacturacion],")
            strSQL.AppendLine("   [EmisorRFC] AS [RFC], [EmisorRazonSocial] AS [RazonSocial],")
            strSQL.AppendLine(String.Format("   ISNULL(CAST(ROUND(SUM(ROUND(COALESCE([{0}], 1) * CASE [{1}] WHEN 'E' THEN -1 ELSE 1 END * [{2}], 2)), 2, 1)", FieldMaestra.TipoDeCambio, FieldMaestra.TipoComprobante, FieldComprobante.Iva))
            strSQL.AppendLine(String.Format("   AS numeric(24, 2)), 0) AS [{0}],", FieldComprobante.Iva))
            strSQL.AppendLine("   -- Subtotal")
            strSQL.AppendLine(String.Format("   ISNULL(CAST(ROUND(SUM(ROUND(COALESCE([{0}], 1) * CASE [{1}] WHEN 'E' THEN -1 ELSE 1 END * [{2}], 2)), 2, 1)", FieldMaestra.TipoDeCambio, FieldMaestra.TipoComprobante, FieldComprobante.Subtotal))
            strSQL.AppendLine(String.Format("   AS numeric(24, 2)), 0) AS [{0}],", FieldComprobante.Subtotal))
            strSQL.AppendLine("   -- Total")
            strSQL.AppendLine(String.Format("   ISNULL(CAST(ROUND(SUM(ROUND(COALESCE([{0}], 1) * CASE [{1}] WHEN 'E' THEN -1 ELSE 1 END * [{2}], 2)), 2, 1)", FieldMaestra.TipoDeCambio, FieldMaestra.TipoComprobante, FieldComprobante.Total))
            strSQL.AppendLine(String.Format("   AS numeric(24, 2)), 0) AS [{0}]", FieldComprobante.Total))
            strSQL.AppendLine("FROM")
            strSQL.AppendLine(String.Format("   [{0}]", tableMaestra))
            strSQL.AppendLine(String.Format("   LEFT JOIN [{0}] ON [{0}].[{1}] = [{2}]", tableRelComprobante, FieldComprobante.IdgMaestra, FieldMaestra.ID))
            ' Here Origen must be 'GENERADA'; the cancellation, year, ID and type filters are the
            ' same as in the sales procedure.
            strSQL.AppendLine(String.Format("WHERE [{0}] = 'GENERADA'", FieldMaestra.Origen))
            strSQL.AppendLine(String.Format("   AND [{0}] = 'False'", FieldMaestra.Cancelado))
            strSQL.AppendLine(String.Format("   AND [{0}] IS NOT NULL AND [{1}] IS NOT NULL", FieldMaestra.Año, FieldMaestra.ID))
            strSQL.AppendLine("   AND [TipoComprobante] IN ('I','E')")
            ' MONTH of a NULL stamp date is NULL, which never equals @MONTH, so unstamped rows
            ' never appear. As in sales, there is no year filter.
            strSQL.AppendLine("   AND MONTH([FechaTimbrado]) = @MONTH")
            strSQL.AppendLine("GROUP BY [EmisorRFC], [EmisorRazonSocial],")
            strSQL.AppendLine("   [FechaTimbrado],")
            strSQL.AppendLine("   [FechaFacturacion] ")
            strSQL.AppendLine("ORDER BY")
            strSQL.AppendLine("   [RFC], [RazonSocial]")
            strSQL.AppendLine("")

            ' Execution and error behavior match the sales procedure; the two methods create
            ' different procedures and can run in either order.
            SqlHelper.ExecuteNonQuery(strSQL.ToString, Me.ConnectionString)
            Return tableCentroCostos
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reports whether the table named by tabla has a GrupoCFDI column. COLUMNPROPERTY returns NULL
    ''' when either the object or the column does not exist, so IS NOT NULL means the column is
    ''' present, whatever its nullability.
    ''' </summary>
    Private Function ExisteColumna(ByVal tabla As String) As Boolean
        Try

            Dim sqlText As New System.Text.StringBuilder
            ' Single quotes are doubled so the name stays one string literal. Nothing becomes an
            ' empty name, for which OBJECT_ID returns NULL and the query returns 0.
            sqlText.AppendLine("IF COLUMNPROPERTY(OBJECT_ID('" + If(tabla, String.Empty).Replace("'", "''") + "'), 'GrupoCFDI', 'AllowsNull') IS NOT NULL")
            sqlText.AppendLine("    SELECT 1")
            sqlText.AppendLine("")
            sqlText.AppendLine("ELSE")
            sqlText.AppendLine("    SELECT 0")
            sqlText.AppendLine("")
            ' The scalar 1 or 0 is converted to True or False.
            Return CType(SqlHelper.ExecuteScalar(sqlText.ToString, ConnectionString), Boolean)

        Catch ex As Exception
            ' Only the message is kept; callers receive a plain Exception without the original
            ' type or stack trace.
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
End Namespace
