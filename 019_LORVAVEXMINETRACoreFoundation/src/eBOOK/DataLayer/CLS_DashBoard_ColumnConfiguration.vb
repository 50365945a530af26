Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' The columns of a dashboard (table DASHBOARD_COLUMNS): which are levels, departments, data
    ''' or formulas.
    ''' </summary>
    Public Class CLS_DashBoard_ColumnConfiguration
        Public Const TableName As String = "DASHBOARD_COLUMNS"

        Public Enum eConfigurationType
            Level = 1
            Department = 2
            Data = 3
            Formula = 4
        End Enum

        Public Property Id As Integer
        Public Property DashBoardId As Integer
        Public Property ColumnName As String = String.Empty
        Public Property DescriptionColumn As String = String.Empty
        Public Property ColumnType As eConfigurationType

        Public Shared Function FindBy(ByVal Filter As CLS_DashBoard_ColumnConfiguration) As List(Of CLS_DashBoard_ColumnConfiguration)
            Return ModDataHelper.FindBy(PROCNASA.GLOBAL.CONFIG.SystemConnectionString, TableName, Filter)
        End Function

        Public Function Convert2DataObject() As CLS_CONF_NIVEL
            Return New CLS_CONF_NIVEL With {.ColumnName = ColumnName, .Description = DescriptionColumn, .ColumnType = CInt(ColumnType)}
        End Function
    End Class
End Namespace
