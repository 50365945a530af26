Namespace eBook.BusinessLayer
    ''' <summary>Enumerations of the book engine under the names the satellites give them.</summary>
    Public NotInheritable Class Enumerados
        ''' <summary>The satellite whose copy of Guardata's tables a report reads (Facturak's is the one numbered 1).</summary>
        Public Enum BOOK_TYPE_SATELLITE
            FACTURAK = 1
        End Enum
    End Class
End Namespace
