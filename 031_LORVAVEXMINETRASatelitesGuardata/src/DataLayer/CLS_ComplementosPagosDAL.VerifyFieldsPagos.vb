' Widens three payment columns of a book's header table to NVARCHAR(MAX) by building one T-SQL
' batch and running it once against ConnectionString. Each column has its own INFORMATION_SCHEMA
' guard, so a column that is already MAX is left untouched when this runs again.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BaseClass
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Enums
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Partial Public Class CLS_ComplementosPagosDAL
    Inherits Facturak.CLS_BaseDataObject

    Public Sub VerifyFieldsPagos()
        Try
            Dim objMaestra As New CLS_MAESTRA()
            Dim tableName As String = objMaestra.GetHeaderTableName(BookName2.ToString())
            Dim sb As New StringBuilder()
            Dim fieldName As String = FieldName2.CadPago
            ' SQL Server reports CHARACTER_MAXIMUM_LENGTH as -1 only for MAX types, so the ALTER
            ' below runs only while the column still has a fixed length.
            sb.AppendLine(String.Format("IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}' AND CHARACTER_MAXIMUM_LENGTH = -1)", tableName, fieldName))
            sb.AppendLine("BEGIN")
            sb.AppendLine(String.Format("    ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(MAX)", tableName, fieldName))
            sb.AppendLine("END")
            ' fieldName is reused, and the same guarded block repeats for each of the next two
            ' fields.
            fieldName = FieldName2.CertPago
            sb.AppendLine(String.Format("IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}' AND CHARACTER_MAXIMUM_LENGTH = -1)", tableName, fieldName))
            sb.AppendLine("BEGIN")
            sb.AppendLine(String.Format("    ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(MAX)", tableName, fieldName))
            sb.AppendLine("END")
            fieldName = FieldName2.SelloPago
            sb.AppendLine(String.Format("IF NOT EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = '{1}' AND CHARACTER_MAXIMUM_LENGTH = -1)", tableName, fieldName))
            sb.AppendLine("BEGIN")
            sb.AppendLine(String.Format("    ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(MAX)", tableName, fieldName))
            sb.AppendLine("END")
            ' The whole batch is written to Trace before it runs, then sent in a single
            ' ExecuteNonQuery call.
            Trace.WriteLine(sb.ToString())
            SqlHelper.ExecuteNonQuery(sb.ToString(), ConnectionString, 9999)
        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace, so callers see the database
            ' error unchanged.
            Throw
        End Try
    End Sub

End Class
End Namespace
