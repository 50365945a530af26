Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace Common.DataLayer
    ''' <summary>
    ''' Base of the data classes of the built-in books. A book's records are the documents of its
    ''' header table (CLS_MAESTRA.GetHeaderTableName of the book name): the entity's key is the
    ''' document number Num_Doc, its other properties are columns, and a removed record has
    ''' Assem_Status 1. The table is created, or given the columns it lacks, on first use.
    ''' </summary>
    Public MustInherit Class CLS_BookDAL(Of T As New)

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>The book whose documents are the records.</summary>
        Protected MustOverride ReadOnly Property BookName As String

        ''' <summary>The entity's property that holds the document number.</summary>
        Protected Overridable ReadOnly Property KeyProperty As String
            Get
                Return "Id"
            End Get
        End Property

        Private _CheckedTable As String

        ''' <summary>The book's header table, made ready for the entity's columns.</summary>
        Protected Function Table() As String
            Dim Name As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            If String.Equals(Name, _CheckedTable, StringComparison.OrdinalIgnoreCase) Then Return Name
            Dim Wanted As New List(Of String)
            For Each Pair As KeyValuePair(Of String, String) In EntityColumns()
                Wanted.Add(String.Format("[{0}] {1} NULL", Pair.Value, SqlType(GetType(T).GetProperty(Pair.Key).PropertyType)))
            Next
            If Not PROCNASA.DataAccess.SqlHelper.TableExists(Name, ConnectionString) Then
                Execute(ConnectionString, String.Format("CREATE TABLE [{0}] ({1})", Name, Functions.ColumnList(Functions.HeaderFixedFields(Name), Wanted)))
            Else
                For Each Definition As String In Wanted
                    Dim Column As String = Definition.Substring(1, Definition.IndexOf("]"c) - 1)
                    If Not PROCNASA.DataAccess.SqlHelper.TableContainsColumn(Name, Column, ConnectionString) Then
                        Execute(ConnectionString, String.Format("ALTER TABLE [{0}] ADD {1}", Name, Definition))
                    End If
                Next
            End If
            _CheckedTable = Name
            Return Name
        End Function

        ''' <summary>The entity's columns other than the key and the book's fixed fields.</summary>
        Private Function EntityColumns() As Dictionary(Of String, String)
            Dim Result As New Dictionary(Of String, String)
            For Each Pair As KeyValuePair(Of String, String) In Columns(GetType(T))
                If String.Equals(Pair.Key, KeyProperty, StringComparison.OrdinalIgnoreCase) Then Continue For
                If Array.Exists(Functions.ReservedNames, Function(n) String.Equals(n, Pair.Value, StringComparison.OrdinalIgnoreCase)) Then Continue For
                Result(Pair.Key) = Pair.Value
            Next
            Return Result
        End Function

        Private Shared Function SqlType(ByVal PropType As Type) As String
            PropType = If(Nullable.GetUnderlyingType(PropType), PropType)
            If PropType Is GetType(Boolean) Then Return "BIT"
            If PropType Is GetType(Date) Then Return "DATETIME"
            If PropType Is GetType(Decimal) OrElse PropType Is GetType(Double) OrElse PropType Is GetType(Single) Then Return "DECIMAL(18, 6)"
            If PropType Is GetType(Byte()) Then Return "IMAGE"
            If PropType.IsEnum OrElse PropType Is GetType(Integer) OrElse PropType Is GetType(Short) OrElse PropType Is GetType(Byte) Then Return "INT"
            If PropType Is GetType(Long) Then Return "BIGINT"
            Return "NVARCHAR(4000)"
        End Function

        ''' <summary>The entity of a row of the book.</summary>
        Public Function FromRow(ByVal Row As DataRow) As T
            If Row Is Nothing Then Return Nothing
            Dim Entity As T = ToEntity(Of T)(Row)
            If Row.Table.Columns.Contains(Functions.DocumentNumberField) AndAlso Not IsDBNull(Row(Functions.DocumentNumberField)) Then
                Dim Key As PropertyInfo = GetType(T).GetProperty(KeyProperty)
                Key.SetValue(Entity, Convert.ChangeType(Row(Functions.DocumentNumberField), If(Nullable.GetUnderlyingType(Key.PropertyType), Key.PropertyType)), Nothing)
            End If
            Return Entity
        End Function

        ''' <summary>The live records meeting the condition (written with @p0, @p1 for the values).</summary>
        Protected Function Records(Optional ByVal Condition As String = Nothing, Optional ByVal OrderBy As String = Nothing, Optional ByVal Values As Object() = Nothing) As List(Of T)
            Dim Sql As String = String.Format("SELECT * FROM [{0}] WHERE COALESCE([{1}], 0) = 0", Table(), Functions.StatusField)
            If Not String.IsNullOrEmpty(Condition) Then Sql &= " AND (" & Condition & ")"
            Sql &= " ORDER BY " & If(OrderBy, "[" & Functions.DocumentNumberField & "]")
            Return (From Row As DataRow In GetTable(ConnectionString, Sql, Values).Rows Select FromRow(Row)).ToList()
        End Function

        ''' <summary>The first live record meeting the condition, or Nothing.</summary>
        Protected Function Record(ByVal Condition As String, ByVal ParamArray Values As Object()) As T
            Return Records(Condition, Nothing, Values).FirstOrDefault()
        End Function

        ''' <summary>The column of one of the entity's properties.</summary>
        Protected Function Column(ByVal PropertyName As String) As String
            If String.Equals(PropertyName, KeyProperty, StringComparison.OrdinalIgnoreCase) Then Return Functions.DocumentNumberField
            Return "[" & Columns(GetType(T))(PropertyName) & "]"
        End Function

        Public Function GetById(ByVal Id As Integer) As T
            Return Record(String.Format("[{0}] = @p0", Functions.DocumentNumberField), Id)
        End Function

        Public Function GetAll() As List(Of T)
            Return Records()
        End Function

        ''' <summary>Records matching every property of the filter that differs from a new entity's.</summary>
        Public Function Search(ByVal Filter As T) As List(Of T)
            Dim Blank As New T
            Dim Conditions As New List(Of String)
            Dim Values As New List(Of Object)
            For Each Prop As PropertyInfo In GetType(T).GetProperties()
                If Not Columns(GetType(T)).ContainsKey(Prop.Name) Then Continue For
                Dim Value As Object = Prop.GetValue(Filter, Nothing)
                If Value Is Nothing OrElse Object.Equals(Value, Prop.GetValue(Blank, Nothing)) Then Continue For
                Conditions.Add(String.Format("{0} = @p{1}", Column(Prop.Name), Values.Count))
                Values.Add(If(Value.GetType().IsEnum, CObj(Convert.ToInt32(Value)), Value))
            Next
            Return Records(If(Conditions.Count > 0, String.Join(" AND ", Conditions), Nothing), Nothing, Values.ToArray())
        End Function

        Private Function Values(ByVal Entity As T) As List(Of CLS_FieldValues)
            Dim Result As New List(Of CLS_FieldValues)
            For Each Pair As KeyValuePair(Of String, String) In EntityColumns()
                Dim Value As Object = GetType(T).GetProperty(Pair.Key).GetValue(Entity, Nothing)
                If Value IsNot Nothing AndAlso Value.GetType().IsEnum Then Value = Convert.ToInt32(Value)
                If TypeOf Value Is Char Then Value = CStr(Value)
                If TypeOf Value Is Date AndAlso CDate(Value) < New Date(1753, 1, 1) Then Value = Nothing
                Result.Add(New CLS_FieldValues(Pair.Value, Value))
            Next
            Return Result
        End Function

        ''' <summary>Stores the entity as a new record and returns its number, also set on the entity.</summary>
        Public Function InsertRecord(ByVal Entity As T) As Integer
            Table()
            Dim Number As Integer = Functions.InsertinBook(BookName, Values(Entity), Nothing, ConnectionString)
            Dim Key As PropertyInfo = GetType(T).GetProperty(KeyProperty)
            Key.SetValue(Entity, Convert.ChangeType(Number, If(Nullable.GetUnderlyingType(Key.PropertyType), Key.PropertyType)), Nothing)
            Return Number
        End Function

        ''' <summary>Writes the entity over its record; returns the rows changed.</summary>
        Public Function UpdateRecord(ByVal Entity As T) As Integer
            Table()
            Dim Number As Long = Convert.ToInt64(GetType(T).GetProperty(KeyProperty).GetValue(Entity, Nothing))
            Return Functions.UpdateinBook(BookName, Values(Entity), Nothing, Number, ConnectionString)
        End Function

        ''' <summary>Removes the record.</summary>
        Public Function DeleteRecord(ByVal Id As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", Table(), Functions.DocumentNumberField), Id)
        End Function

        ''' <summary>The live records' number (as Id) and the given columns, for help lists.</summary>
        Protected Function HelpTable(ByVal ParamArray PropertyNames As String()) As DataTable
            Dim Fields As IEnumerable(Of String) = PropertyNames.Select(Function(p) String.Format("{0} AS [{1}]", Column(p), p))
            Return GetTable(ConnectionString, String.Format("SELECT [{1}] AS [Id], {2} FROM [{0}] WHERE COALESCE([{3}], 0) = 0 ORDER BY [{1}]",
                                                            Table(), Functions.DocumentNumberField, String.Join(", ", Fields), Functions.StatusField))
        End Function
    End Class
End Namespace
