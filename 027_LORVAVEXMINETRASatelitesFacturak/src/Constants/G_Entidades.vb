''' <summary>
''' Columns of the catalogue entities; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class G_Entidades
    Public NotInheritable Class TIPO_DE_PAGO_SchemaFieldName
        Public Const TipoDePago As String = "TipoDePago"
    End Class
End Class
