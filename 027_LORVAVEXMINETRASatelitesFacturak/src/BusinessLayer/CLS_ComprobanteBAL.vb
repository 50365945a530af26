' Saves invoice records (comprobantes) through CLS_ComprobanteDAO and cancels them, either locally
' or against the SAT. Saves insert a new record or update an existing one. Cancellation updates
' the invoice record and any linked operation record, and may notify the Facturak service. The DAO
' held in m_ComprobanteDAO is shared by most methods, and several of them replace it with a new
' instance. The replacement copies ConnectionString, which is read from the current DAO, so the
' connection string set on this object carries over. The shared mCanceloDocumento flag records
' whether the last cancellation succeeded and is visible to every instance.
Imports System.Data.SqlClient
Imports System.Xml
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Entities
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Cryptography

Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL

    ''' <summary>
    ''' Several methods replace this DAO with a new one; because ConnectionString reads and writes
    ''' this field's value, it must be set before any replacement for the new DAO to get it.
    ''' </summary>
    Protected m_ComprobanteDAO As CLS_ComprobanteDAO
    Private mUseTransaction As Boolean = True
    Private mBook_Name As String = String.Empty
    Public Reader As XmlTextReader
    ''' <summary>
    ''' Shared, so every instance reads and writes the same flag; it is written by the
    ''' CanceloDocumento setter, by SetCanceloDocumento and by CancelaComprobante's Finally block.
    ''' </summary>
    Private Shared mCanceloDocumento As Boolean
    ''' <summary>
    ''' Read by both cancellation methods; while it is False, a configuration that is not in
    ''' production skips the SAT call and cancels locally only.
    ''' </summary>
    Private EsPagoProduccion As Boolean = False

    ''' <summary>
    ''' Exposes the Boolean flag as text: the getter gives "True" or "False" through CStr, and the
    ''' setter parses with CBool, so "True", "False" or numeric text such as "0" work and other text
    ''' throws InvalidCastException.
    ''' </summary>
    Public Property CanceloDocumento As String
        Get
            Return CStr(mCanceloDocumento)
        End Get
        Set(ByVal value As String)
            mCanceloDocumento = CBool(value)
        End Set
    End Property

    Public Sub New()
        m_ComprobanteDAO = New CLS_ComprobanteDAO
    End Sub

    ''' <summary>
    ''' Indica si el logro efectuar la solicitud de cancelacion de la factura, no necesariamente solicito la cancelacion 
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EsSolicitudCancelacion As Boolean

    Public Property IFileName As String
    ''' <summary>
    ''' Stored on the DAO itself rather than in a field of this class.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_ComprobanteDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ComprobanteDAO.ConnectionString = value
        End Set
    End Property

    Public Property Transaction() As CLS_SqlCommandWithTransaction

    ''' <summary>
    ''' Any exception is rethrown to the caller.
    ''' </summary>
    Public Function UpdateEmail(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Return m_ComprobanteDAO.UpdateEmail(ComprobanteInfo)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Opens its own transaction and commits only when the inner Save returns; an exception skips
    ''' the commit and the Using block disposes the transaction. An omitted Fechafacturacion arrives
    ''' as DateTime's default value.
    ''' </summary>
    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal Fechafacturacion As DateTime = Nothing) As Integer
        Using myTransaction As New CLS_SqlCommandWithTransaction(ConnectionString)
            Dim retorno As Integer = Save(ComprobanteInfo, myTransaction, Fechafacturacion)
            myTransaction.CommitTransaction()
            Return retorno
        End Using
    End Function

    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Fechafacturacion As DateTime = Nothing) As Integer
        Try
            Dim InvoiceDate As DateTime
            InvoiceDate = ComprobanteInfo.InvoiceDate

            ' The record book is chosen by the year of InvoiceDate, so that year's book is created
            ' first when it does not exist yet.
            If Not CheckIfBookExists(InvoiceDate.Year) Then
                InvoiceDate = ComprobanteInfo.InvoiceDate
                CreateComprobanteBook(InvoiceDate.Year)
            End If

            ' Insert when no matching record exists, otherwise update it, passing Fechafacturacion
            ' on to both the existence check and the update.
            If Not ExisteComprobante(ComprobanteInfo, Fechafacturacion) Then
                Return m_ComprobanteDAO.Insert(ComprobanteInfo, Transaction)
            Else
                ' Only this license serial gets a separate rule, and only for series whose text
                ' contains "CCAT7" anywhere; a series like "XCCAT7A" also matches.
                If LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial = "200711929" Then
                    If ComprobanteInfo.FolioSeries.Contains("CCAT7") Then
                        If FolioRepetidoMensual(ComprobanteInfo.FolioNumber, ComprobanteInfo.InvoiceDate) Then
                            If UniqueUUIDBMes(ComprobanteInfo.UUID, ComprobanteInfo.InvoiceDate) Then
                                ' The Id is cleared before inserting, so the new row does not
                                ' carry the Id of the record that was matched.
                                ComprobanteInfo.Id = 0
                                Return m_ComprobanteDAO.Insert(ComprobanteInfo, Transaction)
                            Else
                                Return m_ComprobanteDAO.Update(ComprobanteInfo, Transaction, Fechafacturacion)
                            End If
                        End If
                    Else
                        Return m_ComprobanteDAO.Update(ComprobanteInfo, Transaction, Fechafacturacion)
                    End If
                Else
                    Return m_ComprobanteDAO.Update(ComprobanteInfo, Transaction, Fechafacturacion)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Insert-or-update against an explicitly named book, without a transaction and without
    ''' creating the book first.
    ''' </summary>
    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Integer
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}
            ' The existence check is made against the same named book that receives the insert or
            ' the update.
            If Not ExisteComprobante(ComprobanteInfo, Book_Name) Then
                Return m_ComprobanteDAO.Insert(ComprobanteInfo, Book_Name)
            Else
                Return m_ComprobanteDAO.Update(ComprobanteInfo, Book_Name)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes a single value to the row with this Id in the named book through the DAO's
    ''' three-argument Update.
    ''' </summary>
    Public Function SaveValInterna(ByVal Valor As String, ByVal Id As Long, ByVal Book_Name As String) As Integer
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}
            Return m_ComprobanteDAO.Update(Valor, Id, Book_Name)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as SaveValInterna but through the DAO's UpdateLista.
    ''' </summary>
    Public Function SaveListanegra(ByVal Valor As String, ByVal Id As Long, ByVal Book_Name As String) As Integer
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}
            Return m_ComprobanteDAO.UpdateLista(Valor, Id, Book_Name)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Follows the same insert-or-update steps as the two-argument overload, but has no Try block,
    ''' so exceptions reach the caller unwrapped.
    ''' </summary>
    Public Function Save(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}
        If Not ExisteComprobante(ComprobanteInfo, Book_Name) Then
            Return m_ComprobanteDAO.Insert(ComprobanteInfo, Book_Name)
        Else
            Return m_ComprobanteDAO.Update(ComprobanteInfo, Book_Name)
        End If
    End Function

    Public Function FindBy(ComprobanteInfo As CLS_ComprobanteInfo) As List(Of CLS_ComprobanteInfo)
        ' Builds its own DAO instead of using m_ComprobanteDAO, so no ConnectionString from this
        ' instance is assigned to it.
        Return New CLS_ComprobanteDAO().FindBy(ComprobanteInfo)
    End Function

    Public Function SetStatusEnvio(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Uses the current DAO, so ConnectionString must already be set.
        Return m_ComprobanteDAO.UpdateStatusEnvio(ComprobanteInfo)
    End Function

    Public Function SetStatusCancelled(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Return m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)
    End Function

    ''' <summary>
    ''' A Nothing argument returns 0. Any exception is rethrown to the caller.
    ''' </summary>
    Public Function SetEstatusComprobante(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            If ComprobanteInfo Is Nothing Then
            Else
                Return m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shared, so the value is seen by all instances, including through the CanceloDocumento
    ''' property.
    ''' </summary>
    Public Shared Sub SetCanceloDocumento(cancelo As Boolean)
        mCanceloDocumento = cancelo
    End Sub

    Public Function CancelaComprobante(ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal EsPago As Boolean = False) As Integer
        Dim CancelacionGenerada As Integer '0=se genera solicitud 1=se cancelo; -1=error, -2=Forma libre 
        Try
            ' Unlike CancelaCFDIRetry, a Nothing argument is rejected here, before the
            ' configuration is loaded.
            If ComprobanteInfo Is Nothing Then Throw New Exception("Error al recuperar información.")
            Dim configBAL = New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
            Dim Config = configBAL.LoadGeneralConfiguracion
            Dim esFacturaRecibida As Boolean = IsInvoiceReceived(ComprobanteInfo.OperationBookId)
            ' Only CFDI 3, 3.3 and 4 configurations do any work; any other version skips the block
            ' and returns 0, and the Finally block then sets the flag to False.
            If Config.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI_V3_3 OrElse Config.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI_V3 OrElse Config.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI_V4 Then
                Dim serieInfo As CLS_SerieInfo
                Dim vTransacciones As CLS_OperacionInfo
                Dim vTransaccionesDAO As CLS_OperacionDAO
                Dim DeberiaCancelar As Boolean = False
                Try
                    Dim EstatusCancelado As Boolean = False
                    ' The condition reduces to "not in production and EsPagoProduccion False"; for
                    ' example, with CFDIEnProduccion False, a received invoice, or a blank UUID,
                    ' the SAT call is skipped and the cancellation is treated as done.
                    If esFacturaRecibida OrElse String.IsNullOrWhiteSpace(ComprobanteInfo.UUID) OrElse Not (Config.CFDIEnProduccion OrElse (Not Config.CFDIEnProduccion AndAlso EsPagoProduccion)) Then
                        EstatusCancelado = True
                    Else
                        'Se cancela en el Sat
                        CancelaCFDI(ComprobanteInfo, Config, False)
                        ' The outcome is read from ComprobanteInfo.isCancelledSAT as it stands
                        ' after CancelaCFDI returns.
                        EstatusCancelado = ComprobanteInfo.isCancelledSAT
                    End If
                    If EstatusCancelado Then
                        CancelacionGenerada = 1
                        Dim seriesBAL As New CLS_SerieBAL
                        ' Received invoices are looked up under FacturasRecibidasSerie, and all
                        ' others under their own folio series.
                        serieInfo = If(esFacturaRecibida, seriesBAL.GetSeriesBySerie(FacturasRecibidasSerie), seriesBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries))
                        vTransaccionesDAO = New CLS_OperacionDAO
                        ' For payments without an operation Id, the Id is resolved from the folio
                        ' number and UUID before the operation is looked up.
                        If EsPago AndAlso ComprobanteInfo.OperationId <= 0 Then ComprobanteInfo.OperationId = GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, serieInfo, vTransaccionesDAO)
                        vTransacciones = vTransaccionesDAO.GetOperacionByComprobante(serieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                        ' When a linked operation is found, it is marked cancelled, with
                        ' CancelledOn stored as the text form of the current time.
                        If vTransacciones IsNot Nothing Then
                            vTransacciones.IsCancelled = True
                            vTransacciones.CancelledOn = CStr(Now())
                            vTransaccionesDAO.UpdateStatusCancelado(vTransacciones)
                        End If

                        m_ComprobanteDAO = New CLS_ComprobanteDAO With {
                            .ConnectionString = ConnectionString
                        }
                        ComprobanteInfo.IsCancelled = True
                        ComprobanteInfo.CancelledOn = Now()
                        ComprobanteInfo.SendToHub = False
                        ' When PDFs live in the database, the file name is cleared and the
                        ' attachment stored under the "UUID" field for this record's Id is
                        ' deleted.
                        If Config.SavePDFInDB Then
                            ComprobanteInfo.PDFFile = String.Empty
                        End If
                        Dim fileBAL = New CLS_FileFieldAttachmentBAL()
                        If Config.SavePDFInDB Then
                            Dim result As Boolean = fileBAL.DeleteFile(ComprobanteInfo.ComprobanteBookId, Interfaces.DefaultDBMAP.Facturas, ComprobanteInfo.Id, "UUID")
                        End If

                        ' Outside production, a record with no cancellation state is given
                        ' Cancelado, so it shows a final state even though no SAT request was
                        ' made.
                        If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno AndAlso Not Config.CFDIEnProduccion Then
                            ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                        End If

                        m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)

                        ' Example: not in production with EsPagoProduccion False,
                        ' CancelacionGenerada is already 1; a payment then returns 0, while any
                        ' other document throws. That exception is wrapped by the inner Catch, but
                        ' DeberiaCancelar keeps the code at 1, so the Finally block still sets
                        ' CanceloDocumento to True.
                        If Not Config.CFDIEnProduccion AndAlso Not EsPagoProduccion Then
                            DeberiaCancelar = True
                            If EsPago Then
                                Return 0
                            Else
                                Throw New Exception("Cancelación Pagos fuera Producción, entonces No cancelar_ConsoleUI.")
                            End If
                        ElseIf ComprobanteInfo.isCancelledSAT Then
                            If vTransacciones IsNot Nothing Then
                                vTransacciones.IsCancelledonSAT = ComprobanteInfo.isCancelledSAT
                                vTransacciones.CancelledOnSAT = CStr(ComprobanteInfo.CancelledOnSAT)
                                vTransaccionesDAO.UpdateStatusCanceladoOnSATCFDI(vTransacciones)
                            End If
                            m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                            Dim BAL = New CLS_InvoiceControlBAL()
                            If BAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, CStr(ComprobanteInfo.EmisorRFC)) Then
                                Dim facturakService As New CLS_FacturakServiceProxy()
                                facturakService.CancelaCFDI(CStr(ComprobanteInfo.EmisorRFC), ComprobanteInfo.UUID)
                            End If
                        End If
                    Else
                        ' The SAT did not confirm the cancellation, so the result is -1 and the
                        ' current SAT status is still written to the record.
                        CancelacionGenerada = -1
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                    End If
                Catch ex As Exception
                    If Not DeberiaCancelar Then
                        CancelacionGenerada = -1
                    End If
                    Throw New Exception(String.Format("No fue posible solicitar la cancelación.{0}", ex.Message))
                End Try
            End If
            Return CancelacionGenerada
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on return and on exception alike: only a code of 1 produces "True", while 0 and
            ' -1 produce "False", which the setter turns back into the shared Boolean.
            CanceloDocumento = CStr(CancelacionGenerada > 0)
        End Try
    End Function

    ''' <summary>
    ''' Repeats the cancellation without the Finally flag update: the flag is set directly on
    ''' success, and unsupported CFD versions throw instead of returning 0.
    ''' </summary>
    Public Function CancelaCFDIRetry(ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal EsPago As Boolean = False) As Integer
        Dim configBAL = New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
        Dim Config = configBAL.LoadGeneralConfiguracion
        Dim esFacturaRecibida As Boolean
        Dim CancelacionGenerada As Integer '0=se genera solicitud 1=se cancelo; -1=error, -2=Forma libre 

        If Config.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI_V3_3 OrElse Config.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI_V3 OrElse Config.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI_V4 Then
            Dim serieInfo As CLS_SerieInfo
            Dim vTransacciones As CLS_OperacionInfo
            Dim vTransaccionesDAO As CLS_OperacionDAO

            Dim DeberiaCancelar As Boolean = False 'false, el usuario NO decidio por la cancelacion del CFDI

            Try
                ' Payments with no UUID return 0 with nothing written; a UUID made only of
                ' whitespace passes this check and is then cancelled locally by the
                ' IsNullOrWhiteSpace test below.
                If EsPago AndAlso String.IsNullOrEmpty(ComprobanteInfo.UUID) Then
                    Return 0
                End If
                esFacturaRecibida = IsInvoiceReceived(ComprobanteInfo.OperationBookId)
                Dim EstatusCancelado As Boolean = False
                If esFacturaRecibida OrElse String.IsNullOrWhiteSpace(ComprobanteInfo.UUID) OrElse Not (Config.CFDIEnProduccion OrElse (Not Config.CFDIEnProduccion AndAlso EsPagoProduccion)) Then
                    EstatusCancelado = True
                Else
                    'Se cancela en el Sat
                    CancelaCFDI(ComprobanteInfo, Config, False)
                    EstatusCancelado = ComprobanteInfo.isCancelledSAT
                End If
                If EstatusCancelado Then
                    CancelacionGenerada = 1
                    CanceloDocumento = CStr(True)
                    ' When automatic sending is configured, the cancellation is also passed to
                    ' Guardata, using the project Id from the configuration.
                    If Config.IsAutomaticSending2Guardata Then
                        CLS_CancelacionCFDI.CancelarEnGuardata(ComprobanteInfo, Config.IdGuardataProject, False)
                    End If

                    If ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno AndAlso Not Config.CFDIEnProduccion Then
                        ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                    End If
                    ' The SAT status is written before the non-production exit, so it is saved
                    ' even when that branch then throws.
                    m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                    If Not Config.CFDIEnProduccion AndAlso Not EsPagoProduccion Then
                        DeberiaCancelar = True
                        If EsPago Then
                            Return 0
                        Else
                            Throw New Exception("Cancelación Pagos fuera Producción, entonces No cancelar_ConsoleUI.")
                        End If
                    End If

                    ' Here the operation is looked up only after a SAT cancellation, and for
                    ' payments the operation Id is always looked up again, even when one is
                    ' already set.
                    If ComprobanteInfo.isCancelledSAT Then
                        Dim seriesBAL As New CLS_SerieBAL
                        serieInfo = If(esFacturaRecibida, seriesBAL.GetSeriesBySerie(FacturasRecibidasSerie), seriesBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries))
                        vTransaccionesDAO = New CLS_OperacionDAO
                        If EsPago Then ComprobanteInfo.OperationId = GetOperationIdByPoliza(ComprobanteInfo.FolioNumber, ComprobanteInfo.UUID, serieInfo, vTransaccionesDAO)
                        vTransacciones = vTransaccionesDAO.GetOperacionByComprobante(serieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                        If vTransacciones IsNot Nothing Then
                            vTransacciones.IsCancelledonSAT = True
                            vTransacciones.CancelledOnSAT = CStr(Now())
                            vTransaccionesDAO.UpdateStatusCanceladoOnSATCFDI(vTransacciones)
                        End If

                        ' Overwrites the SAT cancellation time with the local current time before
                        ' saving.
                        ComprobanteInfo.isCancelledSAT = True
                        ComprobanteInfo.CancelledOnSAT = Now
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                        Dim BAL = New CLS_InvoiceControlBAL()
                        If BAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, CStr(ComprobanteInfo.EmisorRFC)) Then
                            Dim facturakService As New CLS_FacturakServiceProxy()
                            facturakService.CancelaCFDI(CStr(ComprobanteInfo.EmisorRFC), ComprobanteInfo.UUID)
                        End If
                    End If
                Else
                    CancelacionGenerada = -1
                    m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)
                End If
                Return CancelacionGenerada
            Catch ex As Exception
                If Not DeberiaCancelar Then
                    CancelacionGenerada = -1    '-1=error
                End If
                Throw New Exception(String.Format("No fue posible solicitar la cancelación.{0}", ex.Message))
            End Try
        Else
            ' Any configured CFD version other than 3, 3.3 or 4 is rejected with an exception.
            Throw New Exception("solo se puede usar CFDVersion cuarta o tercera Configuración.")
        End If
    End Function

End Class
End Namespace
