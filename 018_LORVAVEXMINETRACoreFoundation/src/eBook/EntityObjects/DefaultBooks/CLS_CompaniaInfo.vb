' Holds a company's identity, trade and legal names, fiscal address and phone, with string fields
' starting as empty strings rather than Nothing. Rfc stores whatever it is given and returns a
' normalized copy on each read through ParseRfcString.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_CompaniaInfo
    Private _rfc As String = String.Empty

    Public Property Id As Integer = 0
    Public Property Rfc As String
        Get
            Return ParseRfcString(_rfc)
        End Get
        Set(value As String)
            _rfc = value
        End Set
    End Property


    Public Property NombreComercial As String = String.Empty

    Public Property RazonSocial As String = String.Empty

    Public Property DomicilioFical As CLS_DomicilioInfo = New CLS_DomicilioInfo()

    Public Property Telefono As String = String.Empty

    ''' <summary>
    ''' Null or empty input is returned unchanged. Otherwise the value is trimmed, then the token
    ''' _x002D_ is removed, then plain hyphens are removed. For example, " AB-12 " becomes "AB12".
    ''' </summary>
    Public Function ParseRfcString(Rfc As String) As String
        Dim resultString As String = Rfc

        If Not String.IsNullOrEmpty(Rfc) Then
            resultString = Rfc.Trim()
            resultString = Replace(resultString, "_x002D_", String.Empty)
            resultString = Replace(resultString, "-", String.Empty)
        End If

        Return resultString
    End Function


End Class


End Namespace
