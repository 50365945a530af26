Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>Look-ups over the templates' configuration (the table of CLS_Template).</summary>
    Public NotInheritable Class CLS_CONF_DOC
        Private Sub New()
        End Sub

        ''' <summary>The live templates: Id and Descripcion, by description.</summary>
        Public Shared Function GetSimpleHelpTable() As DataTable
            Return GetTable(PROCNASA.GLOBAL.CONFIG.SystemConnectionString, String.Format("SELECT [Cve_Doc] AS [Id], [Desc_Doc] AS [Descripcion] FROM [{0}] WHERE [Estatus] = '0' ORDER BY [Desc_Doc]", CLS_Template.TableName))
        End Function
    End Class
End Namespace
