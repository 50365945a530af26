Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject


#Region " Propiedades "

#End Region

#Region " Campos Privados "
#End Region

#Region " Métodos "

    Public Function GetAllComprobantesTable() As DataTable
        Try
            Dim strSQL As String = String.Format(QUERY_SELECT_HEADER_ALL_AND_JOIN, BookName)
            Dim dtt As DataTable = SqlHelper.ExecuteDatatable(strSQL, MyBase.ConnectionString)
            strSQL = String.Empty
            Dim tableName As String = "MAESTRA"
            Dim rowCount As Integer = dtt.Rows.Count
            Dim index As Integer = 1
            Dim voMaestra As New CLS_MAESTRA With {.ConnectionString = MyBase.ConnectionString}
            For Each dr As DataRow In dtt.Rows
                Dim currentTableNum As Integer = dr("TABLA")
                Dim detailTableName As String = voMaestra.GetHeaderTableName(currentTableNum)
                strSQL += String.Format(" INNER JOIN {0}D {0}D ON {0}D.{1:s} = MAESTRA.FICHA_ID", detailTableName, JOIN_COLUMN_FOR_DETAIL)
                strSQL &= IIf(rowCount > index, String.Format(JOIN_NEXT_TABLE, TBL_CFDi_FACTURAK, tableName), String.Empty)
                index += 1
            Next
            strSQL = strSQL & TBL_CFDi_FACTURAK & Space(1) & " WHERE MAESTRA.ESBORRADO = 0 ORDER BY MAESTRA.FICHA_ID ASC"
            Return SqlHelper.ExecuteDatatable(strSQL, MyBase.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetComprobantesbyFecha(ByVal InitialDate As Date) As DataTable
        Try
            Dim strSQL As String = String.Format(QUERY_SELECT_HEADER_BY_DATE, Me.BookName, InitialDate.Year, InitialDate.Month.ToString("00"))
            Dim firstTable As Integer = CInt(ExecuteScalar(strSQL))
            strSQL = String.Format(QUERY_SELECT_HEADER_ALL_BY_DATE, Me.BookName, firstTable)
            Dim dtt As DataTable = SqlHelper.ExecuteDatatable(strSQL, MyBase.ConnectionString)
            strSQL = String.Empty
            Dim tableName As String = "MAESTRA"
            Dim rowCount As Integer = dtt.Rows.Count
            Dim index As Integer = 1
            Dim voMaestra As New CLS_MAESTRA With {.ConnectionString = MyBase.ConnectionString}
            For Each dr As DataRow In dtt.Rows
                Dim tableNumber As Integer = CInt(dr("TABLA"))
                Dim detailTableName As String = voMaestra.GetHeaderTableName(tableNumber)
                strSQL += String.Format(" INNER JOIN {0}D {0}D ON {0}D.{1:s} = MAESTRA.FICHA_ID WHERE (PERIODO = '{2}')", detailTableName, JOIN_COLUMN_FOR_DETAIL, Format(InitialDate, "yyyyMM"))
                strSQL &= IIf(rowCount > index, String.Format(JOIN_NEXT_TABLE, TBL_CFDi_FACTURAK, tableName), String.Empty)
                index += 1
            Next
            Return SqlHelper.ExecuteDatatable(strSQL, MyBase.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesToReportTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Try
            Dim ye As String = Format(Anio, "0000")
            Dim mo As String = Format(Mes, "0000")
            Dim period As String = Me.BookName & ye & mo
            period = String.Format(QUERY_SELECT_TABLES_BY_PERIOD, period)
            Dim strSQL As String = String.Format(QUERY_SELECT_HEADER_BY_PERIOD, period)
            Dim dtt As DataTable = MyBase.ExecuteDatatable(strSQL)
            strSQL = String.Empty
            Dim tableName As String = "MAESTRA"
            Dim rowCount As Integer = dtt.Rows.Count
            Dim index As Integer = 1
            Dim voMaestra As New CLS_MAESTRA With {.ConnectionString = MyBase.ConnectionString}
            For Each dr As DataRow In dtt.Rows
                Dim tableNumber As Integer = CInt(dr("TABLA"))
                Dim detailTableName As String = voMaestra.GetHeaderTableName(tableNumber)
                strSQL += String.Format(JOIN_QUERY_FOR_DETAILS_BY_PERIOD, detailTableName, Anio.ToString, Mes.ToString)
                strSQL &= IIf(rowCount > index, String.Format(JOIN_NEXT_TABLE, TBL_CFDi_FACTURAK, tableName), String.Empty)
                index += 1
            Next
            Return MyBase.ExecuteDatatable(strSQL)

        Catch ex As Exception
            Dim err As String = $"Error al recuperar comprobantes de la fecha. {ex.Message}"
            Console.WriteLine(err)
            Throw New Exception(err)
        End Try
    End Function

    Public Function GetComprobanteTableSchema() As DataTable
        Return MOD_Funciones.GetHeaderTableSchema(Me.BookName)
    End Function

    Public Function GetComprobantesTables() As DataTable
        Dim sql As New StringBuilder
        Try
            sql.AppendFormat(SELECT_ALL, TBL_CFDi_FACTURAK)
            sql.AppendFormat(CREATE_JOIN, TBL_CFDi_FACTURAK)
            sql.AppendFormat(CREATE_JOIN_ON, TBL_CFDi_FACTURAK)
            sql.AppendFormat(ADD_WHERE, BookName)
            Return MyBase.ExecuteDatatable(sql.ToString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetComprobantesNoEnviadosConcentradorTable(anio As Integer, mes As Integer) As DataTable
        Dim VoConcentrador As New BusinessLayer.Interfaces.CLS_ConcentradorBAL
        Dim c As EntityObjects.Interfaces.CLS_ConcentradorInfo = VoConcentrador.LoadGeneralConfiguracion()

        Try
            Dim ye As String = Format(anio, "0000")
            Dim mo As String = Format(mes, "0000")
            Dim period As String = Me.BookName & ye & mo
            period = String.Format(QUERY_SELECT_HEADER_BY_SENT_PERIOD, Me.BookName, period)
            Dim strSQL As String = String.Format(QUERY_SELECT_HEADER_BY_PERIOD, period)
            Dim dtt As DataTable = SqlHelper.ExecuteDatatable(strSQL, MyBase.ConnectionString)
            strSQL = String.Empty
            Dim tableName As String = "MAESTRA"
            Dim rowCount As Integer = dtt.Rows.Count
            Dim index As Integer = 1
            Dim voMaestra As New CLS_MAESTRA With {.ConnectionString = MyBase.ConnectionString}
            For Each dr As DataRow In dtt.Rows
                Dim tableNumber As Integer = CInt(dr("TABLA"))
                Dim detailTableName As String = voMaestra.GetHeaderTableName(tableNumber)
                strSQL += String.Format(JOIN_QUERY_FOR_DETAILS_BY_USED, c.claveSucursal, CheckedStatus.Yes.ToString, detailTableName, PaymentStatus.UnPaid.ToString)
                strSQL &= IIf(rowCount > index, String.Format(JOIN_NEXT_TABLE, TBL_CFDi_FACTURAK, tableName), String.Empty)
                index += 1
            Next
            Return SqlHelper.ExecuteDatatable(strSQL, MyBase.ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region " Funciones Privadas"

    Public Function ReplaceByDescripcion(BookName As String, Clave As String, Descripcion As String, FiltroValor As String) As String
        Dim daoMaestra As New CLS_MAESTRA With {.ConnectionString = MyBase.ConnectionString}
        Dim McTableName As String = daoMaestra.GetHeaderTableName(BookName)
        Dim cTableName As String = McTableName
        Dim dtC As DataTable = SqlHelper.ExecuteDatatable(String.Format(QUERY_GET_DESCRIPTION, cTableName, Clave, Descripcion, FiltroValor), MyBase.ConnectionString)
        If dtC IsNot Nothing AndAlso dtC.Rows.Count > 0 Then
            Return dtC.Rows(0)(Descripcion).ToString()
        Else
            Return String.Empty
        End If
    End Function
#End Region

End Class
