' Holds one rate record as auto-implemented properties with no logic, and a nested FieldNames
' class naming each property with a constant string.
Namespace EntityObjects.DIOT

	Public Class CLS_TasasPedimento_Info

#Region "Propiedades"

		Property Id() As Integer

		Property Clave() As String

		Property Patente() As String

		Property Pedimento() As String

		Property SeccionAduanera() As String

		Property ClaveContribucion() As Double

		Property TasaContribucion() As Double

		Property TipoTasa() As Double

		Property TipoPedimento() As Double

		''' <summary>
		''' FechaPagoReal is a value-type Date, so an unset record reports Date.MinValue rather than
		''' Nothing.
		''' </summary>
		Property FechaPagoReal() As Date

#End Region

#Region "CamposINFO"
				Public Class FieldNames

			''' <summary>
			''' Id maps to "Num_Doc", as in the other DIOT records; the rest match their property
			''' names.
			''' </summary>
			Public Const Id As String = "Num_Doc"
			Public Const Clave As String = "Clave"
			Public Const Patente As String = "Patente"
			Public Const Pedimento As String = "Pedimento"
			Public Const SeccionAduanera As String = "SeccionAduanera"
			Public Const ClaveContribucion As String = "ClaveContribucion"
			Public Const TasaContribucion As String = "TasaContribucion"
			Public Const TipoTasa As String = "TipoTasa"
			Public Const TipoPedimento As String = "TipoPedimento"
			Public Const FechaPagoReal As String = "FechaPagoReal"


			End Class

#End Region

	End Class

End Namespace
