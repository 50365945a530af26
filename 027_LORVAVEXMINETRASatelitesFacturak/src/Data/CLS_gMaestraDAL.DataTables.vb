' Builds SQL text for credit-note, totals and invoice-header lookups and runs it through
' SqlHelper.ExecuteDatatable or a local parameterized helper, returning DataTables. Header table
' names come from eBOOK.DataLayer.CLS_MAESTRA.GetHeaderTableName, keyed either by the instance's
' BookName or by the Ingresos book name, and column names are read from FieldNames objects rather
' than written into the SQL. The header lookups store the resolved name in the shared mTableName
' field before querying, so it holds whichever call ran last. Failures are rethrown as a new
' Exception carrying only the original message text.
Option Strict Off

Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Namespace Data
Partial Public Class CLS_gMaestraDAL
    ''' <summary>
    ''' Overwritten with the resolved header table name by GetDTPagosByUUIDs and both
    ''' GetEntityObjectsbyMesAñoDt overloads on every call, whether or not the query then succeeds.
    ''' </summary>
    Dim mTableName As String
    ''' <summary>
    ''' Copied into each new CLS_MAESTRA instance before it resolves a header table name; the
    ''' queries themselves run on the ConnectionString member or on a caller-supplied connection.
    ''' </summary>
    Dim mConnectionString As String
    Dim mindex As Integer

    ''' <summary>
    ''' Metodo que obtiene el DataTable de Notas de Credito por UUID en MineTra Books
    ''' </summary>
    ''' <param name="Anio"></param>
    ''' <param name="Mes"></param>
    ''' <param name="TableNameUUID">Nombre de la tabla que contiene al UUID del pago</param>
    ''' <returns></returns>
    Public Function GetNCDtByUUIDs2(ByVal Anio As Integer, ByVal Mes As Integer, TableNameUUID As String,
                                   ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                  ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlConnection) As DataTable
        ' Any exception from name resolution or from the query is caught below and replaced by one
        ' whose message starts with a fixed text about table existence, whatever the real cause
        ' was.
        Try
            Dim MaestraTable = New eBOOK.DataLayer.CLS_MAESTRA()
            ' Typed Object so the results of GetHeaderTableName can be stored and later passed to
            ' String.Format without conversion, which Option Strict Off allows.
            Dim tbCp As Object = String.Empty
            Dim tbCpRel As Object = String.Empty

            ' BookName "EGRE" selects the table named by the Ingresos book name plus the suffix
            ' ECPS as tbCp and EEGRESO as tbCpRel; any other book name uses the plain Ingresos
            ' table as tbCp and ECPS as tbCpRel.
            If Me.BookName = "EGRE" Then
                tbCp = MaestraTable.GetHeaderTableName(String.Format("{0}ECPS", Reflection.BookName.Ingresos))
                tbCpRel = MaestraTable.GetHeaderTableName("EEGRESO")
            Else
                tbCp = MaestraTable.GetHeaderTableName(Reflection.BookName.Ingresos)
                tbCpRel = MaestraTable.GetHeaderTableName("ECPS")
            End If

            Dim sb As New StringBuilder

            sb.AppendLine(String.Format("SELECT *"))

            ' When TableNameUUID is Nothing or empty, both this block and the FROM clause further
            ' down are skipped, so only the common lines follow SELECT *.
            If Not String.IsNullOrEmpty(TableNameUUID) Then
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format("", Anio, Mes))
                ' tbCpRel is spliced into the text as an identifier together with the comprobante
                ' field names, so they must resolve to a real table and real columns at execution
                ' time.
                sb.AppendLine(String.Format("", FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, tbCpRel, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion))
                sb.AppendLine(String.Format("", FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, tbCpRel, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format("", FieldsComprobante.UUID))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format("", FieldsComprobante.CfdiRelacionadoUUID, FieldsComprobante.UUID))
                ' tbCp is joined here with the maestra uuid and Total columns; it is the header
                ' table picked by the BookName branch above.
                sb.AppendLine(String.Format("", tbCp, FieldsMaestra.uuid, FieldsMaestra.Total))
                sb.AppendLine(String.Format("", tbCp, FieldsMaestra.uuid, FieldsMaestra.Total))
                sb.AppendLine(String.Format(""))
                sb.AppendLine(String.Format(""))
            End If

            ' These lines are appended whether or not TableNameUUID was supplied, so both shapes
            ' of the query share the same maestra column list.
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format("", FieldsMaestra.FechaFacturacion))
            sb.AppendLine(String.Format("", FieldsMaestra.uuid))
            sb.AppendLine(String.Format("", FieldsMaestra.Serie))
            sb.AppendLine(String.Format("", FieldsMaestra.Folio))
            sb.AppendLine(String.Format("", FieldsMaestra.Total))
            sb.AppendLine(String.Format("", FieldsMaestra.Total))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format("", FieldsMaestra.Cancelado))
            sb.AppendLine(String.Format("", FieldsMaestra.Moneda))
            sb.AppendLine(String.Format("", FieldsMaestra.TipoDeCambio))
            sb.AppendLine(String.Format("", tbCp, FieldsMaestra.uuid))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))

            If Not String.IsNullOrEmpty(TableNameUUID) Then
                ' TableNameUUID is inserted verbatim into the SQL and aliased tbCP, so it has to
                ' be a valid table reference in the database behind Connection.
                sb.AppendLine(String.Format("FROM {0} tbCP", TableNameUUID))
            End If

            ' The caller keeps ownership of Connection; this method neither opens, closes nor
            ' disposes it.
            Dim dtNC As DataTable = SqlHelper.ExecuteDatatable(sb.ToString, Connection, 1800)

            Return dtNC

        Catch ex As Exception
            Throw New Exception(String.Format("Error validando si existen las tablas {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Metodo que obtiene un datatable de Notas de Credito por UUIDs usado para las Notas de Credito Catulado DGII
    ''' </summary>
    ''' <param name="Anio"></param>
    ''' <param name="Mes"></param>
    ''' <param name="FieldsComprobante"></param>
    ''' <param name="Connection"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNCDtByUUIDsCalculado(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames,
                                  ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlConnection) As DataTable
        ' Unlike GetNCDtByUUIDs2, every part of the query is always built here, and the posting
        ' filters below narrow the result.
        Try
            Dim MaestraTable = New eBOOK.DataLayer.CLS_MAESTRA()
            Dim tbCp As Object = String.Empty
            Dim tbCpRel As Object = String.Empty

            ' Same table selection as GetNCDtByUUIDs2: "EGRE" uses the ECPS-suffixed Ingresos
            ' table and EEGRESO, any other book the Ingresos table and ECPS.
            If Me.BookName = "EGRE" Then
                tbCp = MaestraTable.GetHeaderTableName(String.Format("{0}ECPS", Reflection.BookName.Ingresos))
                tbCpRel = MaestraTable.GetHeaderTableName("EEGRESO")
            Else
                tbCp = MaestraTable.GetHeaderTableName(Reflection.BookName.Ingresos)
                tbCpRel = MaestraTable.GetHeaderTableName("ECPS")
            End If

            Dim sb As New StringBuilder

            sb.AppendLine(String.Format("SELECT *"))

            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format("", Anio, Mes))
            sb.AppendLine(String.Format("", FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, tbCpRel, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion))
            sb.AppendLine(String.Format("", FieldsComprobante.UUID, FieldsComprobante.CfdiRelacionadoUUID, tbCpRel, FieldsComprobante.FechaTimbrado, FieldsComprobante.CfdiRelacionadoTipoRelacion))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format("", FieldsComprobante.UUID))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format("", FieldsComprobante.CfdiRelacionadoUUID, FieldsComprobante.UUID))
            sb.AppendLine(String.Format("", tbCp, FieldsMaestra.uuid, FieldsMaestra.Total))
            sb.AppendLine(String.Format("", tbCp, FieldsMaestra.uuid, FieldsMaestra.Total))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format("", FieldsMaestra.FechaFacturacion))
            sb.AppendLine(String.Format("", FieldsMaestra.uuid))
            sb.AppendLine(String.Format("", FieldsMaestra.Serie))
            sb.AppendLine(String.Format("", FieldsMaestra.Folio))
            sb.AppendLine(String.Format("", FieldsMaestra.Total))
            sb.AppendLine(String.Format("", FieldsMaestra.Total))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format("", FieldsMaestra.Cancelado))
            sb.AppendLine(String.Format("", FieldsMaestra.Moneda))
            sb.AppendLine(String.Format("", FieldsMaestra.TipoDeCambio))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format("", tbCp, FieldsMaestra.uuid))
            sb.AppendLine(String.Format(""))

            ' Keeps a row if its policy was generated, or if it was not generated but its Serie
            ' appears in eDiarios under module CxC with a Cuenta containing CTACLI. For example, a
            ' row with PolizaGenerada=0 and Serie 'A' survives only when eDiarios has a CxC row
            ' for Serie 'A' whose Cuenta contains that text. The clause starts with AND and names
            ' alias tbM, so it extends the filter built before it.
            sb.AppendLine(String.Format("AND (tbM.PolizaGenerada=1 OR (tbM.PolizaGenerada=0" _
                         & " AND tbM.Serie IN (Select tbS.Serie" _
                         & " from eDiarios tbS" _
                         & " where tbS.Modulo='CxC' AND tbS.Cuenta like '%CTACLI%')))"))

            ' Drops any row for which EPOLIZAS holds an entry with Verstado '5' and the same Mes,
            ' Año, Periodo, Serie and Folio; e.g. a row with Mes 3, Periodo 1, Serie 'A', Folio 10
            ' is excluded if such an entry exists with those five values.
            sb.AppendLine(String.Format("AND not exists(select null" _
                            & " from EPOLIZAS tbP" _
                            & " where tbP.Verstado='5'" _
                            & " AND tbP.Mes = tbM.Mes" _
                            & " AND tbP.Año = tbM.Año" _
                            & " AND tbP.Periodo = tbM.Periodo" _
                            & " AND tbP.Serie = tbM.Serie" _
                            & " AND tbP.Folio = tbM.Folio)"))

            ' Applies the same exclusion against EPOLIZASP, so a match with Verstado '5' in either
            ' table removes the row.
            sb.AppendLine(String.Format("AND not exists(select null" _
                            & " from EPOLIZASP tbP" _
                            & " where tbP.Verstado='5'" _
                            & " AND tbP.Mes = tbM.Mes" _
                            & " AND tbP.Año = tbM.Año" _
                            & " AND tbP.Periodo = tbM.Periodo" _
                            & " AND tbP.Serie = tbM.Serie" _
                            & " AND tbP.Folio = tbM.Folio)"))

            Dim dtNC As DataTable = SqlHelper.ExecuteDatatable(sb.ToString, Connection, 1800)

            Return dtNC

        Catch ex As Exception
            Throw New Exception(String.Format("Error validando si existen las tablas {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' No As clause, so under Option Strict Off the function returns Object; callers receive the
    ''' DataTable from SqlHelper and must cast it.
    ''' </summary>
    Public Function GetDtTotalesCalculado(ByRef Connection As SqlConnection)
        Try
            Dim sb As New StringBuilder

            ' Aggregates without GROUP BY, so the result has exactly one row; if no row matches,
            ' every sum is NULL. For hospedaje rows the Total column uses Subtotal minus
            ' ImporteISH instead of Total: Subtotal 100 with ImporteISH 3 adds 97, with no
            ' EMAESTRAP row adds 100, and a non-hospedaje row with Total 116 adds 116.
            sb.AppendLine(String.Format("Select sum(tbM.Subtotal)Subtotal, sum(tbM.IVA)IVA" _
                            & ", sum(Case when tbM.isHospedaje=1 then (tbM.Subtotal-isnull(tbp.ImporteISH, 0))  Else tbM.Total End)Total"))
            ' A left join keeps maestra rows without a matching EMAESTRAP row; if EMAESTRAP holds
            ' several rows for one uuid, that maestra row is counted once per match in all three
            ' sums.
            sb.AppendLine(String.Format("from EMAESTRA tbM " _
                             & "left join EMAESTRAP tbp on tbp.uuid=tbM.uuid"))
            ' Restricts the totals to schemas flagged Activo=1 in esySchema.
            sb.AppendLine(String.Format("where tbM.Schema in (select Schema from esySchema where Activo=1)"))
            sb.AppendLine(String.Format(""))

            ' Only comprobantes of type 'E' with MetodoDePago PPD or PUE and FormaDePago '04' are
            ' summed.
            sb.AppendLine(String.Format("AND tbM.TipoComprobante='E'"))
            sb.AppendLine(String.Format("AND tbM.MetodoDePago in('PPD','PUE')"))
            sb.AppendLine(String.Format("AND tbM.FormaDePago='04'"))
            sb.AppendLine(String.Format(""))

            ' Cancelled comprobantes are left out; the semicolon ends the statement.
            sb.AppendLine(String.Format("AND tbM.Cancelado=0;"))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))
            sb.AppendLine(String.Format(""))

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sb.ToString, Connection, 900)

            Return dt

        Catch ex As Exception
            ' Only the message text is carried over; the original exception type and stack trace
            ' are not attached.
            Throw New Exception(ex.Message)
        End Try
    End Function

