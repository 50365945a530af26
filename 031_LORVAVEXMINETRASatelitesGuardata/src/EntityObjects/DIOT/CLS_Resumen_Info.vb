' Holds one summary record as auto-implemented properties, with a nested FieldNames class giving a
' constant name string for each property.
Namespace EntityObjects.DIOT

	Public Class CLS_Resumen_Info

#Region "Propiedades"

		Property Id() As Integer

		Property NumFolio() As String

		Property RFCoPatenteAduanal() As String

		Property FechaInicial() As DateTime

		Property FechaFinal() As DateTime

		Property FechaEjecucion() As DateTime

		''' <summary>
		''' Both totals are stored as assigned; nothing in this class sums or checks them.
		''' </summary>
		Property TotalFracciones() As Double

		Property TotalContribuciones() As Double

#End Region

#Region "CamposINFO"
				Public Class FieldNames

			''' <summary>
			''' As in the other DIOT records, Id maps to "Num_Doc"; the remaining constants repeat
			''' their property names exactly.
			''' </summary>
			Public Const Id As String = "Num_Doc"
			Public Const NumFolio As String = "NumFolio"
			Public Const RFCoPatenteAduanal As String = "RFCoPatenteAduanal"
			Public Const FechaInicial As String = "FechaInicial"
			Public Const FechaFinal As String = "FechaFinal"
			Public Const FechaEjecucion As String = "FechaEjecucion"
			Public Const TotalFracciones As String = "TotalFracciones"
			Public Const TotalContribuciones As String = "TotalContribuciones"

			End Class

#End Region

	End Class

End Namespace
