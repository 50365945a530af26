Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BusinessLayer.Complementos

    ''' <summary>
    ''' The INE complement's entities book (CLS_INEDAO.BookName2): each entity of an operation (its
    ''' parent and book) with its key and scope.
    ''' </summary>
    Public Class CLS_EntidadBAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, CLS_INEDAO.BookName2, "Entidades del complemento INE", BookTemplateVersion, CLS_INEDAO.BookName2, {
                ("IdPadre", "IdPadre", "NUMERO", 30, True),
                ("IdLibro", "IdLibro", "NUMERO", 30, True),
                ("ClaveEntidad", "ClaveEntidad", CLS_Template_Fields.TYPE_String, 10, True),
                ("Ambito", "Ambito", CLS_Template_Fields.TYPE_String, 20, False)})
        End Function

    End Class

    ''' <summary>
    ''' The INE complement's accounting ids book (CLS_INEDAO.BookName3): each id of an entity (its
    ''' parent and book).
    ''' </summary>
    Public Class CLS_ContabilidadBAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, CLS_INEDAO.BookName3, "Contabilidad del complemento INE", BookTemplateVersion, CLS_INEDAO.BookName3, {
                ("IdPadre", "IdPadre", "NUMERO", 30, True),
                ("IdLibro", "IdLibro", "NUMERO", 30, True),
                ("IdContabilidad", "IdContabilidad", "NUMERO", 30, True)})
        End Function

    End Class

End Namespace
