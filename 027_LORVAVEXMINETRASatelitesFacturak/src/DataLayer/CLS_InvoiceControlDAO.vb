' Keeps one control row per invoice, keyed by Serie, Folio and RFCEmisor, in the dbInvoiceControl
' table, with an IsProcessed flag that starts at 0. Insert first looks for a pending row with the
' same key and adds a new one only when none exists. It writes through the caller's
' CLS_SqlCommandWithTransaction, and SetAsProcessed later sets the flag to 1 through the same kind
' of transaction, so the caller decides when both commit. Delete and the table-creation call work
' on the system connection, outside any transaction.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace DataLayer

    Partial Public Class CLS_InvoiceControlDAO
        Inherits CLS_BaseDataObject
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const CreateTableScript As String = "CreateTableScript"

        ''' <summary>
        ''' Table name used by the INSERT, UPDATE and DELETE statements; Insert's duplicate check
        ''' writes the same name out literally.
        ''' </summary>
        Public Const BookName As String = "dbInvoiceControl"

        ''' <summary>
        ''' Column names shared by the statements below.
        ''' </summary>
        Public Class FieldNames
            Public Const Serie As String = "Serie"
            Public Const Folio As String = "Folio"
            Public Const CreationDate As String = "CreationDate"
            Public Const RFCEmisor As String = "RFCEmisor"
            Public Const IsProcessed As String = "IsProcessed"
        End Class

        ''' <summary>
        ''' Returns True on success and otherwise throws, so it never returns False; only the
        ''' message of the original error is carried into the new exception.
        ''' </summary>
        Public Shared Function CreateInvoiceControlTable() As Boolean

            Try
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(CreateTableScript, CONFIG.SystemConnectionString)
                Return True
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Error al crear tabla dbVoucherLines: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try

        End Function

        ''' <summary>
        ''' Returns False when an unprocessed row with the same three keys exists. Processed rows
        ''' are ignored by the check, so after SetAsProcessed("A","10",X) a second
        ''' Insert("A","10",X) returns True and adds another row.
        ''' </summary>
        Public Function Insert(serie As String, folio As String, rfcEmisor As String, _
                               Transaction As CLS_SqlCommandWithTransaction) As Boolean

            Try

                Dim sbSQL As New System.Text.StringBuilder
                Dim dtResult As DataTable

                ' This lookup uses the instance ConnectionString rather than the caller's
                ' transaction, so it cannot see rows inserted earlier in that transaction but not
                ' yet committed.
                dtResult = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM dbInvoiceControl WHERE Serie='{0}' AND Folio='{1}' AND RFCEmisor='{2}' AND IsProcessed=0", Funciones.sqlEscape(serie), Funciones.sqlEscape(folio), Funciones.sqlEscape(rfcEmisor)), ConnectionString, 90)

                If dtResult Is Nothing OrElse dtResult.Rows.Count <= 0 Then

                    sbSQL.AppendFormat("INSERT INTO {0} {1}", BookName, vbCrLf)

                    sbSQL.AppendFormat("({0},{1},{2},{3},{4}) {5}",
                                       FieldNames.Serie, FieldNames.Folio, FieldNames.CreationDate,
                                       FieldNames.RFCEmisor, FieldNames.IsProcessed, vbCrLf)

                    ' CreationDate comes from the database server clock.
                    sbSQL.AppendFormat("VALUES ('{0}','{1}',GETDATE(),'{2}',0) {3}",
                                       Funciones.sqlEscape(serie), Funciones.sqlEscape(folio),
                                       Funciones.sqlEscape(rfcEmisor), vbCrLf) 'Bool value = 0 negative

                    ' Runs inside the caller's transaction, so the row is kept only if the caller
                    ' commits.
                    Transaction.ExecuteScalar(sbSQL.ToString)
                    Return True
                Else
                    Return False 'Unique ID already exists
                End If


            Catch ex As Exception
                ' Errors are logged to the console and rethrown carrying only the message text.
                Dim ErrorMessage As String = String.Format("Error al insertar en " & BookName & ": {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try


        End Function

        ''' <summary>
        ''' Flags every row with the key, including rows already processed; it always returns True,
        ''' and any database error reaches the caller unhandled.
        ''' </summary>
        Public Function SetAsProcessed(Serie As String, Folio As String, RFCEmisor As String, Transaction As CLS_SqlCommandWithTransaction) As Boolean

            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine(String.Format("UPDATE {0} SET {1}=1 ", BookName, FieldNames.IsProcessed))
            sbSQL.AppendLine(String.Format("WHERE {0}='{1}' ", FieldNames.RFCEmisor, Funciones.sqlEscape(RFCEmisor)))
            sbSQL.AppendLine(String.Format("AND {0}='{1}' ", FieldNames.Serie, Funciones.sqlEscape(Serie)))
            sbSQL.AppendLine(String.Format("AND {0}='{1}' ", FieldNames.Folio, Funciones.sqlEscape(Folio)))

            Transaction.ExecuteNonQuery(sbSQL.ToString)

            Return True

        End Function

        ''' <summary>
        ''' Removes every row with the key, pending or processed, in its own statement outside any
        ''' transaction.
        ''' </summary>
        Public Function Delete(Serie As String, Folio As String, RFCEmisor As String) As Boolean

            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine(String.Format("DELETE FROM {0} ", BookName))
            sbSQL.AppendLine(String.Format("WHERE {0}='{1}' ", FieldNames.RFCEmisor, Funciones.sqlEscape(RFCEmisor)))
            sbSQL.AppendLine(String.Format("AND {0}='{1}' ", FieldNames.Serie, Funciones.sqlEscape(Serie)))
            sbSQL.AppendLine(String.Format("AND {0}='{1}' ", FieldNames.Folio, Funciones.sqlEscape(Folio)))

            Try
                DataAccess.SqlHelper.ExecuteNonQuery(sbSQL.ToString, CONFIG.SystemConnectionString)
                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al eliminar en " & BookName & ": {0}", ex.Message))
                ' Unlike Insert, a failure here is reported as False instead of being thrown.
                Return False
            End Try

        End Function

    End Class

End Namespace
