' Holds one automated-selection record as auto-implemented properties with no logic, plus a nested
' FieldNames class mapping each property to a constant name string.
Namespace EntityObjects.DIOT

	Public Class CLS_SeleccionAutomatizada_Info

#Region "Propiedades"

		Property Id() As Integer

		Property Clave() As String

		Property Patente() As String

		Property Pedimento() As String

		Property SeccionAduanera() As String

		Property ConsecutivoRemesa() As Double

		Property NumeroSeleccion() As Double

		''' <summary>
		''' The selection date and HoraSeleccion are separate properties of different types, Date
		''' and String, and nothing here combines or checks them together.
		''' </summary>
		Property FechaSeleccion() As Date

		Property HoraSeleccion() As String

		Property SemaforoFiscal() As Double

		Property ClaveDocumento() As String

		Property TipoOperacion() As Double

#End Region

#Region "CamposINFO"
				Public Class FieldNames

			''' <summary>
			''' Id maps to "Num_Doc"; all other constants equal their property names, so renaming a
			''' property does not change its constant.
			''' </summary>
			Public Const Id As String = "Num_Doc"
			Public Const Clave As String = "Clave"
			Public Const Patente As String = "Patente"
			Public Const Pedimento As String = "Pedimento"
			Public Const SeccionAduanera As String = "SeccionAduanera"
			Public Const ConsecutivoRemesa As String = "ConsecutivoRemesa"
			Public Const NumeroSeleccion As String = "NumeroSeleccion"
			Public Const FechaSeleccion As String = "FechaSeleccion"
			Public Const HoraSeleccion As String = "HoraSeleccion"
			Public Const SemaforoFiscal As String = "SemaforoFiscal"
			Public Const ClaveDocumento As String = "ClaveDocumento"
			Public Const TipoOperacion As String = "TipoOperacion"


			End Class

#End Region

	End Class

End Namespace
