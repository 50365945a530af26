' Holds one entry with a Decimal Importe, an Impuesto string and the integer IDPagoTercero, which
' CLS_Parte also carries under the same key. Its key constants sit in a class named FieldNames
' rather than Fields.
Namespace EntityObjects.Complementos
Public Class CLS_RetencionTerceros
    Private _Id As Integer
    ''' <summary>
    ''' Assigning Nothing to a Decimal gives 0D, so a new instance reports Importe 0. The type
    ''' cannot tell an unset amount from a zero one.
    ''' </summary>
    Private _Importe As Decimal = Nothing
    Private _Impuesto As String = String.Empty
    Private _IDPagoTercero As Integer

    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property


    Public Property Importe() As Decimal
        Get
            Return Me._Importe
        End Get
        Set(ByVal value As Decimal)
            Me._Importe = value
        End Set
    End Property


    Public Property Impuesto() As String
        Get
            Return Me._Impuesto
        End Get
        Set(ByVal value As String)
            Me._Impuesto = value
        End Set
    End Property

    Public Property IDPagoTercero As Integer
        Get
            Return _IDPagoTercero
        End Get
        Set(ByVal value As Integer)
            _IDPagoTercero = value
        End Set
    End Property

    Public Class FieldNames
        Public Const ID = "NUM_DOC"
        Public Const Importe = "Importe"
        Public Const Impuesto = "Impuesto"
        Public Const IDPagoTercero = "IDPagoTercero"
    End Class
End Class
End Namespace
