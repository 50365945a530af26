' Holds, in one object, the company, voucher, operation, voucher type and a DataSet that a report
' draws on. Each property is a plain get and set. All members start as Nothing, so a consumer must
' check or assign each one before use. The import gives access to the eBook namespace used to
' qualify the company type.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Public Class CLS_InformeInfo

#Region " Miembros "

    ''' <summary>
    ''' Every reference starts as Nothing until the matching property is assigned.
    ''' </summary>
    Private _compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = Nothing
    Private _comprobante As CLS_ComprobanteInfo = Nothing
    Private _oOperacion As CLS_OperacionInfo = Nothing
    Private _tipo_comprobante As CLS_TipoComprobanteInfo = Nothing

#End Region

#Region " Propiedades "
    ''' <summary>
    ''' The DataSet is stored by reference, so changes made through another reference to it are
    ''' visible here.
    ''' </summary>
    Private _DataSource As DataSet = Nothing
    Public Property Compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        Get
            Return _compania
        End Get

        Set(ByVal value As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo)
            _compania = value
        End Set
    End Property

    Public Property Comprobante As CLS_ComprobanteInfo
        Get
            Return _comprobante
        End Get
        Set(ByVal value As CLS_ComprobanteInfo)
            _comprobante = value
        End Set
    End Property

    Public Property Operacion As CLS_OperacionInfo
        Get
            Return _oOperacion
        End Get
        Set(ByVal value As CLS_OperacionInfo)
            _oOperacion = value
        End Set
    End Property

    Public Property TipoComprobante As CLS_TipoComprobanteInfo
        Get
            Return _tipo_comprobante
        End Get
        Set(ByVal value As CLS_TipoComprobanteInfo)
            _tipo_comprobante = value
        End Set
    End Property
    ''' <summary>
    ''' The setter accepts any DataSet, including Nothing, without validation.
    ''' </summary>
    Public Property DataSource As DataSet
        Get
            Return _DataSource
        End Get
        Set(ByVal value As DataSet)
            _DataSource = value
        End Set
    End Property
#End Region

End Class
