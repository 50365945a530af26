''' <summary>
''' A branch (sucursal) of the issuing company: its key, name and the address the receipts are
''' issued at.
''' </summary>
Public Class CLS_SurcursalInfo
    Public Property Calle As String = String.Empty
    Public Property CodigoPostal As String = String.Empty
    Public Property Colonia As String = String.Empty
    Public Property Estado As String = String.Empty
    Public Property Id As Integer
    Public Property Localidad As String = String.Empty
    Public Property LugarExpedicion As String = String.Empty
    Public Property Municipio As String = String.Empty
    Public Property NoExterior As String = String.Empty
    Public Property NoInterior As String = String.Empty
    Public Property Nombre As String = String.Empty
    Public Property Pais As String = String.Empty
    Public Property Referencia As String = String.Empty
    Public Property Rfc As String = String.Empty
    Public Property Telefono As String = String.Empty
    Public Property ZonaHoraria As String = String.Empty
End Class
