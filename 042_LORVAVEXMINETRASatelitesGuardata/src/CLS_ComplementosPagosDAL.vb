' Widens three columns of a payments header table to NVARCHAR(MAX), touching only those not
' already unbounded. The table name is resolved once, and one T-SQL script holding three guarded
' blocks is built and then run in a single call. Running it again changes nothing once all three
' columns are MAX.
#Region "Imports"

Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects


#End Region

Partial Public Class CLS_ComplementosPagosDAL
    Inherits CLS_BaseDataObject

#Region "Public Methods"

    Public Sub VerifyFieldsPagos()

        Try

            ' The same resolved name goes into both the INFORMATION_SCHEMA check and the ALTER, so
            ' each guard tests the very table it alters.
            Dim strTableNamePagos As String = New CLS_MAESTRA().GetHeaderTableName(BookName2.ToString)

            Dim sbClearText As New Text.StringBuilder

            Dim fieldName As String = String.Empty

            fieldName = FieldName2.CadPago

            ' INFORMATION_SCHEMA reports CHARACTER_MAXIMUM_LENGTH as -1 for MAX types, so a column
            ' that is already NVARCHAR(MAX) makes the guard false and its ALTER is skipped.
            sbClearText.AppendLine(String.Format("IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}' AND CHARACTER_MAXIMUM_LENGTH = -1)", _
                                                strTableNamePagos, _
                                                fieldName))
            sbClearText.AppendLine("BEGIN")

            sbClearText.AppendLine(String.Format("    ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(MAX)", _
                                            strTableNamePagos, _
                                            fieldName))
            sbClearText.AppendLine("END")

            ' Each column repeats the same IF/BEGIN/END block, so another column is added by
            ' reassigning fieldName and appending one more block.
            fieldName = FieldName2.CertPago
            sbClearText.AppendLine(String.Format("IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}' AND CHARACTER_MAXIMUM_LENGTH = -1)", _
                                                strTableNamePagos, _
                                                fieldName))
            sbClearText.AppendLine("BEGIN")

            sbClearText.AppendLine(String.Format("    ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(MAX)", _
                                            strTableNamePagos, _
                                            fieldName))
            sbClearText.AppendLine("END")

            fieldName = FieldName2.SelloPago
            sbClearText.AppendLine(String.Format("IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}' AND CHARACTER_MAXIMUM_LENGTH = -1)", _
                                               strTableNamePagos, _
                                                fieldName))
            sbClearText.AppendLine("BEGIN")

            sbClearText.AppendLine(String.Format("    ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(MAX)", _
                                            strTableNamePagos, _
                                            fieldName))
            sbClearText.AppendLine("END")


            ' The whole script goes to the trace output before it runs.
            Trace.WriteLine(sbClearText.ToString)
            SqlHelper.ExecuteNonQuery(sbClearText.ToString, _
                                   ConnectionString, _
                                   9999)

        Catch

            ' A bare Throw rethrows the original exception with its stack trace unchanged.
            Throw

        End Try

    End Sub

#End Region

End Class
