' Maps one visit record (an id, a user number and an IP address) between a row of the table
' registered for the "eVisit" book and a Visit object. Loading by id looks up the book's header
' table, selects the matching row and passes it to the row overload, which fills the properties.
' Insert sends the IP and user values to InsertinBook. FindBy turns the fields of a sample Visit
' that differ from their defaults into a WHERE clause and builds one Visit per returned row. Each
' method writes failures to the console and rethrows.
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.UnitOfWork
Imports LORVAVEX.EVRERA.[GLOBAL].CORE
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBOOK.DataLayer.DefaultBooks

    Public Class Visit

#Region "Variables"
        Public Const BookName As String = "eVisit"
        ''' <summary>
        ''' These column names are Shared rather than Const, so a change here alters reading,
        ''' inserting and filtering for every instance at once.
        ''' </summary>
        Public Shared UserField As String = "CIU_USUARIO"
        Public Shared IPField As String = "PAR_DIRECCION_IP"
#End Region

#Region "Properties"

        Public Property Id As Integer
        Public Property UserId07 As Integer
        Public Property IpAddress07 As String = String.Empty

#End Region

#Region "Methods"
#Region "Constructors"
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Throws if the row is Nothing or lacks the id, IP or user columns.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            GetData(Row)
        End Sub

#End Region
        ''' <summary>
        ''' If the table name is blank, or no row matches, nothing is loaded and the properties keep
        ''' their current values.
        ''' </summary>
        Protected Overridable Sub GetData(ByVal Id As Integer)
            Try

                Dim TableName As String = GetHeaderTableName(BookName)
                Dim table As DataTable
                If TableName IsNot Nothing AndAlso TableName.Trim <> String.Empty Then
                    table = SQL.SQLDisconectedSchema.ExecuteDatatable("SELECT * FROM " & TableName & " WHERE " & RealNames.Visit & " = " & Id, CONFIG.SystemConnectionString)
                    If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                        GetData(table.Rows(0))
                    End If
                End If

            Catch ex As Exception
                Console.WriteLine("(GetData)" & ex.Message)
                Throw ex
            End Try

        End Sub

        Protected Overridable Sub GetData(Row As DataRow)
            Try
                If Row IsNot Nothing Then
                    ' A null id leaves Id unchanged, but the IP and user columns are read anyway;
                    ' a null user value becomes an empty string, which CInt rejects, so the whole
                    ' load fails.
                    If Not IsDBNull(Row(RealNames.Visit)) Then
                        Id = CInt(Row(RealNames.Visit))
                    End If
                    IpAddress07 = Row(IPField).ToString.Trim
                    UserId07 = CInt(Row(UserField).ToString.Trim)
                Else
                    Throw New Exception("NULL ROW")
                End If
            Catch ex As Exception
                Dim exception As String = "(Visit.GetData) => " & ex.Message
                Console.WriteLine(exception)
                ' Only the message survives here: the caller always receives a plain Exception
                ' with this prefix.
                Throw New Exception(exception)
            End Try
        End Sub

        Public Overridable Function Insert() As Integer
            Try
                Dim result As Integer
                Dim List As New List(Of CLS_FieldValues)
                ' The IP is sent as text and the user id as a numeric string.
                List.Add(New CLS_FieldValues(IPField, IpAddress07, ModEnums.FieldType.Texto))
                List.Add(New CLS_FieldValues(UserField, CStr(UserId07), ModEnums.FieldType.Numero))
                result = InsertinBook(BookName, List, Nothing)
                Return result
            Catch ex As Exception
                Console.WriteLine(String.Format("Visit.Insert=>{0} => {1}", ex.Message, ex.TargetSite.Name))
                Throw ex
            End Try

        End Function

        Public Shared Function FindBy(Visit As Visit) As List(Of Visit)
            Dim list As List(Of Visit) = Nothing
            Try
                If Visit IsNot Nothing Then

                    Dim TableName As String = GetHeaderTableName(BookName)
                    Dim conditional As New System.Text.StringBuilder
                    Dim table As DataTable

                    If TableName IsNot Nothing AndAlso TableName.Trim <> String.Empty Then
                        Dim item As New Visit
                        With Visit
                            ' item is a fresh Visit (Id 0, UserId07 0, empty IP) used as the set
                            ' of defaults. Only fields that differ from it become conditions.
                            ' Example: Id 0, IP "10.0", UserId07 5 gives " PAR_DIRECCION_IP LIKE
                            ' '%10.0%' AND  CIU_USUARIO LIKE '%5%' AND  ROWNUM < 10000".
                            If .Id <> item.Id Then
                                If conditional.ToString.Trim <> String.Empty Then
                                    conditional.Append(" AND ")
                                End If
                                conditional.AppendFormat(" {0} = {1}", RealNames.Visit, .Id)
                            End If

                            If .IpAddress07.Trim.ToUpper <> item.IpAddress07.Trim.ToUpper Then
                                If conditional.ToString.Trim <> String.Empty Then
                                    conditional.Append(" AND ")
                                End If
                                ' Single quotes are doubled so the text stays inside the SQL
                                ' literal.
                                conditional.AppendFormat(" {0} LIKE '%{1}%'", IPField, .IpAddress07.Replace("'", "''"))

                            End If
                            If .UserId07 <> item.UserId07 Then
                                If conditional.ToString.Trim <> String.Empty Then
                                    conditional.Append(" AND ")
                                End If
                                ' Because LIKE is used, user 5 also matches 15 or 51.
                                conditional.AppendFormat(" {0} LIKE '%{1}%'", UserField, .UserId07)

                            End If
                        End With

                        If conditional.ToString.Trim <> String.Empty Then
                            conditional.Append(" AND ")
                        End If

                        ' The row cap is always appended, so the WHERE clause is never empty, even
                        ' when the sample sets no fields.
                        conditional.Append(" ROWNUM < 10000" & vbCrLf)

                        table = SQL.SQLDisconectedSchema.ExecuteDatatable("SELECT * FROM " & TableName & " WHERE " & conditional.ToString, CONFIG.SystemConnectionString)

                        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                            ' The list is created only when rows come back; otherwise FindBy
                            ' returns Nothing rather than an empty list.
                            list = New List(Of Visit)
                            For Each myrow As DataRow In table.Rows
                                ' Rows with a null id are skipped.
                                If Not IsDBNull(myrow(RealNames.Visit)) Then
                                    list.Add(New Visit(myrow))
                                End If
                            Next
                        End If

                    Else
                        ' Unlike loading by id, which silently does nothing, a missing table name
                        ' is an error here.
                        Throw New Exception("TABLA NO DISPONIBLE")
                    End If

                Else

                    Throw New Exception("NULL OBJECT")
                End If
            Catch ex As Exception
                Console.WriteLine("Visit.FindBy=>" & ex.Message)
                Throw ex
            End Try
            Return list

        End Function

#End Region


    End Class


End Namespace
