''' <summary>
''' Names of the receipt tables; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class NameTables
    Public NotInheritable Class Item_Comprobante
        Public Const ClaseDatos As String = "ClaseDatos"
    End Class
End Class
