Namespace EntityObjects
    ''' <summary>
    ''' The relation type of the related CFDI of an imported one (book TipoRelacionCFDI).
    ''' </summary>
    Public Class CLS_TipoRelacionCFDI_Info

        Public Property Id As Integer
        Public Property Tipo As String
        Public Property UUIDMaestra As String
        Public Property IdOperacion As Integer

        ''' <summary>Column names of the book; a satellite with other column names overrides them.</summary>
        Public Class FieldNames
            Public Overridable ReadOnly Property Id As String
                Get
                    Return "Num_Doc"
                End Get
            End Property
            Public Overridable ReadOnly Property Tipo As String
                Get
                    Return "Tipo"
                End Get
            End Property
            Public Overridable ReadOnly Property UUIDMaestra As String
                Get
                    Return "UUIDMaestra"
                End Get
            End Property
            Public Overridable ReadOnly Property IdOperacion As String
                Get
                    Return "IdOperacion"
                End Get
            End Property
        End Class
    End Class
End Namespace
