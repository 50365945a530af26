' Builds a query over TRX_PAGOS joined to CXC_FACTURAS on the related-document UUID, with a left
' join to CXC_COMPROBANTEPAGO on the voucher id. It is filtered to payments whose FechaDePago lies
' between two dates. The query counts distinct payment methods next to the invoice UUID and
' returns the rows through the inherited ExecuteDatatable. Configuration book names and company
' information are looked up before the text is assembled.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Interfaces


Public Class CLS_InterfazEvnerenDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Returns the rows of the built query. An exception from the lookups or from the query reaches
    ''' the caller unchanged.
    ''' </summary>
    Public Function GetComprobantesReceived(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
        Dim sql As New Text.StringBuilder
        Dim SqlSentence As String
        Dim ComprobanteTableName As String
        Dim ComprobanteTrxTableName As String
        Dim ComprobanteTrxPmtTableName As String
        Dim Result As New DataTable

        Try
            ' The book names are resolved on the instance connection string.
            ' CLS_InterfazDradaLinDAO and CLS_InterfazStoreProcedureDAO resolve theirs on
            ' SystemConnectionString instead.
            Dim ConfigBookAdapter As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ComprobanteTableName = ConfigBookAdapter.GetHeaderTableName(Facturak2.BookName)
            ComprobanteTrxTableName = ConfigBookAdapter.GetHeaderTableName(Facturak2P.BookName)
            ComprobanteTrxPmtTableName = ConfigBookAdapter.GetHeaderTableName(PaymentsFacturak.BookName)

            Dim CurrentCompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()
            sql.Append("SELECT ")
            sql.AppendLine(",COUNT(DISTINCT COP.MetPago) AS TOTAL_COMPLEMENTO_PAGO_PPD,CF.UUID")
            sql.AppendLine("FROM TRX_PAGOS  ")
            sql.AppendFormat("", CurrentCompaniaInfo.DomicilioFical.Referencia)
            sql.AppendLine("	INNER JOIN CXC_FACTURAS Cf  ")
            sql.AppendLine("	ON Cf.UUID_DOCTORELACIONADO =TRX_PAGOS.UUID_DOCTORELACIONADO  ")
            ' LEFT JOIN keeps payments that have no matching voucher row; COUNT(DISTINCT) ignores
            ' the NULL MetPago those rows carry.
            sql.AppendLine("	LEFT JOIN CXC_COMPROBANTEPAGO cop ")
            sql.AppendLine("	ON cop.Id = TRX_PAGOS.COMPROBANTE_PAGO_ID ")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendLine("")
            sql.AppendFormat("", ComprobanteTableName)
            sql.AppendFormat("", ComprobanteTrxTableName)
            sql.AppendFormat("", ComprobanteTrxPmtTableName)
            ' Both bounds are set to midnight, so BETWEEN includes the final day only at 00:00:00,
            ' and a payment at 10:00 on that day falls outside. The "/" in the format is the
            ' current culture's date separator, so the literal depends on machine settings.
            sql.AppendFormat("WHERE (TRX_PAGOS.FechaDePago BETWEEN '{0}' AND '{1}')", FechaInicial.ToString("yyyy/MM/dd 00:00:00"), FechaFinal.ToString("yyyy/MM/dd 00:00:00"))
            SqlSentence = sql.ToString()
            Result = ExecuteDatatable(SqlSentence, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

        'Return Value
        Return Result
    End Function

End Class

End Namespace
