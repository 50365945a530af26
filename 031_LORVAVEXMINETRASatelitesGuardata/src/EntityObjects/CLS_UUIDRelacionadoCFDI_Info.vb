Namespace EntityObjects
    ''' <summary>
    ''' A CFDI related to an imported one (book UUIDRelacionadoCFDI): the UUID of the master CFDI, its
    ''' relation type and the related UUID.
    ''' </summary>
    Public Class CLS_UUIDRelacionadoCFDI_Info

        Public Property Id As Integer
        Public Property IdTipo As Integer
        Public Property TipoRelacion As String
        Public Property UUIDMaestra As String
        Public Property IdOperacion As Integer
        Public Property UUIDRelacionado As String

        ''' <summary>Column names of the book; a satellite with other column names overrides them.</summary>
        Public Class FieldNames
            Public Overridable ReadOnly Property Id As String
                Get
                    Return "Num_Doc"
                End Get
            End Property
            Public Overridable ReadOnly Property IdTipo As String
                Get
                    Return "IdTipo"
                End Get
            End Property
            Public Overridable ReadOnly Property TipoRelacion As String
                Get
                    Return "TipoRelacion"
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
            Public Overridable ReadOnly Property UUIDRelacionado As String
                Get
                    Return "UUIDRelacionado"
                End Get
            End Property
        End Class
    End Class
End Namespace
