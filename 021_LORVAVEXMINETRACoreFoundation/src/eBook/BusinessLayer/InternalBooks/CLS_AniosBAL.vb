Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>The years book (NumeroAnio, ClaveAnio, DescripcionAnio).</summary>
    Public Class CLS_AniosBAL
        Public ReadOnly Property BookName As String = "Anios"
    End Class

    ''' <summary>The months book (NumeroMes, NombreMes).</summary>
    Public Class CLS_MesesBAL
        Public ReadOnly Property BookName As String = "Meses"
    End Class
End Namespace
