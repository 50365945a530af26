' Holds one goods-recipient record of a pedimento as plain properties, with a nested FieldNames
' class giving the column name for each; Clave, Patente, Pedimento and SeccionAduanera are the
' same four key fields the other record classes here carry.
Namespace EntityObjects.DIOT
Public Class CLS_DestinatariosMercancia_Info

    Public Property Id() As Integer

    Public Property Clave As String
    Public Property Patente As String
    Public Property Pedimento As String
    Public Property SeccionAduanera As String
    Public Property IndentFiscalDestinatario As String
    Public Property NombreDestinatarioMercancia As String
    Public Property CalleDestinatario As String
    Public Property NumInteriorDestinatario As String
    Public Property NumExteriorDestinatario As String
    Public Property CpDestinatario As String
    Public Property MunicpioDestinatario As String
    Public Property PaisDestinatario As String
    ''' <summary>
    ''' FechaPagoReal is a value-type Date, so a record never filled in holds Date.MinValue
    ''' (1/1/0001) rather than Nothing.
    ''' </summary>
    Public Property FechaPagoReal As Date

    ''' <summary>
    ''' The constants are plain strings kept by hand in step with the properties; renaming a
    ''' property leaves its column name unchanged.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Id is the one property whose column name differs from its own: it maps to Num_Doc, as in
        ''' every FieldNames class in these files.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Patente As String = "Patente"
        Public Const Pedimento As String = "Pedimento"
        Public Const SeccionAduanera As String = "SeccionAduanera"
        Public Const IndentFiscalDestinatario As String = "IndentFiscalDestinatario"
        Public Const NombreDestinatarioMercancia As String = "NombreDestinatarioMercancia"
        Public Const CalleDestinatario As String = "CalleDestinatario"
        Public Const NumInteriorDestinatario As String = "NumInteriorDestinatario"
        Public Const NumExteriorDestinatario As String = "NumExteriorDestinatario"
        Public Const CpDestinatario As String = "CpDestinatario"
        Public Const MunicpioDestinatario As String = "MunicpioDestinatario"
        Public Const PaisDestinatario As String = "PaisDestinatario"
        Public Const FechaPagoReal As String = "FechaPagoReal"
    End Class

End Class
End Namespace
