Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>A session that holds variables (table SESSVARS_HDR).</summary>
    Public Class CLS_SESSVARS_HDR
        Public Const TableName As String = "SESSVARS_HDR"

        Public Property Session_Id As Integer
        Public Property Create_Date As Date
        Public Property Create_User As String
        Public Property Session_Status As Integer

        Public Sub New()
        End Sub

        ''' <summary>Loads the session; an unknown id leaves Session_Id at 0.</summary>
        Public Sub New(ByVal SessionId As Integer)
            Dim Row As DataTable = GetTable(Connection, String.Format("SELECT * FROM [{0}] WHERE [Session_Id] = @p0", TableName), SessionId)
            If Row.Rows.Count > 0 Then Fill(Me, Row.Rows(0))
        End Sub

        Private Shared ReadOnly Property Connection As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        ''' <summary>Opens the session; returns its new id.</summary>
        Public Function Insert() As Integer
            Session_Id = InsertEntity(Connection, TableName, Me, "Session_Id")
            Return Session_Id
        End Function

        Public Function Delete() As Integer
            Return Execute(Connection, String.Format("DELETE FROM [{0}] WHERE [Session_Id] = @p0", TableName), Session_Id)
        End Function
    End Class
End Namespace
