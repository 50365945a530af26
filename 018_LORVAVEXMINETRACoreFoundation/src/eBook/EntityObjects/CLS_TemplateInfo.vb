Namespace eBook.EntityObjects
    ''' <summary>
    ''' Kinds of template and the section codes of template fields.
    ''' </summary>
    Public Class CLS_TemplateInfo
        ''' <summary>Section of the header (encabezado) and of the detail lines.</summary>
        Public Const SECTION_DATA As Char = "E"c
        Public Const SECTION_DETAIL As Char = "D"c

        Public Enum eType
            Normal = 0
            Libro
            Page
            HELP
            DETAILS
            EndUserTable
            BookKeeping
            Concentrador
            Ingresos
            eATBookMultiFiliales
        End Enum
    End Class
End Namespace
