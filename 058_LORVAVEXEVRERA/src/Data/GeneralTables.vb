Namespace Data
    ''' <summary>
    ''' Typed DataSet of the general tables: the column definitions that SqlHelper.CreateTable and
    ''' VerifyTableDefinition turn into CREATE TABLE / ALTER TABLE, and value/description lists.
    ''' </summary>
    <Serializable>
    Public Class GeneralTables
        Inherits DataSet

        Public Sub New()
            MyBase.New("GeneralTables")
            Tables.Add(New DatabaseSchemaDataTable())
            Tables.Add(New ValueDescriptionDataTableDataTable())
        End Sub

        ''' <summary>
        ''' One row per column of a database table; TableName is the database table's name. A row
        ''' with an empty FieldName carries only an InitializeQuery that runs after the CREATE.
        ''' </summary>
        Public Class DatabaseSchemaDataTable
            Inherits TypedTableBase(Of DatabaseSchemaRow)

            Public Sub New()
                Me.New("DatabaseSchema")
            End Sub

            Public Sub New(ByVal TableName As String)
                MyBase.New()
                Me.TableName = TableName
                Columns.Add("FieldName", GetType(String)).DefaultValue = String.Empty
                Columns.Add("SQLTypeName", GetType(String)).DefaultValue = String.Empty
                Columns.Add("IsIdentity", GetType(Boolean)).DefaultValue = False
                Columns.Add("AllowNull", GetType(Boolean)).DefaultValue = True
                Columns.Add("DefaultValue", GetType(String)).DefaultValue = String.Empty
                Columns.Add("InitializeQuery", GetType(String)).DefaultValue = String.Empty
            End Sub

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New DatabaseSchemaRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(DatabaseSchemaRow)
            End Function

            Protected Overrides Function CreateInstance() As DataTable
                Return New DatabaseSchemaDataTable()
            End Function
        End Class

        Public Class DatabaseSchemaRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property FieldName As String
                Get
                    Return If(IsNull("FieldName"), String.Empty, CStr(Me("FieldName")))
                End Get
                Set(value As String)
                    Me("FieldName") = value
                End Set
            End Property

            Public Property SQLTypeName As String
                Get
                    Return If(IsNull("SQLTypeName"), String.Empty, CStr(Me("SQLTypeName")))
                End Get
                Set(value As String)
                    Me("SQLTypeName") = value
                End Set
            End Property

            Public Property IsIdentity As Boolean
                Get
                    Return Not IsNull("IsIdentity") AndAlso CBool(Me("IsIdentity"))
                End Get
                Set(value As Boolean)
                    Me("IsIdentity") = value
                End Set
            End Property

            Public Property AllowNull As Boolean
                Get
                    Return IsNull("AllowNull") OrElse CBool(Me("AllowNull"))
                End Get
                Set(value As Boolean)
                    Me("AllowNull") = value
                End Set
            End Property

            Public Property DefaultValue As String
                Get
                    Return If(IsNull("DefaultValue"), String.Empty, CStr(Me("DefaultValue")))
                End Get
                Set(value As String)
                    Me("DefaultValue") = value
                End Set
            End Property

            Public Property InitializeQuery As String
                Get
                    Return If(IsNull("InitializeQuery"), String.Empty, CStr(Me("InitializeQuery")))
                End Get
                Set(value As String)
                    Me("InitializeQuery") = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' A list of values with the text shown for each.
        ''' </summary>
        Public Class ValueDescriptionDataTableDataTable
            Inherits TypedTableBase(Of ValueDescriptionDataTableRow)

            Public Sub New()
                MyBase.New()
                TableName = "ValueDescriptionDataTable"
                Columns.Add("Value", GetType(String))
                Columns.Add("Description", GetType(String))
            End Sub

            Public Function NewValueDescriptionDataTableRow() As ValueDescriptionDataTableRow
                Return CType(NewRow(), ValueDescriptionDataTableRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ValueDescriptionDataTableRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ValueDescriptionDataTableRow)
            End Function

            Protected Overrides Function CreateInstance() As DataTable
                Return New ValueDescriptionDataTableDataTable()
            End Function
        End Class

        Public Class ValueDescriptionDataTableRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property Value As String
                Get
                    Return If(IsNull("Value"), String.Empty, CStr(Me("Value")))
                End Get
                Set(value As String)
                    Me("Value") = value
                End Set
            End Property

            Public Property Description As String
                Get
                    Return If(IsNull("Description"), String.Empty, CStr(Me("Description")))
                End Get
                Set(value As String)
                    Me("Description") = value
                End Set
            End Property
        End Class
    End Class
End Namespace
