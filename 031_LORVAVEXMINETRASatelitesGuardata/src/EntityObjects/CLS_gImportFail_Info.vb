' Holds one record's number, UUID, series, folio and message, with FieldName constants naming the
' column for each property.
Namespace EntityObjects
	Public Class CLS_gImportFail_Info

		Public Class FieldName
			''' <summary>
			''' Id maps to NUM_DOC, unlike the other names, which match their properties.
			''' </summary>
			Public Const Id As String = "NUM_DOC"
			Public Const UUID As String = "UUID"
			Public Const Serie As String = "Serie"
			Public Const Folio As String = "Folio"
			Public Const Mensaje As String = "Mensaje"
		End Class

#Region "Attributes"

		Public Property Id As Integer
		Public Property UUID As String
		Public Property Serie As String
		Public Property Folio As String
		Public Property Mensaje As String

#End Region

	End Class

End Namespace
