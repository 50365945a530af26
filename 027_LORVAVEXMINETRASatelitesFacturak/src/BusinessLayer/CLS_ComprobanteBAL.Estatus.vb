' Cancels comprobantes (stored tax document records), resets their status, and copies that status
' onto the linked operation record. Each public method creates a fresh CLS_ComprobanteDAO in the
' shared m_ComprobanteDAO field, loads the general configuration, writes the comprobante row, and
' then looks up a series to find the operation through CLS_OperacionDAO.GetOperacionByComprobante.
' That series is the literal "PE" for the Facturas_ book, and in SetComprobanteVigente also for
' Notas_de_Debito; otherwise it is the comprobante's FolioSeries. The cancellation methods also
' remove the stored PDF attachment, set CanceloDocumento, and for some CFD versions set the
' SAT-cancelled flags, delete the folio through CLS_InvoiceControlBAL and notify
' CLS_FacturakServiceProxy. Errors are rethrown, except in SetEstatusIni, which swallows them.
Imports LORVAVEX.MINETRA.Satelites.CFDi.DataAccessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.FacEntity
Imports System.Data.SqlClient
Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL

    Private m_Bandera As Boolean

    ''' <summary>
    ''' Returns one of several results. It returns the row count from UpdateStatusCancelado when no
    ''' SAT step runs, 1 when the CFDI step produces a non-empty acuse, -1 when that acuse is empty,
    ''' and 0 on the early exits for payments. A Nothing argument throws "No es posible cancelar el
    ''' documento.".
    ''' </summary>
    Public Function CancelaComprobante_OLD(ComprobanteInfo As CLS_ComprobanteInfo, Optional EsPago As Boolean = False) As Integer
        Try
            If ComprobanteInfo IsNot Nothing Then
                Dim ret As Integer
                ' The DAO is stored in the shared field, and the later
                ' UpdateStatusCanceladoOnSATCFDI call reuses it. So it must be assigned before any
                ' write in this method.
                m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}

                Dim GeneralConfiguracionInfo = (New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}).LoadGeneralConfiguracion()
                ComprobanteInfo.IsCancelled = True
                ComprobanteInfo.CancelledOn = Now
                ComprobanteInfo.SendToHub = False
                ' IIf evaluates both arguments and returns Object. When PDFs are kept in the
                ' database, PDFFile is blanked on the row, and the matching eBook attachment is
                ' deleted further down.
                ComprobanteInfo.PDFFile = IIf(GeneralConfiguracionInfo.SavePDFInDB, String.Empty, ComprobanteInfo.PDFFile)
                ' ret starts as the count reported by the DAO. For example, 1 sets
                ' CanceloDocumento to True and 0 sets it to False. Later branches may overwrite
                ' ret with 1, -1 or an early 0.
                ret = m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)

                Dim Book_Traducciones_BPO As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim eBookIntegration As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL

                'borramos el archivo correspondiente en el eBook 
                If GeneralConfiguracionInfo.SavePDFInDB Then
                    ' Removes the PDFFile field attachment of this comprobante, identified by its
                    ' book id and record Id, from the eBook store. The attachment is removed only
                    ' when the PDF lives in the database.
                    eBookIntegration.DeleteFile(ComprobanteInfo.ComprobanteBookId, Book_Traducciones_BPO.Comprobantes__,
                                                ComprobanteInfo.Id, Book_Traducciones_BPO.PDFFile)
                End If

                If ret > 0 Then
                    CanceloDocumento = True
                Else
                    CanceloDocumento = False
                End If

                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperaciontInfo2 As CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim SerieInfo As CLS_SerieInfo
                Dim SerieBAL As New CLS_SerieBAL
                ' The operation book's name decides the series used to locate the operation.
                ' Facturas_ maps to "PE" and any other book maps to the comprobante's own
                ' FolioSeries.
                Dim bookname = (New CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}).GetBookName(ComprobanteInfo.OperationBookId)
                If bookname = Book_Traducciones_BPO.Facturas_ Then
                    SerieInfo = SerieBAL.GetSeriesBySerie("PE")
                Else
                    SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                End If

                ' For payments, the operation reference is replaced by the CXC poliza operation
                ' before the operation is cancelled. When no poliza is found, the existing
                ' OperationId and OperationBookId are kept.
                If EsPago Then

                    ' The VB string = operator treats Nothing as equal to String.Empty. So a
                    ' payment with no UUID at all is also looked up by folio number.
                    If ComprobanteInfo.UUID = String.Empty Then

                        OperacionInfo = OperacionDAO.GetOperacionPolizaCXCByFolioNumber(SerieInfo, ComprobanteInfo.FolioNumber)

                    Else

                        OperacionInfo = OperacionDAO.GetOperacionPolizaCXCByUUID(SerieInfo, ComprobanteInfo.UUID)

                    End If

                    If OperacionInfo IsNot Nothing Then
                        ComprobanteInfo.OperationId = OperacionInfo.Id
                        ComprobanteInfo.OperationBookId = OperacionInfo.BookId
                    End If
                End If

                ' The operation is marked cancelled with the same CancelledOn as the comprobante.
                ' If no operation matches the series, book and id, this step is skipped silently.
                OperaciontInfo2 = OperacionDAO.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                If OperaciontInfo2 IsNot Nothing Then
                    OperaciontInfo2.IsCancelled = True
                    OperaciontInfo2.CancelledOn = ComprobanteInfo.CancelledOn
                    OperacionDAO.UpdateStatusCancelado(OperaciontInfo2)
                End If

                If GeneralConfiguracionInfo IsNot Nothing Then

                    If GeneralConfiguracionInfo.CFDIEnProduccion Then

                        If EsPago Then

                            ' In production, a payment without a UUID has its folio removed from
                            ' invoice control and returns 0. The SAT step is skipped, and the
                            ' earlier row count in ret is discarded.
                            If String.IsNullOrEmpty(ComprobanteInfo.UUID) Then
                                'Es Pagado se Actualiza el Estatus y se Borra el Folio de la Serie
                                Dim invoiceControlBAL As New CLS_InvoiceControlBAL

                                invoiceControlBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC)

                                Return 0
                            End If
                        End If
                    End If


                    If GeneralConfiguracionInfo IsNot Nothing Then


                        ' Outside production every payment stops here with 0. So in a test setup
                        ' only non-payment documents go on to the CFDI cancellation below.
                        If GeneralConfiguracionInfo.CFDIEnProduccion = False Then

                            If EsPago Then

                                Return 0

                            End If


                        End If

                        If GeneralConfiguracionInfo Is Nothing Then

                            Throw New Exception("Error al cargar la configuración general.")

                        End If

                        ' The CFDI cancellation runs only for Version31, Version32 and Version33.
                        ' For any other version the method returns the row count from
                        ' UpdateStatusCancelado unchanged.
                        If GeneralConfiguracionInfo.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version31 Or GeneralConfiguracionInfo.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version32 Or GeneralConfiguracionInfo.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version33 Then
                            Try
                                Dim Uuid As String

                                ' For the Facturas_ book, CancelaCFDI_OLD is not called, and the
                                ' literal "PE" is used as the result. Because that value is
                                ' non-empty, the success branch below always runs for that book.
                                If bookname = Book_Traducciones_BPO.Facturas_ Then
                                    Uuid = "PE"
                                Else
                                    Uuid = CancelaCFDI_OLD(ComprobanteInfo, GeneralConfiguracionInfo)
                                End If


                                ' Any non-empty result counts as success. It sets ret to 1, marks
                                ' both the operation and the comprobante as cancelled on SAT with
                                ' the current time, and is stored as AcuseCancelado.
                                If Not String.IsNullOrEmpty(Uuid) Then

                                    ret = 1

                                    If OperaciontInfo2 IsNot Nothing Then
                                        OperaciontInfo2.IsCancelledonSAT = True
                                        OperaciontInfo2.CancelledOnSAT = Now
                                        OperacionDAO.UpdateStatusCanceladoOnSATCFDI(OperaciontInfo2)
                                    End If

                                    ComprobanteInfo.isCancelledSAT = True
                                    ComprobanteInfo.CancelledOnSAT = Now
                                    ComprobanteInfo.AcuseCancelado = Uuid
                                    m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                                    Dim invoiceControlBAL As New CLS_InvoiceControlBAL
                                    ' The remote CancelaCFDI notice is sent with the emisor RFC
                                    ' and the UUID only when invoice control reports that the
                                    ' folio was deleted.
                                    If invoiceControlBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                                        Dim snderproxy As New CLS_FacturakServiceProxy
                                        snderproxy.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)

                                    End If
                                Else
                                    ret = -1
                                End If
                            Catch ex As Exception
                                ret = -1
                                Throw New Exception(String.Format("Ocurrió un error al cancelar el CFDI. {0}", ex.Message))

                            End Try
                        End If
                    End If

                End If

                Return ret

            Else
                Throw New Exception("No es posible cancelar el documento.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Cancels a comprobante that was imported. It has no payment handling, no production check and
    ''' no call to CancelaCFDI_OLD. For Version31 and Version32 it sets the SAT flags directly and
    ''' returns 1; other versions return the UpdateStatusCancelado row count.
    ''' </summary>
    Public Function CancelaComprobanteImportado(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            If ComprobanteInfo IsNot Nothing Then
                Dim ret As Integer
                m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}

                Dim GeneralConfiguracionInfo = (New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}).LoadGeneralConfiguracion()
                ComprobanteInfo.IsCancelled = True
                ComprobanteInfo.CancelledOn = Now
                ComprobanteInfo.SendToHub = False
                ComprobanteInfo.PDFFile = IIf(GeneralConfiguracionInfo.SavePDFInDB, String.Empty, ComprobanteInfo.PDFFile)
                ret = m_ComprobanteDAO.UpdateStatusCancelado(ComprobanteInfo)

                Dim Book_Traducciones_BPO As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim eBookIntegration As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL

                'borramos el archivo correspondiente en el eBook 
                If GeneralConfiguracionInfo.SavePDFInDB Then
                    ' The PDF attachment is deleted from the eBook store under the same condition
                    ' as in CancelaComprobante_OLD, when SavePDFInDB is true.
                    eBookIntegration.DeleteFile(ComprobanteInfo.ComprobanteBookId, Book_Traducciones_BPO.Comprobantes__,
                                                ComprobanteInfo.Id, Book_Traducciones_BPO.PDFFile)
                End If

                If ret > 0 Then
                    CanceloDocumento = True
                Else
                    CanceloDocumento = False
                End If

                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim SerieInfo As New CLS_SerieInfo
                Dim SerieBAL As New CLS_SerieBAL
                Dim bookname = (New CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}).GetBookName(ComprobanteInfo.OperationBookId)

                If bookname = Book_Traducciones_BPO.Facturas_ Then
                    SerieInfo = SerieBAL.GetSeriesBySerie("PE")
                Else
                    SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                End If

                ' The operation's fields are set directly after the lookup. An operation must
                ' therefore exist for the chosen series, book and operation id.
                OperacionInfo = OperacionDAO.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                OperacionInfo.IsCancelled = True
                OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                OperacionDAO.UpdateStatusCancelado(OperacionInfo)

                ' Version33 is not included here. A 3.3 import is marked cancelled locally but not
                ' flagged as cancelled on SAT.
                If GeneralConfiguracionInfo.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version31 Or GeneralConfiguracionInfo.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version32 Then
                    Try
                        ' ret is set to 1 before any write. If a later write throws, the caller
                        ' gets the wrapped exception rather than this value.
                        ret = 1

                        OperacionInfo.IsCancelledonSAT = True
                        OperacionInfo.CancelledOnSAT = Now
                        OperacionDAO.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)

                        ComprobanteInfo.isCancelledSAT = True
                        ComprobanteInfo.CancelledOnSAT = Now
                        m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

                        Dim invoiceControlBAL As New CLS_InvoiceControlBAL
                        If invoiceControlBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                            Dim snderproxy As New CLS_FacturakServiceProxy
                            snderproxy.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                        End If

                    Catch ex As Exception
                        ret = -1
                        Throw New Exception(String.Format("Ocurrió un error al cancelar el CFDI. {0}", ex.Message))
                    End Try
                End If

                Return ret

            Else
                Throw New Exception("No es posible cancelar el documento.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Saves whatever status fields the caller already set on the comprobante through
    ''' UpdateStatusComprobante, blanking PDFFile when PDFs are kept in the database. It returns the
    ''' DAO result and does not touch the operation.
    ''' </summary>
    Public Function SetEstatusDeComprobanteRespectoAGuardata(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            If ComprobanteInfo IsNot Nothing Then
                Dim result As Integer
                m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}

                Dim GeneralConfiguracionInfo = (New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}).LoadGeneralConfiguracion()
                ComprobanteInfo.PDFFile = IIf(GeneralConfiguracionInfo.SavePDFInDB, String.Empty, ComprobanteInfo.PDFFile)
                result = m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)

                Return result

            Else
                Throw New Exception("No es posible cancelar el documento.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Saves the comprobante status, then copies its SAT cancellation flag onto the linked
    ''' operation. The operation is written only through UpdateStatusCanceladoOnSATCFDI, and the
    ''' returned value is the comprobante update result.
    ''' </summary>
    Public Function SetComprobanteEmitidoVigente(ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try

            If ComprobanteInfo IsNot Nothing Then

                Dim result As Integer

                m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}
                Dim GeneralConfiguracionInfo = (New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}).LoadGeneralConfiguracion()
                ComprobanteInfo.PDFFile = IIf(GeneralConfiguracionInfo.SavePDFInDB, String.Empty, ComprobanteInfo.PDFFile)
                result = m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)

                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim SerieInfo As New CLS_SerieInfo
                Dim SerieBAL As New CLS_SerieBAL
                Dim bookname = (New CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}).GetBookName(ComprobanteInfo.OperationBookId)

                If bookname = Book_Traducciones_BPO.Facturas_ Then

                    SerieInfo = SerieBAL.GetSeriesBySerie("PE")

                Else

                    SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                End If

                OperacionInfo = OperacionDAO.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                ' A SAT-cancelled comprobante marks the operation as cancelled with the
                ' comprobante's CancelledOn date and a SAT date of now. Otherwise only
                ' IsCancelledonSAT is cleared, and IsCancelled keeps its loaded value.
                If ComprobanteInfo.isCancelledSAT Then
                    OperacionInfo.IsCancelled = True
                    OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                    OperacionInfo.IsCancelledonSAT = True
                    OperacionInfo.CancelledOnSAT = Now
                Else
                    OperacionInfo.IsCancelledonSAT = False
                End If

                OperacionDAO.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)

                Return result

            Else
                Throw New Exception("No es posible cancelar el documento.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Turns the caller's IsCancelled flag into the hub and SAT flags, saves the comprobante, then
    ''' mirrors both flags onto the operation. A cancelled document gets SendToHub False,
    ''' isCancelledSAT True and CancelledOnSAT set to now; an active one gets SendToHub True and
    ''' isCancelledSAT False.
    ''' </summary>
    Public Function SetComprobanteVigente(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            If ComprobanteInfo IsNot Nothing Then
                Dim result As Integer

                m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}
                Dim GeneralConfiguracionInfo = (New CLS_GeneralConfigBAL() With {.ConnectionString = Me.ConnectionString}).LoadGeneralConfiguracion()
                If ComprobanteInfo.IsCancelled Then

                    ComprobanteInfo.SendToHub = False
                    ComprobanteInfo.isCancelledSAT = True
                    ComprobanteInfo.CancelledOnSAT = Now
                Else
                    ComprobanteInfo.SendToHub = True
                    ComprobanteInfo.isCancelledSAT = False

                End If

                ComprobanteInfo.PDFFile = IIf(GeneralConfiguracionInfo.SavePDFInDB, String.Empty, ComprobanteInfo.PDFFile)


                result = m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)


                Dim ComprobanteInfo2 As New CLS_ComprobanteInfo
                ComprobanteInfo2 = GetComprobante(ComprobanteInfo.UUID, Book_Traducciones_BPO.Comprobantes__)

                Dim eBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim eBookIntegration As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL

                Dim OperacionInfo As New CLS_OperacionInfo
                Dim OperacionDAO As New CLS_OperacionDAO
                Dim SerieInfo As New CLS_SerieInfo
                Dim SerieBAL As New CLS_SerieBAL
                Dim bookname = (New CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}).GetBookName(ComprobanteInfo.OperationBookId)

                ' Unlike the other methods in this class, Notas_de_Debito also looks up the "PE"
                ' series here.
                If bookname = Book_Traducciones_BPO.Facturas_ OrElse bookname = Book_Traducciones_BPO.Notas_de_Debito Then

                    SerieInfo = SerieBAL.GetSeriesBySerie("PE")

                Else

                    SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

                End If

                OperacionInfo = OperacionDAO.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                ' When the comprobante is active, both operation flags are cleared, so an
                ' operation cancelled earlier is reopened. The cancellation dates keep whatever
                ' values were loaded.
                If ComprobanteInfo.IsCancelled Then
                    OperacionInfo.IsCancelled = True
                    OperacionInfo.CancelledOn = ComprobanteInfo.CancelledOn
                    OperacionInfo.IsCancelledonSAT = True
                    OperacionInfo.CancelledOnSAT = Now
                Else
                    OperacionInfo.IsCancelled = False
                    OperacionInfo.IsCancelledonSAT = False
                End If

                ' Both updates run in turn, so the operation's cancelled flag and its
                ' SAT-cancelled flag are both saved. UpdateStatusCanceladoOnSATCFDI alone is not
                ' relied on for IsCancelled.
                OperacionDAO.UpdateStatusCancelado(OperacionInfo)

                OperacionDAO.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)

                Return result

            Else
                Throw New Exception("No es posible cancelar el documento.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads the received comprobante by id and passes it to UpdateStatusIni. The method returns
    ''' True in every case, including when the load or the update throws, because the Catch block is
    ''' empty.
    ''' </summary>
    Public Function SetEstatusIni(comprobanteid As Integer) As Boolean

        Try

            Dim bookid As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId(Book_Traducciones_BPO.Comprobantes__)
            Dim ComprobanteInfo As New CLS_ComprobanteInfo
            ComprobanteInfo.Id = comprobanteid
            ComprobanteInfo.ComprobanteBookId = bookid

            ' The object returned by GetComprobanteRecibido replaces the one built above. The Id
            ' and ComprobanteBookId assigned earlier are therefore not what reaches
            ' UpdateStatusIni.
            ComprobanteInfo = GetComprobanteRecibido(comprobanteid)

            m_ComprobanteDAO = New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}

            m_ComprobanteDAO.UpdateStatusIni(ComprobanteInfo)

        Catch ex As Exception

        End Try

        Return True

    End Function


End Class
End Namespace
