' Carries one record of a program code, serial key, creation and expiration dates, active flag,
' sale code and sale quantity as plain read-write properties over private fields. No setter
' validates or transforms its value, and nothing ties the fields together, so an expiration date
' earlier than the creation date, or an inactive key with a future expiration, is stored exactly
' as given.
Namespace Chk_Net.EntityObjects


    Public Class CLS_SatelliteSerialKeyInfo

        Private _StrProgramCode As String
        Private _StrSerialKey As String
        ''' <summary>
        ''' An unset date holds Date.MinValue, midnight of 1 January 0001, which in Visual Basic
        ''' also compares equal to Nothing.
        ''' </summary>
        Private _IdtCreationDate As Date
        Private _BoolIsActive As Boolean
        Private _IdtExpirationDate As Date
        Private _StrSaleCode As String
        ''' <summary>
        ''' Stored as Double, so fractional quantities are kept, and a quantity never assigned reads
        ''' 0.
        ''' </summary>
        Private _DblSaleQuantity As Double

        Public Property ProgramCode As String
            Get
                Return _StrProgramCode
            End Get
            Set(ByVal value As String)
                _StrProgramCode = value
            End Set
        End Property
        Public Property SerialKey As String
            Get
                Return _StrSerialKey
            End Get
            Set(ByVal value As String)
                _StrSerialKey = value
            End Set
        End Property
        Public Property CreationDate As Date
            Get
                Return _IdtCreationDate
            End Get
            Set(ByVal value As Date)
                _IdtCreationDate = value
            End Set
        End Property
        Public Property IsActive As Boolean
            Get
                Return _BoolIsActive
            End Get
            Set(ByVal value As Boolean)
                _BoolIsActive = value
            End Set
        End Property
        Public Property ExpirationDate As Date
            Get
                Return _IdtExpirationDate
            End Get
            Set(ByVal value As Date)
                _IdtExpirationDate = value
            End Set
        End Property
        Public Property SaleCode As String
            Get
                Return _StrSaleCode
            End Get
            Set(ByVal value As String)
                _StrSaleCode = value
            End Set
        End Property
        Public Property SaleQuantity As Double
            Get
                Return _DblSaleQuantity
            End Get
            Set(ByVal value As Double)
                _DblSaleQuantity = value
            End Set
        End Property
    End Class
End Namespace
