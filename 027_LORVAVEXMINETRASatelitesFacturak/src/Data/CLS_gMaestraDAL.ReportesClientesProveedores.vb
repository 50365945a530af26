' Builds T-SQL text for client and supplier report categories, a yearly company-versus-SAT
' comparison and payment-complement extraction, all over the header tables of the master document
' book. It also fetches one master entity by UUID and defines two empty result table schemas. Each
' script builder first resolves physical table names through CLS_MAESTRA.GetHeaderTableName,
' choosing the gDocumento_Pro-formatted names when Satellite is 1, and then appends SQL line by
' line into a StringBuilder. Among the script builders, only
' GetReporteEmpresaVsSATAnualGenericScript runs its own batch; the others return the text for the
' caller to run. The methods share the partial class's ConnectionString, _lookupConnectionString
' and _bookTable.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess

Namespace Data
Partial Public Class CLS_gMaestraDAL

    ''' <summary>
    ''' Returns SQL text and runs nothing itself. Every category row encodes its values in CateQuery
    ''' as value, 'Ы', value, 'Ы', so consumers can split on that character.
    ''' </summary>
    Public Function GerReporteClientSuplierGenericScript(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames) As String
        Try
            ' Within this method the CLS_MAESTRA instance is used only to map a logical book name
            ' to its header table name.
            Dim DB As New CLS_MAESTRA
            Dim TableMaestra As String = String.Empty
            ' Only the value 1 selects the table whose name comes from filling the gDocumento_Pro
            ' pattern with gDocumento. Every other Satellite value, including 0 or negatives, uses
            ' the plain gDocumento header table.
            If Satellite = 1 Then
                TableMaestra = DB.GetHeaderTableName(String.Format(TableName.gDocumento_Pro, TableName.gDocumento))
            Else
                TableMaestra = DB.GetHeaderTableName(TableName.gDocumento)
            End If

            Dim s As New StringBuilder
            ' Each CateQuery ends with the 'Ы' character as well as using it between values. For
            ' example, TipoComprobante "I" and Origen "X" give "IЫXЫ", so a split yields the two
            ' values plus an empty trailing piece.
            s.AppendLine(String.Format("Select ''As [TipoComprobante],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.TipoComprobante, FieldMaestra.Origen))
            ' The Distinct subquery gives one row per distinct RFC value. UNION ALL keeps
            ' duplicates across branches, so an RFC that appears as both emitter and receptor
            ' shows up once in each branch.
            s.AppendLine(String.Format("Union all Select {0} as [CateQuery] From (select Distinct({1})  From {2}) as TData", FieldMaestra.Origen, FieldMaestra.RFCEmisor, TableMaestra))
            s.AppendLine(String.Format("Union all Select {0} as [CateQuery] From (select Distinct({1})  From {2}) as TData ", FieldMaestra.Origen, FieldMaestra.RFCReceptor, TableMaestra))

            s.AppendLine("Select ''As [TipoComprobante],concat({0},'Ы',{1},'Ы') as [CateQuery]")
            s.AppendLine(String.Format("Union all Select concat({0},'Ы',{1},'Ы') as [CateQuery] From (select Distinct({1}) From {2}) as TData", FieldMaestra.Origen, FieldMaestra.RazonSocialEmisor))
            s.AppendLine(String.Format("Union all Select concat({0},'Ы',{0},'Ы') as [CateQuery] From (select Distinct({0}) From {1}) as TData", FieldMaestra.RazonSocialReceptor))
            ' There are twelve UNION ALL branches, one for each month code '01' through '12'. Each
            ' branch pairs its fixed code with the distinct Mes values, so the month code is a
            ' literal and does not come from the data.
            s.AppendLine(String.Format("Union All Select '01', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '02', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '03', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '04', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '05', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '06', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '07', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '08', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '09', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '10', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '11', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))
            s.AppendLine(String.Format("Union All Select '12', concat({0},'Ы',{0},'Ы') from (select Distinct({0}) from {1}) as TData ", FieldMaestra.Mes))

            s.AppendLine("Select ''as [Anio],concat({0},'Ы',{1},'Ы') as [CateQuery]")
            s.AppendLine(String.Format("Union all Select concat({0},'Ы',{1},'Ы') as [CateQuery] From (select Distinct({2}) From {3}) as TData", FieldMaestra.Año))
            s.AppendLine(String.Format("Union all Select concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.Origen, FieldMaestra.TipoComprobante))

            s.AppendLine(String.Format("Select ''As [TipoDeCambio],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.TipoDeCambio, FieldMaestra.Iva))
            s.AppendLine(String.Format("Union all 	select'' as [TipoDeCambio]	,'Ы' as [CateQuery]", FieldMaestra.TipoDeCambio, FieldMaestra.Iva))
            s.AppendLine(String.Format("Union all Select {0}+'Ы' as [CateQuery] ", FieldMaestra.Iva))
            s.AppendLine(String.Format("Union all Select concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.Origen, FieldMaestra.TipoComprobante))

            s.AppendLine(String.Format("Select ''As [TipoDeCambio],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.TipoDeCambio, FieldMaestra.Subtotal))
            s.AppendLine(String.Format("Union all 	select'' as [TipoDeCambio],{0}+'Ы' as [CateQuery]", FieldMaestra.Subtotal))
            s.AppendLine(String.Format("Union all 	select'' as [Subtotal],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.Origen, FieldMaestra.TipoComprobante))
            s.AppendLine(String.Format("Select ''As [TipoDeCambio],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.TipoDeCambio, FieldMaestra.Subtotal))
            s.AppendLine(String.Format("Union all 	select{0} as [TipoDeCambio] ,'Ы' as [CateQuery]", FieldMaestra.Subtotal))
            s.AppendLine(String.Format("Union all 	select{0} as [TipoDeCambio] ,{1}+'Ы' as [CateQuery]", FieldMaestra.TipoDeCambio, FieldMaestra.Subtotal))
            s.AppendLine(String.Format("Union all 	select'' as [TipoDeCambio],{0}+'Ы' as [CateQuery]", FieldMaestra.Subtotal))
            s.AppendLine("Union all select '' as [Subtotal],'Ы' as [CateQuery]")

            s.AppendLine(String.Format("Union all 	select'' as [Total],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.Origen, FieldMaestra.TipoComprobante))
            s.AppendLine(String.Format("Select ''As [TipoDeCambio],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.TipoDeCambio, FieldMaestra.Total))
            s.AppendLine(String.Format("Union all Select {0}+'Ы' as [CateQuery]", FieldMaestra.Total))
            s.AppendLine(String.Format("Union all 	select'' as [Subtotal],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.Origen, FieldMaestra.TipoComprobante))
            s.AppendLine(String.Format("Select ''As [TipoDeCambio],concat({0},'Ы',{1},'Ы') as [CateQuery]", FieldMaestra.TipoDeCambio, FieldMaestra.Total))
            s.AppendLine(String.Format("Union all Select {0}+'Ы' as [CateQuery]", FieldMaestra.Total))
            s.AppendLine(String.Format("Union all 	select{0} as [TipoDeCambio] ,'Ы' as [CateQuery]", FieldMaestra.TipoDeCambio, FieldMaestra.Total))
            s.AppendLine(String.Format("Union all 	select'' as [TipoDeCambio],{0}+'Ы' as [CateQuery]", FieldMaestra.Total))

            s.AppendLine("Select ''As [Cancelado],concat({0},'Ы',1,{0},'Ы','Ы') as [CateQuery]")
            s.AppendLine(String.Format("Union all Select {0},concat({1},'Ы',{2},'Ы',{0},'Ы','Ы') as [CateQuery] From (select Distinct({0}) From {3}) as TData", FieldMaestra.Cancelado))
            ' Distinct runs over the Año and Cancelado pair, so each combination produces one row.
            ' For example, two years that each have cancelled and uncancelled documents yield four
            ' rows.
            s.AppendLine(String.Format("Union all Select {2},concat({1},'Ы',{2},'Ы') as [CateQuery] From (select Distinct {1},{2} From {0}) as TData", TableMaestra, FieldMaestra.Año, FieldMaestra.Cancelado))
            s.AppendLine(String.Format("select '',concat({0},'Ы','Ы') as [CateQuery]", FieldMaestra.Origen))
            ' The caller receives only the text; nothing here opens a connection or checks the
            ' SQL.
            Return s.ToString
        Catch ex As Exception
            ' Rethrows the caught exception unchanged in type. Because it uses Throw ex rather
            ' than Throw, the reported stack trace begins at this line.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' No return type is declared, so in VB the function returns Object. It builds the comparison
    ''' batch, executes it against ConnectionString and hands back ColumsDinamic.
    ''' </summary>
    Public Function GetReporteEmpresaVsSATAnualGenericScript()
        Try
            Dim DB As New CLS_MAESTRA
            Dim TableGridScript As String = String.Empty
            Dim TableQueryScript As String = String.Empty
            ' EmpresaVsSAT is used only as a probe name: its existence decides which result table
            ' this batch drops and recreates.
            Dim TableResult As String = "EmpresaVsSAT"
            Dim TableResultado As String = String.Empty
            Dim ColumsDinamic As String = String.Empty
            ' Two header tables play different roles. TableQueryScript uses the _Pro-formatted
            ' name and feeds the SAT branch, while TableGridScript uses the plain gDocumento name
            ' and feeds the Empresa branch.
            TableQueryScript = DB.GetHeaderTableName(String.Format(TableName.gDocumento_Pro, TableName.gDocumento))
            TableGridScript = DB.GetHeaderTableName(TableName.gDocumento)
            ' If ExisteTabla reports EmpresaVsSAT on this connection, results go to
            ' EmpresaVsSATAnual_Pro; otherwise they go to EmpresaVsSATAnual.
            If ExisteTabla(TableResult, ConnectionString) Then
                TableResultado = "EmpresaVsSATAnual_Pro"
            Else
                TableResultado = "EmpresaVsSATAnual"
            End If
            Dim s As New StringBuilder
            ' The N'U' type restricts the existence check to user tables, so the result table is
            ' dropped and rebuilt on every run. The extra TableResult argument is not referenced
            ' by the format.
            s.AppendLine(String.Format("IF object_ID (N'{0}',N'U') IS NOT NULL DROP TABLE {0}", TableResultado, TableResult))
            s.AppendLine("CREATE TABLE {0} ({1} Code NVARCHAR(100) ,Description NVARCHAR(100)   {5})")
            s.AppendLine()
            s.AppendLine("INSERT INTO {0} Select * From(Select [TipoDeCambio] as [Code] ")
            s.AppendLine("			,CateQuery as [Description]  {1}")
            s.AppendLine("  From {2} )as TDATA ")
            ' The -- starts a SQL comment, so the NOT IN filter after it has no effect. Only rows
            ' whose Description has a length greater than zero are kept.
            s.AppendLine("Where len([Description]) >0 --and [Description] not in (select [Description] from {0})")
            s.AppendLine("INSERT INTO {0} Select '','Año'  {1},''1'' as [Mes] ,''Tipo de Doc'' as [NoDocumento]")
            s.AppendLine()
            s.AppendLine(String.Format("Select '','Empresa',[Code],[Description]  {1},''1'' as [Mes] ,''Tipo de Doc'' as [NoDocumento] from {0}", TableName.gDocumento, ColumsDinamic))
            s.AppendLine(String.Format("UNION ALL Select '','SAT',[Code],[Description] from {0}", String.Format(TableName.gDocumento_Pro, TableName.gDocumento)))
            s.AppendLine()
            s.AppendLine("UPDATE {0} Set [Cancelado]=1 Where [Cancelado]=0")

            'Comienza Consulta
            s.AppendLine("Insert INTO {0} SELECT Column01,Column02 {1},Mes,[NoDocumento] ")
            s.AppendLine("FROM (select tfac.[TipoComprobante] Column01,tempp.[Origen] Column02,")
            ' If the OUTER APPLY finds no exchange rate, the rate defaults to 1. For example, a
            ' summed Total of 500 with rate 19.50 gives 9750.00, and with no rate it stays 500.00.
            s.AppendLine("CASE WHEN TIPCAM.TipoDeCambio IS NULL then 1 ELSE [TipoDeCambio] End   TIPOCAMB")
            ' The sum is multiplied by the rate and then cast to Decimal(18,2), which rounds the
            ' result to two decimal places.
            s.AppendLine(",count(tfac.RFCEmisor)CantFact,cast(SUM (tfac.[{7}])* CASE WHEN TIPCAM.TipoDeCambio IS NULL then 1 ELSE [TipoDeCambio] End as Decimal (18,2))Sumact")
            s.AppendLine(",{9} Mes,tfac.[{10}] NoDocumento")
            s.AppendLine(",'Empresa' as [Tipo]")
            s.AppendLine(",tfac.[RFCEmisor] RFC")
            s.AppendLine(String.Format(" from {2} as tfac", TableGridScript))
            ' Because this is an INNER JOIN, invoices whose emitter RFC has no match in the joined
            ' table are dropped from the Empresa side.
            s.AppendLine(" INNER JOIN  {3} AS tempp ON tempp.RFC = tfac.RFCEmisor")
            ' OUTER APPLY keeps invoice rows even when the subquery returns nothing; in that case
            ' TipoDeCambio is NULL and the CASE above treats it as rate 1.
            s.AppendLine(" OUTER APPLY (select cast([{12}] as Decimal(18,2)) TipoDeCambio from {0} where {12}=tfac.[{13}]) as TIPCAM")
            s.AppendLine()
            s.AppendLine("UNION ALL")
            s.AppendLine("select tfac.[TipoComprobante] Column01,tempp.[Origen] Column02,")
            s.AppendLine("CASE WHEN TIPCAM.TipoDeCambio IS NULL then 1 ELSE [TipoDeCambio] End   TIPOCAMB")
            s.AppendLine(",count(tfac.RFCReceptor)CantFact")
            ' This branch multiplies the summed Total by TIPOCAMB, as the Empresa branch
            ' above does. The two Sumact values are scaled the same way.
            s.AppendLine(",cast(SUM (tfac.[Total])* CASE WHEN TIPCAM.TipoDeCambio IS NULL then 1 ELSE [TipoDeCambio] End as Decimal (18,2))Sumact")
            s.AppendLine(",tfac.[Mes] Mes,tfac.[TipoComprobante] NoDocumento")
            s.AppendLine(",'SAT' as [Tipo]")
            s.AppendLine(",tfac.[RFCReceptor] RFC")
            s.AppendLine(String.Format(" from {0} as tfac", TableQueryScript))
            ' The SAT branch joins on the receptor RFC, whereas the Empresa branch joins on the
            ' emitter RFC.
            s.AppendLine(" INNER JOIN  {3} AS tempp ON tempp.RFC = tfac.RFCReceptor")
            s.AppendLine(" OUTER APPLY (select cast([TipoDeCambio] as Decimal(18,2)) TipoDeCambio from {0} where [TipoDeCambio]=tfac.[TipoDeCambio]) as TIPCAM")
            s.AppendLine()
            s.AppendLine(" where tfac.[{8}]<{11}")
            s.AppendLine()
            ' CantFact and Sumact are computed per group, so each grouping column adds another
            ' breakdown of the counts and sums.
            s.AppendLine(" group by {12} ,tfac.[{4}] ,tfac.[{12}] ,tempp.[{6}],tfac.[{8}],tfac.[{15}]")
            s.AppendLine(" ) as TData")
            s.AppendLine("Left join {0} as tDataR on 	tDataR.[{14}]= TData.[{10}]")
            ' The IS NOT NULL filter on the left-joined Code discards every unmatched row, so the
            ' join effectively behaves like an inner join.
            s.AppendLine("Where tDataR.[Code] is not null")
            s.AppendLine("Order by Column01,Column02")
            s.AppendLine("--Termina Consulta")
            s.AppendLine()
            s.AppendLine("--Resultado")
            s.AppendLine("--Empresa")
            s.AppendLine("--SAT")
            s.AppendLine("--------------------------------------------------")

            ' The whole batch goes to the server in a single non-query call: the drop, create,
            ' inserts and update all run together.
            SqlHelper.ExecuteNonQuery(s.ToString, ConnectionString)
            Return ColumsDinamic
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Satellite selects the _Pro or plain variant for all four tables together. Origen is embedded
    ''' into the SQL text as a string literal.
    ''' </summary>
    Public Function GetFacturasPagosProveedoresClientesScript(ByVal Satellite As Integer, ByVal Origen As String,
                                                              ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                                              ByVal FieldsPagosPago As CLS_Pago.FieldNames,
                                                              ByVal FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames) As String
        Try
            Dim DB As New CLS_MAESTRA
            Dim TableMaestra As Object = String.Empty
            Dim TableParatP As Object = String.Empty
            Dim Origene As String = String.Empty
            Dim RFC As String = String.Empty
            Dim RFCReceptor As Object = String.Empty
            ' Both branches set the work-table name to MaestraTemp. Only the source tables differ
            ' between the satellite and non-satellite cases.
            If Satellite = 1 Then
                TableMaestra = DB.GetHeaderTableName(String.Format(TableName.gDocumento_Pro, TableName.gDocumento))
                TableParatP = DB.GetHeaderTableName(String.Format(TableName.gDocumento_Pro, TableName.TagPago))
                Origene = DB.GetHeaderTableName(TableName.cmSociosNegocio_Pro)
                RFC = "MaestraTemp"
                RFCReceptor = DB.GetHeaderTableName(String.Format(TableName.gDocumento_Pro, TableName.gBookNombreDocumentoPago))
            Else
                TableMaestra = DB.GetHeaderTableName(TableName.gDocumento)
                TableParatP = DB.GetHeaderTableName(TableName.TagPago)
                Origene = DB.GetHeaderTableName(TableName.cmSociosNegocio)
                RFC = "MaestraTemp"
                RFCReceptor = DB.GetHeaderTableName(TableName.gBookNombreDocumentoPago)
            End If
            Dim Complementos As New StringBuilder
            Complementos.AppendLine(String.Format("IF object_ID(N'{0}') IS NOT NULL	DROP TABLE {0}"))
            Complementos.AppendLine(String.Format("IF object_ID(N'{1}') IS NOT NULL	DROP TABLE {1}"))
            ' SELECT INTO creates MaestraTemp as a full copy of the business-partner table.
            ' WITH(NOLOCK) reads without taking shared locks, so the copy can include uncommitted
            ' rows.
            Complementos.AppendLine(String.Format("Select * into {0} From {1} with(nolock)", RFC, Origene))
            Complementos.AppendLine(String.Format(""))
            Complementos.AppendLine(String.Format("-->Fecha de Actualizacion"))
            ' @Fecha holds today's server date with the time removed. It serves later as the upper
            ' bound on payment dates.
            Complementos.AppendLine(String.Format("Declare @Fecha date = (Select Cast (getdate() as date))"))
            Complementos.AppendLine(String.Format(""))
            ' FieldsMaestra.ID is argument 0 but the format never uses {0}, so uuid feeds [UUID],
            ' FechaFacturacion feeds [FechaEmision] and FechaTimbrado feeds [FechaTimbrado]. The
            ' 'Inicio->' literal marks these rows in the TIPO column.
            Complementos.AppendLine(String.Format("Select Max({1}) as [UUID],Max({2}) as [FechaEmision],Max({3})as [FechaTimbrado],'Inicio->' as [TIPO]", FieldsMaestra.ID, FieldsMaestra.uuid, FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado))
            Complementos.AppendLine(String.Format("into {0} From {1} as DOC    Where DOC.{2}='{3}'    And DOC.{4}='Pagos' and {5} ='0'", TableMaestra))
            Complementos.AppendLine(String.Format(""))
            Complementos.AppendLine(String.Format("--OPCION->Utilizando ID y Origen"))
            Complementos.AppendLine(String.Format("Insert into  {0}"))
            ' Doubling each single quote keeps Origen inside its SQL string literal. For example,
            ' O'Neil becomes O''Neil.
            Complementos.AppendLine(String.Format("Where DOC.{0}='{1}'    And DOC.{2}='Pagos' and {3} ='0'", FieldsMaestra.Origen, Replace(Origen, "'", "''"), FieldsMaestra.TipoComprobante, FieldsMaestra.uuid))
            Complementos.AppendLine(String.Format("from {4} as DOC "))
            ' A LEFT JOIN keeps documents that have no payment row; for those, the DOCR columns
            ' come back NULL.
            Complementos.AppendLine(String.Format("left join {0} as DOCR on DOC.{1}=DOCR.{2}", TableParatP, FieldsPagosPago.OperacionId, FieldsMaestra.ID))
            ' Placing the date condition in the ON clause limits which payments attach to a
            ' document without removing documents that have no qualifying payment.
            Complementos.AppendLine(String.Format("And DOCR.{0} <= @Fecha", FieldsPagosPago.FechaPago))
            Complementos.AppendLine(String.Format("--------------------------------------------------"))
            Complementos.AppendLine(String.Format(""))
            Complementos.AppendLine(String.Format("Update X Set X.[{0}]='0'", FieldsMaestra.Cancelado))
            ' After this statement, SQL Server reads date strings later in the same batch with the
            ' day first, then the month, then the year.
            Complementos.AppendLine(String.Format("Set dateformat dmy"))
            Complementos.AppendLine(String.Format(""))
            ' DISTINCT removes repeated rows that the left joins to payments and related documents
            ' can multiply.
            Complementos.AppendLine(String.Format("INSERT INTO {0} select Distinct '',doct.{1}[ID],doct.{2}[Serie],doct.{3}[Folio],doct.{4}[MonedaDR],doct.{5}[TipoCambioDR],doct.{6}[MetodoDePagoDR],t.{9},doct.{10}[NumParcialidad],doct.{11}[ImpSaldoAnt],doct.{12}[ImpPagado],doct.{13}[ImpSaldoInsoluto],'Doctos{10}->' as [TIPO],doct.{8}[uuid]", FieldsMaestra.ID, FieldsDocumenRel.IdDocumento, FieldsDocumenRel.Serie, FieldsDocumenRel.Folio, FieldsDocumenRel.MonedaDR, FieldsDocumenRel.TipoCambioDR, FieldsDocumenRel.MetodoDePagoDR, FieldsPagosPago.FormaDePagoP, FieldsDocumenRel.NumParcialidad, FieldsDocumenRel.ImpSaldoAnt, FieldsDocumenRel.ImpPagado, FieldsDocumenRel.ImpSaldoInsoluto))
            Complementos.AppendLine(String.Format("from {1} as t With(nolock)"))
            Complementos.AppendLine(String.Format("left join {0} as doct with(nolock) on doct.{2}  =t.{3}", TableParatP, FieldsPagosPago.OperacionId))
            Complementos.AppendLine(String.Format("Left join {1} as F with(nolock) on F.{2}=doct.{3}", RFCReceptor, FieldsDocumenRel.OperacionId, FieldsPagosPago.ID))
            Complementos.AppendLine(String.Format(""))
            Complementos.AppendLine(String.Format("Set X.[created_Date]=X.[{0}],X.[updatedDate]=X.{1}", FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado))
            Complementos.AppendLine(String.Format("Where DOCR.{0} in (Select {3}  from {1} with(Nolock) group by {3})", TableMaestra, FieldsMaestra.uuid, FieldsMaestra.Origen, Replace(Origen, "'", "''")))
            Complementos.AppendLine(String.Format(""))
            Complementos.AppendLine(String.Format("--SELECT * FROM {0} "))
            Complementos.AppendLine(String.Format("--DROP TABLE {0}"))
            Return Complementos.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns Nothing in three cases: the table name resolves empty, the query returns no table,
    ''' or the query returns no rows. Otherwise it maps the first row through GetEntityObjects.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(ByVal Satellite As Integer, ByVal gBookName As String, ByVal UUID As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
        Try
            Dim DB As New CLS_MAESTRA
            Dim Dt As DataTable
            ' The header table name is resolved through _lookupConnectionString, but the row
            ' itself is read through Me.ConnectionString.
            DB.ConnectionString = _lookupConnectionString
            ' _bookTable lives on the instance, so each call overwrites the table name left by the
            ' previous one.
            _bookTable = DB.GetHeaderTableName(gBookName)
            If Not String.IsNullOrEmpty(_bookTable) Then
                ' TOP 1 ordered by LASTMOVEMENT descending picks the most recently moved row when
                ' several share the UUID. The UUID value has its single quotes doubled before it
                ' is embedded in the query.
                Dt = SqlHelper.ExecuteDatatable(String.Format("SELECT TOP 1 * FROM {0} WHERE {1}='{2}' ORDER BY LASTMOVEMENT DESC", _bookTable, FieldName.uuid, Replace(UUID, "'", "''")), Me.ConnectionString, 0)
                If Not Dt Is Nothing Then
                    If Dt.Rows.Count > 0 Then
                        Return GetEntityObjects(Dt.Rows(0))
                    End If
                End If
            End If
            Return Nothing
        Catch ex As Exception
            ' Callers receive a plain Exception carrying only the message; the original exception
            ' type and its stack trace are not kept.
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns a new, empty "Concentrado" table with eight String columns and no rows, ready for
    ''' the caller to fill.
    ''' </summary>
    Public Function LoadTableConcentrado() As DataTable
        Dim Dt As New DataTable
        Dim DTable As New DataTable("Concentrado")
        Dim ColumnUUID As DataColumn = DTable.Columns.Add("UUID", Type.GetType("System.String"))
        Dim ColumnID As DataColumn = DTable.Columns.Add("ID", Type.GetType("System.String"))
        DTable.Columns.Add("Origen", Type.GetType("System.String"))
        DTable.Columns.Add("Destino", Type.GetType("System.String"))
        DTable.Columns.Add("FechaEmision", Type.GetType("System.String"))
        DTable.Columns.Add("FechaTimbrado", Type.GetType("System.String"))
        DTable.Columns.Add("Tipo", Type.GetType("System.String"))
        DTable.Columns.Add("Concepto", Type.GetType("System.String"))

        Return DTable
    End Function
    ''' <summary>
    ''' Returns an empty "Resultado" table. Its first eight columns match LoadTableConcentrado's in
    ''' name, order and type, followed by four Doctos and Serie columns.
    ''' </summary>
    Public Function LoadTableResult() As DataTable
        Dim Dt As New DataTable
        Dim DTable As New DataTable("Resultado")
        Dim ColumnUUID As DataColumn = DTable.Columns.Add("UUID", Type.GetType("System.String"))
        Dim ColumnID As DataColumn = DTable.Columns.Add("ID", Type.GetType("System.String"))
        DTable.Columns.Add("Origen", Type.GetType("System.String"))
        DTable.Columns.Add("Destino", Type.GetType("System.String"))
        DTable.Columns.Add("FechaEmision", Type.GetType("System.String"))
        DTable.Columns.Add("FechaTimbrado", Type.GetType("System.String"))
        DTable.Columns.Add("Tipo", Type.GetType("System.String"))
        DTable.Columns.Add("Concepto", Type.GetType("System.String"))
        DTable.Columns.Add("Serie", Type.GetType("System.String"))
        ' Doctos_ID is typed Guid, unlike every other column here, so any value stored in it must
        ' be a Guid or DBNull.
        DTable.Columns.Add("Doctos_ID", Type.GetType("System.Guid"))
        DTable.Columns.Add("Doctos_FechaEmision", Type.GetType("System.String"))
        DTable.Columns.Add("Doctos_FechaTimbrado", Type.GetType("System.String"))
        Return DTable
    End Function
End Class
End Namespace
