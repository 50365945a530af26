Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>A number field of a template (table DOC_NUM03), with its formula and letter.</summary>
    Public Class CLS_Doc_Num03
        Inherits CLS_BaseTemplateField

        Public Const TableName As String = "DOC_NUM03"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Property Id_Num As Integer
        Public Property Plantilla As Integer
        Public Property Nom_Col As String = String.Empty
        Public Property Dato_Num As String = String.Empty
        Public Property C_Num As Integer
        Public Property Cmp_Binding As String = String.Empty
        Public Property Cmp_Filtro As String = String.Empty
        Public Property Cmp_Padre As String = String.Empty
        Public Property CmpBase As String = String.Empty
        Public Property Tab_Bng As Integer
        Public Property Rel_Def As Char = "0"c
        Public Property Documentacion As String = String.Empty
        Public Property Formula As String = String.Empty
        Public Property Oculto As String = String.Empty
        Public Property Llave As String = String.Empty
        Public Property O_Num As Char = "0"c
        Public Property OrdenCalculo As Integer
        Public Property Page_Index As Integer
        Public Property Letra As String = String.Empty
        Public Property LinkBook As Integer
        Public Property LinkVista As Integer
        Public Property SoloLectura As String = String.Empty
        Public Property FuncionAutomatica As String = String.Empty
        Public Property FuncionEsp As String = String.Empty
        Public Property ValidacionEsp As String = String.Empty
        Public Property Valida As String = String.Empty
        Public Property Idx_Tab As Short
        Public Property Coord_X As Short
        Public Property Coord_Y As Short
        Public Property Width As Short
        Public Property Totalizable As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal Id As Integer)
            Dim Table As DataTable = GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id_Num] = @p0", TableName), Id)
            If Table.Rows.Count > 0 Then Fill(Me, Table.Rows(0))
        End Sub

        Public Function GetEntityObject(ByVal FieldId As Integer) As CLS_Doc_Num03
            Return FirstOrNothing(Of CLS_Doc_Num03)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id_Num] = @p0", TableName), FieldId))
        End Function

        ''' <summary>Insert on the object's own connection.</summary>
        Public Function Insert() As Integer
            Return Insert(ConnectionString)
        End Function

        Public Function Insert(ByVal ConnString As String) As Integer
            Id_Num = InsertEntity(ConnString, TableName, Me, "Id_Num")
            Return Id_Num
        End Function

        ''' <summary>Update on the object's own connection.</summary>
        Public Function Update() As Integer
            Return Update(ConnectionString)
        End Function

        Public Function Update(ByVal ConnString As String) As Integer
            UpdateEntity(ConnString, TableName, Me, "Id_Num")
            Return Id_Num
        End Function

        Public Function Delete() As Boolean
            Return Delete(Id_Num)
        End Function

        Public Function Delete(ByVal Id As Integer) As Boolean
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [Id_Num] = @p0", TableName), Id) > 0
        End Function

        Public Shared Function FindBy(ByVal Field As CLS_Doc_Num03) As CLS_Doc_Num03()
            Return ModDataHelper.FindBy(Field.ConnectionString, TableName, Field).ToArray()
        End Function

        Public Shared Function SimpleHelp_FindBy(ByVal Field As CLS_Doc_Num03) As CLS_Doc_Num03()
            Return FindBy(Field)
        End Function

        ''' <summary>The field's name.</summary>
        Public Overrides Function ToString() As String
            Return Nombre
        End Function
    End Class
End Namespace
