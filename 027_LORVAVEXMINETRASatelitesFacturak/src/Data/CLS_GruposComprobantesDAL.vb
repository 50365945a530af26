' Reads and writes the rows of the "gGruposComprobantes" book, which tie a record (gMaestraId,
' UUID) to a group id together with month, year, RFC and Monto. Every public method starts the
' same way. It builds a CLS_MAESTRA with a connection string, resolves the book's physical header
' table name into g_HeaderTableName, and skips all database work when that name comes back empty.
' Reads format SQL text with String.Format, run it through SqlHelper, and turn each DataRow into a
' CLS_GruposComprobantesInfo through Read. Writes pack the entity's fields as CLS_FieldValues and
' pass them, with BookName, to InsertinBook or UpdateinBook. ConnectionString must hold a usable
' value before any call, except in the overloads that take their own conn argument.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo


Namespace Data

    Public Class CLS_GruposComprobantesDAL

#Region "Miembros Privados"
        ''' <summary>
        ''' Public constant for this book's name. BookName returns the same literal separately, so
        ''' renaming the book means changing both places, and overriding BookName does not change
        ''' this constant.
        ''' </summary>
        Public Const m_BookName = "gGruposComprobantes"
        ''' <summary>
        ''' Holds the table name resolved by the most recent method call. Every method reassigns it
        ''' before using it, so it never carries a value from one call into the next.
        ''' </summary>
        Private g_HeaderTableName As String = String.Empty
        ''' <summary>
        ''' Column-name holder. Every SQL string, field list and DataRow lookup in this class takes
        ''' its column names from members of this object, through FieldName.
        ''' </summary>
        Private m_Colf As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo.FieldNames
        ''' <summary>
        ''' Used by every method except the overloads that take a conn argument; it stays Nothing
        ''' unless the constructor or a caller sets it.
        ''' </summary>
        Private m_ConnectionString As String
#End Region

#Region "Propiedades Públicas"

        ''' <summary>
        ''' Copies the global system connection string only when it is not blank. If it is blank,
        ''' ConnectionString keeps its previous value (Nothing on a new instance) until a caller
        ''' assigns one.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Property ConnectionString() As String
            Get
                Return Me.m_ConnectionString
            End Get
            Set(ByVal value As String)
                Me.m_ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Overridable, so a derived class can point the instance methods at another book. The
        ''' shared m_BookName constant stays the same even then.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return "gGruposComprobantes"
            End Get
        End Property

        ''' <summary>
        ''' Overridable so a derived class can supply different column names; Read and all the SQL
        ''' built here go through this property rather than m_Colf.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo.FieldNames
            Get
                Return Me.m_Colf
            End Get
        End Property
#End Region

#Region "Métodos Públicos"

        ''' <summary>
        ''' Returns True when at least one row has both the given UUID and the given group id. It
        ''' returns False when no row matches or when the header table name cannot be resolved. A
        ''' Nothing UUID is searched as an empty string, and each single quote is doubled before it
        ''' goes into the literal, so UUID "A'1" with GroupNameId 5 becomes "... = 'A''1' AND
        ''' ...=5". The with(nolock) hint lets the lookup see rows that other transactions have not
        ''' yet committed.
        ''' </summary>
        Public Function ExistInGroup(ByVal UUID As String, GroupNameId As Integer) As Boolean
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = Me.m_ConnectionString
                Me.g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me.g_HeaderTableName) Then
                    Dim iId As String = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("SELECT top 1 N.Id FROM {0} as N with(nolock) WHERE N.{3}= '{1}' AND {4}={2}", Me.g_HeaderTableName, If(UUID, String.Empty).Replace("'", "''"), GroupNameId, FieldName.UUID, FieldName.GruposNombreId), Me.ConnectionString)
                    ' The query selects only the Id of the first match, so a non-empty scalar is
                    ' all that is needed to prove the row exists.
                    If Not String.IsNullOrEmpty(iId) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
                ' Wraps the error in a plain Exception that carries only the message, so the
                ' original exception type and stack trace do not reach the caller; most methods
                ' below follow the same pattern.
                Throw New Exception(ex.Message)
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Lists the distinct group ids that are greater than zero, in descending order. It returns
        ''' Nothing rather than an empty list when the query yields no rows or the header table
        ''' cannot be resolved, so callers must check for Nothing.
        ''' </summary>
        Public Function GetDistinctGroup() As List(Of Integer)
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = Me.m_ConnectionString
                Me.g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me.g_HeaderTableName) Then
                    Dim sqlCmd As New System.Text.StringBuilder()
                    sqlCmd.AppendLine(String.Format("SELECT distinct {0} ", FieldName.GruposNombreId))
                    With sqlCmd
                        .AppendLine("FROM " & Me.g_HeaderTableName & "")
                        ' Rows whose group id is zero or negative are filtered out, so they never
                        ' appear in the result.
                        .AppendLine(String.Format("WHERE F.{0}>0 ", FieldName.GruposNombreId))
                        .AppendLine("order by 1 desc")
                    End With
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlCmd.ToString(), Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim LstInt As New List(Of Integer)
                        For Each dr As DataRow In dt.Rows
                            ' DBNull values are skipped. Other values are converted implicitly to
                            ' Integer when they are added to the list.
                            If Not IsDBNull(dr(0)) Then
                                LstInt.Add(dr(0))
                            End If
                        Next
                        Return LstInt
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Maps one DataRow to a new entity. It copies only Id, gMaestraId, UUID, GruposNombreId,
        ''' Mes and Año, and any DBNull column leaves that property at its default. RFC and Monto
        ''' are not read, so objects returned by the Get methods keep their defaults for those two
        ''' fields. A column missing from the row makes the DataRow indexer throw, and that surfaces
        ''' through the rethrow below.
        ''' </summary>
        Private Function Read(ByVal dr As DataRow) As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo
            Try
                Dim objeto As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo
                With objeto
                    If Not IsDBNull(dr(FieldName.Id)) Then
                        .Id = dr(FieldName.Id)
                    End If
                    If Not IsDBNull(dr(FieldName.gMaestraId)) Then
                        .gMaestraId = dr(FieldName.gMaestraId)
                    End If
                    If Not IsDBNull(dr(FieldName.UUID)) Then
                        .UUID = dr(FieldName.UUID)
                    End If
                    If Not IsDBNull(dr(FieldName.GruposNombreId)) Then
                        .GruposNombreId = dr(FieldName.GruposNombreId)
                    End If
                    If Not IsDBNull(dr(FieldName.Mes)) Then
                        .Mes = dr(FieldName.Mes)
                    End If
                    If Not IsDBNull(dr(FieldName.Año)) Then
                        .Año = dr(FieldName.Año)
                    End If
                End With
                Return objeto
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Returns every row for the given year and month, or Nothing when there are none. Anio is
        ''' inserted as an unquoted number. Mes is quoted after its single quotes are doubled, and
        ''' Nothing counts as an empty month, so Mes "O'X" becomes Mes = 'O''X'.
        ''' </summary>
        Public Function GetEntityObjectsByMonthYear(ByVal Anio As Integer, ByVal Mes As String) As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo)
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = Me.m_ConnectionString
                Me.g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me.g_HeaderTableName) Then
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} = {2} AND {3} = '{4}'", Me.g_HeaderTableName, FieldName.Año, Anio, FieldName.Mes, If(Mes, String.Empty).Replace("'", "''")), ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim list As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo)
                        For Each dr As DataRow In dt.Rows
                            list.Add(Read(dr))
                        Next
                        Return list
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns every row in the table, or Nothing if it is empty. "order by 2 asc, 1 asc" sorts
        ''' by column position in SELECT *, so the sort keys depend on the table's physical column
        ''' order rather than on named fields.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo)
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = Me.m_ConnectionString
                Me.g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me.g_HeaderTableName) Then
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} order by 2 asc, 1 asc", Me.g_HeaderTableName), ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim list As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo)
                        For Each dr As DataRow In dt.Rows
                            list.Add(Read(dr))
                        Next
                        Return list
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns all rows belonging to one group id, or Nothing when that group has none. Despite
        ''' returning a list, it follows the same empty-means-Nothing rule as the other readers.
        ''' </summary>
        Public Function GetEntityObjectByGroupId(ByVal GroupId As Integer) As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo)
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = Me.m_ConnectionString
                Me.g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me.g_HeaderTableName) Then
                    Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} = {2}", Me.g_HeaderTableName, FieldName.GruposNombreId, GroupId), ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim list As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo)
                        For Each dr As DataRow In dt.Rows
                            list.Add(Read(dr))
                        Next
                        Return list
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Inserts one row through the book layer and returns whatever integer InsertinBook
        ''' returns. Numeric fields are turned into strings with CStr and tagged Dec, and text
        ''' fields are tagged Str. Id is not sent. The header table name is resolved only to confirm
        ''' that the book has a table; InsertinBook itself receives BookName. A Nothing argument or
        ''' an unresolved table returns Nothing, which becomes 0 as an Integer.
        ''' </summary>
        Public Function Insert(ByVal GruposComprobantesInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo) As Integer
            Try
                If GruposComprobantesInfo IsNot Nothing Then
                    With GruposComprobantesInfo
                        Dim values As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.gMaestraId, CStr(.gMaestraId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.UUID, .UUID, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.GruposNombreId, CStr(.GruposNombreId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Mes, .Mes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Año, CStr(.Año), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.RFC, .RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Monto, CStr(.Monto), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                        billHandler.ConnectionString = Me.m_ConnectionString
                        ' Runs only after all seven values are packed, so a missing table costs
                        ' the lookup but not the write.
                        g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                        If Not String.IsNullOrWhiteSpace(g_HeaderTableName) Then
                            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, Nothing, ConnectionString)
                        End If
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same insert as the overload above, but every database step uses the supplied conn. The
        ''' table name is resolved through Functions.GetHeaderTableName(BookName, conn) instead of
        ''' the instance ConnectionString, so this overload works even when ConnectionString was
        ''' never set.
        ''' </summary>
        Public Function Insert(ByVal GruposComprobantesInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo, ByVal conn As String) As Integer
            Try
                If GruposComprobantesInfo IsNot Nothing Then
                    With GruposComprobantesInfo
                        Dim values As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.gMaestraId, CStr(.gMaestraId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.UUID, .UUID, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.GruposNombreId, CStr(.GruposNombreId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Mes, .Mes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Año, CStr(.Año), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.RFC, .RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Monto, CStr(.Monto), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                        billHandler.ConnectionString = conn
                        Me.g_HeaderTableName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, conn)
                        If Not String.IsNullOrWhiteSpace(Me.g_HeaderTableName) Then
                            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, Nothing, conn)
                        End If
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the same seven fields as Insert to the existing row identified by the entity's
        ''' Id, which is passed to UpdateinBook as a separate argument. It returns UpdateinBook's
        ''' integer, or 0 when the argument is Nothing or the table cannot be resolved.
        ''' </summary>
        Public Function Update(ByVal GruposComprobantesInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo) As Integer
            Try
                If GruposComprobantesInfo IsNot Nothing Then
                    With GruposComprobantesInfo
                        Dim values As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.gMaestraId, CStr(.gMaestraId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.UUID, .UUID, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.GruposNombreId, CStr(.GruposNombreId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Mes, .Mes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Año, CStr(.Año), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.RFC, .RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Monto, CStr(.Monto), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                        billHandler.ConnectionString = Me.m_ConnectionString
                        g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                        If Not String.IsNullOrWhiteSpace(g_HeaderTableName) Then
                            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, Nothing, .Id, Me.m_ConnectionString)
                        End If
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Update variant that resolves the table and performs the write with the supplied conn;
        ''' the instance ConnectionString is never read here.
        ''' </summary>
        Public Function Update(ByVal GruposComprobantesInfo As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo, ByVal conn As String) As Integer
            Try
                If GruposComprobantesInfo IsNot Nothing Then
                    With GruposComprobantesInfo
                        Dim values As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.gMaestraId, CStr(.gMaestraId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.UUID, .UUID, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.GruposNombreId, CStr(.GruposNombreId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Mes, .Mes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Año, CStr(.Año), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.RFC, .RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Str))
                        values.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(FieldName.Monto, CStr(.Monto), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Dec))
                        Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                        billHandler.ConnectionString = conn
                        Me.g_HeaderTableName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, conn)
                        If Not String.IsNullOrWhiteSpace(Me.g_HeaderTableName) Then
                            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, Nothing, .Id, conn)
                        End If
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = Me.m_ConnectionString
                Me.g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me.g_HeaderTableName) Then
                    Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("DELETE {0} WHERE Id = {1}; SELECT @@ROWCOUNT", Me.g_HeaderTableName, Id), ConnectionString, 0)
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Deletes the rows that pair one gMaestraId with one group id and returns the affected-row
        ''' count. The Catch here is empty, so any error, whether from the lookup or the DELETE,
        ''' produces 0, the same result as deleting nothing.
        ''' </summary>
        Public Function Delete(ByVal gMaestraId As Integer, ByVal GroupNameId As Integer) As Integer
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = Me.m_ConnectionString
                Me.g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me.g_HeaderTableName) Then
                    Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("DELETE {0} WHERE {3} = {1} AND {4}={2}; SELECT @@ROWCOUNT", Me.g_HeaderTableName, gMaestraId, GroupNameId, FieldName.gMaestraId, FieldName.GruposNombreId), ConnectionString, 0)
                End If
            Catch
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Deletes every row of one group. Both the table lookup and the DELETE use the supplied
        ''' conn rather than ConnectionString. Errors are swallowed, and 0 is returned, just as in
        ''' the overload above.
        ''' </summary>
        Public Function Delete(ByVal GroupNameId As Integer, ByVal conn As String) As Integer
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = conn
                Me.g_HeaderTableName = billHandler.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(Me.g_HeaderTableName) Then
                    Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("DELETE {0} WHERE {1} = {2}; SELECT @@ROWCOUNT", Me.g_HeaderTableName, FieldName.GruposNombreId, GroupNameId), conn, 0)
                End If
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a monthly summary with one row per group. Each row has the Monto total rounded to
        ''' 2 decimals, the month and year, the group's Nombre taken from the group-names book
        ''' table, and a NombreFactura taken from the first header row joined to the items table. It
        ''' requires all three table names to resolve; otherwise, or when nothing matches, it
        ''' returns Nothing. With no access modifier this function is Public.
        ''' </summary>
        Function GetGruposInfoDt(Mes As String, Año As Integer) As DataTable
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {
                    .ConnectionString = m_ConnectionString
                }
                Dim HeaderTable As String = billHandler.GetHeaderTableName(BookName)
                Dim ItemsTable As String = billHandler.GetHeaderTableName(LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DocumentosDefaultItemInfo.m_BookName)
                Dim TipoTable As String = billHandler.GetHeaderTableName(CLS_GruposNombresDAL.m_BookName)
                If Not String.IsNullOrEmpty(HeaderTable) Then
                    If Not String.IsNullOrEmpty(ItemsTable) AndAlso Not String.IsNullOrEmpty(TipoTable) Then
                        Dim sql As New System.Text.StringBuilder
                        ' Because the WHERE clause fixes Mes and Año, the GROUP BY effectively
                        ' yields one row per GruposNombreId. For example, Monto values 10.125 and
                        ' 5.2 in one group sum to 15.325, and round(..., 2) turns that into 15.33.
                        sql.AppendLine("select round(sum(G.Monto),2) MontoTotal, ")
                        sql.AppendLine("G.Mes, ")
                        sql.AppendLine("G.Año, ")
                        sql.AppendLine(String.Format("(select Nombre from {0} with(nolock) where Id = G.GruposNombreId) Grupo ,", TipoTable))
                        ' I.Nombre + ' ' + J.Nombre becomes NULL whenever the left join finds no J
                        ' row, under SQL Server's default concatenation rules, and isnull then
                        ' turns it into ''. NombreFactura is therefore empty unless both catalog
                        ' names exist.
                        sql.AppendLine(String.Format("(select top 1 isnull(I.Nombre +' '+ J.Nombre,'')  from {0} F  with(nolock) ", HeaderTable))
                        sql.AppendLine(String.Format("Inner join {0} I  with(nolock) on I.Id = F.zCatalogoId left join {0} J  with(nolock) on J.Id = F.zCatalogoProductoId ", ItemsTable))
                        ' Mes is quoted after its single quotes are doubled, and a Nothing month
                        ' becomes ''. Año is inserted unquoted.
                        sql.AppendLine(String.Format("where F.Id in (select gMaestraId from 0018 with(nolock) where Id = G.GruposNombreId)) NombreFactura from 0018 G  with(nolock) Where G.Mes = '{0}' and G.Año = {1} ", If(Mes, String.Empty).Replace("'", "''"), Año))
                        sql.AppendLine("group by G.GruposNombreId , G.Mes , G.Año ")
                        Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString, ConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            Return dt
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Produces the same summary as GetGruposInfoDt but can switch to a second set of tables.
        ''' With Satellite = 1, "2" is appended to the items and group-names book names and
        ''' prepended to the literal grouping table name. Any other value leaves those names
        ''' unchanged and produces the same SQL as GetGruposInfoDt. The header table always comes
        ''' from BookName without a suffix. Being Overridable, a derived class can replace the whole
        ''' query.
        ''' </summary>
        Public Overridable Function GetGruposInfoBySatellite(ByVal Mes As String, ByVal Año As Integer, ByVal Satellite As Integer) As DataTable
            Try
                Dim billHandler As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                billHandler.ConnectionString = ConnectionString
                ' Only the value 1 selects the suffixed tables, so 0, 2 or a negative number all
                ' fall back to the base tables.
                Dim sSatellite As String = If(Satellite = 1, "2", String.Empty)
                Dim HeaderTable As String = billHandler.GetHeaderTableName(BookName)
                ' The suffix is added to the book name before the lookup. If no book is registered
                ' under the suffixed name, the lookup returns an empty table name and the method
                ' returns Nothing.
                Dim ItemsTable As String = billHandler.GetHeaderTableName(LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DocumentosDefaultItemInfo.m_BookName & sSatellite)
                Dim TipoTable As String = billHandler.GetHeaderTableName(CLS_GruposNombresDAL.m_BookName & sSatellite)
                If Not String.IsNullOrEmpty(HeaderTable) Then
                    If Not String.IsNullOrEmpty(ItemsTable) AndAlso Not String.IsNullOrEmpty(TipoTable) Then
                        Dim sql As New System.Text.StringBuilder
                        sql.AppendLine(String.Format("select round(sum(G.Monto),2) MontoTotal, ", sSatellite))
                        sql.AppendLine(String.Format("G.Mes, ", sSatellite))
                        sql.AppendLine(String.Format("G.Año, ", sSatellite))
                        sql.AppendLine(String.Format("(select Nombre from {0} with(nolock) where Id = G.GruposNombreId) Grupo ,", TipoTable))
                        sql.AppendLine(String.Format("(select top 1 isnull(I.Nombre +' '+ J.Nombre,'')  from {0} F  with(nolock) ", HeaderTable, sSatellite))
                        sql.AppendLine(String.Format("Inner join {0} I  with(nolock) on I.Id = F.zCatalogoId left join {0} J  with(nolock) on J.Id = F.zCatalogoProductoId ", ItemsTable, sSatellite))
                        ' Placeholder {2} puts the satellite suffix in front of the literal table
                        ' name in both the subquery and the outer FROM, so the two always refer to
                        ' the same table.
                        sql.AppendLine(String.Format("where F.Id in (select gMaestraId from {2}0018 with(nolock) where Id = G.GruposNombreId)) NombreFactura from {2}0018 G  with(nolock) Where G.Mes = '{0}' and G.Año = {1} ", If(Mes, String.Empty).Replace("'", "''"), Año, sSatellite))
                        sql.AppendLine("group by G.GruposNombreId , G.Mes , G.Año ")
                        ' Runs on the instance ConnectionString. A Nothing result means either
                        ' that a table was not found or that no rows matched the month and year.
                        Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString, ConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            Return dt
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

#End Region

    End Class
End Namespace
