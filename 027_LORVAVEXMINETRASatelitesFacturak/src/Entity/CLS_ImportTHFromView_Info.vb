Namespace Entity

''' <summary>
''' One record read from one of the views listed in Vistas. The dates are non-nullable Date values,
''' so a NULL from the view has to be replaced before it is assigned. An unset date reads as
''' Date.MinValue.
''' </summary>
Public Class CLS_ImportTHFromView_Info

#Region "Class Attributes"
    ''' <summary>
    ''' tipo de vista
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Vistas
        ''' <summary>
        ''' The values are set explicitly and start at 1, so keep them fixed wherever they are
        ''' stored or passed as numbers. No member has the value 0, so an unassigned Vistas variable
        ''' holds 0 and matches none of the names.
        ''' </summary>
        Emitidos = 1
        Recibidos = 2
        Recibos = 3
    End Enum
#End Region

#Region "Class Attributes"
    ''' <summary>
    ''' Private member of Id
    ''' </summary>
    ''' <remarks></remarks>
    Private mId As Integer
    ''' <summary>
    ''' Public property of Id
    ''' </summary>
    ''' <value>Any Integer value</value>
    ''' <returns>Any Integer property</returns>
    ''' <remarks></remarks>
    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of VERSION
    ''' </summary>
    ''' <remarks></remarks>
    Private mVERSION As String
    ''' <summary>
    ''' Public property of VERSION
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property VERSION() As String
        Get
            Return mVERSION
        End Get
        Set(ByVal Value As String)
            mVERSION = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of TipoComprobante
    ''' </summary>
    ''' <remarks></remarks>
    Private mTIPO_COMPROBANTE As String
    ''' <summary>
    ''' Public property of TipoComprobante
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property TIPO_COMPROBANTE() As String
        Get
            Return mTIPO_COMPROBANTE
        End Get
        Set(ByVal Value As String)
            mTIPO_COMPROBANTE = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of Factura
    ''' </summary>
    ''' <remarks></remarks>
    Private mFACTURA As String
    ''' <summary>
    ''' Public property of Factura
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property FACTURA() As String
        Get
            Return mFACTURA
        End Get
        Set(ByVal Value As String)
            mFACTURA = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of Serie
    ''' </summary>
    ''' <remarks></remarks>
    Private mSERIE As String
    ''' <summary>
    ''' Public property of Serie
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property SERIE() As String
        Get
            Return mSERIE
        End Get
        Set(ByVal Value As String)
            mSERIE = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of UUID
    ''' </summary>
    ''' <remarks></remarks>
    Private mUUID As String
    ''' <summary>
    ''' Public property of UUID
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property UUID() As String
        Get
            Return mUUID
        End Get
        Set(ByVal Value As String)
            mUUID = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of Origen
    ''' </summary>
    ''' <remarks></remarks>
    Private mORIGEN As String
    ''' <summary>
    ''' Public property of Origen
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property ORIGEN() As String
        Get
            Return mORIGEN
        End Get
        Set(ByVal Value As String)
            mORIGEN = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of EmisionTimbrado
    ''' </summary>
    ''' <remarks></remarks>
    Private mFECHA_TIMBRADO As Date
    ''' <summary>
    ''' Public property of EmisionTimbrado
    ''' </summary>
    ''' <value>Any Date value</value>
    ''' <returns>Any Date property</returns>
    ''' <remarks></remarks>
    Public Property FECHA_TIMBRADO() As Date
        Get
            Return mFECHA_TIMBRADO
        End Get
        Set(ByVal Value As Date)
            mFECHA_TIMBRADO = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of NOMBRE_EMISOR
    ''' </summary>
    ''' <remarks></remarks>
    Private mNOMBRE_EMISOR As String
    ''' <summary>
    ''' Public property of Emisor
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property NOMBRE_EMISOR() As String
        Get
            Return mNOMBRE_EMISOR
        End Get
        Set(ByVal Value As String)
            mNOMBRE_EMISOR = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of NOMBRE_RECEPTOR
    ''' </summary>
    ''' <remarks></remarks>
    Private mNOMBRE_RECEPTOR As String
    ''' <summary>
    ''' Public property of Receptor
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property NOMBRE_RECEPTOR() As String
        Get
            Return mNOMBRE_RECEPTOR
        End Get
        Set(ByVal Value As String)
            mNOMBRE_RECEPTOR = Value
        End Set
    End Property

    ''' <summary>
    ''' Private member of Rfc
    ''' </summary>
    ''' <remarks></remarks>
    Private mRFC_EMISOR As String
    ''' <summary>
    ''' Public property of Rfc
    ''' </summary>
    ''' <value>Any String value</value>
    ''' <returns>Any String property</returns>
    ''' <remarks></remarks>
    Public Property RFC_EMISOR() As String
        Get
            Return mRFC_EMISOR
        End Get
        Set(ByVal Value As String)
            mRFC_EMISOR = Value
        End Set
    End Property

    Private mRFC_RECEPTOR As String
    Public Property RFC_RECEPTOR() As String
        Get
            Return mRFC_RECEPTOR
        End Get
        Set(ByVal Value As String)
            mRFC_RECEPTOR = Value
        End Set
    End Property

    Private mFECHA_FACTURACION As Date
    Public Property FECHA_FACTURACION() As Date
        Get
            Return mFECHA_FACTURACION
        End Get
        Set(ByVal Value As Date)
            mFECHA_FACTURACION = Value
        End Set
    End Property

    Private mFORMA_PAGO As String
    Public Property FORMA_PAGO() As String
        Get
            Return mFORMA_PAGO
        End Get
        Set(ByVal Value As String)
            mFORMA_PAGO = Value
        End Set
    End Property

    Private mMETODO_PAGO As String
    Public Property METODO_PAGO() As String
        Get
            Return mMETODO_PAGO
        End Get
        Set(ByVal Value As String)
            mMETODO_PAGO = Value
        End Set
    End Property

    Private mMONEDA As String
    Public Property MONEDA() As String
        Get
            Return mMONEDA
        End Get
        Set(ByVal Value As String)
            mMONEDA = Value
        End Set
    End Property

    ''' <summary>
    ''' Left unset, the exchange rate is 0, not 1.
    ''' </summary>
    Private mTIPO_CAMBIO As Double
    Public Property TIPO_CAMBIO() As Double
        Get
            Return mTIPO_CAMBIO
        End Get
        Set(ByVal Value As Double)
            mTIPO_CAMBIO = Value
        End Set
    End Property

    ''' <summary>
    ''' SUBTOTAL, IVA and TOTAL are independent Doubles. Nothing here keeps TOTAL equal to SUBTOTAL
    ''' plus IVA, and adding Doubles can differ from a stored total by a rounding error.
    ''' </summary>
    Private mSUBTOTAL As Double
    Public Property SUBTOTAL() As Double
        Get
            Return mSUBTOTAL
        End Get
        Set(ByVal Value As Double)
            mSUBTOTAL = Value
        End Set
    End Property

    Private mIVA As Double
    Public Property IVA() As Double
        Get
            Return mIVA
        End Get
        Set(ByVal Value As Double)
            mIVA = Value
        End Set
    End Property

    Private mTOTAL As Double
    Public Property TOTAL() As Double
        Get
            Return mTOTAL
        End Get
        Set(ByVal Value As Double)
            mTOTAL = Value
        End Set
    End Property

    ''' <summary>
    ''' CANCELADO is an Integer, not a Boolean. It keeps whatever number the view supplies.
    ''' </summary>
    Private mCANCELADO As Integer
    Public Property CANCELADO() As Integer
        Get
            Return mCANCELADO
        End Get
        Set(ByVal Value As Integer)
            mCANCELADO = Value
        End Set
    End Property

    ''' <summary>
    ''' The fields from CLAVE_NOMINA through PERIODICIDAD_NOMINA are plain strings that stay Nothing
    ''' unless the source row sets them.
    ''' </summary>
    Private mCLAVE_NOMINA As String
    Public Property CLAVE_NOMINA() As String
        Get
            Return mCLAVE_NOMINA
        End Get
        Set(ByVal Value As String)
            mCLAVE_NOMINA = Value
        End Set
    End Property

    Private mTIPO_NOMINA As String
    Public Property TIPO_NOMINA() As String
        Get
            Return mTIPO_NOMINA
        End Get
        Set(ByVal Value As String)
            mTIPO_NOMINA = Value
        End Set
    End Property

    Private mPERIODICIDAD_PAGO As String
    Public Property PERIODICIDAD_PAGO() As String
        Get
            Return mPERIODICIDAD_PAGO
        End Get
        Set(ByVal Value As String)
            mPERIODICIDAD_PAGO = Value
        End Set
    End Property

    Private mPERIODICIDAD_NOMINA As String
    Public Property PERIODICIDAD_NOMINA() As String
        Get
            Return mPERIODICIDAD_NOMINA
        End Get
        Set(ByVal Value As String)
            mPERIODICIDAD_NOMINA = Value
        End Set
    End Property

    Private mUSO_CFDI As String
    Public Property USO_CFDI() As String
        Get
            Return mUSO_CFDI
        End Get
        Set(ByVal Value As String)
            mUSO_CFDI = Value
        End Set
    End Property

    ''' <summary>
    ''' XML_CADENA and XML_VALUE are separate strings that are each filled from their own column.
    ''' Either one may be Nothing if it is never set.
    ''' </summary>
    Private mXML_CADENA As String
    Public Property XML_CADENA() As String
        Get
            Return mXML_CADENA
        End Get
        Set(ByVal Value As String)
            mXML_CADENA = Value
        End Set
    End Property

    Private mXML_VALUE As String
    Public Property XML_VALUE() As String
        Get
            Return mXML_VALUE
        End Get
        Set(ByVal Value As String)
            mXML_VALUE = Value
        End Set
    End Property

    ''' <summary>
    ''' APLICADO is a Double like the other amounts and has the same rounding caveat.
    ''' </summary>
    Private mAPLICADO As Double
    Public Property APLICADO() As Double
        Get
            Return mAPLICADO
        End Get
        Set(ByVal Value As Double)
            mAPLICADO = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Class which encapsulates the Documento fields names
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FieldNames

#Region "Class Attributes"
        ''' <summary>
        ''' These constants are column names of the view, unlike the FieldNames classes elsewhere,
        ''' which return property names. Id maps to Num_Doc, cased differently from NUM_DOC in the
        ''' other classes, so a case-sensitive lookup will treat them as different columns.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const VERSION As String = "VERSION"
        Public Const TIPO_COMPROBANTE As String = "TIPO_COMPROBANTE"
        Public Const FACTURA As String = "FACTURA"
        Public Const SERIE As String = "SERIE"
        Public Const UUID As String = "UUID"
        Public Const ORIGEN As String = "ORIGEN"
        Public Const FECHA_TIMBRADO As String = "FECHA_TIMBRADO"
        Public Const NOMBRE_EMISOR As String = "NOMBRE_EMISOR"
        Public Const NOMBRE_RECEPTOR As String = "NOMBRE_RECEPTOR"
        Public Const RFC_EMISOR As String = "RFC_EMISOR"
        Public Const RFC_RECEPTOR As String = "RFC_RECEPTOR"
        Public Const FECHA_FACTURACION As String = "FECHA_FACTURACION"
        Public Const FORMA_PAGO As String = "FORMA_PAGO"
        Public Const METODO_PAGO As String = "METODO_PAGO"
        Public Const MONEDA As String = "MONEDA"
        Public Const TIPO_CAMBIO As String = "TIPO_CAMBIO"
        Public Const SUBTOTAL As String = "SUBTOTAL"
        Public Const IVA As String = "IVA"
        Public Const TOTAL As String = "TOTAL"
        Public Const CANCELADO As String = "CANCELADO"
        Public Const CLAVE_NOMINA As String = "CLAVE_NOMINA"
        Public Const TIPO_NOMINA As String = "TIPO_NOMINA"
        Public Const PERIODICIDAD_PAGO As String = "PERIODICIDAD_PAGO"
        Public Const PERIODICIDAD_NOMINA As String = "PERIODICIDAD_NOMINA"
        Public Const USO_CFDI As String = "USO_CFDI"
        Public Const XML_CADENA As String = "XML_CADENA"
        Public Const XML_VALUE As String = "XML_VALUE"
        Public Const APLICADO As String = "APLICADO"
#End Region

    End Class

End Class

End Namespace
