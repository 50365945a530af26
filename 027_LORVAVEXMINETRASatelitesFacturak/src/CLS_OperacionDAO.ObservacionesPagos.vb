' Rewrites payment rows in operaciones_pagos through one batch of SQL UPDATE statements and
' assigns an order number to an operation's header row. Both methods give CLS_MAESTRA the DAO's
' connection string so it can resolve the header table name, and then run their SQL through
' SqlHelper.ExecuteNonQuery on that same connection. The first method shows any error in a message
' box, while the second wraps the error and throws it.
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Actualiza las observaciones de los pagos
    ''' </summary>
    Public Overridable Function AlterObservacionesPagos() As Integer
        ' Stays 0 when the batch fails, so callers get 0 back after the message box is shown.
        Dim results As Integer

        Try
            Dim strBuilder As New StringBuilder

            Dim maestra As New CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            ' The header table resolved for Operacion.RTABLE_NAME fills the {0} placeholder in the
            ' two joined UPDATEs below.
            Dim tableName As String = maestra.GetHeaderTableName(Operacion.RTABLE_NAME)
            ' CONCAT appends the id, so operacion_id 57 becomes 'Pago de la operacion 57'. Rows
            ' that were already rewritten no longer match the WHERE, so running this again leaves
            ' them as they are.
            strBuilder.AppendLine(String.Format("UPDATE operaciones_pagos SET observaciones=CONCAT('Pago de la operacion ', operacion_id) where observaciones='Pago de la operacion' or observaciones=''"))
            ' This statement and the next one split rows on tipo_pago_id = 2 versus != 2. Under
            ' SQL comparison rules, a row whose tipo_pago_id is NULL matches neither.
            strBuilder.AppendLine(String.Format("UPDATE operaciones_pagos SET metodo_pago='PPD', no_parcialidad=1, noPagoFiscal=1 where tipo_pago_id=2"))
            strBuilder.AppendLine(String.Format("UPDATE operaciones_pagos SET metodo_pago='PUE' where tipo_pago_id!=2"))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            ' Inner joins limit the update to payments whose operation has a header row and whose
            ' moneda_id exists in monedas. Matching rows get fixed literal values.
            strBuilder.AppendLine(String.Format("UPDATE {0} F INNER JOIN operaciones_pagos P ON F.operacion_id=P.operacion_id INNER JOIN monedas M ON P.moneda_id=M.moneda_id SET P.tipo_cambio=1.0, P.moneda_id=18, P.no_parcialidad=1, P.noPagoFiscal=1 where F.moneda_id=100", tableName))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            ' X holds each operation's highest noPagoFiscal, and IFNULL turns a missing maximum
            ' into 1. For example, a maximum of 3 gives 4. The clave_sat filter reads currencies
            ' as the earlier statements in this batch left them, so the order of statements
            ' matters.
            strBuilder.AppendLine(String.Format("UPDATE {0} F INNER JOIN operaciones O on F.pago_referenciado_id=o.referencia INNER JOIN operaciones_pagos P ON O.operacion_id=P.operacion_id INNER JOIN (select operacion_id, max(noPagoFiscal) AS maxPago from operaciones_pagos group by operacion_id) X ON X.operacion_id=P.operacion_id INNER JOIN monedas M ON P.moneda_id=M.moneda_id SET P.moneda_id=F.moneda_id, P.noPagoFiscal=IFNULL(X.maxPago+1, 1) WHERE  P.tipo_pago_id=2 AND M.clave_sat='MXN'", tableName))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))
            strBuilder.AppendLine(String.Format(""))

            ' All statements go to the server as one command text over the DAO's connection.
            results = SqlHelper.ExecuteNonQuery(strBuilder.ToString(), Me.ConnectionString)

        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try

        Return results
    End Function

    Public Function UpdatePedidoPreFactura(ByVal OperacionId As Integer, ByVal SerieName As String, ByVal Pedido As Integer) As Integer
        Dim results As Integer

        Try
            Dim maestra As New CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            Dim serieDAO As CLS_SerieBAL = New CLS_SerieBAL
            Dim serie As CLS_SerieInfo = serieDAO.GetSeriesBySerie(SerieName)
            ' The series' BookId, not a fixed name, chooses which header table receives the order
            ' number.
            Dim tableName As String = maestra.GetHeaderTableName(serie.BookId)

            ' Both values are integers, so the formatted SQL contains only digits at those
            ' positions.
            results = SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET pedido={1} where operacion_id={2}", tableName, Pedido, OperacionId), Me.ConnectionString)
        Catch ex As Exception
            ' Only the message text of the original exception is kept in the new exception, and it
            ' is rethrown to the caller instead of being displayed.
            Throw New Exception(String.Format("Ocurrio un error al asignar el pedido  Detalles: {0}", ex.Message))
        End Try

        Return results
    End Function


End Class
