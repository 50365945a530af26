Namespace CRM.EntityObjects
''' <summary>
''' Links a company to a hotel, with the code the hotel gives that company. CompanyCode has no
''' default and reads Nothing until set. The Id fields start at zero.
''' </summary>
Public Class CLS_HotelCompanyRelationInfo

    ''' <summary>
    ''' Identificador del registro.
    ''' </summary>
    ''' <value>Entero.</value>
    ''' <returns>Entero.</returns>
    Public Property Id As Long
    ''' <summary>
    ''' Identificador de la compañia.
    ''' </summary>
    ''' <value>Entero.</value>
    ''' <returns>Entero.</returns>
    Public Property CompanyId() As Long
    ''' <summary>
    ''' Identificador del hotel.
    ''' </summary>
    ''' <value>Entero.</value>
    ''' <returns>Entero.</returns>
    Public Property HotelId() As Integer
    ''' <summary>
    ''' Clave de la compañia en el hotel.
    ''' </summary>
    ''' <value>Caracteres. </value>
    ''' <returns>Caracteres.</returns>
    Public Property CompanyCode() As String

End Class
End Namespace
