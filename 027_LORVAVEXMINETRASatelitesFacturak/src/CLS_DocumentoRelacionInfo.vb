''' <summary>
''' Holds one record linking an invoice voucher to an operation: the voucher's book and id, folio
''' series and number, invoice date, receiver RFC and name, subtotal, IVA and total, UUID and stamp
''' date, currency and parity, the operation's book and id, a relation type, an amount and a
''' generated flag. Each property is a bare get/set over its private field, with no validation,
''' conversion or derived value, so whatever the caller assigns is returned unchanged. The nested
''' FieldName class pairs each property with a string name that code elsewhere can use to read or
''' write it.
''' </summary>
Public Class CLS_DocumentoRelacionInfo
#Region "Propiedades"
    ''' <summary>
    ''' The record key is the only Integer identifier; the voucher and operation identifiers below
    ''' are Double.
    ''' </summary>
    Private mId As Integer
    Private mComprobanteBookId As Double
    Private mComprobanteId As Double
    Private mFolioSeries As String
    Private mFolioNumber As String
    ''' <summary>
    ''' Date fields start as Date.MinValue (January 1 of year 1) and string fields start as Nothing,
    ''' until a caller sets them.
    ''' </summary>
    Private mInvoiceDate As Date
    Private mReceptorRFC As String
    Private mReceptorName As String
    ''' <summary>
    ''' The three amounts are independent fields: nothing here recomputes Total from SubTotal and
    ''' IVA, so a caller that changes one must keep the others in step itself.
    ''' </summary>
    Private mSubTotal As Double
    Private mIVA As Double
    Private mTotal As Double
    Private mUUID As String
    Private mFechaTimbrado As Date
    Private mMoneda As String
    ''' <summary>
    ''' Like every Double here, the parity starts at 0 rather than 1 until it is assigned.
    ''' </summary>
    Private mParidad As Double
    Private mOperationBookId As Double
    Private mOperationId As Double
    Private mTipoRelacion As String
    ''' <summary>
    ''' Monto is separate from Total; the class ties it to no other amount.
    ''' </summary>
    Private mMonto As Double
    ''' <summary>
    ''' The flag is held as a Double, not a Boolean, and any numeric value is accepted.
    ''' </summary>
    Private mIsGenerated As Double

    Public Property Id As Integer
        Get
            Return mId
        End Get
        Set(ByVal value As Integer)
            mId = value
        End Set
    End Property


    Public Property ComprobanteBookId As Double
        Get
            Return mComprobanteBookId
        End Get
        Set(ByVal value As Double)
            ' VB is case-insensitive, so Value here is the setter's value parameter.
            mComprobanteBookId = Value
        End Set
    End Property

    Public Property ComprobanteId As Double
        Get
            Return mComprobanteId
        End Get
        Set(ByVal value As Double)
            mComprobanteId = value
        End Set
    End Property

    Public Property FolioSeries As String
        Get
            Return mFolioSeries
        End Get
        Set(ByVal value As String)
            mFolioSeries = value
        End Set
    End Property

    Public Property FolioNumber As String
        Get
            Return mFolioNumber
        End Get
        Set(ByVal value As String)
            mFolioNumber = value
        End Set
    End Property

    Public Property InvoiceDate As Date
        Get
            Return mInvoiceDate
        End Get
        Set(ByVal value As Date)
            mInvoiceDate = value
        End Set
    End Property

    Public Property ReceptorRFC As String
        Get
            Return mReceptorRFC
        End Get
        Set(ByVal value As String)
            mReceptorRFC = value
        End Set
    End Property

    Public Property ReceptorName As String
        Get
            Return mReceptorName
        End Get
        Set(ByVal value As String)
            mReceptorName = value
        End Set
    End Property


    Public Property SubTotal As Double
        Get
            Return mSubTotal
        End Get
        Set(ByVal value As Double)
            mSubTotal = value
        End Set
    End Property

    Public Property IVA As Double
        Get
            Return mIVA
        End Get
        Set(ByVal value As Double)
            mIVA = value
        End Set
    End Property

    Public Property Total As Double
        Get
            Return mTotal
        End Get
        Set(ByVal value As Double)
            mTotal = value
        End Set
    End Property


    Public Property UUID As String
        Get
            Return mUUID
        End Get
        Set(ByVal value As String)
            mUUID = value
        End Set
    End Property

    Public Property FechaTimbrado As Date
        Get
            Return mFechaTimbrado
        End Get
        Set(ByVal value As Date)
            mFechaTimbrado = value
        End Set
    End Property

    Public Property Moneda As String
        Get
            Return mMoneda
        End Get
        Set(ByVal value As String)
            mMoneda = value
        End Set
    End Property

    Public Property Paridad As Double
        Get
            Return mParidad
        End Get
        Set(ByVal value As Double)
            mParidad = value
        End Set
    End Property

    Public Property OperationBookId As Double
        Get
            Return mOperationBookId
        End Get
        Set(ByVal value As Double)
            mOperationBookId = value
        End Set
    End Property

    Public Property OperationId As Double
        Get
            Return mOperationId
        End Get
        Set(ByVal value As Double)
            mOperationId = value
        End Set
    End Property

    Public Property TipoRelacion As String
        Get
            Return mTipoRelacion
        End Get
        Set(ByVal value As String)
            mTipoRelacion = value
        End Set
    End Property

    Public Property Monto As Double
        Get
            Return mMonto
        End Get
        Set(ByVal value As Double)
            mMonto = value
        End Set
    End Property

    Public Property IsGenerated As Double
        Get
            Return mIsGenerated
        End Get
        Set(ByVal value As Double)
            mIsGenerated = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Name strings, one per property, kept as constants so that callers share a single spelling.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Id is the one entry whose string differs from its property name: it is NUM_DOC, so code
        ''' that derives a name from the property name would miss this field.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const ComprobanteBookId As String = "ComprobanteBookId"
        Public Const ComprobanteId As String = "ComprobanteId"
        Public Const FolioSeries As String = "FolioSeries"
        Public Const FolioNumber As String = "FolioNumber"
        Public Const InvoiceDate As String = "InvoiceDate"
        Public Const ReceptorRFC As String = "ReceptorRFC"
        Public Const ReceptorName As String = "ReceptorName"
        Public Const SubTotal As String = "SubTotal"
        Public Const IVA As String = "IVA"
        Public Const Total As String = "Total"
        Public Const UUID As String = "UUID"
        Public Const FechaTimbrado As String = "FechaTimbrado"
        Public Const Moneda As String = "Moneda"
        Public Const Paridad As String = "Paridad"
        Public Const OperationBookId As String = "OperationBookId"
        Public Const OperationId As String = "OperationId"
        Public Const TipoRelacion As String = "TipoRelacion"
        Public Const Monto As String = "Monto"
        Public Const IsGenerated As String = "IsGenerated"


    End Class

End Class
