Namespace Business

    Partial Public Class CLS_ReciboBAL
        ''' <summary>
        ''' Called by AuditaNET's installer for the receipts books (its own and the SAT's). No procedure of the
        ''' receipts books is named anywhere in the code: the payroll procedures the reports run are created by the
        ''' reports class (AuditaNETCore's CLS_Reports_BAL.VerifyDefaultProcedures), so there is nothing to create here.
        ''' </summary>
        Public Sub VerifyDefaultStored()
        End Sub
    End Class

End Namespace
