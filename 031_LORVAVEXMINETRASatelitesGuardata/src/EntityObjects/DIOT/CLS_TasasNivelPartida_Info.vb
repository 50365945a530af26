' Holds one rate record as auto-implemented properties with no logic, plus a nested FieldNames
' class of constant name strings, one per property.
Namespace EntityObjects.DIOT

	Public Class CLS_TasasNivelPartida_Info

#Region "Propiedades"

		Property Id() As Integer

		Property Clave() As String

		Property Patente() As String

		Property Pedimento() As String

		Property SeccionAduanera() As String

		Property Fraccion() As String

		''' <summary>
		''' SecuenciaFraccion, ClaveContribucion and TipoTasa are Double, so the codes stored in
		''' them are numbers and read as 0 when never set.
		''' </summary>
		Property SecuenciaFraccion() As Double

		Property ClaveContribucion() As Double

		Property TasaContribucion() As Double

		Property TipoTasa() As Double

		Property FechaPagoReal() As Date

#End Region

#Region "CamposINFO"
				Public Class FieldNames

			''' <summary>
			''' Id maps to "Num_Doc" rather than "Id", and changing it changes every lookup that
			''' uses FieldNames.Id.
			''' </summary>
			Public Const Id As String = "Num_Doc"
			Public Const Clave As String = "Clave"
			Public Const Patente As String = "Patente"
			Public Const Pedimento As String = "Pedimento"
			Public Const SeccionAduanera As String = "SeccionAduanera"
			Public Const Fraccion As String = "Fraccion"
			Public Const SecuenciaFraccion As String = "SecuenciaFraccion"
			Public Const ClaveContribucion As String = "ClaveContribucion"
			Public Const TasaContribucion As String = "TasaContribucion"
			Public Const TipoTasa As String = "TipoTasa"
			Public Const FechaPagoReal As String = "FechaPagoReal"


			End Class

#End Region

	End Class

End Namespace
