Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' A text, date, time or check field of a template (table DOC_GRL01): F_Obs tells which
    ''' (0 text, 1 date, 2 time, 3 check). Yes/no settings hold SI/NO or the flags 1/0.
    ''' </summary>
    Public Class CLS_DOC_GRL01
        Inherits CLS_BaseTemplateField

        Public Const TableName As String = "DOC_GRL01"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Property Id_Dato01 As Integer
        Public Property Plantilla As Integer
        Public Property Nom_Col As String = String.Empty
        Public Property Dato_Gen As String = String.Empty
        Public Property F_Obs As Char = "0"c
        Public Property C_Dato As Integer
        Public Property Cmp_Binding As String = String.Empty
        Public Property Cmp_Filtro As String = String.Empty
        Public Property Cmp_Padre As String = String.Empty
        Public Property CmpBase As String = String.Empty
        Public Property Tab_Bng As Integer
        Public Property Rel_Def As Char = "0"c
        Public Property Documentacion As String = String.Empty
        Public Property Oculto As String = String.Empty
        Public Property Llave As String = String.Empty
        Public Property O_Dato As Char = "0"c
        Public Property HourType As Boolean
        Public Property Longitud As Short = 50
        Public Property Page_Index As Integer
        Public Property Multiple As Char = "0"c
        Public Property SoloLectura As String = String.Empty
        Public Property FuncionAutomatica As String = String.Empty
        Public Property FuncionEsp As String = String.Empty
        Public Property ValidacionEsp As String = String.Empty
        Public Property Idx_Tab As Short
        Public Property Coord_X As Short
        Public Property Coord_Y As Short
        Public Property Width As Short
        Public Property Multilinea As Boolean
        Public Property Field_is_Email As Integer
        ''' <summary>SI or NO here, unlike the other field kinds.</summary>
        Public Shadows Property ActualizaChecka As String = String.Empty

        Public Sub New()
        End Sub

        ''' <summary>Loads the field with this Id (all values stay empty when there is none).</summary>
        Public Sub New(ByVal Id As Integer)
            Dim Table As DataTable = GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id_Dato01] = @p0", TableName), Id)
            If Table.Rows.Count > 0 Then Fill(Me, Table.Rows(0))
        End Sub

        Public Function GetEntityObject(ByVal FieldId As Integer) As CLS_DOC_GRL01
            Return FirstOrNothing(Of CLS_DOC_GRL01)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id_Dato01] = @p0", TableName), FieldId))
        End Function

        ''' <summary>Insert on the object's own connection.</summary>
        Public Function Insert() As Integer
            Return Insert(ConnectionString)
        End Function

        Public Function Insert(ByVal ConnString As String) As Integer
            Id_Dato01 = InsertEntity(ConnString, TableName, Me, "Id_Dato01")
            Return Id_Dato01
        End Function

        ''' <summary>Update on the object's own connection.</summary>
        Public Function Update() As Integer
            Return Update(ConnectionString)
        End Function

        Public Function Update(ByVal ConnString As String) As Integer
            UpdateEntity(ConnString, TableName, Me, "Id_Dato01")
            Return Id_Dato01
        End Function

        Public Function Delete() As Boolean
            Return Delete(Id_Dato01)
        End Function

        Public Function Delete(ByVal Id As Integer) As Boolean
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [Id_Dato01] = @p0", TableName), Id) > 0
        End Function

        ''' <summary>The fields matching every value of the filter that differs from a new field's.</summary>
        Public Shared Function FindBy(ByVal Field As CLS_DOC_GRL01) As CLS_DOC_GRL01()
            Return ModDataHelper.FindBy(Field.ConnectionString, TableName, Field).ToArray()
        End Function

        Public Shared Function SimpleHelp_FindBy(ByVal Field As CLS_DOC_GRL01) As CLS_DOC_GRL01()
            Return FindBy(Field)
        End Function
    End Class
End Namespace
