Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>A note written on a field of a document (table NOTAS_CAMPO of the book database).</summary>
    Public Class CLS_NOTAS_CAMPO
        Public Const TableName As String = "NOTAS_CAMPO"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Property Id As Integer
        Public Property Cve_Bloq As Integer
        Public Property Num_Doc As Integer
        Public Property Campo As String = String.Empty
        Public Property Tipo_Sec As String = String.Empty
        Public Property Renglon As Integer
        Public Property Nota As String = String.Empty

        Public Sub New()
        End Sub

        ''' <summary>Loads the note with this Id.</summary>
        Public Sub New(ByVal Id As Integer)
            Dim Table As DataTable = GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id] = @p0", TableName), Id)
            If Table.Rows.Count > 0 Then Fill(Me, Table.Rows(0))
        End Sub

        Public Function Insert() As Integer
            Id = InsertEntity(ConnectionString, TableName, Me, "Id")
            Return Id
        End Function

        Public Function Update() As Integer
            UpdateEntity(ConnectionString, TableName, Me, "Id")
            Return Id
        End Function

        Public Function Delete() As Boolean
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [Id] = @p0", TableName), Id) > 0
        End Function

        ''' <summary>The notes matching every value of this one that differs from a new note's.</summary>
        Public Function FindBy() As CLS_NOTAS_CAMPO()
            Return ModDataHelper.FindBy(ConnectionString, TableName, Me).ToArray()
        End Function

        Public Shared Function FindBy(ByVal Note As CLS_NOTAS_CAMPO) As CLS_NOTAS_CAMPO()
            Return Note.FindBy()
        End Function
    End Class
End Namespace
