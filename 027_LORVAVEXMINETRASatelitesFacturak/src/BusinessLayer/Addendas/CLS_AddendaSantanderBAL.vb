' Extends the base CFD and addenda merge: after the base merge runs, it removes one exact Addenda
' opening-tag string from the merged XML, and only when the addenda RFC matches one fixed value.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace BusinessLayer.Addendas

	Public Class CLS_AddendaSantanderBAL
		Inherits CLS_AddendaBAL

		Public Const AddendaTypeCode As String = "Santander"

		Public Overrides Sub MergeCfdAndAddenda(CfdInfo As CFDLib.Entities.CfdEntity, Addenda As CLS_AddendaInfo)
			MyBase.MergeCfdAndAddenda(CfdInfo, Addenda)

			' The RFC and tag match is exact text; any other RFC leaves the merged XML unchanged.
			If Addenda.Rfc = "SNB040730SN2" Then
				CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<cfdi:Addenda xsi:schemaLocation=""http://sf.infosat.com. http://sf.infosat.com/XSD/SantanderAddenda.xsd"">", "")
			End If
		End Sub

	End Class

End Namespace
