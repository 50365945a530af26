''' <summary>
''' Integrator (eBook) settings of the project, as the project check sees them.
''' </summary>
Public Class CLS_IntegratorConfig_BAL

    ''' <summary>
    ''' Registers the permission to download eBook, through which the integrators run.
    ''' </summary>
    Public Function VerifyIntegratorPermits() As Boolean
        Return VerifySystemPermissions("eBook", "eBook", "Descarga de eBook") > 0
    End Function

End Class
