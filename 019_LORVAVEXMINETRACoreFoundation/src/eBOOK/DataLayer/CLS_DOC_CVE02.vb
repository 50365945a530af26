Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer
    ''' <summary>The key (CLAVE) fields of templates (table DOC_CVE02), stored as CLS_TemplateFieldInfo.</summary>
    Public Class CLS_DOC_CVE02
        Public Const TableName As String = "DOC_CVE02"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Function GetEntityObject(ByVal FieldId As Integer) As CLS_TemplateFieldInfo
            Return If(FirstOrNothing(Of CLS_TemplateFieldInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id] = @p0", TableName), FieldId)), New CLS_TemplateFieldInfo)
        End Function

        Public Function Insert(ByVal Field As CLS_TemplateFieldInfo) As Integer
            Field.Id = InsertEntity(ConnectionString, TableName, Field, "Id")
            Return Field.Id
        End Function

        Public Function Update(ByVal Field As CLS_TemplateFieldInfo) As Integer
            UpdateEntity(ConnectionString, TableName, Field, "Id")
            Return Field.Id
        End Function

        Public Function Delete(ByVal Id As Integer) As Boolean
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [Id] = @p0", TableName), Id) > 0
        End Function

        Public Function FindBy(ByVal Field As CLS_TemplateFieldInfo) As List(Of CLS_TemplateFieldInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, Field)
        End Function

        ''' <summary>The key fields matching the filter, as FindBy gives them (for the help lists).</summary>
        Public Function SimpleHelp_FindBy(ByVal Field As CLS_TemplateFieldInfo) As List(Of CLS_TemplateFieldInfo)
            Return FindBy(Field)
        End Function
    End Class
End Namespace
