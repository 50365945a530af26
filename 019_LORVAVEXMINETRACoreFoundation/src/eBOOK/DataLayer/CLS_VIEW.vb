Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>A view over books (table VIEW_DOC of the book database), described like a template.</summary>
    Public Class CLS_VIEW
        Public Const TableName As String = "VIEW_DOC"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Property Cve_Doc As Integer
        Public Property Desc_Doc As String = String.Empty
        Public Property Cve_Bloq As Integer
        Public Property Common_Template As Integer
        Public Property PlantillaPadre As Integer
        Public Property Alto_Pnlenc As Integer
        Public Property Estatus As Char = "0"c
        Public Property Ult_Acc As Date = Today
        Public Property Ult_Pasw As String = String.Empty
        Public Property Version As String = String.Empty

        Public Function FindBy(ByVal View As CLS_VIEW) As CLS_VIEW()
            Return ModDataHelper.FindBy(ConnectionString, TableName, View).ToArray()
        End Function

        Public Shared Function SimpleHelp_FindBy(ByVal View As CLS_VIEW) As CLS_VIEW()
            Return View.FindBy(View)
        End Function

        Private Shared ReadOnly Property Connection As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        Public Shared Function GetSimpleHelpTable() As DataTable
            Return GetTable(Connection, String.Format("SELECT [Cve_Doc] AS [Id], [Desc_Doc] AS [Descripcion] FROM [{0}] WHERE [Estatus] = '0' ORDER BY [Desc_Doc]", TableName))
        End Function

        Public Shared Function GetSimpleHelpTable(ByVal BookId As Integer) As DataTable
            Return GetTable(Connection, String.Format("SELECT [Cve_Doc] AS [Id], [Desc_Doc] AS [Descripcion] FROM [{0}] WHERE [Estatus] = '0' AND [Cve_Bloq] = @p0 ORDER BY [Desc_Doc]", TableName), BookId)
        End Function

        ''' <summary>The views of library (common) templates, offered when a project is updated from a library.</summary>
        Public Shared Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
            Return GetTable(Connection, String.Format("SELECT [Cve_Doc] AS [Id], [Desc_Doc] AS [Descripcion] FROM [{0}] WHERE [Estatus] = '0' AND [Common_Template] <> 0 ORDER BY [Desc_Doc]", TableName))
        End Function

        Public Shared Function GetViewId(ByVal ViewName As String) As Integer
            Return Convert.ToInt32(GetValue(Connection, String.Format("SELECT [Cve_Doc] FROM [{0}] WHERE [Desc_Doc] = @p0", TableName), ViewName))
        End Function
    End Class
End Namespace
