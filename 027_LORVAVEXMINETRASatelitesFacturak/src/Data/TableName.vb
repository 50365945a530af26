Namespace Data
    ''' <summary>
    ''' The names of Guardata's books that the report scripts of CLS_gMaestraDAL resolve to tables
    ''' (through GetHeaderTableName); a "_Pro" name is the book's copy for satellite 1, formed from
    ''' the plain name.
    ''' </summary>
    Friend NotInheritable Class TableName
        Public Const gDocumento As String = "gDocumento"
        Public Const gDocumento_Pro As String = "{0}_Pro"
        Public Const TagPago As String = "TagPago"
        Public Const gBookNombreDocumentoPago As String = "gBookNombreDocumentoPago"
        Public Const cmSociosNegocio As String = "cmSociosNegocio"
        Public Const cmSociosNegocio_Pro As String = "cmSociosNegocio_Pro"
    End Class
End Namespace

Namespace Data.Reflection
    ''' <summary>The Guardata books that the receipts' queries read by name.</summary>
    Friend NotInheritable Class BookName
        Public Const Ingresos As String = "Ingresos"
    End Class
End Namespace
