Namespace DataLayer
    ''' <summary>The notaries' data book (BookDatosNotario).</summary>
    Public Class CLS_DatosNotarioDAL
    End Class
End Namespace
