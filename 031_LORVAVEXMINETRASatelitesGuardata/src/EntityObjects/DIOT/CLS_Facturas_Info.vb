' Holds one invoice record of a pedimento: the four key fields shared with the other records, the
' invoice's date, number, terms and currency, its value in two amounts, and the supplier's tax id
' and address, with FieldNames naming each column.
Namespace EntityObjects.DIOT
Public Class CLS_Facturas_Info

    Public Property Id() As Integer
    Public Property Clave As String
    Public Property Patente As String
    Public Property Pedimento As String
    Public Property SeccionAduanera As String
    ''' <summary>
    ''' FechaFacturacion and FechaPagoReal are value-type Dates, so an unset one reads as
    ''' Date.MinValue, not Nothing.
    ''' </summary>
    Public Property FechaFacturacion As Date
    Public Property NumeroFactura As String
    Public Property TerminoFacturacion As String
    Public Property MonedaFacturacion As String
    ''' <summary>
    ''' Both amounts are stored as given; nothing in this class converts one into the other or
    ''' checks that they agree, and each reads 0 when unset.
    ''' </summary>
    Public Property ValorDolares As Double
    Public Property ValorMonedaExtranjera As Double
    Public Property PaisFacturacion As String
    Public Property EntidadFedFacturacion As String
    Public Property IndentFiscalProveedor As String
    Public Property ProveedorMercancia As String
    Public Property CalleProveedor As String
    Public Property NumInteriorProveedor As String
    Public Property NumExteriorProveedor As String
    Public Property CpProveedor As String
    Public Property MunicipioProveedor As String
    Public Property FechaPagoReal As Date

    Public Class FieldNames
        ''' <summary>
        ''' Every constant but Id repeats its property's name, so a property renamed without its
        ''' constant no longer matches its column name.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Clave As String = "Clave"
        Public Const Patente As String = "Patente"
        Public Const Pedimento As String = "Pedimento"
        Public Const SeccionAduanera As String = "SeccionAduanera"

        Public Const FechaFacturacion As String = "FechaFacturacion"
        Public Const NumeroFactura As String = "NumeroFactura"
        Public Const TerminoFacturacion As String = "TerminoFacturacion"
        Public Const MonedaFacturacion As String = "MonedaFacturacion"
        Public Const ValorDolares As String = "ValorDolares"
        Public Const ValorMonedaExtranjera As String = "ValorMonedaExtranjera"
        Public Const PaisFacturacion As String = "PaisFacturacion"
        Public Const EntidadFedFacturacion As String = "EntidadFedFacturacion"
        Public Const IndentFiscalProveedor As String = "IndentFiscalProveedor"
        Public Const ProveedorMercancia As String = "ProveedorMercancia"
        Public Const CalleProveedor As String = "CalleProveedor"
        Public Const NumInteriorProveedor As String = "NumInteriorProveedor"
        Public Const NumExteriorProveedor As String = "NumExteriorProveedor"
        Public Const CpProveedor As String = "CpProveedor"
        Public Const MunicipioProveedor As String = "MunicipioProveedor"
        Public Const FechaPagoReal As String = "FechaPagoReal"
    End Class

End Class
End Namespace
