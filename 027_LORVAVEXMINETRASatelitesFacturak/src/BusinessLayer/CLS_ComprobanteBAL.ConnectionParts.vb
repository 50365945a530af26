Namespace BusinessLayer

    Partial Public Class CLS_ComprobanteBAL

        ''' <summary>
        ''' The connection string's "key=value" parts in the order it holds them (server, database,
        ''' user, password), as the reports' QR parameters read them.
        ''' </summary>
        Private Shared Function GetConnectionString(ByVal ConnectionString As String) As String()
            Return If(ConnectionString, String.Empty).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

    End Class

End Namespace
