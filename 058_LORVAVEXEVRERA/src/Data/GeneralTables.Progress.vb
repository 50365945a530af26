Namespace Data
    Partial Public Class GeneralTables

        ''' <summary>
        ''' Progress of a long task, reported through its first row and shown by a progress window.
        ''' </summary>
        Public Class ProgressTableDataTable
            Inherits TypedTableBase(Of ProgressTableRow)

            Public Sub New()
                MyBase.New()
                TableName = "ProgressTable"
                Columns.Add("Message", GetType(String)).DefaultValue = String.Empty
                Columns.Add("Value", GetType(Integer)).DefaultValue = 0
                Columns.Add("Minimum", GetType(Integer)).DefaultValue = 0
                Columns.Add("Maximum", GetType(Integer)).DefaultValue = 100
            End Sub

            Public Function NewProgressTableRow() As ProgressTableRow
                Return CType(NewRow(), ProgressTableRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ProgressTableRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ProgressTableRow)
            End Function

            Protected Overrides Function CreateInstance() As DataTable
                Return New ProgressTableDataTable()
            End Function
        End Class

        Public Class ProgressTableRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property Message As String
                Get
                    Return If(IsNull("Message"), String.Empty, CStr(Me("Message")))
                End Get
                Set(value As String)
                    Me("Message") = value
                End Set
            End Property

            Public Property Value As Integer
                Get
                    Return CInt(Me("Value"))
                End Get
                Set(value As Integer)
                    Me("Value") = value
                End Set
            End Property

            Public Property Minimum As Integer
                Get
                    Return CInt(Me("Minimum"))
                End Get
                Set(value As Integer)
                    Me("Minimum") = value
                End Set
            End Property

            Public Property Maximum As Integer
                Get
                    Return CInt(Me("Maximum"))
                End Get
                Set(value As Integer)
                    Me("Maximum") = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Outcome of each step of a task made of numbered steps.
        ''' </summary>
        Public Class StepProgressTableDataTable
            Inherits TypedTableBase(Of StepProgressTableRow)

            Public Sub New()
                MyBase.New()
                TableName = "StepProgressTable"
                Columns.Add("_Step", GetType(Integer)).DefaultValue = 0
                Columns.Add("StepDescription", GetType(String)).DefaultValue = String.Empty
                Columns.Add("StepMessage", GetType(String)).DefaultValue = String.Empty
                Columns.Add("StepResult", GetType(Boolean)).DefaultValue = False
            End Sub

            Public Function NewStepProgressTableRow() As StepProgressTableRow
                Return CType(NewRow(), StepProgressTableRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New StepProgressTableRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(StepProgressTableRow)
            End Function

            Protected Overrides Function CreateInstance() As DataTable
                Return New StepProgressTableDataTable()
            End Function
        End Class

        Public Class StepProgressTableRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property _Step As Integer
                Get
                    Return CInt(Me("_Step"))
                End Get
                Set(value As Integer)
                    Me("_Step") = value
                End Set
            End Property

            Public Property StepDescription As String
                Get
                    Return If(IsNull("StepDescription"), String.Empty, CStr(Me("StepDescription")))
                End Get
                Set(value As String)
                    Me("StepDescription") = value
                End Set
            End Property

            Public Property StepMessage As String
                Get
                    Return If(IsNull("StepMessage"), String.Empty, CStr(Me("StepMessage")))
                End Get
                Set(value As String)
                    Me("StepMessage") = value
                End Set
            End Property

            Public Property StepResult As Boolean
                Get
                    Return CBool(Me("StepResult"))
                End Get
                Set(value As Boolean)
                    Me("StepResult") = value
                End Set
            End Property
        End Class

    End Class
End Namespace
