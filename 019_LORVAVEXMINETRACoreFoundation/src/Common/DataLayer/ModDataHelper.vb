Imports System.Data.SqlClient
Imports System.Reflection

Namespace Common.DataLayer
    ''' <summary>
    ''' Shared work of the data-layer classes: commands whose values travel as parameters (@p0,
    ''' @p1, ... in the order given) and the mapping between an entity object and a table row. The
    ''' column of a property is the constant of the same name in the entity's nested FieldName (or
    ''' FieldNames, DatabaseFieldNames) class, else the property name itself.
    ''' </summary>
    Friend Module ModDataHelper

        Private Function NewCommand(ByVal Connection As SqlConnection, ByVal Sql As String, ByVal Values() As Object) As SqlCommand
            Dim Command As New SqlCommand(Sql, Connection)
            If Values IsNot Nothing Then
                For i As Integer = 0 To Values.Length - 1
                    Command.Parameters.AddWithValue("@p" & i.ToString(), If(Values(i), DBNull.Value))
                Next
            End If
            Return Command
        End Function

        ''' <summary>Runs a query and returns its rows.</summary>
        Friend Function GetTable(ByVal ConnectionString As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Return Run(ConnectionString, Sql, Values, Function(Command)
                                                          Dim Table As New DataTable()
                                                          Using Adapter As New SqlDataAdapter(Command)
                                                              Adapter.Fill(Table)
                                                          End Using
                                                          Return Table
                                                      End Function)
        End Function

        ''' <summary>
        ''' Runs the command on the installer's shared connection and transaction of that database while
        ''' SqlHelper.CHKConnections is set (as SqlHelper's own calls run), else on a connection of its own.
        ''' </summary>
        Private Function Run(Of T)(ByVal ConnectionString As String, ByVal Sql As String, ByVal Values() As Object, ByVal Work As Func(Of SqlCommand, T)) As T
            Dim Shared_ As Tuple(Of SqlConnection, SqlTransaction) = If(PROCNASA.DataAccess.SqlHelper.CHKConnections Is Nothing, Nothing, PROCNASA.DataAccess.SqlHelper.GetCHKConnections(ConnectionString))
            If Shared_ IsNot Nothing Then
                Using Command As SqlCommand = NewCommand(Shared_.Item1, Sql, Values)
                    Command.Transaction = Shared_.Item2
                    Return Work(Command)
                End Using
            End If
            Using Connection As New SqlConnection(ConnectionString)
                Connection.Open()
                Using Command As SqlCommand = NewCommand(Connection, Sql, Values)
                    Return Work(Command)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' The CREATE PROCEDURE of a body that reads the given parameters (name, kind of field as the books
        ''' name it, and whether it is an output), each NULL when the caller does not pass it.
        ''' </summary>
        Friend Function ProcedureDefinition(ByVal Name As String, ByVal Parameters As IEnumerable(Of Tuple(Of String, String, Boolean)), ByVal Body As String) As String
            Dim Declared As New List(Of String)
            For Each P As Tuple(Of String, String, Boolean) In Parameters
                Dim SqlType As String
                Select Case If(P.Item2, "").Trim.ToUpperInvariant()
                    Case "NUMERO", "NUMERIC", "NUMBER" : SqlType = "DECIMAL(18,6)"
                    Case "FECHA", "DATE" : SqlType = "DATETIME"
                    Case "SINO" : SqlType = "BIT"
                    Case Else : SqlType = "NVARCHAR(MAX)"
                End Select
                Dim ParamName As String = If(P.Item1.StartsWith("@"), P.Item1, "@" & P.Item1)
                If Declared.Any(Function(d) d.StartsWith(ParamName & " ", StringComparison.OrdinalIgnoreCase)) Then Continue For
                Declared.Add(String.Format("{0} {1} = NULL{2}", ParamName, SqlType, If(P.Item3, " OUTPUT", "")))
            Next
            Return String.Format("CREATE PROCEDURE [{0}] {1}{2}AS{2}{3}", Name, String.Join(", ", Declared), Environment.NewLine, Body)
        End Function

        ''' <summary>Runs a statement and returns the rows it affected.</summary>
        Friend Function Execute(ByVal ConnectionString As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
            Return Run(ConnectionString, Sql, Values, Function(Command) Command.ExecuteNonQuery())
        End Function

        ''' <summary>Runs a query and returns the first column of its first row (Nothing when there is none).</summary>
        Friend Function GetValue(ByVal ConnectionString As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
            Dim Value As Object = Run(ConnectionString, Sql, Values, Function(Command) Command.ExecuteScalar())
            Return If(IsDBNull(Value), Nothing, Value)
        End Function

        ''' <summary>
        ''' Property name to column name, for every public read-write property of simple type.
        ''' </summary>
        Friend Function Columns(ByVal EntityType As Type) As Dictionary(Of String, String)
            Dim Names As Type = {"FieldName", "FieldNames", "FieldsNames", "DatabaseFieldNames"}.Select(Function(n) EntityType.GetNestedType(n)).FirstOrDefault(Function(t) t IsNot Nothing)
            Dim Result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each Prop As PropertyInfo In EntityType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Not Prop.CanRead OrElse Not Prop.CanWrite OrElse Prop.GetIndexParameters().Length > 0 Then Continue For
                ' A record that reads itself keeps its connection string beside its columns.
                If Prop.Name = "ConnectionString" Then Continue For
                Dim PropType As Type = If(Nullable.GetUnderlyingType(Prop.PropertyType), Prop.PropertyType)
                If Not (PropType.IsPrimitive OrElse PropType.IsEnum OrElse PropType Is GetType(String) OrElse PropType Is GetType(Date) _
                        OrElse PropType Is GetType(Decimal) OrElse PropType Is GetType(Byte()) OrElse PropType Is GetType(Object)) Then Continue For
                Dim Column As String = Prop.Name
                If Names IsNot Nothing Then
                    Dim Field As FieldInfo = Names.GetField(Prop.Name, BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase)
                    If Field IsNot Nothing AndAlso Field.FieldType Is GetType(String) Then Column = CStr(Field.GetValue(Nothing))
                End If
                Result(Prop.Name) = Column
            Next
            Return Result
        End Function

        ''' <summary>Builds an entity from a row; columns the row lacks leave their property as it was.</summary>
        Friend Function ToEntity(Of T As New)(ByVal Row As DataRow) As T
            If Row Is Nothing Then Return Nothing
            Dim Entity As New T
            Fill(Entity, Row)
            Return Entity
        End Function

        ''' <summary>Copies the row's columns into the properties of an existing object.</summary>
        Friend Sub Fill(ByVal Entity As Object, ByVal Row As DataRow)
            Dim EntityType As Type = Entity.GetType()
            For Each Pair As KeyValuePair(Of String, String) In Columns(EntityType)
                If Not Row.Table.Columns.Contains(Pair.Value) OrElse IsDBNull(Row(Pair.Value)) Then Continue For
                Dim Prop As PropertyInfo = PropertyOf(EntityType, Pair.Key)
                Dim PropType As Type = If(Nullable.GetUnderlyingType(Prop.PropertyType), Prop.PropertyType)
                Dim Value As Object = Row(Pair.Value)
                If PropType.IsEnum Then
                    Value = [Enum].ToObject(PropType, Convert.ToInt32(Value))
                ElseIf PropType Is GetType(Char) Then
                    Value = If(CStr(Value).Length > 0, CStr(Value)(0), Nothing)
                ElseIf PropType Is GetType(Boolean) AndAlso TypeOf Value Is String Then
                    Value = CStr(Value).Trim() = "1" OrElse String.Equals(CStr(Value).Trim(), "True", StringComparison.OrdinalIgnoreCase)
                ElseIf PropType IsNot GetType(Byte()) AndAlso PropType IsNot GetType(Object) Then
                    Value = Convert.ChangeType(Value, PropType, Globalization.CultureInfo.InvariantCulture)
                End If
                Prop.SetValue(Entity, Value, Nothing)
            Next
        End Sub

        Friend Function ToList(Of T As New)(ByVal Table As DataTable) As List(Of T)
            Dim Result As New List(Of T)
            If Table IsNot Nothing Then
                For Each Row As DataRow In Table.Rows
                    Result.Add(ToEntity(Of T)(Row))
                Next
            End If
            Return Result
        End Function

        Friend Function FirstOrNothing(Of T As New)(ByVal Table As DataTable) As T
            If Table Is Nothing OrElse Table.Rows.Count = 0 Then Return Nothing
            Return ToEntity(Of T)(Table.Rows(0))
        End Function

        ''' <summary>The property of this name; a Shadows property hides the one of the base class.</summary>
        Friend Function PropertyOf(ByVal EntityType As Type, ByVal Name As String) As PropertyInfo
            Dim Current As Type = EntityType
            Do While Current IsNot Nothing
                Dim Found As PropertyInfo = Current.GetProperty(Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                If Found IsNot Nothing Then Return Found
                Current = Current.BaseType
            Loop
            Return Nothing
        End Function

        Private Function ColumnValue(ByVal Entity As Object, ByVal PropertyName As String) As Object
            Dim Value As Object = PropertyOf(Entity.GetType(), PropertyName).GetValue(Entity, Nothing)
            If Value IsNot Nothing AndAlso Value.GetType().IsEnum Then Return Convert.ToInt32(Value)
            If TypeOf Value Is Char Then Return If(CChar(Value) = ControlChars.NullChar, CObj(DBNull.Value), CStr(Value))
            If TypeOf Value Is Date AndAlso CDate(Value) < New Date(1753, 1, 1) Then Return DBNull.Value
            Return Value
        End Function

        ''' <summary>
        ''' Inserts the entity's columns except the key, which the table numbers, and returns the
        ''' new key. With no key property every column is written and 0 comes back.
        ''' </summary>
        Friend Function InsertEntity(ByVal ConnectionString As String, ByVal TableName As String, ByVal Entity As Object, ByVal KeyProperty As String) As Integer
            Dim Map As Dictionary(Of String, String) = Columns(Entity.GetType())
            Dim Names As New List(Of String)
            Dim Values As New List(Of Object)
            For Each Pair As KeyValuePair(Of String, String) In Map
                If String.Equals(Pair.Key, KeyProperty, StringComparison.OrdinalIgnoreCase) Then Continue For
                Names.Add("[" & Pair.Value & "]")
                Values.Add(ColumnValue(Entity, Pair.Key))
            Next
            Dim Marks As IEnumerable(Of String) = Enumerable.Range(0, Names.Count).Select(Function(i) "@p" & i.ToString())
            Dim Sql As String = String.Format("INSERT INTO [{0}] ({1}) VALUES ({2}); SELECT SCOPE_IDENTITY();", TableName, String.Join(", ", Names), String.Join(", ", Marks))
            Return Convert.ToInt32(GetValue(ConnectionString, Sql, Values.ToArray()))
        End Function

        ''' <summary>Writes every column of the row whose key equals the entity's key.</summary>
        Friend Function UpdateEntity(ByVal ConnectionString As String, ByVal TableName As String, ByVal Entity As Object, ByVal KeyProperty As String) As Integer
            Dim Map As Dictionary(Of String, String) = Columns(Entity.GetType())
            Dim Sets As New List(Of String)
            Dim Values As New List(Of Object)
            For Each Pair As KeyValuePair(Of String, String) In Map
                If String.Equals(Pair.Key, KeyProperty, StringComparison.OrdinalIgnoreCase) Then Continue For
                Sets.Add(String.Format("[{0}] = @p{1}", Pair.Value, Values.Count))
                Values.Add(ColumnValue(Entity, Pair.Key))
            Next
            Values.Add(ColumnValue(Entity, KeyProperty))
            Dim Sql As String = String.Format("UPDATE [{0}] SET {1} WHERE [{2}] = @p{3}", TableName, String.Join(", ", Sets), Map(KeyProperty), Values.Count - 1)
            Return Execute(ConnectionString, Sql, Values.ToArray())
        End Function

        ''' <summary>
        ''' Rows matching every property of the filter that differs from a new entity's value.
        ''' </summary>
        Friend Function FindBy(Of T As New)(ByVal ConnectionString As String, ByVal TableName As String, ByVal Filter As T) As List(Of T)
            Dim Blank As New T
            Dim Conditions As New List(Of String)
            Dim Values As New List(Of Object)
            If Filter IsNot Nothing Then
                For Each Pair As KeyValuePair(Of String, String) In Columns(GetType(T))
                    Dim Value As Object = ColumnValue(Filter, Pair.Key)
                    If Object.Equals(Value, ColumnValue(Blank, Pair.Key)) OrElse Value Is Nothing OrElse IsDBNull(Value) Then Continue For
                    Conditions.Add(String.Format("[{0}] = @p{1}", Pair.Value, Values.Count))
                    Values.Add(Value)
                Next
            End If
            Dim Sql As String = String.Format("SELECT * FROM [{0}]", TableName)
            If Conditions.Count > 0 Then Sql &= " WHERE " & String.Join(" AND ", Conditions)
            Return ToList(Of T)(GetTable(ConnectionString, Sql, Values.ToArray()))
        End Function

    End Module
End Namespace
