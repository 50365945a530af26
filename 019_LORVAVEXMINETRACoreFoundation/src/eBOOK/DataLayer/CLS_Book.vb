' Shared helpers for books: a reserved-name check, a lookup of the highest document number by book
' id or by book name, fixed token strings, and a check that a document exists in a book. The two
' SQL helpers first resolve the book's header table through Functions.GetHeaderTableName and build
' their queries on that name. They catch any exception and rethrow a new Exception that carries
' only a Spanish message text. isReservedName instead reports its errors in a message box.
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer
    Public Class CLS_Book
        Public Shared Function isReservedName(ByVal FieldName As String) As Boolean
            Try
                Dim reservedNames() As String = Functions.ReservedNames
                For i As Integer = 0 To reservedNames.Length - 1
                    ' Both sides are trimmed and upper-cased, so " fecha " matches "FECHA".
                    If reservedNames(i).Trim.ToUpper = FieldName.Trim.ToUpper Then Return True
                Next
                Return False
            Catch ex As Exception
                ' After the box is closed, the function ends without a Return and so yields False,
                ' the Boolean default.
                MessageBox.Show("Exception in Procedure: " & ex.TargetSite.Name & " - Message: " & ex.Message, "isReservedName", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Retorna el número de documento máximo asignado en un libro
        ''' </summary>
        ''' <returns>Número máximo de documento</returns>
        Public Shared Function GetLastAssignedDocumentNumber(ByVal BookId As Integer) As Integer
            Try
                Dim tableName As String = Functions.GetHeaderTableName(BookId)
                ' If no table name is found, the If is skipped and the function falls through,
                ' returning the Integer default of 0.
                If String.IsNullOrEmpty(tableName) = False Then
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select Max(Doc_Cve_Doc) from {0}", tableName), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    If dt IsNot Nothing Then
                        If dt.Rows.Count > 0 Then
                            ' MAX over an empty table gives one row holding NULL. For a book with
                            ' no documents the code reaches Return 0, and with documents 1 to 7 it
                            ' returns 7.
                            If Not IsDBNull(dt.Rows(0)(0)) Then
                                Return CInt(dt.Rows(0)(0))
                            End If
                        End If
                    End If
                    Return 0
                End If
            Catch ex As Exception
                Dim errormes As String = String.Format("Error al recuperar el número máximo de documento: {0}", ex.Message)
                Console.WriteLine(errormes)
                Throw New Exception(errormes)
            End Try
        End Function
        ''' <summary>
        ''' Retorna el número de documento máximo asignado en un libro
        ''' </summary>
        ''' <returns>Número máximo de documento</returns>
        Public Shared Function GetLastAssignedDocumentNumber(ByVal BookName As String) As Integer
            Try
                ' The name is resolved to an id and the call delegates to the Integer overload. An
                ' error raised there is wrapped a second time, so the message prefix appears
                ' twice.
                Dim BookId As Integer = New CLS_Conf_Bloq().GetBookId(BookName)
                Return GetLastAssignedDocumentNumber(BookId)
            Catch ex As Exception
                Dim errormes As String = String.Format("Error al recuperar el número máximo de documento: {0}", ex.Message)
                Console.WriteLine(errormes)
                Throw New Exception(errormes)
            End Try
        End Function

        Public Shared Function MinetraVariables() As String
            Return "[MinetraSystemDate]"
        End Function

        Public Shared Function MinetraWrite(ByVal AssemblyBookId As String) As String
            ' Example: MinetraWrite("12") returns "Assem_Ln_12".
            Dim str As String = "Assem_Ln_{0}"
            ' The id is inserted as given, without validation, so an empty string yields
            ' "Assem_Ln_".
            Return String.Format(str, AssemblyBookId)
        End Function

        Public Shared Function DocumentExistsInBook(ByVal BookId As Integer, ByVal DocumentId As Integer) As Boolean
            Try
                Dim TABLE As String = Functions.GetHeaderTableName(BookId)
                If String.IsNullOrEmpty(TABLE) = False Then
                    Dim str As New StringBuilder
                    ' The count includes only rows for this book with Assem_Status = 0 and the
                    ' given document number. The line breaks added by AppendLine act as whitespace
                    ' in the SQL text.
                    str.AppendLine(String.Format("SELECT COUNT(*) FROM {0} WHERE Bok_Cve_Bol = {1}", TABLE, BookId))
                    str.AppendLine("AND Assem_Status = 0")
                    str.AppendLine("AND Doc_Cve_Doc = ")
                    str.AppendLine(CStr(DocumentId))
                    ' Returns True only when the count is exactly 1, so a count of 0 or 2 both
                    ' give False.
                    Return CInt(SQLDisconectedSchema.ExecuteScalar(str.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) = 1
                Else
                    ' This exception is caught by the Catch just below and rethrown with the
                    ' validation prefix added.
                    Throw New Exception(String.Format("NO existe el libro con Id: {0}", BookId))
                End If
            Catch ex As Exception
                Dim errmes As String = String.Format("Error al validar la existencia del documento: {0}", ex.Message)
                Console.WriteLine(errmes)
                Throw New Exception(errmes)
            End Try
        End Function
    End Class
End Namespace