#Region "Generales"

    ''' <summary>
    ''' Returns Object: the DataTable for the row whose ID equals Id, or Nothing when the header
    ''' table name for BookName is empty. Id is an Integer formatted straight into the WHERE text.
    ''' </summary>
    Public Function GetDtMaestraById(Id As Integer)
        Dim MaestraTable = New eBOOK.DataLayer.CLS_MAESTRA()
        Dim headerTableName As String = MaestraTable.GetHeaderTableName(Me.BookName)
        ' Untyped, so it stays Nothing unless the query runs.
        Dim result

        If Not String.IsNullOrEmpty(headerTableName) Then
            result = SqlHelper.ExecuteDatatable(String.Format("Select * From {0} Where ID = {1} ", headerTableName, Id), ConnectionString, 0)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Obtiene los pagos de una lista
    ''' </summary>
    ''' <param name="UUIDs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDTPagosByUUIDs(ByVal UUIDs As String, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
        ' UUIDs is not referenced in the body; the query is built from FieldName and the resolved
        ' header table name alone.
        Try
            Dim MaestraTable = New eBOOK.DataLayer.CLS_MAESTRA()
            MaestraTable.ConnectionString = mConnectionString
            ' Stored in the shared mTableName field, replacing whatever an earlier lookup left
            ' there.
            mTableName = MaestraTable.GetHeaderTableName(Me.BookName)

            If Not String.IsNullOrEmpty(mTableName) Then
                Dim sb As New StringBuilder

                With sb
                    .AppendLine(String.Format("Select {0}, {1}, {2}, {3}, {4}", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                End With

                ' Runs on the ConnectionString member rather than on mConnectionString.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sb.ToString, ConnectionString)


                ' When the table is Nothing or has no rows, or the header table name was empty,
                ' execution reaches End Function and Nothing is returned, so callers cannot tell
                ' "no rows" from "no table".
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Return dt
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' FieldName here is not a parameter; it is a member of the class resolved outside this file.
    ''' The table is always the Ingresos header table, regardless of BookName.
    ''' </summary>
    Public Function GetEntityObjectsbyMesAñoDt(ByVal Mes As String, ByVal Anio As Integer) As DataTable
        Try

            Dim MaestraTable = New eBOOK.DataLayer.CLS_MAESTRA()
            MaestraTable.ConnectionString = mConnectionString
            mTableName = MaestraTable.GetHeaderTableName(Reflection.BookName.Ingresos)
            If Not String.IsNullOrEmpty(mTableName) Then
                Dim sb As New StringBuilder

                With sb
                    ' Each line adds comma-prefixed column names, so the order of these AppendLine
                    ' calls is the column order of the returned DataTable.
                    .AppendLine(String.Format("Select {0}, {1}, {2}, {3}, {4}", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}, {4}", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}, {4}", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}, {4}", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}, {4}", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    .AppendLine(String.Format(",{0}, {1}", FieldName.Total, FieldName.uuid))

                    .AppendLine(String.Format(",{0}", FieldName.ISHPorcentaje))
                    .AppendLine(String.Format(",{0}", FieldName.ISHImporte))
                    .AppendLine(String.Format(",{0}", FieldName.VersionCFDI))
                    .AppendLine(String.Format(",{0}", FieldName.FormaDePago))
                    .AppendLine(String.Format(",{0}", ""))
                    .AppendLine(String.Format(",{0}", FieldName.MetodoDePago))
                    ' Año and Mes are compared to named parameters bound in
                    ' ExecuteDatatableByMesAnio, so the month and year values never enter the SQL
                    ' text; only the table name is spliced in.
                    .AppendLine(String.Format("From {0} Where Año = @Anio AND Mes = @Mes", mTableName))
                End With

                ' An empty result is turned into Nothing below, matching the behavior of
                ' GetDTPagosByUUIDs.
                Dim dt As DataTable = ExecuteDatatableByMesAnio(sb.ToString, Mes, Anio)

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Return dt
                    End If
                End If
            End If
            ' Reached when the header table name is empty or the query returned no rows.
            Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' This builds the same query as the overload above, but reads column names from the FieldName
    ''' instance passed in instead of the class's own. Its column list has one entry fewer between
    ''' FormaDePago and MetodoDePago.
    ''' </summary>
    Public Function GetEntityObjectsbyMesAñoDt(ByVal Mes As String, ByVal Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
        ' Both overloads overwrite mTableName with the Ingresos header table name.
        Try

            Dim MaestraTable = New eBOOK.DataLayer.CLS_MAESTRA()
            MaestraTable.ConnectionString = mConnectionString
            mTableName = MaestraTable.GetHeaderTableName(Reflection.BookName.Ingresos)
            If Not String.IsNullOrEmpty(mTableName) Then
                Dim sb As New StringBuilder

                With sb
                    ' Column names come from the FieldName argument, so a caller can pass a
                    ' FieldNames object whose values differ from the class's own.
                    .AppendLine(String.Format("Select {0}, {1}, {2}, {3}, {4}", FieldName.ID, FieldName.AgrupacionId, FieldName.Año, FieldName.Cancelado, FieldName.CanceladoContabilizado))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}", FieldName.ClaveNomina, FieldName.FechaFacturacion, FieldName.FechaGeneracionPoliza, FieldName.FechaPago))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}, {4}", FieldName.FechaTimbrado, FieldName.Folio, FieldName.IdPDF, FieldName.Informacion, FieldName.IsValid))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}, {4}", FieldName.Iva, FieldName.Mes, FieldName.Moneda, FieldName.Origen, FieldName.PeriodicidadPago))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}, {4}", FieldName.PolizaGenerada, FieldName.RazonSocialEmisor, FieldName.RazonSocialReceptor, FieldName.RFCEmisor, FieldName.RFCReceptor))
                    .AppendLine(String.Format(",{0}, {1}, {2}, {3}, {4}", FieldName.Serie, FieldName.Subtotal, FieldName.TipoComprobante, FieldName.TipoDeCambio, FieldName.TipoNomina))
                    .AppendLine(String.Format(",{0}, {1}", FieldName.Total, FieldName.uuid))

                    .AppendLine(String.Format(",{0}", FieldName.ISHPorcentaje))
                    .AppendLine(String.Format(",{0}", FieldName.ISHImporte))
                    .AppendLine(String.Format(",{0}", FieldName.VersionCFDI))
                    .AppendLine(String.Format(",{0}", FieldName.FormaDePago))
                    ' MetodoDePago follows FormaDePago directly here, so this column list ends one
                    ' line shorter than the other overload's.
                    .AppendLine(String.Format(",{0}", FieldName.MetodoDePago))
                    .AppendLine(String.Format("From {0} Where Año = @Anio AND Mes = @Mes", mTableName))
                End With

                ' Mes is passed on as a String and Anio as an Integer; the helper binds each with
                ' that type.
                Dim dt As DataTable = ExecuteDatatableByMesAnio(sb.ToString, Mes, Anio)

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Return dt
                    End If
                End If
            End If
            ' Nothing signals both an empty header table name and an empty result.
            Return Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function ExecuteDatatableByMesAnio(ByVal Query As String, ByVal Mes As String, ByVal Anio As Integer) As DataTable
        Using cn As New SqlConnection(ConnectionString)
            Using cmd As New SqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@Mes", Mes)
                cmd.Parameters.AddWithValue("@Anio", Anio)
                Dim dt As New DataTable()
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function

#End Region


End Class
End Namespace
