''' <summary>
''' The books of Guardata's master (gMaestra) that Facturak reads by name: the notes of sale, under
''' the book name that Guardata.Core's same query (CLS_ComprobanteDAO.GetNotaVenta) uses.
''' </summary>
Public NotInheritable Class gMaestra
    Public Const NotaPVenta As String = "NOTAVENTA"
End Class
