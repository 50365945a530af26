Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.DataLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.BackgroundTask

Namespace BusinessLayer

    ''' <summary>
    ''' The ComprobantesACancelar book: the CFDIs of a mass cancellation, each stored with the
    ''' SAT's status, whether it can be cancelled, the PAC's acknowledgement and what went wrong.
    ''' </summary>
    Public Class CLS_ComprobantesACancelar_BAL

        Public Property ComprobantesACancelarDAL As New CLS_ComprobantesACancelar_DAL

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return CLS_BookFields.GetBookStructure(AssemblyName, CLS_ComprobantesACancelar_DAL.BookName, "1.0.0.0",
                {"FECHA_EMISION", "FECHA", "50"}, {"FECHA_TIMBRADO", "FECHA", "50"}, {"SERIE", "TEXTO", "25"},
                {"FOLIO", "TEXTO", "40"}, {"RFC_EMISOR", "TEXTO", "13"}, {"RFC_RECEPTOR", "TEXTO", "13"},
                {"UUID", "TEXTO", "36"}, {"TOTAL", "NUMERO", "18"}, {"Cancelado", "SINO", "1"},
                {"Estatus", "TEXTO", "50"}, {"EsCancelable", "TEXTO", "50"}, {"EstatusCancelacion", "TEXTO", "50"},
                {"Acuse", "TEXTO", "4000"}, {"Observaciones", "TEXTO", "4000"})
        End Function

        ''' <summary>The CFDIs of the book that are not cancelled yet.</summary>
        Public Function GetVigentes() As DataTable
            Return ComprobantesACancelarDAL.GetVigentes()
        End Function

        ''' <summary>
        ''' Cancels the CFDIs of the rows (the book's rows or those of the Excel sheet, whose UUID is
        ''' in Factura and the receiver's RFC in Receptor), reporting to the window through CallBack:
        ''' Starting, EnProgreso for each row, DatosActualizados with the row ("Fila") and its stored
        ''' record ("CFDI"), then ProcessCompleted, ProcessCancelled or ProcessTerminated, and Ending.
        ''' </summary>
        Public Sub CancelacionMasiva(ByVal Filas As List(Of DataRow), ByVal CallBack As CLS_BackgroundCallBack)
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Starting"})
            Try
                Dim RfcEmisor As String = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo().Rfc
                For i As Integer = 0 To Filas.Count - 1
                    If CallBack.CancellationPending Then
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ProcessCancelled", .MssgError = String.Format("{0} de {1}", i, Filas.Count)})
                        Return
                    End If
                    Dim Registro As CLS_ComprobantesACancelar_Info = GetRegistro(Filas(i), RfcEmisor)
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "EnProgreso", .MssgGral = Registro.UUID, .Obj = i, .IntValue = Filas.Count})
                    CancelaComprobante(Registro)
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "DatosActualizados", .Obj = New Dictionary(Of String, Object) From {{"Fila", Filas(i)}, {"CFDI", Registro}}})
                Next
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ProcessCompleted"})
            Catch ex As Exception
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ProcessTerminated", .MssgError = ex.Message})
            Finally
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Ending"})
            End Try
        End Sub

        ''' <summary>
        ''' Stores the request for the CFDI (the record of its UUID, or a new one), asks the SAT for
        ''' its status and, when it can be cancelled, has the PAC cancel it (the CFDI must be one of
        ''' the issued vouchers); the answers, or the error, are stored in the record.
        ''' </summary>
        Public Function CancelaComprobante(ByVal Registro As CLS_ComprobantesACancelar_Info) As CLS_ComprobantesACancelar_Info
            Registro.Id = ComprobantesACancelarDAL.GetId(Registro.UUID)
            If Registro.Id <= 0 Then Registro.Id = ComprobantesACancelarDAL.Insert(Registro)
            Try
                Dim Estatus As Facturak.EntityObjects.CLS_CfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(Registro.RFCEmisor, Registro.RFCReceptor, Registro.Total, Registro.UUID)
                If Estatus Is Nothing Then Throw New Exception(String.Format("El SAT no devolvió el estatus del CFDI {0}.", Registro.UUID))
                Registro.Estatus = Estatus.Estado
                Registro.EsCancelable = Estatus.EsCancelable
                Registro.EstatusCancelacion = Estatus.EstatusCancelacion
                Select Case CLS_CancelacionCFDI.GetEnumEsCancelable(Estatus.EsCancelable)
                    Case CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_SIN_ACEPTACION, CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_CON_ACEPTACION
                        Dim Comprobante As CLS_ComprobanteInfo = New CLS_ComprobanteDAO().GetComprobanteByUUID(Registro.UUID)
                        If Comprobante Is Nothing Then Throw New Exception(String.Format("El CFDI {0} no está entre los comprobantes emitidos.", Registro.UUID))
                        Registro.Acuse = New CLS_ComprobanteBAL().CancelaCFDI(Comprobante, Nothing)
                        Registro.Cancelado = True
                        Registro.Observaciones = String.Empty
                End Select
            Catch ex As Exception
                Registro.Observaciones = ex.Message
            End Try
            ComprobantesACancelarDAL.Update(Registro)
            Return Registro
        End Function

        ''' <summary>The CFDI of a row, by the book's column names or the sheet's.</summary>
        Private Shared Function GetRegistro(ByVal Fila As DataRow, ByVal RfcEmisor As String) As CLS_ComprobantesACancelar_Info
            Dim Registro As New CLS_ComprobantesACancelar_Info With {
                .UUID = Valor(Fila, "UUID", "Factura"), .Serie = Valor(Fila, "SERIE"), .Folio = Valor(Fila, "FOLIO"),
                .RFCEmisor = If(Valor(Fila, "RFC_EMISOR"), RfcEmisor), .RFCReceptor = Valor(Fila, "RFC_RECEPTOR", "Receptor"),
                .Total = Val(Valor(Fila, "TOTAL")), .Observaciones = String.Empty}
            Dim Emision As String = Valor(Fila, "FECHA_EMISION", "Emision")
            If IsDate(Emision) Then Registro.FechaEmision = CDate(Emision)
            Return Registro
        End Function

        Private Shared Function Valor(ByVal Fila As DataRow, ByVal ParamArray Columnas As String()) As String
            For Each Columna In Columnas
                If Fila.Table.Columns.Contains(Columna) AndAlso Not IsDBNull(Fila(Columna)) Then Return Fila(Columna).ToString().Trim()
            Next
            Return Nothing
        End Function

    End Class

End Namespace
