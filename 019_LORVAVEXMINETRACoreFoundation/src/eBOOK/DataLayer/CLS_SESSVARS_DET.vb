Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>One variable of a session (table SESSVARS_DET), unique by session and name.</summary>
    Public Class CLS_SESSVARS_DET
        Public Const TableName As String = "SESSVARS_DET"
        Private Const Variable As String = "[Session_Id] = @p0 AND [Var_Name] = @p1"

        Public Property Det_Id As Integer
        Public Property Session_Id As Integer
        Public Property Var_Name As String
        Public Property Var_Value As String

        Public Sub New()
        End Sub

        ''' <summary>Loads the variable, from the database of ConnectionString when one is given; when
        ''' the session has no such variable Session_Id stays 0.</summary>
        Public Sub New(ByVal SessionId As Integer, ByVal VarName As String, Optional ByVal ConnectionString As String = Nothing)
            If Not String.IsNullOrEmpty(ConnectionString) Then Me.ConnectionString = ConnectionString
            Dim Row As DataTable = GetTable(Me.ConnectionString, String.Format("SELECT * FROM [{0}] WHERE {1}", TableName, Variable), SessionId, VarName)
            If Row.Rows.Count > 0 Then Fill(Me, Row.Rows(0))
        End Sub

        Private Shared ReadOnly Property Connection As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        Private ConnectionString As String = Connection

        Public Function Insert() As Integer
            Det_Id = InsertEntity(ConnectionString, TableName, Me, "Det_Id")
            Return Det_Id
        End Function

        Public Function Update() As Integer
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [Var_Value] = @p2 WHERE {1}", TableName, Variable), Session_Id, Var_Name, Var_Value)
        End Function

        ''' <summary>Removes every variable of the session.</summary>
        Public Shared Function ClearVariables(ByVal SessionId As Integer) As Integer
            Return Execute(Connection, String.Format("DELETE FROM [{0}] WHERE [Session_Id] = @p0", TableName), SessionId)
        End Function
    End Class
End Namespace
