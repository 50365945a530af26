Namespace DataLayer
    ''' <summary>The operations' data book of the notaries' complement.</summary>
    Public Class CLS_DatosOperacionDAL
    End Class
End Namespace
