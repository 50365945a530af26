Namespace BusinessLayer

    ''' <summary>
    ''' Daily cash close of the point of sale. The book where the closes are recorded is not in the
    ''' repository, so no close is recorded and the close starts from the day before.
    ''' </summary>
    Public Class CLS_CIerreDiarioBAL

        ''' <summary>The last day closed; Date.MinValue when none is recorded.</summary>
        Public Function ObtenFechaDelDia() As Date
            Return Date.MinValue
        End Function

    End Class

End Namespace
