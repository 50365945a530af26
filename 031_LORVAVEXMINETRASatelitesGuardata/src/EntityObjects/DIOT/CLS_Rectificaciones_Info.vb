' Holds one rectification record as auto-implemented properties with no validation or logic. The
' nested FieldNames class pairs each property with a constant name string. Code that maps this
' record by name can use those constants instead of literal strings, so a renamed column needs
' changing in one place only.
Namespace EntityObjects.DIOT

	Public Class CLS_Rectificaciones_Info

#Region "Propiedades"

		''' <summary>
		''' Id is matched to the name "Num_Doc" in FieldNames, not "Id"; every other constant here
		''' equals its property's name.
		''' </summary>
		Property Id() As Integer

		Property Clave() As String

		Property Patente() As String

		Property Pedimento() As String

		Property SeccionAduanera() As String

		Property ClaveDocumento() As String

		Property FechaPago() As DateTime

		''' <summary>
		''' PedimentoAnterior and PatenteAnterior are Double while Pedimento and Patente are String,
		''' so any value assigned to the earlier pair must be numeric.
		''' </summary>
		Property PedimentoAnterior() As Double

		Property PatenteAnterior() As Double

		Property SeccionAduaneraAnterior() As String

		Property DocumentoAnterior() As String

		Property FechaOperacionAnterior() As DateTime

		Property PedimentoOriginal() As Double

		Property PatenteAduanalOrig() As String

		Property SeccionAduaneraDespOrig() As String

		Property FechaPagoReal() As DateTime

#End Region

#Region "CamposINFO"
				Public Class FieldNames

			Public Const Id As String = "Num_Doc"
			Public Const Clave As String = "Clave"
			Public Const Patente As String = "Patente"
			Public Const Pedimento As String = "Pedimento"
			Public Const SeccionAduanera As String = "SeccionAduanera"
			Public Const ClaveDocumento As String = "ClaveDocumento"
			Public Const FechaPago As String = "FechaPago"
			Public Const PedimentoAnterior As String = "PedimentoAnterior"
			Public Const PatenteAnterior As String = "PatenteAnterior"
			Public Const SeccionAduaneraAnterior As String = "SeccionAduaneraAnterior"
			Public Const DocumentoAnterior As String = "DocumentoAnterior"
			Public Const FechaOperacionAnterior As String = "FechaOperacionAnterior"
			Public Const PedimentoOriginal As String = "PedimentoOriginal"
			Public Const PatenteAduanalOrig As String = "PatenteAduanalOrig"
			Public Const SeccionAduaneraDespOrig As String = "SeccionAduaneraDespOrig"
			Public Const FechaPagoReal As String = "FechaPagoReal"

			End Class

#End Region

	End Class

End Namespace
