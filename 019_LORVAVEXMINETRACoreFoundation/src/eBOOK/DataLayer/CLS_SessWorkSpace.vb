' Maps one row of the ebk_sessworkspace table to an object and back, building SQL as text and
' running it through DataAccess.SQL.SQLDisconectedSchema against the system connection string. The
' Id constructor loads a row, while Insert and Update run the text from GetInsertScript or
' GetUpdateScript followed by a select that returns the row's ID. Chain and SqlStatement are each
' stored in three columns: they are split into 2000-character pieces on write and rejoined on
' read. FindBy turns the non-default fields of a sample object into an AND filter and loads each
' matching row through the Id constructor. Each method that fails writes a prefixed message to the
' console and throws a new Exception carrying that text.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Namespace eBOOK.DataLayer
Public Class CLS_SessWorkSpace
    Public Property Id As Integer
    Public Property WsReport_Id As Integer
    Public Property User_Ini As String = String.Empty
    Public Property Chain As String = String.Empty
    Public Property SqlStatement As String = String.Empty
    Public Property Actual_Prompts As String = String.Empty
    Public Property Filter_Selection As String = String.Empty
    Public Property Aditional_Info1 As String = String.Empty
    Public Property Aditional_Info2 As String = String.Empty
    Public Property Aditional_Info3 As String = String.Empty

    ''' <summary>
    ''' Leaves every field at its default, with strings empty and integers 0. FindBy builds one of
    ''' these as the baseline for deciding which fields become filter conditions.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Either fills the object from the stored row or throws, so a missing Id surfaces as an
    ''' exception rather than as an empty object.
    ''' </summary>
    Public Sub New(ByVal Id As Integer)
        Call Load(Id)
    End Sub

    Private Sub Load(ByVal Id As Integer)
        Try
            ' Id is an Integer, so it is formatted straight into the query, and only the first
            ' returned row is read.
            Dim mydatatable As DataTable = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(String.Format("select ID, WSREPORT_ID, USER_INI, CHAIN, CHAIN1, CHAIN2, SQLSTATEMENT, SQLST1, SQLST2, ACTUAL_PROMPTS, FILTER_SELECTION, ADITIONAL_INFO1, ADITIONAL_INFO2, ADITIONAL_INFO3 from ebk_sessworkspace where ID = {0} ", Id), EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
            If mydatatable IsNot Nothing AndAlso mydatatable.Rows.Count > 0 Then
                Dim mydatarow As DataRow = mydatatable.Rows(0)
                With Me
                    ' A DBNull text column becomes an empty string here, because DBNull.ToString
                    ' returns an empty string.
                    .Actual_Prompts = mydatarow("ACTUAL_PROMPTS").ToString().Trim()
                    .Aditional_Info1 = mydatarow("ADITIONAL_INFO1").ToString().Trim()
                    .Aditional_Info2 = mydatarow("ADITIONAL_INFO2").ToString().Trim()
                    .Aditional_Info3 = mydatarow("ADITIONAL_INFO3").ToString().Trim()
                    ' The three stored parts are joined back into one value, which is then trimmed.
                    .Chain = (mydatarow("CHAIN").ToString() & mydatarow("CHAIN1").ToString() & mydatarow("CHAIN2").ToString()).Trim()
                    .Filter_Selection = mydatarow("FILTER_SELECTION").ToString().Trim()
                    ' ID and WSREPORT_ID keep their default of 0 when the column is null.
                    If Not IsDBNull(mydatarow("ID")) Then
                        .Id = CInt(mydatarow("ID"))
                    End If
                    .SqlStatement = (mydatarow("SQLSTATEMENT").ToString() & mydatarow("SQLST1").ToString() & mydatarow("SQLST2").ToString()).Trim()
                    .User_Ini = mydatarow("USER_INI").ToString().Trim()
                    If Not IsDBNull(mydatarow("WSREPORT_ID")) Then
                        .WsReport_Id = CInt(mydatarow("WSREPORT_ID"))
                    End If
                End With
            Else
                ' This is thrown inside the Try, so the caller sees "Error al obtener WorkSpace:
                ' Id no encontrado en WorkSpace".
                Throw New Exception("Id no encontrado en WorkSpace")
            End If
        Catch ex As Exception
            Dim msg As String = "Error al obtener WorkSpace: " & ex.Message
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub
    Public Function GetInsertScript() As String
        Try
            ' Chain and SqlStatement are trimmed and cut with Mid into characters 1–2000,
            ' 2001–4000 and 4001–6000. For example, a 4500-character Chain yields pieces of 2000,
            ' 2000 and 500. Mid returns an empty string when the start is past the end, so a short
            ' value leaves the later pieces empty. Characters past 6000 are not written.
            Return "insert into ebk_sessworkspace (WSREPORT_ID, USER_INI, CHAIN, CHAIN1, CHAIN2, SQLSTATEMENT, SQLST1, SQLST2, ACTUAL_PROMPTS, FILTER_SELECTION, ADITIONAL_INFO1, ADITIONAL_INFO2, ADITIONAL_INFO3) values (" & WsReport_Id & ", " & Funciones.sqlEscape(User_Ini.Trim()) & ", " & Funciones.sqlEscape(Mid(Chain.Trim(), 1, 2000)) & ", " & Funciones.sqlEscape(Mid(Chain.Trim(), 2001, 2000)) & ", " & Funciones.sqlEscape(Mid(Chain.Trim(), 4001, 2000)) & ", " & Funciones.sqlEscape(Mid(SqlStatement.Trim(), 1, 2000)) & ", " & Funciones.sqlEscape(Mid(SqlStatement.Trim(), 2001, 2000)) & ", " & Funciones.sqlEscape(Mid(SqlStatement.Trim(), 4001, 2000)) & ", " & Funciones.sqlEscape(Actual_Prompts.Trim()) & ", " & Funciones.sqlEscape(Filter_Selection.Trim()) & ", " & Funciones.sqlEscape(Aditional_Info1.Trim()) & ", " & Funciones.sqlEscape(Aditional_Info2.Trim()) & ", " & Funciones.sqlEscape(Aditional_Info3.Trim()) & " )"
        Catch ex As Exception
            Dim msg As String = "Error al generar script de Insert de WorkSpace:" & ex.Message
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    Public Function Insert() As Integer
        Try
            ' Both statements go in one call. The identity generated by this insert is
            ' returned as the new row's Id.
            Return DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(GetInsertScript() & "; select CAST(SCOPE_IDENTITY() AS int)", EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim msg As String = "Error al insertar WorkSpace: " & ex.Message
            System.Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try
    End Function
    ''' <summary>
    ''' Unlike the insert script, values are not trimmed before splitting, so leading spaces count
    ''' toward the 2000-character pieces. The target row is the one matching the current Id.
    ''' </summary>
    Public Function GetUpdateScript() As String
        Try
            Return "update ebk_sessworkspace set WSREPORT_ID= " & WsReport_Id & ", USER_INI = " & Funciones.sqlEscape(User_Ini) & _
                ", CHAIN = " & Funciones.sqlEscape(Mid(Chain, 1, 2000)) & ", CHAIN1 = " & Funciones.sqlEscape(Mid(Chain, 2001, 2000)) & ", CHAIN2 = " & Funciones.sqlEscape(Mid(Chain, 4001, 2000)) & _
                ", SQLSTATEMENT = " & Funciones.sqlEscape(Mid(SqlStatement, 1, 2000)) & ", SQLST1 = " & Funciones.sqlEscape(Mid(SqlStatement, 2001, 2000)) & ", SQLST2 = " & Funciones.sqlEscape(Mid(SqlStatement, 4001, 2000)) & _
                ", ACTUAL_PROMPTS = " & Funciones.sqlEscape(Actual_Prompts) & ", FILTER_SELECTION = " & Funciones.sqlEscape(Filter_Selection) & ", ADITIONAL_INFO1 = " & Funciones.sqlEscape(Aditional_Info1) & ", ADITIONAL_INFO2 = " & Funciones.sqlEscape(Aditional_Info2) & ", ADITIONAL_INFO3 = " & Funciones.sqlEscape(Aditional_Info3) & _
                " where ID = " & CStr(Id) & " "
        Catch ex As Exception
            Dim msg As String = "Error al generar script de Insert de WorkSpace:" & ex.Message
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' The returned value is the Id that was just updated, read back by the appended select.
    ''' </summary>
    Public Function Update() As Integer
        Try
            ' The scalar comes from a select of ID filtered to the row that was updated.
            Return DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(GetUpdateScript() & "; select ID from ebk_sessworkspace where ID = " & CStr(Id), EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim msg As String = "Error al insertar WorkSpace: " & ex.Message
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Only the fields that differ from a default object become conditions, joined with " and ".
    ''' Chain and SqlStatement are never used as conditions. A null Session throws.
    ''' </summary>
    Shared Function FindBy(ByVal Session As CLS_SessWorkSpace) As List(Of CLS_SessWorkSpace)
        Dim resultList As List(Of CLS_SessWorkSpace) = Nothing
        Try
            If Session IsNot Nothing Then
                Dim filter As CLS_SessWorkSpace = New CLS_SessWorkSpace()
                Dim sqlWhere As System.Text.StringBuilder = New System.Text.StringBuilder()
                With Session
                    ' The comparison is trimmed and case-insensitive, so a value of only spaces
                    ' counts as unset. The value put into the condition is the untrimmed original.
                    If .Actual_Prompts.Trim().ToUpper() <> filter.Actual_Prompts.Trim().ToUpper() Then
                        If sqlWhere.ToString().Trim() <> String.Empty Then
                            sqlWhere.Append(" and ")
                        End If
                        sqlWhere.AppendFormat("ACTUAL_PROMPTS = {0}", Funciones.sqlEscape(.Actual_Prompts))
                    End If
                    If .Aditional_Info1.Trim().ToUpper() <> filter.Aditional_Info1.Trim().ToUpper() Then
                        If sqlWhere.ToString().Trim() <> String.Empty Then
                            sqlWhere.Append(" and ")
                        End If
                        sqlWhere.AppendFormat("ADITIONAL_INFO1 = {0}", Funciones.sqlEscape(.Aditional_Info1))
                    End If
                    If .Aditional_Info2.Trim().ToUpper() <> filter.Aditional_Info2.Trim().ToUpper() Then
                        If sqlWhere.ToString().Trim() <> String.Empty Then
                            sqlWhere.Append(" and ")
                        End If
                        sqlWhere.AppendFormat("ADITIONAL_INFO2 = {0}", Funciones.sqlEscape(.Aditional_Info2))
                    End If
                    If .Aditional_Info3.Trim().ToUpper() <> filter.Aditional_Info3.Trim().ToUpper() Then
                        If sqlWhere.ToString().Trim() <> String.Empty Then
                            sqlWhere.Append(" and ")
                        End If
                        sqlWhere.AppendFormat("ADITIONAL_INFO3 = {0}", Funciones.sqlEscape(.Aditional_Info3))
                    End If
                    If .Filter_Selection.Trim().ToUpper() <> filter.Filter_Selection.Trim().ToUpper() Then
                        If sqlWhere.ToString().Trim() <> String.Empty Then
                            sqlWhere.Append(" and ")
                        End If
                        sqlWhere.AppendFormat("FILTER_SELECTION = {0}", Funciones.sqlEscape(.Filter_Selection))
                    End If
                    ' The integer fields take part only when they are non-zero, because 0 is the
                    ' default.
                    If .Id <> filter.Id Then
                        If sqlWhere.ToString().Trim() <> String.Empty Then
                            sqlWhere.Append(" and ")
                        End If
                        sqlWhere.AppendFormat("ID = {0}", .Id)
                    End If
                    If .User_Ini.Trim().ToUpper() <> filter.User_Ini.Trim().ToUpper() Then
                        If sqlWhere.ToString().Trim() <> String.Empty Then
                            sqlWhere.Append(" and ")
                        End If
                        sqlWhere.AppendFormat("USER_INI = {0}", Funciones.sqlEscape(.User_Ini))
                    End If
                    If .WsReport_Id <> filter.WsReport_Id Then
                        If sqlWhere.ToString().Trim() <> String.Empty Then
                            sqlWhere.Append(" and ")
                        End If
                        sqlWhere.AppendFormat("WSREPORT_ID = {0}", .WsReport_Id)
                    End If
                End With
                ' For example, a sample object with User_Ini "ABC" and WsReport_Id 5 gives a
                ' clause of the form USER_INI = (escaped ABC) and WSREPORT_ID = 5.
                Dim myList As DataTable = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(String.Format("SELECT * FROM ebk_sessworkspace where {0}", sqlWhere.ToString().Trim()), EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                If myList IsNot Nothing Then
                    If myList.Rows.Count > 0 Then
                        Dim liListaJerarquica As List(Of CLS_SessWorkSpace) = New List(Of CLS_SessWorkSpace)()
                        For Each rowItem As DataRow In myList.Rows
                            If Not IsDBNull(rowItem("ID")) Then
                                ' Each match is reloaded by Id, which runs one more query per row.
                                ' Rows whose ID is null are skipped.
                                liListaJerarquica.Add(New CLS_SessWorkSpace(CInt(rowItem("ID"))))
                            End If
                        Next rowItem
                        resultList = liListaJerarquica
                    End If
                End If
            Else
                Throw New Exception("Session no puede ser nula")
            End If
        Catch ex As Exception
            Dim msg As String = "Error al buscar sessworkspace: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        ' The result is Nothing rather than an empty list when no row matches.
        Return resultList
    End Function
End Class
End Namespace
