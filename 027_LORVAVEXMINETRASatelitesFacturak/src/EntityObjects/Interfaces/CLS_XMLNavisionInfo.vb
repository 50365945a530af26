' Holds payment, series, ISH, Paridad, Sucursal and folder settings as properties over private
' fields. It also groups string names for them and for an XML layout: FieldName gives the stored
' keys, XMLTables names the two tables, and XMLInvoiceNode and XMLLinesNode name the nodes under
' each table. Every field starts at String.Empty or 0, so no getter returns Nothing unless a
' caller assigns it. Getters and setters pass values through unchanged.
Namespace EntityObjects.Interfaces

Public Class CLS_XMLNavisionInfo

    ''' <summary>
    ''' The three payment settings are free text; nothing here restricts them to a list of codes.
    ''' </summary>
    Private m_CondicionesPago As String = String.Empty
    Private m_MetodoPago As String = String.Empty
    Private m_FormaPago As String = String.Empty
    Private m_Serie As String = String.Empty
    ''' <summary>
    ''' ISHPorciento, Paridad and Sucursal start at 0 and take any value, so a product with an unset
    ''' Paridad is 0 until a caller assigns one.
    ''' </summary>
    Private m_ISHPorciento As Double = 0
    Private m_Paridad As Double = 0
    Private m_Sucursal As Integer = 0

    ''' <summary>
    ''' The folder paths start as String.Empty, and nothing in this class checks that they exist.
    ''' </summary>
    Private m_DirectorioEntrada As String = String.Empty
    Private m_DirectorioSalida As String = String.Empty

#Region "Properties"

    Public Property CondicionesPago() As String
        Get
            CondicionesPago = Me.m_CondicionesPago
        End Get
        Set(ByVal Value As String)
            m_CondicionesPago = Value
        End Set
    End Property

    Public Property MetodoPago() As String
        Get
            MetodoPago = Me.m_MetodoPago
        End Get
        Set(ByVal Value As String)
            m_MetodoPago = Value
        End Set
    End Property

    Public Property FormaPago() As String
        Get
            FormaPago = Me.m_FormaPago
        End Get
        Set(ByVal Value As String)
            m_FormaPago = Value
        End Set
    End Property

    Public Property Serie() As String
        Get
            Serie = Me.m_Serie
        End Get
        Set(ByVal Value As String)
            m_Serie = Value
        End Set
    End Property

    Public Property ISHPorciento() As Double
        Get
            ISHPorciento = Me.m_ISHPorciento
        End Get
        Set(ByVal Value As Double)
            m_ISHPorciento = Value
        End Set
    End Property

    Public Property Paridad() As Double
        Get
            Paridad = Me.m_Paridad
        End Get
        Set(ByVal Value As Double)
            m_Paridad = Value
        End Set
    End Property

    Public Property Sucursal() As Integer
        Get
            Sucursal = Me.m_Sucursal
        End Get
        Set(ByVal Value As Integer)
            m_Sucursal = Value
        End Set
    End Property

    Public Property DirectorioEntrada() As String
        Get
            DirectorioEntrada = Me.m_DirectorioEntrada
        End Get
        Set(ByVal Value As String)
            m_DirectorioEntrada = Value
        End Set
    End Property

    Public Property DirectorioSalida() As String
        Get
            DirectorioSalida = Me.m_DirectorioSalida
        End Get
        Set(ByVal Value As String)
            m_DirectorioSalida = Value
        End Set
    End Property

#End Region 'Properties

    ''' <summary>
    ''' Sucursal is kept in SucursalId. The folder columns share the names DirectorioDeEntrada and
    ''' DirectorioDeSalida with CLS_GalbedexOnQInfo.
    ''' </summary>
    Public Class FieldName
        Public Const CondicionesPago As String = "CondicionesPago"
        Public Const MetodoPago As String = "MetodoPago"
        Public Const FormaPago As String = "FormaPago"
        Public Const Serie As String = "Serie"
        ''' <summary>
        ''' The key ISHPorciento differs from the ISHPorcentaje key in CLS_GalbedexOnQInfo, so the
        ''' two classes do not share a stored name for this setting.
        ''' </summary>
        Public Const ISHPorciento As String = "ISHPorciento"
        Public Const Paridad As String = "Paridad"
        Public Const Sucursal As String = "SucursalId"
        Public Const DirectorioEntrada As String = "DirectorioDeEntrada"
        Public Const DirectorioSalida As String = "DirectorioDeSalida"
    End Class

    ''' <summary>
    ''' Invoice and Lines name the two tables; the node names under each table come from
    ''' XMLInvoiceNode and XMLLinesNode below.
    ''' </summary>
    Public Class XMLTables
        Public Const Invoice As String = "Invoice"
        Public Const Lines As String = "Lines"
    End Class

    ''' <summary>
    ''' XML names are case-sensitive, so the casing of each value, such as companyID or
    ''' referencenumber, must be kept exactly as written.
    ''' </summary>
    Public Class XMLInvoiceNode
        Public Const companyID As String = "companyID"
        Public Const sellToPersonalaccountID As String = "sellToPersonalaccountID"
        Public Const billToPersonalaccountID As String = "billToPersonalaccountID"
        Public Const Type As String = "Type"
        Public Const isCreditNote As String = "isCreditNote"
        Public Const amountBaseCurrency As String = "amountBaseCurrency"
        Public Const amountForeignCurrency As String = "amountForeignCurrency"
        Public Const currencyID As String = "currencyID"
        Public Const referencenumber As String = "referencenumber"
        Public Const referencenumercancel As String = "referencenumercancel"
        Public Const sequencenumber As String = "sequencenumber"
        Public Const processid As String = "processid"
        Public Const documentdate As String = "documentdate"
        Public Const transactiondate As String = "transactiondate"
        Public Const valuedate As String = "valuedate"
        Public Const description As String = "description"
        Public Const termsOfPaymentId As String = "termsOfPaymentId"
        Public Const discount1days As String = "discount1days"
        Public Const discount1percent As String = "discount1percent"
        Public Const deliverydate As String = "deliverydate"
        Public Const modeOfPayment As String = "modeOfPayment"
        Public Const agentID As String = "agentID"
    End Class

    ''' <summary>
    ''' Type, amountBaseCurrency and amountForeignCurrency appear in both node sets with the same
    ''' strings, so those names are told apart only by the table that holds them.
    ''' </summary>
    Public Class XMLLinesNode
        Public Const Type As String = "Type"
        Public Const accountID As String = "accountID"
        Public Const amountBaseCurrency As String = "amountBaseCurrency"
        Public Const amountForeignCurrency As String = "amountForeignCurrency"
        Public Const taxcodeID As String = "taxcodeID"
        Public Const isdiscountable As String = "isdiscountable"
        Public Const isgross As String = "isgross"
        Public Const quantity As String = "quantity"
        Public Const unit As String = "unit"
    End Class

End Class
End Namespace
