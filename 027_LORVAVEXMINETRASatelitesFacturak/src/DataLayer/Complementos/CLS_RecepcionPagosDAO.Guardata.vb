Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos

    Partial Public Class CLS_RecepcionPagosDAO

        ''' <summary>
        ''' The month's payments as Guardata's payments statements give them: those received when the
        ''' RFC has more than 10 characters, else those issued. Year and month travel as the
        ''' statements' @AN_ACT and @MES parameters.
        ''' </summary>
        Public Function GetStoredProcedurePagAntGuardata(ByVal Anio As String, ByVal Mes As String, ByVal RFCEMISOR As String) As DataTable
            Dim Statement As String = If(RFCEMISOR.Length > 10, Facturak.My.Resources.SP_RPT_PAGOSRECIBIDOSEXCEL_GUARDATA, Facturak.My.Resources.SP_RPT_PAGOSEMITIDOSEXCEL_GUARDATA)
            Return EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Statement, New Hashtable From {{"@AN_ACT", Anio}, {"@MES", Mes}}, ConnectionString, 0)
        End Function

    End Class
End Namespace
