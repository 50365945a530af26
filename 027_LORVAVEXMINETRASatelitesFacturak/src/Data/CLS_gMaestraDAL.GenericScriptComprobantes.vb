' These are data-access methods for master invoice records, built as raw SQL text run through
' SqlHelper against a connection string passed in on each call. One method returns only the column
' list of a generic voucher query, with the table names chosen by satellite number. Another looks
' up one master record by UUID through a header table name cached in the instance field
' _bookTable. A third sends a single batch that inserts a payroll record and reads back its ID.
' Every text value placed inside a quoted SQL literal goes through EscaparTexto.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.EVRERA.DataAccess

Namespace Data
Partial Public Class CLS_gMaestraDAL
#Region "Métodos Genericos"

    ''' <summary>
    ''' Turns any value into text and doubles each single quote so it can sit inside a '...' SQL
    ''' literal. Convert.ToString gives an empty string for Nothing, so a null field becomes ''. For
    ''' example, it's becomes it''s.
    ''' </summary>
    Private Shared Function EscaparTexto(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

#End Region

#Region "MShader de Comprobantes Generico"
    ''' <summary>
    ''' Returns only the SELECT column list, with no FROM. The caller must append a FROM that
    ''' defines the aliases FACT and Sucursal and the tables named below. Each field name is
    ''' inserted verbatim, so FieldsMaestra and FieldsComp must hold valid column expressions.
    ''' </summary>
    Public Function GetGenericScriptComprobantes(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComp As CLS_gComprobanteInfo.FieldNames) As String

        Try
            Dim LookingFor As New eBOOK.DataLayer.CLS_MAESTRA
            Dim TablaCliente As Object = String.Empty
            Dim TablaCategoriaDeProducto As Object = String.Empty
            Dim TablaCondicionesDePago As String = String.Empty
            ' Satellite 1 resolves the client table from the name eFacFB1DCLIE and uses TICO for
            ' the category table and the payment-method prefix. Every other value, including 0 or
            ' negatives, uses eFacFB1, CATE and PAIV.
            If Satellite = 1 Then
                TablaCliente = LookingFor.GetHeaderTableName(String.Format("{0}DCLIE", "eFacFB1"))
                TablaCategoriaDeProducto = LookingFor.GetHeaderTableName(eTables.TICO)
                TablaCondicionesDePago = "TICO"
            Else
                TablaCliente = LookingFor.GetHeaderTableName("eFacFB1")
                TablaCategoriaDeProducto = LookingFor.GetHeaderTableName(eTables.CATE)
                TablaCondicionesDePago = "PAIV"
            End If
            Dim Script As New Text.StringBuilder
            Script.AppendLine(String.Format(" SELECT"))
            Script.AppendLine(String.Format(" {0} as 'Origen',{1} AS 'Comprobante',", FieldsMaestra.Origen, FieldsMaestra.TipoComprobante))
            Script.AppendLine(String.Format(" {0},{1},{2} ,{3},{4},{5},", FieldsComp.Serie, FieldsComp.Folio, FieldsComp.UUID, FieldsMaestra.FechaPago, FieldsMaestra.FechaFacturacion, FieldsMaestra.FechaTimbrado))
            Script.AppendLine(String.Format(" {0},{1},{2},{3} as 'Total',", FieldsComp.Descuento, FieldsComp.Iva, FieldsComp.Subtotal, FieldsComp.Total))
            Script.AppendLine(String.Format(" {0} as 'Porciento Ish',{1} as 'Importe Ish',isnull({2},0) as 'Monto Pago',{3} as 'Moneda',{4} as 'Tipo de Cambio',", FieldsMaestra.ISHPorcentaje, FieldsMaestra.ISHImporte, FieldsMaestra.MontoPago, FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio))
            Script.AppendLine(String.Format(" {0},{1},{2},{3},{4},", FieldsComp.EmisorRFC, FieldsComp.EmisorRazonSocial, FieldsComp.EmisorNoExterior, FieldsComp.EmisorCalle, FieldsComp.EmisorCodigoPostal))
            Script.AppendLine(String.Format(" {0},{1},{2},{3},", FieldsComp.EmisorColonia, FieldsComp.EmisorEstado, FieldsComp.EmisorMunicipio, FieldsComp.EmisorPais))
            Script.AppendLine(String.Format(" {0},{1},{2},{3},", FieldsComp.ReceptorRFC, FieldsComp.ReceptorRazonSocial, FieldsComp.ReceptorNoExterior, FieldsComp.ReceptorCalle))
            Script.AppendLine(String.Format(" {0},{1},{2},{3},{4},", FieldsComp.ReceptorCodigoPostal, FieldsComp.ReceptorColonia, FieldsComp.ReceptorEstado, FieldsComp.ReceptorMunicipio, FieldsComp.ReceptorPais))
            ' The payment-method column becomes a three-part name. With Satellite 1 and
            ' MetodoDePago set to X, it reads TICO.X.Descripcion. The conditions and
            ' form-of-payment columns read Descripcion from whatever those field names resolve to.
            Script.AppendLine(String.Format(" {0}.{1}.Descripcion as 'Metodo de Pago',{2}.Descripcion as 'Condiciones de pago',{3}.Descripcion as 'Forma de pago',", TablaCondicionesDePago, FieldsMaestra.MetodoDePago, FieldsComp.CondicionesDePago, FieldsComp.FormaDePago))
            Script.AppendLine(String.Format(" {0} as 'Mes',{1} as 'Año',", FieldsMaestra.Mes, FieldsMaestra.Año))
            Script.AppendLine(String.Format(" {0},{1},{2},", FieldsComp.CfdiRelacionadoUUID, FieldsComp.CfdiRelacionadoTipoRelacion, FieldsComp.ReceptorResidenciafiscal))
            Script.AppendLine(String.Format(" {0},{1},{2},", FieldsComp.ReceptorNumRegIdTrib, FieldsComp.ReceptorUsoCFDI, FieldsComp.CantidadConLetra))
            ' Only a value equal to 1 yields SI. Zero, any other number and NULL fall to the ELSE
            ' branch and yield NO.
            Script.AppendLine(String.Format(" {0}, {1} as 'Clave Nómina',{2} as 'Tipo Nómina',{3} as 'Periodicidad', CASE WHEN {4}=1 THEN 'SI' ELSE 'NO' END  as 'Acuse Cancelado',", FieldsMaestra.Informacion, FieldsMaestra.ClaveNomina, FieldsMaestra.TipoNomina, FieldsMaestra.PeriodicidadPago, FieldsMaestra.AcuseCancelado))
            Script.AppendLine(String.Format(" 'Nomina Cancelada' as 'Info Nomina', '' as 'Observaciones', '' as 'Num. Cuenta',"))
            Script.AppendLine(String.Format(" {0} as 'Sello CFD',{1} as 'Sello SAT',", FieldsComp.SelloCFD, FieldsComp.SelloSAT))
            Script.AppendLine(String.Format(" '' as 'Cadena original del complemento del SAT',"))
            ' The resolved client table name is used here as a column name under the Sucursal
            ' alias, not as a table.
            Script.AppendLine(String.Format(" {0} as 'Numero de Certificado', Sucursal.{1},", FieldsComp.NoCertificadoSAT, TablaCliente))
            ' In the same way, the category table name serves as the qualifier of the maestra ID
            ' field, for example CATE-resolved-name.ID when Satellite is not 1.
            Script.AppendLine(String.Format(" {0}.{1},FACT.{2},", TablaCategoriaDeProducto, FieldsMaestra.ID, FieldsComp.IdgMaestra))
            Script.AppendLine(String.Format(" {0} as 'Fecha',", FieldsMaestra.FechaFacturacion))
            ' CONVERT gives the empty placeholder columns a declared VARCHAR length of 15 and 60
            ' instead of the type of a bare empty literal.
            Script.AppendLine(String.Format(" '' AS RefNCR, CONVERT(VARCHAR(15), '') AS 'RefNCT', CONVERT(VARCHAR(60), '') AS 'Id',"))
            ' Origen appears a second time here, and FechaFacturacion also fills Fecha and Fecha
            ' de Cancelación, so the result carries repeated source columns.
            Script.AppendLine(String.Format(" {0} as 'Origen',{1} AS 'Cancelada',{2} as 'Fecha de Cancelación',", FieldsMaestra.Origen, FieldsMaestra.Cancelado, FieldsMaestra.FechaFacturacion))
            ' The last column has no trailing comma, so a FROM clause can follow directly.
            Script.AppendLine(String.Format(" '' as 'Motivo de Cancelacion', '' as 'Folio Sustitucion'"))

            Return Script.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "StoredProcedures Consulta Generica"

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Resolves the header table for BookName on the given connection, reads the rows whose UUID
    ''' matches, and maps the first one through GetEntityObjects. It returns Nothing when the table
    ''' name is empty or no row matches.
    ''' </summary>
    Public Function GetEntityObjectsByUUIDFenreVik(ByVal UUID As String, ByVal ConexionFenreVik As String) As CLS_gMaestraInfo
        Try
            Dim dt As DataTable
            Dim LookingFor As eBOOK.DataLayer.CLS_MAESTRA
            LookingFor = New eBOOK.DataLayer.CLS_MAESTRA()
            LookingFor.ConnectionString = ConexionFenreVik
            ' _bookTable is an instance field, so each call overwrites the table name left by the previous
            ' call on the same object.
            _bookTable = LookingFor.GetHeaderTableName(BookName)
            ' When the table name comes back empty, dt stays Nothing, and the code falls through
            ' to Return Nothing.
            If Not String.IsNullOrEmpty(_bookTable) Then
                ' The UUID is quote-escaped inline, the same way EscaparTexto does it.
                dt = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1} = '{2}'", _bookTable, "UUID", Replace(UUID, "'", "''")), ConexionFenreVik, 0)
            End If
            If dt Is Nothing Then
            Else
                ' Only the first row is mapped, even if several rows share the UUID.
                If dt.Rows.Count > 0 Then
                    Return GetEntityObjects(dt.Rows(0))
                End If
            End If
        Catch ex As Exception
            ' Rewraps the error as a plain Exception that carries only the original message, so
            ' callers cannot catch it by its original type.
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one batch with two INSERTs into the eFacFB1 header table, a SELECT that returns the
    ''' stored ID for the UUID, and a PRINT status block. It runs the batch and returns that ID as
    ''' text, or an empty string when no row comes back.
    ''' </summary>
    Public Function InsertarNominaWsFenreVik(ByVal gMaestraInfo As CLS_gMaestraInfo, ConexionFenreVik As String) As String
        Try
            Dim myMaestra As eBOOK.DataLayer.CLS_MAESTRA = New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConexionFenreVik}
            Dim TablaMaestra As String = myMaestra.GetHeaderTableName("eFacFB1")
            Dim TablaRemisionLibro As String = myMaestra.GetHeaderTableName("eFacAdH")
            Dim book As eBook.BusinessLayer.CLS_Book = New eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConexionFenreVik}
            Dim bookInfo As eBook.EntityObjects.CLS_BookInfo = New eBook.EntityObjects.CLS_BookInfo
            ' This book ID is only echoed back as the IdBook column of the final SELECT.
            Dim bookId As Integer = book.GetBook("eFacFB1").Id
            ' The first INSERT takes its values from a SELECT over the table itself. With no GROUP
            ' BY, MAX yields one row even on an empty table, so the new ID is 1 there, or 42 when
            ' the largest existing ID is 41.
            Dim ScriptInsertMaestra As String = "--PRIMEROS 2 REMISION EN MAESTRA" + vbCr + String.Format("INSERT INTO {0}(ID,UUID,SERIE,FOLIO,ORIGEN,TIPO_COMPROBANTE,FECHA_TIMBRADO,RFCEMISOR,RAZONSOCIALEMISOR,RFCRECEPTOR,RAZONSOCIALRECEPTOR,TOTAL,FECHA_FACTURACION,AGRUPADOR,OBSERVACIONES1,DESCUENTO,SUBTOTAL) SELECT ISNULL(MAX(ID),0)+1,'{1}',", TablaMaestra, EscaparTexto(gMaestraInfo.uuid)) + vbCr
            ScriptInsertMaestra += String.Format("--DATOS DEL COMPROBANTE") + vbCr
            ScriptInsertMaestra += vbCr
            ScriptInsertMaestra += String.Format("'{0}','{1}',", EscaparTexto(gMaestraInfo.Serie), EscaparTexto(gMaestraInfo.Folio)) + vbCr
            ScriptInsertMaestra += String.Format("'{0}','{1}',", EscaparTexto(gMaestraInfo.Origen), EscaparTexto(gMaestraInfo.TipoComprobante)) + vbCr
            ' Dates are written as yyyyMMdd HH:mm:ss. SQL Server reads this form the same way
            ' under any language setting.
            ScriptInsertMaestra += String.Format("'{0}','{1}','{2}',", gMaestraInfo.FechaTimbrado.ToString("yyyyMMdd HH:mm:ss"), EscaparTexto(gMaestraInfo.RFCEmisor), EscaparTexto(gMaestraInfo.RazonSocialEmisor)) + vbCr
            ' Total, and later Descuento and Subtotal, are written unquoted as numbers from their
            ' default string form.
            ScriptInsertMaestra += String.Format("'{0}','{1}',{2},'{3}',", EscaparTexto(gMaestraInfo.RFCReceptor), EscaparTexto(gMaestraInfo.RazonSocialReceptor), gMaestraInfo.Total, gMaestraInfo.FechaFacturacion.ToString("yyyyMMdd HH:mm:ss")) + vbCr
            ScriptInsertMaestra += String.Format("--DATOS DE AGRUPACION") + vbCr
            ScriptInsertMaestra += String.Format("'{0}','{1}',{2},{3}", EscaparTexto(gMaestraInfo.AgrupacionId), EscaparTexto(gMaestraInfo.Observaciones1), gMaestraInfo.Descuento, gMaestraInfo.Subtotal) + vbCr
            ' The NOT EXISTS condition is tested on the aggregated row, so no row is produced
            ' when the UUID exists.
            ScriptInsertMaestra += String.Format("FROM {0} HAVING NOT EXISTS(SELECT ID FROM {0} WHERE UUID = '{1}')", TablaMaestra, EscaparTexto(gMaestraInfo.uuid)) + vbCr
            ScriptInsertMaestra += "--SEGUNDA REMISION EN MAESTRA"
            ScriptInsertMaestra += vbCr
            ScriptInsertMaestra += vbCr
            ' The second INSERT uses VALUES with a scalar subquery for the next ID, and it also
            ' fills ANIO and MES. Unlike the first INSERT, it has no NOT EXISTS condition.
            ScriptInsertMaestra += String.Format("INSERT INTO {0}(ID,UUID,SERIE,FOLIO,ORIGEN,TIPO_COMPROBANTE,FECHA_TIMBRADO,RFCEMISOR,RAZONSOCIALEMISOR,RFCRECEPTOR,RAZONSOCIALRECEPTOR,TOTAL,FECHA_FACTURACION,ANIO,MES,AGRUPADOR,OBSERVACIONES1,DESCUENTO,SUBTOTAL) VALUES((SELECT ISNULL(MAX(ID),0)+1 FROM {0}),", TablaMaestra) + vbCr
            ScriptInsertMaestra += String.Format("'{0}','{1}','{2}','{3}','{4}',", EscaparTexto(gMaestraInfo.uuid), EscaparTexto(gMaestraInfo.Serie), EscaparTexto(gMaestraInfo.Folio), EscaparTexto(gMaestraInfo.Origen), EscaparTexto(gMaestraInfo.TipoComprobante)) + vbCr
            ScriptInsertMaestra += String.Format("'{0}','{1}','{2}','{3}',", gMaestraInfo.FechaTimbrado.ToString("yyyyMMdd HH:mm:ss"), EscaparTexto(gMaestraInfo.RFCEmisor), EscaparTexto(gMaestraInfo.RazonSocialEmisor), EscaparTexto(gMaestraInfo.RFCReceptor)) + vbCr
            ' Año and Mes are written unquoted into ANIO and MES.
            ScriptInsertMaestra += String.Format("'{0}',{1},'{2}',{3},{4},", EscaparTexto(gMaestraInfo.RazonSocialReceptor), gMaestraInfo.Total, gMaestraInfo.FechaFacturacion.ToString("yyyyMMdd HH:mm:ss"), gMaestraInfo.Año, gMaestraInfo.Mes) + vbCr
            ScriptInsertMaestra += String.Format("'{0}','{1}',{2},{3})", EscaparTexto(gMaestraInfo.AgrupacionId), EscaparTexto(gMaestraInfo.Observaciones1), gMaestraInfo.Descuento, gMaestraInfo.Subtotal) + vbCr
            ScriptInsertMaestra += String.Format(String.Empty) + vbCr
            ScriptInsertMaestra += vbCr + "--INSERCIÓN EN ENCABEZADO DE LIBRO (BOOK 126) " + vbCr
            ' This SELECT is the only statement in the batch that returns rows, so it is what
            ' ExecuteDatatable receives. It lists every row stored under the UUID.
            ScriptInsertMaestra += String.Format("SELECT ID, {0} AS IdBook FROM {1}", bookId, TablaMaestra) + vbCr
            ScriptInsertMaestra += String.Format("WHERE UUID = '{0}'", EscaparTexto(gMaestraInfo.uuid)) + vbCr
            ScriptInsertMaestra += String.Format("--INSERCIÓN EN BOOK {0} ", bookId) + vbCr
            ScriptInsertMaestra += String.Format(String.Empty) + vbCr
            ScriptInsertMaestra += vbCr
            ' @@ERROR reflects only the statement just before it, here the SELECT. The PRINT
            ' messages produce no rows.
            ScriptInsertMaestra += "IF @@ERROR = 0" + vbCr
            ScriptInsertMaestra += "BEGIN --OK" + vbCr
            ScriptInsertMaestra += "    PRINT 'REMISION REGISTRADA'" + vbCr
            ScriptInsertMaestra += String.Format("END") + vbCr
            ScriptInsertMaestra += "ELSE" + vbCr
            ScriptInsertMaestra += "BEGIN --ERROR" + vbCr
            ScriptInsertMaestra += "    PRINT 'ERROR EN REMISION'" + vbCr
            ScriptInsertMaestra += "END --FIN"
            ' The table holds the rows of the final SELECT, so row 0 carries the ID of the first
            ' matching record.
            Dim dtbConceptosRemision As DataTable = SqlHelper.ExecuteDatatable(ScriptInsertMaestra.ToString, ConexionFenreVik)
            If dtbConceptosRemision.Rows.Count >= 1 Then
                If Not String.IsNullOrEmpty(dtbConceptosRemision(0).Item("ID").ToString) Then
                    Return dtbConceptosRemision(0).Item("ID").ToString
                End If
            End If
            Return String.Empty
        Catch ex As Exception
            ' After the message box, the function ends without a Return, so a failure yields
            ' Nothing to the caller rather than an empty string.
            MessageBox.Show(ex.Message, "AgregarRegistroMaestraFenreVik", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
#End Region


End Class
End Namespace
