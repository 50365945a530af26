Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace Estuder.DataLayer
    ''' <summary>The catalogue of the session variables each module declares (table FWK_SessVars_Cat).</summary>
    Public Class CLS_SESS_VARS_CAT
        Public Const TableName As String = "FWK_SessVars_Cat"

        Public Property Var_Id As Integer
        Public Property Module_Name As String
        Public Property Var_Name As String
        Public Property Var_Desc As String
        Public Property Var_Type As String
        Public Property Create_Date As Date
        Public Property Var_Mode As String

        ''' <summary>The variables matching every property of the filter that is set.</summary>
        Public Shared Function findBy(ByVal Filter As CLS_SESS_VARS_CAT) As CLS_SESS_VARS_CAT()
            Return ModDataHelper.FindBy(PROCNASA.GLOBAL.CONFIG.WelraviaConnectionString, TableName, Filter).ToArray()
        End Function
    End Class
End Namespace
