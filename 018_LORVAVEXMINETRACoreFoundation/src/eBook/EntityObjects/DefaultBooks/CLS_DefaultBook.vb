' Two plain data holders, one for a bank and one for a client, each pairing typed properties with
' a nested FieldName class of string constants that give the matching stored field names. Neither
' class has any behaviour beyond holding values. Code that reads or writes rows can use FieldName
' to find a column and the property to hold its value. The constants are not always the property
' names: some differ in text or case, and some have no same-named counterpart, so look up each
' mapping rather than assuming one.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Utilities


Namespace eBook.EntityObjects.DefaultBooks


	''' <summary>
	''' Holds an integer Id and three strings for a bank. It has no constructor, so the strings
	''' start as Nothing and Id starts at 0 until a caller sets them.
	''' </summary>
	Public Class CLS_BankInfo


#Region "  Members  "


		Public Class FieldName
			''' <summary>
			''' The Id property maps to the field "NUM_DOC", not to a field called "Id".
			''' </summary>
			Public Const Id As String = "NUM_DOC"
			Public Const Clave As String = "Clave"
			Public Const NombreCorto As String = "NombreCorto"
			Public Const RazonSocial As String = "RazonSocial"
		End Class

		Public Property Id As Int32
		Public Property Clave As String
		Public Property NombreCorto As String
		Public Property RazonSocial As String

#End Region

	End Class


	Public Class CLS_ClientInfo

		''' <summary>
		''' Sets most string properties to String.Empty so that callers can read or concatenate them
		''' without a Nothing check. Observaciones, ResidenciaFiscal, NumRegIdTrib, UsoCFDI,
		''' AgrupadorSAT, Grupo, CveFlujoPagosClientes, CveFlujoPagosProv and ValInterna are not in
		''' this list, so they stay Nothing until assigned.
		''' </summary>
		Public Sub New()

			'Inicializo algunos campos tipo String
			Clave = String.Empty
			RFC = String.Empty
			NombreComercial = String.Empty
			RazonSocial = String.Empty

			Calle = String.Empty
			CodigoPostal = String.Empty
			NoExterior = String.Empty
			NoInterior = String.Empty
			Referencia = String.Empty
			Colonia = String.Empty
			Localidad = String.Empty
			Municipio = String.Empty
			Estado = String.Empty
			Pais = String.Empty
			Web = String.Empty
			Email = String.Empty
			Telefono = String.Empty
			Fax = String.Empty
			Telefono2 = String.Empty
			ControlInterno = String.Empty
			DescDepartamento = String.Empty
			Departamento = String.Empty
			DescCtaContable = String.Empty
			ClaveCliente = String.Empty
			ClaveProveedor = String.Empty
			CveCtaContable = String.Empty
			CveCtaContableExtra = String.Empty
			CveDeptoContableExtra = String.Empty
			cxpFormaPago = String.Empty
			CtaDestSAT = String.Empty
			BancoDestNalSAT = String.Empty
			BancoDestExtranjeroSAT = String.Empty
			NumCtaPago = String.Empty
		End Sub

		''' <summary>
		''' National is the first member and so has the value 0. A new CLS_ClientInfo therefore
		''' reports RFCType = National until a caller sets it.
		''' </summary>
		Public Enum eRFCType
			National
			Foreigner
		End Enum

#Region " Members "

		Public Class FieldName

			''' <summary>
			''' This constant is written "num_doc", while the bank class uses "NUM_DOC". Any
			''' comparison that is case-sensitive will treat the two differently.
			''' </summary>
			Public Const Id As String = "num_doc"
			Public Const Clave As String = "Clave"
			Public Const RFC As String = "RFC"
			Public Const NombreComercial As String = "NombreComercial"
			Public Const RazonSocial As String = "RazonSocial"
			Public Const Calle As String = "Calle"
			Public Const NoExterior As String = "NoExterior"
			Public Const NoInterior As String = "NoInterior"
			Public Const Referencia As String = "Referencia"
			Public Const Colonia As String = "Colonia"
			Public Const Localidad As String = "Localidad"
			Public Const Municipio As String = "Municipio"
			Public Const Estado As String = "Estado"
			Public Const Pais As String = "Pais"
			Public Const Telefono As String = "Telefono"
			Public Const Telefono2 As String = "Telefono2"
			Public Const Fax As String = "Fax"
			Public Const Web As String = "Web"
			Public Const Observaciones As String = "Observaciones"
			Public Const IdPais As String = "IdPais"
			Public Const IdEstado As String = "IdEstado"
			Public Const CodigoPostal As String = "CodigoPostal"
			''' <summary>
			''' No property is named ParentId, and the EmpresaPadre property has no constant with
			''' its own name.
			''' </summary>
			Public Const ParentId As String = "ParentId"
			Public Const IsActive As String = "IsActive"
			Public Const RFCType As String = "RFCType"
			Public Const CoreBusinessId As String = "CoreBusinessId"
			Public Const ExecutiveId As String = "ExecutiveId"
			Public Const MarketSegmentId As String = "MarketSegmentId"
			Public Const Email As String = "Email"
			Public Const StatusId As String = "StatusId"
			''' <summary>
			''' The constant is named ControlInterno, but its value is "RefCliente", so the stored
			''' name differs from the property name.
			''' </summary>
			Public Const ControlInterno As String = "RefCliente"
			Public Const DiasCredito As String = "DiasCredito"
			Public Const DescDepartamento As String = "DescDepartamento"
			Public Const Departamento As String = "Departamento"
			Public Const DescCtaContable As String = "DescCtaContable"
			Public Const ClaveCliente As String = "ClaveCliente"
			Public Const ClaveProveedor As String = "ClaveProveedor"
			Public Const CveCtaContable As String = "CveCtaContable"
			Public Const CveCtaContableExtra As String = "CveCtaContableExtra"
			Public Const CveDeptoContableExtra As String = "CveDeptoContableExtra"
			Public Const cxpFormaPago As String = "cxpFormaPago"
			Public Const CtaDestSAT As String = "CtaDestSAT"
			Public Const BancoDestNalSAT As String = "BancoDestNalSAT"
			Public Const BancoDestExtranjeroSAT As String = "BancoDestExtranjeroSAT"
			Public Const NumCtaPago As String = "NumCtaPago"
			Public Const AgrupadorSAT As String = "AgrupadorSAT"
			Public Const Grupo As String = "Grupo"
			Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
			Public Const NumRegIdTrib As String = "NumRegIdTrib"
			Public Const UsoCFDI As String = "UsoCFDI"
			Public Const ValidaCtaContable As String = "ValidaCtaContable"
			Public Const CveFlujoPagosClientes As String = "CveFlujoPagosClientes"
			Public Const CveFlujoPagosProv As String = "CveFlujoPagosProv"
			Public Const ValInterna As String = "ValInterna"


		End Class

		Public Property Id As Int32
		Public Property Clave As String
		Public Property RFC As String
		Public Property NombreComercial As String
		Public Property RazonSocial As String
		Public Property Calle As String
		Public Property CodigoPostal As String
		Public Property NoExterior As String
		Public Property NoInterior As String
		Public Property Referencia As String
		Public Property Colonia As String
		Public Property Localidad As String
		Public Property Municipio As String
		Public Property Estado As String
		Public Property Pais As String
		Public Property Web As String
		Public Property Observaciones As String
		''' <summary>
		''' Integer properties such as IdEstado, DiasCredito and StatusId are not set by the
		''' constructor, so they start at 0. For example, a new client reports DiasCredito = 0 until
		''' it is assigned.
		''' </summary>
		Public Property IdEstado As Integer
		Public Property EmpresaPadre As Integer
		''' <summary>
		''' Not set by the constructor, so a new instance starts with IsActive = False.
		''' </summary>
		Public Property IsActive As Boolean
		Public Property RFCType As eRFCType
		Public Property CoreBusinessId As Integer
		Public Property ExecutiveId As Integer
		Public Property MarketSegmentId As Integer
		Public Property Email As String
		Public Property StatusId As Integer
		Public Property DiasCredito As Integer
		Public Property Telefono As String
		Public Property Fax As String
		Public Property IdPais As Integer
		Public Property Telefono2 As String
		Public Property ControlInterno As String
		Public Property DescDepartamento As String
		Public Property Departamento As String
		Public Property DescCtaContable As String
		Public Property ClaveCliente As String
		Public Property ClaveProveedor As String
		Public Property CveCtaContable As String
		Public Property CveCtaContableExtra As String
		Public Property CveDeptoContableExtra As String
		Public Property cxpFormaPago As String
		Public Property CtaDestSAT As String
		Public Property BancoDestNalSAT As String
		Public Property BancoDestExtranjeroSAT As String
		''' <summary>
		''' ResidenciaFiscal, NumRegIdTrib and UsoCFDI are skipped by the constructor and start as
		''' Nothing, unlike the neighbouring SAT fields, which start as String.Empty.
		''' </summary>
		Public Property ResidenciaFiscal As String
		Public Property NumRegIdTrib As String
		Public Property UsoCFDI As String
		Public Property NumCtaPago As String
		Public Property AgrupadorSAT As String
		Public Property ValidaCtaContable As Integer
		Public Property Grupo As String
		Public Property CveFlujoPagosClientes As String
		Public Property CveFlujoPagosProv As String
		Public Property ValInterna As String

#End Region

	End Class


End Namespace
