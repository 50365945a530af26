''' <summary>
''' Signature cycles of the project's books, as the project check sees them.
''' </summary>
Public Class CLS_CicloDeFirmasBAL

    ''' <summary>
    ''' Registers the permission to download eBookCreator, which signs the documents of the
    ''' signature cycles.
    ''' </summary>
    Public Function VerificaPermisivoCicloFirmas() As Boolean
        Return VerifySystemPermissions("eBookCreator", "eBookCreator", "Descarga de eBookCreator") > 0
    End Function

End Class
