Namespace BusinessLayer
    ''' <summary>
    ''' Members of CLS_gMaestraBAL that its callers use and that no copy of the class holds, written from
    ''' those calls.
    ''' </summary>
    Partial Public Class CLS_gMaestraBAL

        ''' <summary>
        ''' The script of the Guardata_ResumenAnualPagos report (the payments of a year by month, origin,
        ''' kind and payment method), kept as a resource of this library. Its gGeneralConfigTableName
        ''' placeholder is replaced by the caller; @ANIO, @ORIGEN, @INICIALES and @FECHAPAGO are the
        ''' report's questions.
        ''' </summary>
        Private Function GetResumenAnualScript() As String
            Return My.Resources.scr_ResumenAnualPagosG
        End Function

    End Class
End Namespace
