' Reads and writes addenda type records (a code and a description keyed by the numeric Num_Doc
' column) stored in the eBOOK book efact_AddendaType. Insert and Update pass field lists to the
' eBOOK InsertinBook and UpdateinBook helpers. The lookups first resolve the book's header table
' name through CLS_MAESTRA and then run SELECT text through SqlHelper. Every read path sends its
' rows through DataRowToEO, so column names and trimming are handled in one place. All members use
' the inherited ConnectionString.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
    Public Class CLS_AddendaTypeDAO
        Inherits CLS_BaseDataObject
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const Cte_Code As String = "code"
        Private Const Cte_Description As String = "description"
        Private Const Cte_Id As String = "Num_Doc"
        ''' <summary>
        ''' Filter masks for FindBy; the string variant adds the quotes itself, so callers must
        ''' double any apostrophes in the value first.
        ''' </summary>
        Private Const Cte_Mask_And As String = " AND {0}={1}"
        Private Const Cte_Mask_And_String As String = " AND {0}='{1}'"
        ''' <summary>
        ''' Shared by Insert and Update only; {0} receives the caught exception's message.
        ''' </summary>
        Private Const Cte_ReturnExceptionMessage As String = "Ocurrió un problema al guardar el tipo de addenda, {0}"
        ''' <summary>
        ''' Used as the book name for the write helpers and to look up the physical header table for
        ''' reads.
        ''' </summary>
        Public Const BookName As String = "efact_AddendaType"

        ''' <summary>
        ''' Sends only code and description, both as Char fields, and returns whatever InsertinBook
        ''' returns. On failure the message is written to the console and a new plain Exception is
        ''' thrown with the original message embedded. That new exception does not carry the
        ''' original exception type.
        ''' </summary>
        Public Function Insert(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As Integer
            Try
                Dim objFieldValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Cte_Code, AddendaTypeInfo.Code, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char))
                objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Cte_Description, AddendaTypeInfo.Description, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char))
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, objFieldValues, Nothing, ConnectionString)
            Catch ex As Exception
                Dim msg As String = String.Format(Cte_ReturnExceptionMessage, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Id is sent twice: as the Num_Doc field value and as the record key argument to
        ''' UpdateinBook. Errors are reported the same way as in Insert.
        ''' </summary>
        Public Function Update(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As Integer
            Try
                Dim objFieldValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                ' The integer Id is passed as text via CStr and flagged Numeric.
                objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Cte_Id, CStr(AddendaTypeInfo.Id), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Cte_Code, AddendaTypeInfo.Code, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char))
                objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Cte_Description, AddendaTypeInfo.Description, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char))

                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, objFieldValues, Nothing, AddendaTypeInfo.Id, ConnectionString)

            Catch ex As Exception
                Dim msg As String = String.Format(Cte_ReturnExceptionMessage, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Maps one row onto a new entity. A DBNull Num_Doc becomes 0. Null text columns become
        ''' empty strings, because DBNull.ToString yields String.Empty, and the values are then
        ''' trimmed.
        ''' </summary>
        Private Function DataRowToEO(ByVal Dr As DataRow) As CLS_AddendaTypeInfo
            Try
                Dim AddendaTypeInfo As New CLS_AddendaTypeInfo

                AddendaTypeInfo.Id = CInt(IIf(Not IsDBNull(Dr(Cte_Id)), Dr(Cte_Id), 0))

                AddendaTypeInfo.Code = Dr(Cte_Code).ToString().Trim()
                AddendaTypeInfo.Description = Dr(Cte_Description).ToString().Trim()

                Return AddendaTypeInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing when no row matches, and the first row when several do. Because Id is an
        ''' Integer, the formatted filter holds only digits, e.g. Id 7 gives "WHERE Num_Doc=7".
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As CLS_AddendaTypeInfo
            Try
                Dim objMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tabla As String = objMaestra.GetHeaderTableName(CLS_AddendaTypeDAO.BookName)
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}={2}", tabla, Cte_Id, Id), ConnectionString)
                Dim AddendaTypeInfo As CLS_AddendaTypeInfo = Nothing
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim Dr As DataRow = dt.Rows(0)
                        AddendaTypeInfo = DataRowToEO(Dr)
                    End If
                End If
                Return AddendaTypeInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        Public Function GetEntityObject(Code As String) As CLS_AddendaTypeInfo
            Try
                Dim objMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tabla As String = objMaestra.GetHeaderTableName(CLS_AddendaTypeDAO.BookName)
                ' A Nothing code is searched as an empty string, and apostrophes are doubled, so
                ' O'X is sent as 'O''X'.
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1}='{2}'", tabla, Cte_Code, If(Code, String.Empty).Replace("'", "''")), ConnectionString)
                Dim AddendaTypeInfo As CLS_AddendaTypeInfo = Nothing
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim Dr As DataRow = dt.Rows(0)
                        AddendaTypeInfo = DataRowToEO(Dr)
                    End If
                End If
                Return AddendaTypeInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Filters only on properties whose values differ from those of a freshly constructed
        ''' CLS_AddendaTypeInfo. It returns Nothing, not an empty list, when the criteria object is
        ''' Nothing or no row matches.
        ''' </summary>
        Public Function FindBy(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As List(Of CLS_AddendaTypeInfo)
            Try
                Dim objEntity As List(Of CLS_AddendaTypeInfo) = Nothing
                If (AddendaTypeInfo IsNot Nothing) Then
                    Dim Tmp As New CLS_AddendaTypeInfo
                    ' The always-true seed lets every later condition start with AND.
                    Dim whereclause As New StringBuilder("Where 1=1 ")
                    With AddendaTypeInfo
                        ' e.g. with only Id = 5 differing, the clause becomes "Where 1=1  AND
                        ' Num_Doc=5".
                        If .Id <> Tmp.Id Then
                            whereclause.Append(String.Format(Cte_Mask_And, Cte_Id, .Id))
                        End If
                        ' The comparison ignores case and surrounding spaces, but the value
                        ' appended to the clause is the untrimmed code as given.
                        If .Code.Trim().ToUpper() <> Tmp.Code.Trim().ToUpper() Then
                            whereclause.Append(String.Format(Cte_Mask_And_String, Cte_Code, .Code.Replace("'", "''")))
                        End If
                        ' A Nothing description counts as empty on both sides, so it never adds a
                        ' condition against an empty default.
                        If If(.Description, String.Empty).Trim().ToUpper() <> If(Tmp.Description, String.Empty).Trim().ToUpper() Then
                            whereclause.Append(String.Format(Cte_Mask_And_String, Cte_Description, If(.Description, String.Empty).Replace("'", "''")))
                        End If

                    End With
                    Dim objMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim tabla As String = objMaestra.GetHeaderTableName(CLS_AddendaTypeDAO.BookName)
                    ' The clause follows the table name after a single space.
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} {1}", tabla, whereclause.ToString()), ConnectionString)
                    If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                        objEntity = New List(Of CLS_AddendaTypeInfo)
                        For Each Dr As DataRow In dt.Rows
                            Dim AddendaTypeInfo1 As CLS_AddendaTypeInfo = DataRowToEO(Dr)
                            objEntity.Add(AddendaTypeInfo1)
                        Next
                    End If
                End If
                Return objEntity
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
