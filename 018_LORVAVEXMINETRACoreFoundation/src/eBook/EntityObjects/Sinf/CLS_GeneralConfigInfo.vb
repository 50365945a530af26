Namespace eBook.EntityObjects.Sinf
	''' <summary>
	''' Settings record with one property per column of the GeneralConfig table; FieldNames holds
	''' the matching column names. Setters store whatever they are given, with no trimming, length
	''' check or Nothing check. Fields declared with String.Empty start empty. String fields with no
	''' initializer start as Nothing, so an instance that was never filled can return Nothing from
	''' those getters.
	''' </summary>
	Public Class CLS_GeneralConfigInfo
		''' <summary>
		''' SENTENCIAS SQL PARA CREACION:
		'''	CREATE TABLE [dbo].GeneralConfig(
		'''    [num_doc] [int] IDENTITY(1,1) NOT NULL,
		'''    [CveCtaIva16] CHAR(20) default '',
		'''	   [CveCtaIva11] CHAR(20) default '',
		'''	   [CveCtaIva0] CHAR(20) default '',
		'''	   [CveCtaIvaExento] CHAR(20) default '',
		'''	   [CveCtaMayorClientes] CHAR(20) default '',
		'''	   [CveCtaMayorProveedores] CHAR(20) default '',
		'''	   [CveCtaMayorProdcts] CHAR(20) default ''
		'''    [CveCtaDescuento] CHAR(20) default '',
		'''    [CveCtaGastoGeneral] CHAR(20) default '',
		'''	   [CveCtaISR] CHAR(20) default '',
		'''    [CveCtaIvaRetenido] CHAR(20) default '',
		'''	   [FolioPolizaApertura] INTEGER default 0,
		'''    [CveCtaIngresoPolizaApertura] CHAR(20) default '',
		'''    [CveCtaPagoPolizaApertura] CHAR(20) default '',
		'''    [AfectaIVAenPagosCxC] CHAR(1) default '',
		''' CONSTRAINT [PK_GeneralConfig_01] 
		''' PRIMARY KEY CLUSTERED  
		'''    (   [num_doc] ASC ) 
		'''WITHOUT ROWCOUNT,IGNORE_DUP_KEY ON [PRIMARY]
		''' ) ON [PRIMARY]
		''' </summary>		

#Region "ESTRUCTURA DE CAMPOS"
		''' <summary>
		''' Column names used to read and write this record. Most match their property name, but Id,
		''' CveCtaIvaAcreeditable, FacturasAPolizasDolaresAsientoComplementaria,
		''' CveCtaDolaresComplementariaClientes and lValidaConsolidado_CierreApertura map to columns
		''' spelled differently. Take column names from these constants and never build them from
		''' property names. Changing a value here changes which column is used, not just a label.
		''' </summary>
		Public Class FieldNames

			''' <summary>
			''' num_doc is the IDENTITY primary key in the creation script, so the database assigns
			''' it. The Id property stays 0 on an instance that has not been loaded.
			''' </summary>
			Public Const Id As String = "num_doc"
			''' <summary>
			''' Cuenta que se utiliza para el IVA original de los productos a la Tasa del 16%
			''' </summary>
			Public Const CveCtaIva16 As String = "CveCtaIva16"
			''' <summary>
			''' Cuenta que se utiliza para el IVA original de los productos a la Tasa del 11%
			''' </summary>
			Public Const CveCtaIva11 As String = "CveCtaIva11"
			''' <summary>
			''' Cuenta que se utiliza para el IVA original de los productos a la Tasa del 0%
			''' </summary>
			Public Const CveCtaIva0 As String = "CveCtaIva0"
			''' <summary>
			''' Cuenta que se utiliza para el IVA original de los productos a la Tasa de Exentos
			''' </summary>
			Public Const CveCtaIvaExento As String = "CveCtaIvaExento"
			''' <summary>
			''' Cuenta que se utiliza para afectar a la cuenta del Mayor de los Clientes en la Contabilizacion de Facturas
			''' </summary>
			Public Const CveCtaMayorClientes As String = "CveCtaMayorClientes"
			''' <summary>
			''' Supplier ledger account, the counterpart of CveCtaMayorClientes. Its property has no
			''' initializer and starts as Nothing.
			''' </summary>
			Public Const CveCtaMayorProveedores As String = "CveCtaMayorProveedores"
			''' <summary>
			''' Cuenta que se utiliza para afectar a la cuenta del Mayor de los Productos en la Contabilizacion de Facturas
			''' </summary>
			Public Const CveCtaMayorProdcts As String = "CveCtaMayorProdcts"
			''' <summary>
			''' Cuenta que se utiliza para afectar a la cuenta de Descuentos en la Contabilizacion de Facturas y Notas de Credito
			''' </summary>
			Public Const CveCtaDescuento As String = "CveCtaDescuento"
			Public Const CveCtaGastoGeneral As String = "CveCtaGastoGeneral"
			''' <summary>
			''' Cuenta que se utiliza para afectar la cuenta del ISR por pagar retenido a los clientes
			''' </summary>
			Public Const CveCtaISR As String = "CveCtaISR"
			''' <summary>
			''' Cuenta que se utiliza para afectar la cuenta del IVA por pagar retenido en facturas de clientes
			''' </summary>
			Public Const CveCtaIvaRetenido As String = "CveCtaIvaRetenido"
			''' <summary>
			''' Folio de Poliza para generar el Asiento de Apertura
			''' </summary>
			Public Const FolioPolizaApertura As String = "FolioPolizaApertura"
			''' <summary>
			''' Cuenta que se utiliza para generar el movimiento de cargo en la Poliza de Apertura
			''' </summary>
			Public Const CveCtaIngresoPolizaApertura As String = "CveCtaIngresoPolizaApertura"
			''' <summary>
			''' Cuenta que se utiliza para generar el movimiento de abono en la Poliza de Apertura
			''' </summary>
			Public Const CveCtaPagoPolizaApertura As String = "CveCtaPagoPolizaApertura"
			''' <summary>
			''' Indica si se considera el IVA cuando se hacen pagos de documentos por cobrar de los clientes
			''' </summary>
			Public Const AfectaIVAenPagosCxC As String = "AfectaIVAenPagosCxC"
			''' <summary>
			''' Cuenta de IVA trasladado a la Tasa del 16%
			''' </summary>
			Public Const CveCtaIvaTrasladado16 As String = "CveCtaIvaTrasladado16"
			''' <summary>
			''' Indica si se considera el IVA cuando se pagan los documentos por pagar de los proveedores
			''' </summary>
			Public Const AfectaIVAenChequesCxP As String = "AfectaIVAenChequesCxP"
			''' <summary>
			''' Cuenta de IVA por acreditar
			''' </summary>
			Public Const CveCtaIvaXacreeditar As String = "CveCtaIvaXacreeditar"
			''' <summary>
			''' Cuenta de IVA acreditable
			''' </summary>
			Public Const CveCtaIvaAcreeditable As String = "CveCtaIvaXacreeditable"
			''' <summary>
			''' Bandera que indica si se filtran las facturas de Clientes y Proveedores a generar las polizas
			''' </summary>
			Public Const FiltraFacturasAPolizas As String = "FiltraFacturasAPolizas"
			''' <summary>
			''' Clave de la cuenta global que se contabilizar? cuando se activa el Filtro para las polizas de las Facturas
			''' </summary>
			Public Const CveFiltroFacturasAPolizas As String = "CveFiltroFacturasAPolizas"
			''' <summary>
			''' Campo para Cuenta del Impuesto Hospedaje ISH
			''' </summary>
			Public Const CveCtaISH As String = "CveCtaISH"

			Public Const ctaEquivContpaqCLIENTES As String = "ctaEquivContpaqCLIENTES"

			Public Const ctaEquivContpaqPROVEED As String = "ctaEquivContpaqPROVEED"

			Public Const CveCtaPropinaFront As String = "CveCtaPropinaFront"

			'''<summary>
			''' Nombre de la empresa utilizada para los rpt de Sinf
			'''</summary>
			Public Const NombreEmpresaSINFrpt As String = "NombreEmpresaSINFrpt"
			Public Const idProyectoGuardata As String = "idProyectoGuardata"
			Public Const idProyectoFacturak As String = "idProyectoFacturak"
			Public Const idProyectoCompras As String = "idProyectoCompras"
			Public Const IsCuentaEquivalencia As String = "IsCuentaEquivalencia"
			Public Const lFuncionamientoPantallaDOS As String = "lFuncionamientoPantallaDOS"
			Public Const lValidarUsuariosConectados As String = "lValidarUsuariosConectados"
			Public Const ResponsableCXC As String = "ResponsableCXC"
			''' <summary>
			''' The column is "FacturasAPolizasDolares", shorter than the constant name; queries
			''' must use this value.
			''' </summary>
			Public Const FacturasAPolizasDolaresAsientoComplementaria As String = "FacturasAPolizasDolares"
			''' <summary>
			''' The column is "CveCtaDolaresComplem", not the constant name.
			''' </summary>
			Public Const CveCtaDolaresComplementariaClientes As String = "CveCtaDolaresComplem"
			''' <summary>
			''' One column for both exchange gain and loss. CveCtaUtilidadUSD and CveCtaPerdidaUSD
			''' below are separate columns, so setting one of these does not fill the others.
			''' </summary>
			Public Const CveCtaUtilidadPerdidaDolares As String = "CveCtaUtilidadPerdidaDolares"
			Public Const CuentasOmitir As String = "CuentasOmitir"
			''' <summary>
			''' The column is "lValidaConsolidaCierreApertura", which differs from the constant name
			''' ("Consolida", no underscore).
			''' </summary>
			Public Const lValidaConsolidado_CierreApertura As String = "lValidaConsolidaCierreApertura"

			'20200806 Cuenta de Ajuste en Cxp para el tipo de Poliza Por Recepcion de Pedidos
			Public Const CveCtaAjuste As String = "CveCtaAjuste"
			Public Const CveCtaImpDerecho As String = "CveCtaImpDerecho"
			Public Const CveCtaUtilidadUSD As String = "CveCtaUtilidadUSD"
			Public Const CveCtaPerdidaUSD As String = "CveCtaPerdidaUSD"
			Public Const CveFlujoPagosClientes As String = "CveFlujoPagosClientes"
			Public Const CveFlujoPagosProv As String = "CveFlujoPagosProv"

			''' <summary>
			''' The CM settings are kept as text, except CMResponseWaitTime, which is an Integer.
			''' </summary>
			Public Const CMBanco As String = "CMBanco"
			Public Const CMRefBancaria As String = "CMRefBancaria"
			Public Const CMDirectorio As String = "CMDirectorio"
			Public Const CMResponseWaitTime As String = "CMResponseWaitTime"

			''' <summary>
			''' Flag column for memorandum-account posting in receivables. The three Cta...Orden
			''' columns below hold the account codes used with it.
			''' </summary>
			Public Const CxCContabilizaCtasOrden As String = "CxCContabilizaCtasOrden"
			Public Const CtaClienteOrden As String = "CtaClienteOrden"
			Public Const CtaDevengarOrden As String = "CtaDevengarOrden"
			Public Const CtaBancoOrden As String = "CtaBancoOrden"

			Public Const CtaChequeraDefault As String = "CtaChequeraDefault"
		End Class
#End Region

#Region "ESTRUCTURA DE VARIABLES"

		''' <summary>
		''' Almacena el valor de id
		''' </summary>
		Public Property Id As Integer

		''' <summary>
		''' Almacena el valor de CveCtaIva16
		''' </summary>
		Private m_cveCtaIva16 As String = String.Empty
		''' <summary>
		''' Cuenta que se utiliza para el IVA original de los productos a la Tasa del 16%
		''' </summary>
		Public Property CveCtaIva16() As String
			Get
				Return m_cveCtaIva16
			End Get
			Set(ByVal value As String)
				' The creation script declares this and the other account codes as CHAR(20). A
				' stored code is padded with trailing spaces to 20 characters, so a code read back
				' may not equal the unpadded string that was saved. A code longer than 20
				' characters does not fit, and nothing here checks the length.
				m_cveCtaIva16 = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaIva11
		''' </summary>
		Private m_cveCtaIva11 As String = String.Empty
		''' <summary>
		''' Cuenta que se utiliza para el IVA original de los productos a la Tasa del 11%
		''' </summary>
		Public Property CveCtaIva11() As String
			Get
				Return m_cveCtaIva11
			End Get
			Set(ByVal value As String)
				m_cveCtaIva11 = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaIva0
		''' </summary>
		Private m_cveCtaIva0 As String = String.Empty
		''' <summary>
		''' Cuenta que se utiliza para el IVA original de los productos a la Tasa del 0%
		''' </summary>
		Public Property CveCtaIva0() As String
			Get
				Return m_cveCtaIva0
			End Get
			Set(ByVal value As String)
				m_cveCtaIva0 = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaIvaExento
		''' </summary>
		Private m_cveCtaIvaExento As String = String.Empty
		''' <summary>
		''' Cuenta que se utiliza para el IVA original de los productos a la Tasa de Exentos
		''' </summary>
		Public Property CveCtaIvaExento() As String
			Get
				Return m_cveCtaIvaExento
			End Get
			Set(ByVal value As String)
				m_cveCtaIvaExento = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaMayorClientes
		''' </summary>
		Private m_cveCtaMayorClientes As String = String.Empty
		''' <summary>
		''' Cuenta que se utiliza para afectar a la cuenta del Mayor de los Clientes en la Contabilizacion de Facturas
		''' </summary>
		Public Property CveCtaMayorClientes() As String
			Get
				Return m_cveCtaMayorClientes
			End Get
			Set(ByVal value As String)
				m_cveCtaMayorClientes = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaMayorProducts
		''' </summary>
		Private m_cveCtaMayorProdcts As String = String.Empty
		''' <summary>
		''' Cuenta que se utiliza para afectar a la cuenta del Mayor de los Productos en la Contabilizacion de Facturas
		''' </summary>
		Public Property CveCtaMayorProdcts() As String
			Get
				Return m_cveCtaMayorProdcts
			End Get
			Set(ByVal value As String)
				m_cveCtaMayorProdcts = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaDescuento
		''' </summary>
		Private m_cveCtaDescuento As String
		''' <summary>
		''' Cuenta que se utiliza para afectar a la cuenta de Descuentos en la Contabilizacion de Facturas y Notas de Credito
		''' </summary>
		Public Property CveCtaDescuento() As String
			Get
				' Unlike the account fields above it, this field has no initializer, so it returns
				' Nothing until set.
				Return m_cveCtaDescuento
			End Get
			Set(ByVal value As String)
				m_cveCtaDescuento = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de FolioPolizaApertura
		''' </summary>
		Private m_folioPolizaApertura As Integer
		''' <summary>
		''' Folio de Poliza para generar el Asiento de Apertura
		''' </summary>
		Public Property FolioPolizaApertura() As Integer
			Get
				' The field's default of 0 matches the column default in the creation script, so
				' an unset folio reads as 0 either way.
				Return m_folioPolizaApertura
			End Get
			Set(ByVal value As Integer)
				m_folioPolizaApertura = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaIngresoPolizaApertura
		''' </summary>
		Private m_cveCtaIngresoPolizaApertura As String
		''' <summary>
		''' Cuenta que se utiliza para generar el movimiento de cargo en la Poliza de Apertura
		''' </summary>
		Public Property CveCtaIngresoPolizaApertura() As String
			Get
				Return m_cveCtaIngresoPolizaApertura
			End Get
			Set(ByVal value As String)
				m_cveCtaIngresoPolizaApertura = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaPagoPolizaApertura
		''' </summary>
		Private m_cveCtaPagoPolizaApertura As String
		''' <summary>
		''' Cuenta que se utiliza para generar el movimiento de abono en la Poliza de Apertura
		''' </summary>
		Public Property CveCtaPagoPolizaApertura() As String
			Get
				Return m_cveCtaPagoPolizaApertura
			End Get
			Set(ByVal value As String)
				m_cveCtaPagoPolizaApertura = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de AfectaIVAenPagosCxC
		''' </summary>
		Private m_AfectaIVAenPagosCxC As String = String.Empty
		''' <summary>
		''' Indica si se considera el IVA cuando se hacen pagos de documentos por cobrar de los clientes
		''' </summary>
		Public Property AfectaIVAenPagosCxC() As String
			Get
				' This flag is text in a CHAR(1) column with default ''. On an unloaded instance
				' it reads as the empty string. A CHAR(1) column pads '' to one space, so a stored
				' empty flag can read back as " " rather than "". Nothing here limits the value to
				' one character.
				Return m_AfectaIVAenPagosCxC
			End Get
			Set(ByVal value As String)
				m_AfectaIVAenPagosCxC = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de la cuenta CveCtaIvaTrasladado16
		''' </summary>
		Private m_cveCtaIvaTrasladado16 As String
		''' <summary>
		''' Cuenta de IVA trasladado a la Tasa del 16%
		''' </summary>
		Public Property CveCtaIvaTrasladado16() As String
			Get
				Return m_cveCtaIvaTrasladado16
			End Get
			Set(ByVal value As String)
				m_cveCtaIvaTrasladado16 = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de AfectaIVAenChequesCxP
		''' </summary>
		Private m_AfectaIVAenChequesCxP As String = String.Empty
		''' <summary>
		''' Indica si se considera el IVA cuando se pagan los documentos por pagar de los proveedores
		''' </summary>
		Public Property AfectaIVAenChequesCxP() As String
			Get
				Return m_AfectaIVAenChequesCxP
			End Get
			Set(ByVal value As String)
				m_AfectaIVAenChequesCxP = value
			End Set
		End Property
		''' <summary>
		''' Almacena el valor de CveCtaIvaXacreeditar
		''' </summary>
		Private m_CveCtaIvaXacreeditar As String
		''' <summary>
		''' Cuenta de IVA por acreditar
		''' </summary>
		Public Property CveCtaIvaXacreeditar() As String
			Get
				Return m_CveCtaIvaXacreeditar
			End Get
			Set(ByVal value As String)
				m_CveCtaIvaXacreeditar = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de CveCtaIvaXacreeditable
		''' </summary>
		Private m_CveCtaIvaAcreeditable As String
		''' <summary>
		''' Cuenta de IVA acreditable
		''' </summary>
		Public Property CveCtaIvaAcreeditable() As String
			Get
				' The property is CveCtaIvaAcreeditable but its column is
				' "CveCtaIvaXacreeditable". That name is close to the separate
				' CveCtaIvaXacreeditar column, so the two are easy to swap by mistake.
				Return m_CveCtaIvaAcreeditable
			End Get
			Set(ByVal value As String)
				m_CveCtaIvaAcreeditable = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de la propiedad FiltraFacturasAPolizas
		''' </summary>
		Private m_FiltraFacturasAPolizas As String
		''' <summary>
		''' Bandera que indica si se filtran las facturas de Clientes y Proveedores a generar las polizas
		''' </summary>
		Public Property FiltraFacturasAPolizas() As String
			Get
				' This flag starts as Nothing, while AfectaIVAenPagosCxC and AfectaIVAenChequesCxP
				' start as the empty string. The global account it goes with is
				' CveFiltroFacturasAPolizas.
				Return m_FiltraFacturasAPolizas
			End Get
			Set(ByVal value As String)
				m_FiltraFacturasAPolizas = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de la propiedad CveFiltroFacturasAPolizas
		''' </summary>
		Private m_CveFiltroFacturasAPolizas As String
		''' <summary>
		''' Clave de la cuenta global que se contabilizar? cuando se activa el Filtro para las polizas de las Facturas
		''' </summary>
		Public Property CveFiltroFacturasAPolizas() As String
			Get
				Return m_CveFiltroFacturasAPolizas
			End Get
			Set(ByVal value As String)
				m_CveFiltroFacturasAPolizas = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de la propiedad CveCtaISH
		''' </summary>
		Private m_CveCtaISH As String
		''' <summary>
		''' Cuenta del Impuesto Hospedaje ISH
		''' </summary>
		Public Property CveCtaISH() As String
			Get
				Return m_CveCtaISH
			End Get
			Set(ByVal value As String)
				m_CveCtaISH = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de la propiedad CveCtaISR
		''' </summary>
		Private m_CveCtaISR As String = String.Empty
		''' <summary>
		''' Cuenta que se utiliza para afectar la cuenta del ISR por pagar retenido a los clientes
		''' </summary>
		Public Property CveCtaISR() As String
			Get
				Return m_CveCtaISR
			End Get
			Set(ByVal value As String)
				m_CveCtaISR = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de la propiedad CveCtaIvaRetenido
		''' </summary>
		Private m_CveCtaIvaRetenido As String = String.Empty
		''' <summary>
		''' Cuenta que se utiliza para afectar la cuenta del IVA por pagar retenido en facturas de clientes
		''' </summary>
		Public Property CveCtaIvaRetenido() As String
			Get
				Return m_CveCtaIvaRetenido
			End Get
			Set(ByVal value As String)
				m_CveCtaIvaRetenido = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de la propiedad CveCtaPropinaFront
		''' </summary>
		Private m_CveCtaPropinaFront As String
		Public Property CveCtaPropinaFront() As String
			Get
				Return m_CveCtaPropinaFront
			End Get
			Set(ByVal value As String)
				m_CveCtaPropinaFront = value
			End Set
		End Property

		''' <summary>
		''' Almacena el valor de la propiedad CveCtaMayorProveedores
		''' </summary>
		Private m_CveCtaMayorProveedores As String
		''' <summary>
		''' Cuenta que se utiliza para afectar la cuenta del Mayor de los Proveedores en la Contabilizacion de Facturas
		''' </summary>
		Public Property CveCtaMayorProveedores() As String
			Get
				Return m_CveCtaMayorProveedores
			End Get
			Set(ByVal value As String)
				m_CveCtaMayorProveedores = value
			End Set
		End Property
		''' <summary>
		''' The creation script gives this column a default of '', but the field starts as Nothing.
		''' A new instance therefore does not hold the same value as a freshly inserted row.
		''' </summary>
		Private m_CveCtaGastoGeneral As String
		Public Property CveCtaGastoGeneral() As String
			Get
				Return m_CveCtaGastoGeneral
			End Get
			Set(ByVal value As String)
				m_CveCtaGastoGeneral = value
			End Set
		End Property

		Private m_ctaEquivContpaqCLIENTES As String
		Public Property ctaEquivContpaqCLIENTES() As String
			Get
				Return m_ctaEquivContpaqCLIENTES
			End Get
			Set(ByVal value As String)
				m_ctaEquivContpaqCLIENTES = value
			End Set
		End Property

		Private m_ctaEquivContpaqPROVEED As String
		Public Property ctaEquivContpaqPROVEED() As String
			Get
				Return m_ctaEquivContpaqPROVEED
			End Get
			Set(ByVal value As String)
				m_ctaEquivContpaqPROVEED = value
			End Set
		End Property

		Private m_NombreEmpresaSINFrpt As String
		Public Property NombreEmpresaSINFrpt() As String
			Get
				Return m_NombreEmpresaSINFrpt
			End Get
			Set(ByVal value As String)
				m_NombreEmpresaSINFrpt = value
			End Set
		End Property
		Private m_idProyectoGuardata As String = String.Empty
		Public Property idProyectoGuardata() As String
			Get
				Return m_idProyectoGuardata
			End Get
			Set(ByVal value As String)
				m_idProyectoGuardata = value
			End Set
		End Property
		''' <summary>
		''' This field has no initializer, unlike idProyectoGuardata and idProyectoFacturak, which
		''' start empty. It reads as Nothing until set, so string calls on it before a load will
		''' fail.
		''' </summary>
		Private m_idProyectoCompras As String
		Public Property idProyectoCompras() As String
			Get
				Return m_idProyectoCompras
			End Get
			Set(ByVal value As String)
				m_idProyectoCompras = value
			End Set
		End Property
		Private m_idProyectoFacturak As String = String.Empty
		Public Property idProyectoFacturak() As String
			Get
				Return m_idProyectoFacturak
			End Get
			Set(ByVal value As String)
				m_idProyectoFacturak = value
			End Set
		End Property

		''' <summary>
		''' This is a Boolean, unlike the other flags here, which are strings. It reads False until
		''' set, never Nothing or empty.
		''' </summary>
		Private m_IsCuentaEquivalencia As Boolean
		Public Property IsCuentaEquivalencia() As Boolean
			Get
				Return m_IsCuentaEquivalencia
			End Get
			Set(ByVal value As Boolean)
				m_IsCuentaEquivalencia = value
			End Set
		End Property
		''' <summary>
		''' Flag held as text; an unset value is the empty string, not False.
		''' </summary>
		Private m_lFuncionamientoPantallaDOS As String = String.Empty
		Public Property lFuncionamientoPantallaDOS() As String
			Get
				Return m_lFuncionamientoPantallaDOS
			End Get
			Set(ByVal value As String)
				m_lFuncionamientoPantallaDOS = value
			End Set
		End Property
		Private m_lValidarUsuariosConectados As String = String.Empty
		Public Property lValidarUsuariosConectados() As String
			Get
				Return m_lValidarUsuariosConectados
			End Get
			Set(ByVal value As String)
				m_lValidarUsuariosConectados = value
			End Set
		End Property
		Private m_ResponsableCXC As String = String.Empty
		Public Property ResponsableCXC() As String
			Get
				Return m_ResponsableCXC
			End Get
			Set(ByVal value As String)
				m_ResponsableCXC = value
			End Set
		End Property
		Private m_FacturasAPolizasDolaresAsientoComplementaria As String
		Public Property FacturasAPolizasDolaresAsientoComplementaria() As String
			Get
				Return m_FacturasAPolizasDolaresAsientoComplementaria
			End Get
			Set(ByVal value As String)
				m_FacturasAPolizasDolaresAsientoComplementaria = value
			End Set
		End Property
		Private m_CveCtaDolaresComplementariaClientes As String
		Public Property CveCtaDolaresComplementariaClientes() As String
			Get
				Return m_CveCtaDolaresComplementariaClientes
			End Get
			Set(ByVal value As String)
				m_CveCtaDolaresComplementariaClientes = value
			End Set
		End Property
		Private m_CveCtaUtilidadPerdidaDolares As String
		Public Property CveCtaUtilidadPerdidaDolares() As String
			Get
				Return m_CveCtaUtilidadPerdidaDolares
			End Get
			Set(ByVal value As String)
				m_CveCtaUtilidadPerdidaDolares = value
			End Set
		End Property
		Private m_CuentasOmitir As String
		Public Property CuentasOmitir() As String
			Get
				Return m_CuentasOmitir
			End Get
			Set(ByVal value As String)
				m_CuentasOmitir = value
			End Set
		End Property

		Private m_lValidaConsolidado_CierreApertura As String
		Public Property lValidaConsolidado_CierreApertura() As String
			Get
				Return m_lValidaConsolidado_CierreApertura
			End Get
			Set(ByVal value As String)
				m_lValidaConsolidado_CierreApertura = value
			End Set
		End Property
		Private m_CveCtaAjuste As String = String.Empty
		Public Property CveCtaAjuste() As String
			Get
				Return m_CveCtaAjuste
			End Get
			Set(ByVal value As String)
				m_CveCtaAjuste = value
			End Set
		End Property

		Private m_CveCtaImpDerecho As String = String.Empty
		Public Property CveCtaImpDerecho() As String
			Get
				Return m_CveCtaImpDerecho
			End Get
			Set(ByVal value As String)
				m_CveCtaImpDerecho = value
			End Set
		End Property

		Private m_CveCtaUtilidadUSD As String = String.Empty
		Public Property CveCtaUtilidadUSD() As String
			Get
				Return m_CveCtaUtilidadUSD
			End Get
			Set(ByVal value As String)
				m_CveCtaUtilidadUSD = value
			End Set
		End Property

		Private m_CveCtaPerdidaUSD As String = String.Empty
		Public Property CveCtaPerdidaUSD() As String
			Get
				Return m_CveCtaPerdidaUSD
			End Get
			Set(ByVal value As String)
				m_CveCtaPerdidaUSD = value
			End Set
		End Property

		Private m_CveFlujoPagosClientes As String = String.Empty
		Public Property CveFlujoPagosClientes() As String
			Get
				Return m_CveFlujoPagosClientes
			End Get
			Set(ByVal value As String)
				m_CveFlujoPagosClientes = value
			End Set
		End Property

		Private m_CveFlujoPagosProv As String = String.Empty
		Public Property CveFlujoPagosProv() As String
			Get
				Return m_CveFlujoPagosProv
			End Get
			Set(ByVal value As String)
				m_CveFlujoPagosProv = value
			End Set
		End Property

		Private m_CMBanco As String = String.Empty
		Public Property CMBanco() As String
			Get
				Return m_CMBanco
			End Get
			Set(ByVal value As String)
				m_CMBanco = value
			End Set
		End Property

		Private m_CMRefBancaria As String = String.Empty
		Public Property CMRefBancaria() As String
			Get
				Return m_CMRefBancaria
			End Get
			Set(ByVal value As String)
				m_CMRefBancaria = value
			End Set
		End Property

		Private m_CMDirectorio As String = String.Empty
		Public Property CMDirectorio() As String
			Get
				Return m_CMDirectorio
			End Get
			Set(ByVal value As String)
				m_CMDirectorio = value
			End Set
		End Property
		''' <summary>
		''' Starts at 1, not 0, when the record has not been loaded. The setter stores zero or
		''' negative values unchanged.
		''' </summary>
		Private m_CMResponseWaitTime As Integer = 1
		Public Property CMResponseWaitTime() As Integer
			Get
				Return m_CMResponseWaitTime
			End Get
			Set(ByVal value As Integer)
				m_CMResponseWaitTime = value
			End Set
		End Property

		Private m_CxCContabilizaCtasOrden As String = String.Empty
		Public Property CxCContabilizaCtasOrden() As String
			Get
				Return m_CxCContabilizaCtasOrden
			End Get
			Set(ByVal value As String)
				m_CxCContabilizaCtasOrden = value
			End Set
		End Property

		Private m_CtaClienteOrden As String = String.Empty
		Public Property CtaClienteOrden() As String
			Get
				Return m_CtaClienteOrden
			End Get
			Set(ByVal value As String)
				m_CtaClienteOrden = value
			End Set
		End Property

		Private m_CtaDevengarOrden As String = String.Empty
		Public Property CtaDevengarOrden() As String
			Get
				Return m_CtaDevengarOrden
			End Get
			Set(ByVal value As String)
				m_CtaDevengarOrden = value
			End Set
		End Property

		Private m_CtaBancoOrden As String = String.Empty
		Public Property CtaBancoOrden() As String
			Get
				Return m_CtaBancoOrden
			End Get
			Set(ByVal value As String)
				m_CtaBancoOrden = value
			End Set
		End Property

		''' <summary>
		''' An Integer, unlike the other Cta settings, which hold text codes; it is 0 until set.
		''' </summary>
		Private m_CtaChequeraDefault As Integer = 0
		Public Property CtaChequeraDefault() As Integer
			Get
				Return m_CtaChequeraDefault
			End Get
			Set(ByVal value As Integer)
				m_CtaChequeraDefault = value
			End Set
		End Property
#End Region
	End Class
End Namespace
