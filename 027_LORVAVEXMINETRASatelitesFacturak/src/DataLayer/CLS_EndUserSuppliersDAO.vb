' Reads supplier end-user records from the database and turns each row into a
' CLS_EndUserSuppliersInfo object. Records can be looked up by id, by user name with or without a
' password, or by RFC, and the whole table can be listed. Each query method gets the physical
' table name from CLS_MAESTRA.GetHeaderTableName using the inherited ConnectionString. It then
' fills a StringTable SQL template, runs it with SqlHelper.ExecuteDatatable and passes every
' returned row to the DataRow overload of GetEntityObject. Single lookups return Nothing when no
' row matches, and list lookups return Nothing instead of an empty list.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
''' <summary>
''' Clase que representa el dao para la ENTIDAD que contiene logica del objeto de negocios.
''' </summary>
Public Class CLS_EndUserSuppliersDAO
    Inherits CLS_BaseDataObject

#Region "Constants"
    ''' <summary>
    ''' Constante que contiene el nombre del libro.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eSupplierUser"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Fills one entity from one row. Text columns are trimmed, and a DBNull value becomes an empty
    ''' string through ToString. Integer columns are assigned only when the value is not DBNull, so
    ''' a null leaves the property at its initial value instead of making CInt throw. A column
    ''' missing from the row makes the indexer throw, and that error ends up in the catch below.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_EndUserSuppliersInfo
        Try
            If Row IsNot Nothing Then
                Dim _EndUserSuppliersInfo As New CLS_EndUserSuppliersInfo
                With _EndUserSuppliersInfo
                    .City = Row(StringTable.GetString(917114884)).ToString.Trim
                    If Not IsDBNull(Row(StringTable.GetString(917114897))) Then .ClientId = CInt(Row(StringTable.GetString(917114897)))
                    .District = Row(StringTable.GetString(917115886)).ToString.Trim
                    .Email = Row(StringTable.GetString(917052974)).ToString.Trim
                    If Not IsDBNull(Row(StringTable.GetString(917115903))) Then
                        .Extension = CInt(Row(StringTable.GetString(917115903)))
                    End If
                    .Fax = Row(StringTable.GetString(917115025)).ToString.Trim
                    .FaxExtension = Row(StringTable.GetString(917115855)).ToString.Trim
                    If Not IsDBNull(Row(StringTable.GetString(917053805))) Then
                        .Id = CInt(Row(StringTable.GetString(917053805)))
                    End If
                    ' Both flags are compared late-bound against 1 and set to True only on a
                    ' match. A value of 0, a value of 2 or a null leaves the flag unassigned, so
                    ' this method never sets it to False.
                    If Not IsDBNull(Row(StringTable.GetString(917220886))) AndAlso Row(StringTable.GetString(917220886)) = 1 Then .IsActive = True
                    If Not IsDBNull(Row(StringTable.GetString(917115856))) AndAlso Row(StringTable.GetString(917115856)) = 1 Then .IsWhoDecides = True
                    .Name = Row(StringTable.GetString(917025811)).ToString.Trim
                    .Password = Row(StringTable.GetString(917065356)).ToString.Trim
                    .Position = Row(StringTable.GetString(917115813)).ToString.Trim
                    .PostCode = Row(StringTable.GetString(917115826)).ToString.Trim
                    If Not IsDBNull(Row(StringTable.GetString(917115779))) Then
                        .StateId = CInt(Row(StringTable.GetString(917115779)))
                    End If
                    .Street = Row(StringTable.GetString(917115793)).ToString.Trim
                    .Telephone = Row(StringTable.GetString(917115756)).ToString.Trim
                    .Telephone2 = Row(StringTable.GetString(917115772)).ToString.Trim
                    .UserName = Row(StringTable.GetString(917103379)).ToString.Trim
                End With
                Return _EndUserSuppliersInfo
            Else
                ' This throw is caught at once by the catch below. The caller therefore sees the
                ' null-row message nested inside the wrapping template.
                Throw New Exception(StringTable.GetString(916992397))
            End If
        Catch ex As Exception
            ' The wrapped text is written to the console and then rethrown as a new Exception that
            ' carries only the message text, with no InnerException attached.
            Dim _Message As String = String.Format(StringTable.GetString(917486180), ex.Message)
            Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Function

    ''' <summary>
    ''' Id is an integer, so it is formatted straight into the template with no quoting. When
    ''' several rows match, only the first one is mapped.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_EndUserSuppliersInfo
        Try
            Dim _EndUserSuppliersInfo As CLS_EndUserSuppliersInfo = Nothing
            Dim _objMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim table As String = _objMaestra.GetHeaderTableName(StringTable.GetString(917486121))
            Dim _DataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format(StringTable.GetString(917486141), table, StringTable.GetString(917053805), Id), Me.ConnectionString)
            If _DataTable IsNot Nothing Then
                If _DataTable.Rows.Count > 0 Then
                    _EndUserSuppliersInfo = GetEntityObject(_DataTable.Rows(0))
                End If
            End If
            Return _EndUserSuppliersInfo
        Catch ex As Exception
            Dim _Message As String = String.Format(StringTable.GetString(917486180), ex.Message)
            Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Function

    ''' <summary>
    ''' Nothing in either argument becomes an empty string through If(x, String.Empty). Each single
    ''' quote is then doubled so the value stays inside a quoted SQL literal; for example O'Neil is
    ''' sent as O''Neil. Only the first matching row is returned.
    ''' </summary>
    Public Function GetEntityObject(ByVal UserName As String, ByVal Password As String) As CLS_EndUserSuppliersInfo
        Try
            Dim _EndUserSuppliersInfo As CLS_EndUserSuppliersInfo = Nothing
            Dim _objMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim table As String = _objMaestra.GetHeaderTableName(StringTable.GetString(917486121))
            Dim _DataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format(
                                                                     StringTable.GetString(917486101),
                                                                     table, StringTable.GetString(917103379), If(UserName, String.Empty).Replace("'", "''"),
                                                                     StringTable.GetString(917065356),
                                                                     If(Password, String.Empty).Replace("'", "''")), Me.ConnectionString)
            If _DataTable IsNot Nothing Then
                If _DataTable.Rows.Count > 0 Then
                    _EndUserSuppliersInfo = GetEntityObject(_DataTable.Rows(0))
                End If
            End If
            Return _EndUserSuppliersInfo
        Catch ex As Exception
            Dim _Message As String = String.Format(StringTable.GetString(917486180), ex.Message)
            Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Function

    ''' <summary>
    ''' Same steps as the user-name-and-password overload, but filtered on the user-name column
    ''' alone. Errors are wrapped with their own message template.
    ''' </summary>
    Public Function GetEntityObject(ByVal UserName As String) As CLS_EndUserSuppliersInfo
        Try
            Dim _EndUserSuppliersInfo As CLS_EndUserSuppliersInfo = Nothing
            Dim _objMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim table As String = _objMaestra.GetHeaderTableName(StringTable.GetString(917486121))
            Dim _DataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format(StringTable.GetString(917487023), table, StringTable.GetString(917103379), If(UserName, String.Empty).Replace("'", "''")), Me.ConnectionString)
            If _DataTable IsNot Nothing Then
                If _DataTable.Rows.Count > 0 Then
                    _EndUserSuppliersInfo = GetEntityObject(_DataTable.Rows(0))
                End If
            End If
            Return _EndUserSuppliersInfo
        Catch ex As Exception
            Dim _Message As String = String.Format(StringTable.GetString(917486953), ex.Message)
            Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps every row of the table. One row that fails in the DataRow overload aborts the whole
    ''' list, because its exception passes through this method's catch.
    ''' </summary>
    Public Function GetEntityObject() As List(Of CLS_EndUserSuppliersInfo)
        Try
            Dim table As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(StringTable.GetString(917486121))
            Dim _DataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format(StringTable.GetString(917486923), table), Me.ConnectionString)
            If _DataTable IsNot Nothing Then
                If _DataTable.Rows.Count > 0 Then
                    Dim _List As New List(Of CLS_EndUserSuppliersInfo)
                    With _List
                        For Each _Row As DataRow In _DataTable.Rows
                            .Add(GetEntityObject(_Row))
                        Next
                        Return _List
                    End With
                End If
            End If
            ' Reached when the query gives a null table or no rows, so callers must check for
            ' Nothing before they iterate.
            Return Nothing
        Catch ex As Exception
            ' Unlike the single-record lookups, this catch wraps the message without writing it to
            ' the console.
            Throw New Exception(String.Format(StringTable.GetString(917185673), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' RFC has no guard for Nothing. A Nothing value raises NullReferenceException at Trim, and the
    ''' catch below wraps it like any other query error.
    ''' </summary>
    Public Function getEndUserbyRFC(ByVal RFC As String) As List(Of CLS_EndUserSuppliersInfo)
        Try
            Dim _ObjMaestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim table As String = _ObjMaestra.GetHeaderTableName(StringTable.GetString(917486121))
            ' A second table name is resolved from a different key, and both names go into the
            ' first template fragment.
            Dim tableC As String = _ObjMaestra.GetHeaderTableName(StringTable.GetString(917075217))
            Dim sbTmp As New Text.StringBuilder
            ' The SQL text is built from three fragments added in order: a fragment holding both
            ' table names, a fragment holding the trimmed and quote-doubled RFC, and a closing
            ' fragment. They are joined with no separator other than what the templates contain.
            sbTmp.AppendFormat(StringTable.GetString(917486885), table, tableC)
            sbTmp.AppendFormat(StringTable.GetString(917486843), RFC.Trim.Replace("'", "''"))
            ' AppendLine adds the closing fragment followed by a line break. The order of the
            ' three appends decides the final statement, so changing it changes the SQL text.
            sbTmp.AppendLine(StringTable.GetString(917486752))
            Dim _DataTable As DataTable = SqlHelper.ExecuteDatatable(sbTmp.ToString, Me.ConnectionString)
            If _DataTable IsNot Nothing Then
                If _DataTable.Rows.Count > 0 Then
                    Dim _List As New List(Of CLS_EndUserSuppliersInfo)
                    With _List
                        ' Each joined row goes through the DataRow overload. The result set must
                        ' therefore contain every column that overload reads, or the indexer
                        ' throws and the whole lookup fails.
                        For Each _Row As DataRow In _DataTable.Rows
                            .Add(GetEntityObject(_Row))
                        Next
                        Return _List
                    End With
                End If
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format(StringTable.GetString(917486696), ex.Message))
        End Try
    End Function
#End Region

End Class
End Namespace
