Namespace eBook
    ''' <summary>Template sections under the names the satellites give them (the engine stores E for the header, D for the lines).</summary>
    Public NotInheritable Class eSectionType
        Private Sub New()
        End Sub

        Public Const Header As Char = "E"c
        Public Const Detail As Char = "D"c
    End Class

    ''' <summary>Field types under the names the satellites give them (TEXTO, NUMERO, CLAVE).</summary>
    Public NotInheritable Class eFieldDataType
        Private Sub New()
        End Sub

        Public Const N_Cadena As String = "TEXTO"
        Public Const STRING_TYPE As String = "TEXTO"
        Public Const N_Numero As String = "NUMERO"
        Public Const N_Alfa_Numerico As String = "CLAVE"
    End Class

    ''' <summary>Folders (categories) the satellites file their books' structures under.</summary>
    Public NotInheritable Class eBook_DBValues
        Private Sub New()
        End Sub

        Public Const Kardex_Category As String = "Kardex"
    End Class

    ''' <summary>The report columns the satellites' grids read (COL_ESTATUS_SAT: the SAT status, as the satellites' SQL names it).</summary>
    Public NotInheritable Class Reports
        Private Sub New()
        End Sub

        Public Const COL_ESTATUS_SAT As String = "Estatus_SAT"
    End Class
End Namespace

Namespace eBook.DataLayer
    ''' <summary>The programs that attach files to their records, by the name the attachments are filed under.</summary>
    Public NotInheritable Class Program
        Private Sub New()
        End Sub

        Public NotInheritable Class Reports
            Private Sub New()
            End Sub

            Public Const Name As String = "Reports"
        End Class
    End Class
End Namespace

Namespace eBook.EntityObjects
    ''' <summary>Field types under the names of the satellites' older templates.</summary>
    Public NotInheritable Class CLS_Template_Field
        Private Sub New()
        End Sub

        Public NotInheritable Class FieldType
            Private Sub New()
            End Sub

            Public Const ftTEXTO As String = "TEXTO"
            Public Const ftMEMO As String = "MEMO"
        End Class

        ''' <summary>The sections of a template's fields: the header (encabezado) is "E".</summary>
        Public NotInheritable Class SectType
            Private Sub New()
            End Sub

            Public Const TEMPLATE_SECTION_END As Char = "E"c
        End Class
    End Class

    ''' <summary>Field types under the names of the satellites' older field definitions.</summary>
    Public NotInheritable Class CLS_Field
        Private Sub New()
        End Sub

        Public NotInheritable Class enumFieldType
            Private Sub New()
            End Sub

            Public Const [STRING] As String = "TEXTO"
            Public Const MULTILINE_VARIABLE_LENGTH As String = "MEMO"
        End Class
    End Class
End Namespace
