Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf

Namespace eBook.BusinessLayer.Sinf
    ''' <summary>
    ''' The accounting (SINF) project's general configuration: the first row of its table
    ''' GeneralConfig (columns as CLS_GeneralConfigInfo.FieldNames name them), read on the
    ''' connection the caller gives.
    ''' </summary>
    Public Class CLS_GeneralConfigBAL
        Public Const TableName As String = "GeneralConfig"

        Public Property ConnectionString As String = LORVAVEX.EVRERA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>The configuration, Nothing when the table holds no row.</summary>
        Public Function GetEntityObject() As CLS_GeneralConfigInfo
            Dim Row As DataRow = FirstRow()
            If Row Is Nothing Then Return Nothing
            Dim Info As New CLS_GeneralConfigInfo
            RowMapping.FillSettings(Info, GetType(CLS_GeneralConfigInfo.FieldNames), Row)
            Return Info
        End Function

        ''' <summary>The account the posting of a cancelled service invoice is charged to; empty when the table has none.</summary>
        Public Function GetCtaBajaAldevia() As String
            Dim Row As DataRow = FirstRow()
            If Row Is Nothing OrElse Not Row.Table.Columns.Contains("CtaBajaAldevia") OrElse IsDBNull(Row("CtaBajaAldevia")) Then Return String.Empty
            Return CStr(Row("CtaBajaAldevia")).Trim
        End Function

        Private Function FirstRow() As DataRow
            Dim Table As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}] ORDER BY [{1}]", TableName, CLS_GeneralConfigInfo.FieldNames.Id), ConnectionString)
            If Table Is Nothing OrElse Table.Rows.Count = 0 Then Return Nothing
            Return Table.Rows(0)
        End Function
    End Class
End Namespace
