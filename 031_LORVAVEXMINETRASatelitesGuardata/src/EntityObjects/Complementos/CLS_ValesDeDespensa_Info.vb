Namespace EntityObjects.Complementos
    ''' <summary>
    ''' The food-voucher complement of an imported CFDI (book ValesDeDespensa) with its detail lines.
    ''' </summary>
    Public Class CLS_ValesDeDespensa_Info
        Public Property Id As Integer
        Public Property version As Double
        Public Property tipoOperacion As String
        Public Property registroPatronal As String
        Public Property numeroDeCuenta As String
        Public Property total As Double
        Public Property UUID As String
        Public Property Detalle As New List(Of CLS_ValesDeDespensaDET_Info)
    End Class

    ''' <summary>One voucher of the complement: the employee it was given to and its amount.</summary>
    Public Class CLS_ValesDeDespensaDET_Info
        Public Property Id As Integer
        Public Property identificador As String
        Public Property fecha As Date
        Public Property rfc As String
        Public Property curp As String
        Public Property nombre As String
        Public Property numSeguridadSocial As String
        Public Property importe As Double
    End Class
End Namespace
