''' <summary>
''' Declares five field kinds numbered 0 to 4, so Texto is the default value.
''' </summary>
Public Enum FieldType As Integer
    Texto = 0
    Fecha = 1
    Numero = 2
    Clave = 3
    SINO = 4
End Enum
