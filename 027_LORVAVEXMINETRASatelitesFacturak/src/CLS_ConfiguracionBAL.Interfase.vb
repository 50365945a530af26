Imports LORVAVEX.EVRERA.DataAccess

Partial Class CLS_ConfiguracionBAL

    ''' <summary>The interfaces' configuration (the data class's first configuration).</summary>
    Public Function LoadConfiguracionInterfase() As CLS_ConfiguracionInfo
        Return dq.GetConfiguracionInterfase()
    End Function

    ''' <summary>Every configuration of the project's interfaces (one per key, a branch's prefix), in key order.</summary>
    Public Shared Function GetProjectConfigurationList() As List(Of CLS_ConfiguracionInfo)
        Dim dal As New CLS_ConfiguracionDAL
        Dim table As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = dal.ConnectionString}.GetHeaderTableName(CLS_ConfiguracionDAL.m_BookNamePrefix)
        Dim keys As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT Clave FROM {0} WHERE num_doc > 0 ORDER BY Clave", table), dal.ConnectionString)
        Return keys.Rows.Cast(Of DataRow)().Select(Function(row) dal.GetConfiguracionInterfaseByClave(row("Clave").ToString.Trim)).ToList()
    End Function

End Class
