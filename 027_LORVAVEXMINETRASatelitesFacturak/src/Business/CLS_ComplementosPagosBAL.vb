' Implements the business layer for CFDI payment complements (type P comprobantes). It builds type
' P comprobantes, signs them, stamps them through the configured provider and saves them under one
' SQL transaction. Most data methods pass straight through to one CLS_ComplementosPagosDAL, which
' owns the connection string that every call of the instance uses. CreateOperacionPago builds the
' operation and ConvertPagotoCFDPago builds the CFDLib pago list, and these are the two inputs
' CreateCfdWithLorvavexLibrary2 takes; that method in turn relies on Convert2Comprobante33 and on
' the shared gGeneralConfig, which it loads on first use. GetListPagosFromXML goes the other way,
' reading Pago nodes out of XML into application entities. Each GetBookStructureN pairs BookNameN
' with GetTemplateFieldsN, whose field names come from the matching FieldNameN holder.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Reflection
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports CFDLib.Utility
Imports System.Windows.Forms

Namespace Business
    ''' <summary>
    ''' Instance state is limited to the DAL, the two public string settings and the FieldNames
    ''' holders, so separate instances do not affect each other except through the shared
    ''' gGeneralConfig that the stamping path reads and fills.
    ''' </summary>
    Public Class CLS_ComplementosPagosBAL
        ''' <summary>
        ''' Public and writable, so a caller can replace the DAL after construction. Every
        ''' pass-through method and the ConnectionString property then work on the replacement, and
        ''' the connection string set on the old object is no longer seen.
        ''' </summary>
        Public _ComplementoPagosDAL As CLS_ComplementosPagosDAL
        ''' <summary>
        ''' All six templates carry this version.
        ''' </summary>
        Public _Version As String = PROCNASA.Constantes.VERSION_TABLES

        ''' <summary>
        ''' Public and writable. Every GetBookStructureN reads it through the Modulo property into
        ''' BookInfo.ModuleName, so changing it before those calls moves all six books to another
        ''' module at once.
        ''' </summary>
        Public _Modulo As String = MODULENAMES.FACTURAS

        'Agregar con Comas '_'Nombres de Libros Basics -----------Anterior
        Public Const _BookName As String = "ComplementosPagos"
        'Agregar Libros Adicionales -----------Anterior
        'Nuevos Libros
        Public Const _BookName2 As String = "ComplementosPagosPago"
        ''' <summary>
        ''' Each BookNameN names both the book and the template that GetBookStructureN builds.
        ''' Renaming one changes which book is registered.
        ''' </summary>
        Public Const _BookName3 As String = "ComplementosPagosDoctoRelacionado"
        Public Const _BookName4 As String = "ComplementosPagosImpuestos"
        Public Const _BookName5 As String = "ComplementosPagosRetencion"
        Public Const _BookName6 As String = "ComplementosPagosTraslado"
        'Agregar Templates

        Public Sub New()
            ' Each instance owns its own DAL. ConnectionString must be set after construction and
            ' before any data call.
            _ComplementoPagosDAL = New CLS_ComplementosPagosDAL
        End Sub
        ''' <summary>
        ''' Declared without a type, so callers receive Object.
        ''' </summary>
        Public Overridable ReadOnly Property ComplementoPagosDAL()
            Get
                ' Returns the live DAL object rather than a copy of its settings, so a caller that
                ' changes its connection string through this property also changes it for every
                ' method of this instance.
                Return _ComplementoPagosDAL
            End Get
        End Property

        ''' <summary>
        ''' The BookName properties are Overridable, and GetBookStructureN reads these properties
        ''' rather than the constants. A subclass that overrides one therefore changes both the
        ''' registered book name and the template description, while the constants keep their
        ''' values.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return _BookName
            End Get
        End Property

        Public Overridable ReadOnly Property BookName2() As String
            Get
                Return _BookName2
            End Get
        End Property
        Public Overridable ReadOnly Property BookName3() As String
            Get
                Return _BookName3
            End Get
        End Property
        Public Overridable ReadOnly Property BookName4() As String
            Get
                Return _BookName4
            End Get
        End Property
        Public Overridable ReadOnly Property BookName5() As String
            Get
                Return _BookName5
            End Get
        End Property
        Public Overridable ReadOnly Property BookName6() As String
            Get
                Return _BookName6
            End Get
        End Property
        Public Overridable ReadOnly Property BookName7() As String
            Get
                ' Unlike BookName to BookName6, this value is not declared in this class; it is
                ' read through the type name of a DAL class of the same name in another namespace.
                ' No GetBookStructure method here builds a book for it.
                Return Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_ComplementosPagosDAL.m_BookName7
            End Get
        End Property
        'Agregar Library 
        Private _fieldName = New CLS_ComplementosPagosInfo.FieldNames
        ''' <summary>
        ''' Declared without As, these fields hold Object. The typed FieldName properties convert
        ''' them on return.
        ''' </summary>
        Private _fieldName2 = New CLS_Pago.FieldNames
        Private _fieldName3 = New CLS_DoctoRelacionado.FieldNames
        Private _fieldName4 = New CLS_Impuestos.FieldNames
        Private _fieldName5 = New CLS_Retencion.FieldNames
        Private _fieldName6 = New CLS_Traslado.FieldNames

        ''' <summary>
        ''' Each FieldName property returns the same holder object on every call, and the
        ''' GetTemplateFieldsN methods read their field names only through these Overridable
        ''' properties, so a subclass can redirect a whole template to other names.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName() As CLS_ComplementosPagosInfo.FieldNames
            Get
                Return _fieldName
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName2() As CLS_Pago.FieldNames
            Get
                Return _fieldName2
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName3() As CLS_DoctoRelacionado.FieldNames
            Get
                Return _fieldName3
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName4() As CLS_Impuestos.FieldNames
            Get
                Return _fieldName4
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName5() As CLS_Retencion.FieldNames
            Get
                Return _fieldName5
            End Get
        End Property
        Public Overridable ReadOnly Property FieldName6() As CLS_Traslado.FieldNames
            Get
                Return _fieldName6
            End Get
        End Property
        ''' <summary>
        ''' FieldName7 is an auto-implemented read-only property whose As New initializer creates
        ''' its own CLS_PagosTotales.FieldNames when the object is built. None of the template
        ''' builders in this class read it.
        ''' </summary>
        Public Overridable ReadOnly Property FieldName7() As New CLS_PagosTotales.FieldNames

        Public Overridable ReadOnly Property Modulo() As String
            Get
                Return _Modulo
            End Get
        End Property

        ''' <summary>
        ''' Thin pass-throughs to the DAL; this layer adds no checks of its own.
        ''' </summary>
        Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)
            Return _ComplementoPagosDAL.GetComplementoByRFC(RFC, Generated)
        End Function

        ''' <summary>
        ''' Forwards to GetComplementoPagoByOperationID, which has a slightly different name,
        ''' handing over the UUID together with a connection string supplied by the caller rather
        ''' than the ConnectionString of this instance.
        ''' </summary>
        Public Function GetCompPagoByOperationID(ByVal UUID As String, ByVal GuadataConnectionString As String) As Boolean
            Return _ComplementoPagosDAL.GetComplementoPagoByOperationID(UUID, GuadataConnectionString)
        End Function

        Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
            Return _ComplementoPagosDAL.GetDocumentsByUUID(UUID)
        End Function

        Public Function GetComprobantesByUUID(ByVal UUID As String, Optional ByVal GuardataConnetion As String = "") As DataTable

            Return _ComplementoPagosDAL.GetComprobantesByUUID(UUID, GuardataConnetion)
        End Function

        ''' <summary>
        ''' The three arguments match the Pago key returned by Insert2 and the ComprobanteId and
        ''' ComprobanteBookId fields that InsPagoInmediato fills when it inserts a Pago.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer) As Integer
            Return _ComplementoPagosDAL.UpdatePagoGen(PagoId, ComprobanteId, ComprobanteBookId)
        End Function

        ''' <summary>
        ''' This variant needs both the book id and the operation id and returns one header object.
        ''' The numbered variants 2 to 6 below take only an operation id and return one list for
        ''' each child table: pagos, related documents, tax groups, retentions and transfers.
        ''' </summary>
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_ComplementosPagosInfo
            Return _ComplementoPagosDAL.GetComplementoByOperationId(OperationBookId, OperationId)
        End Function
        Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of CLS_Pago)
            Return _ComplementoPagosDAL.GetComplementoByOperationId2(OperationId)
        End Function
        Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_DoctoRelacionado)
            Return _ComplementoPagosDAL.GetComplementoByOperationId3(OperationId)
        End Function
        Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_Impuestos)
            Return _ComplementoPagosDAL.GetComplementoByOperationId4(OperationId)
        End Function
        Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As List(Of CLS_Retencion)
            Return _ComplementoPagosDAL.GetComplementoByOperationId5(OperationId)
        End Function
        Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As List(Of CLS_Traslado)
            Return _ComplementoPagosDAL.GetComplementoByOperationId6(OperationId)
        End Function

        Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As CLS_Pago
            Return _ComplementoPagosDAL.GetComplementoByNumDoc(NumDoc)
        End Function

        'Methods Insert, Update, Delete
        Public Function Insert(ByVal RecepcionPagos As CLS_ComplementosPagosInfo) As Integer
            ' Without a connection argument the DAL uses the connection string set on it through
            ' this class's ConnectionString property.
            Return _ComplementoPagosDAL.Insert(RecepcionPagos)
        End Function

        ''' <summary>
        ''' Overloads that take ConexionDataBase hand that string to the DAL instead of relying on
        ''' ConnectionString.
        ''' </summary>
        Public Function Insert(ByVal RecepcionPagos As CLS_ComplementosPagosInfo, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Insert(RecepcionPagos, ConexionDataBase)
        End Function

        Public Function Update(ByVal RecepcionPagos As CLS_ComplementosPagosInfo) As Integer
            Return _ComplementoPagosDAL.Update(RecepcionPagos)
        End Function

        Public Function Update(ByVal RecepcionPagos As CLS_ComplementosPagosInfo, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Update(RecepcionPagos, ConexionDataBase)
        End Function

        ''' <summary>
        ''' Is_eFact_ReceivedCFD defaults to False and is handed to the DAL unchanged.
        ''' </summary>
        Public Function Insert2(ByVal Pago As CLS_Pago, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Return _ComplementoPagosDAL.Insert2(Pago, Is_eFact_ReceivedCFD)
        End Function
        ''' <summary>
        ''' With an explicit ConexionDataBase the Is_eFact_ReceivedCFD flag is not passed at all, so
        ''' callers choose either a connection or the flag, never both.
        ''' </summary>
        Public Function Insert2(ByVal Pago As CLS_Pago, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Insert2(Pago, ConexionDataBase)
        End Function
        Public Function Update2(ByVal Pago As CLS_Pago) As Integer
            Return _ComplementoPagosDAL.Update2(Pago)
        End Function
        Public Function Update2(ByVal Pago As CLS_Pago, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Update2(Pago, ConexionDataBase)
        End Function

        ''' <summary>
        ''' Insert3 to Insert6 and Update3 to Update6 repeat the Insert2/Update2 overload pattern
        ''' for related documents, tax groups, retentions and transfers, each handing its entity
        ''' unchanged to the DAL method of the same name.
        ''' </summary>
        Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Return _ComplementoPagosDAL.Insert3(Doc, Is_eFact_ReceivedCFD)
        End Function
        Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Insert3(Doc, ConexionDataBase)
        End Function
        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado) As Integer
            Return _ComplementoPagosDAL.Update3(Doc)
        End Function
        Public Function Update3(ByVal Doc As CLS_DoctoRelacionado, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Update3(Doc, ConexionDataBase)
        End Function

        Public Function Insert4(ByVal Impuestos As CLS_Impuestos, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Return _ComplementoPagosDAL.Insert4(Impuestos, Is_eFact_ReceivedCFD)
        End Function
        Public Function Insert4(ByVal Impuestos As CLS_Impuestos, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Insert4(Impuestos, ConexionDataBase)
        End Function
        Public Function Update4(ByVal Impuestos As CLS_Impuestos) As Integer
            Return _ComplementoPagosDAL.Update4(Impuestos)
        End Function
        Public Function Update4(ByVal Impuestos As CLS_Impuestos, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Update4(Impuestos, ConexionDataBase)
        End Function

        Public Function Insert5(ByVal Retencion As CLS_Retencion, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Return _ComplementoPagosDAL.Insert5(Retencion, Is_eFact_ReceivedCFD)
        End Function
        Public Function Insert5(ByVal Retencion As CLS_Retencion, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Insert5(Retencion, ConexionDataBase)
        End Function
        Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer
            Return _ComplementoPagosDAL.Update5(Retencion)
        End Function
        Public Function Update5(ByVal Retencion As CLS_Retencion, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Update5(Retencion, ConexionDataBase)
        End Function

        Public Function Insert6(ByVal Traslado As CLS_Traslado, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Return _ComplementoPagosDAL.Insert6(Traslado, Is_eFact_ReceivedCFD)
        End Function
        Public Function Insert6(ByVal Traslado As CLS_Traslado, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Insert6(Traslado, ConexionDataBase)
        End Function
        Public Function Update6(ByVal Traslado As CLS_Traslado) As Integer
            Return _ComplementoPagosDAL.Update6(Traslado)
        End Function
        Public Function Update6(ByVal Traslado As CLS_Traslado, ByVal ConexionDataBase As String) As Integer
            Return _ComplementoPagosDAL.Update6(Traslado, ConexionDataBase)
        End Function

        ''' <summary>
        ''' Records a payment for an operation settled in a single payment. It inserts one Pago for
        ''' the whole TotalImporte and one related document for the operation's UUID. Returns the id
        ''' from Insert2.
        ''' </summary>
        Public Function InsPagoInmediato(ByVal Operation As CLS_OperacionInfo) As Integer
            ' Both entities are built locally and written separately. The related document cannot
            ' be completed until the Pago insert has returned its id.
            Dim Pago As New CLS_Pago
            Dim DoctoRelacionado As New CLS_DoctoRelacionado
            Dim PagoId As Integer = 0

            ' The payment date is the operation's FechaFactura, not the time of insertion, so a
            ' payment recorded later still carries the invoice date.
            Pago.FechaPago = Operation.FechaFactura
            Pago.FormaDePagoP = Operation.FormaPago
            Pago.MonedaP = Operation.Moneda
            ' Paridad is used both for TipoCambioP here and for TipoCambioDR below, so the pago
            ' and its single document always carry the same exchange rate and currency.
            Pago.TipoCambioP = Operation.Paridad
            Pago.Monto = Operation.TotalImporte
            ' New pagos start with IsGenerated at 0. The pago template declares that field hidden
            ' and read-only, so only code sets it.
            Pago.IsGenerated = 0

            ' Receptor must be non-Nothing. Otherwise this line throws before either insert has
            ' run, and nothing is written.
            Pago.RFC = Operation.Receptor.Rfc
            ' CfdId and CfdBookId tie the pago to the operation's own comprobante record. They are
            ' the same two fields UpdatePagoGen takes.
            Pago.ComprobanteId = Operation.CfdId
            Pago.ComprobanteBookId = Operation.CfdBookId
            ' The Pago is inserted first because its returned id becomes the related document's
            ' OperacionId.
            PagoId = Insert2(Pago)

            DoctoRelacionado.OperacionId = PagoId
            ' The related document is identified by the operation's UUID, and its serie and folio
            ' are copied from the operation's folio data.
            DoctoRelacionado.IdDocumento = Operation.UUID
            DoctoRelacionado.Serie = Operation.FolioSerie
            DoctoRelacionado.Folio = Operation.FolioNumber
            DoctoRelacionado.MonedaDR = Operation.Moneda
            DoctoRelacionado.TipoCambioDR = Operation.Paridad
            DoctoRelacionado.MetodoDePagoDR = Operation.MetodoPago
            DoctoRelacionado.ImpSaldoAnt = Operation.TotalImporte
            DoctoRelacionado.ImpPagado = Operation.TotalImporte
            ' The whole amount is settled at once. With TotalImporte 1160, ImpSaldoAnt and
            ' ImpPagado are both 1160 and ImpSaldoInsoluto is 0. NumParcialidad is not set.
            DoctoRelacionado.ImpSaldoInsoluto = 0
            ' The return value of Insert3 is not checked. If Insert3 throws, the Pago written by
            ' Insert2 remains, because both calls go through the DAL separately.
            Insert3(DoctoRelacionado)
            ' Returns the Pago id, not the related document id. Callers that need the document
            ' must look it up through the pago.
            Return PagoId
        End Function

        ''' <summary>
        ''' Builds, signs and (unless Timbrar is False) stamps a payment CFDI for OperacionInfo, carrying
        ''' the given Pagos as its RecepcionPagos complement, then saves it as a comprobante. Several steps share one
        ''' SqlCommandWithTransaction: the serie lookup, the folio-control read, the invoice-control
        ''' row and the final commit. On success the saved CLS_ComprobanteInfo is returned. On any
        ''' failure the error is written to the Bitacora and rethrown as a plain Exception whose
        ''' message holds the original message and stack trace.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Pagos As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago), Optional ByVal Timbrar As Boolean = True) As CLS_ComprobanteInfo
            ' Stays Nothing until a stamped or signed result exists. The method then either
            ' returns it filled or throws, so callers never receive Nothing.
            Dim CfdRecord As CLS_ComprobanteInfo = Nothing
            Dim eConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
            Dim TempPath As String
            Dim CertificateBAL As CLS_CertificadoBAL
            Dim esProduccion As Boolean
            Dim GenerarComprobante As Boolean = True

            ' Declared outside the outer Try so both handlers can reach it. If a failure happens
            ' before the command is created, it is still Nothing and the handlers skip the
            ' rollback.
            Dim SQLCmdWT As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
            Try
                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                ComprobanteBAL.ConnectionString = ConnectionString
                Dim ComprobanteBalTran As Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL
                Dim CfdInfoTran As CFDLib.Entities.CertificadoEntity
                Dim FoliosTran As CFDLib.Entities.FoliosEntity
                Dim ConfigurationPacInfo As EntityObjects.CLS_ConfiguracionPacInfo

                Dim OperacionBal As New CLS_OperacionBAL
                ' This overwrites InvoiceDate on the caller's operation object. The saved
                ' comprobante record later takes its InvoiceDate from the comprobante Fecha
                ' instead.
                OperacionInfo.InvoiceDate = OperacionInfo.FechaFactura  'Guardar fecha de servidor
                ' eConfig supplies the proxy settings for the stamping call and is also passed to
                ' the certificate-expiration and folio-count notifications.
                eConfig = (New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration).GetConfig()
                ' gGeneralConfig is shared and loaded only once. Everything below reads
                ' CFDVersion, PSECFDI, the decimals and the credentials from it, so it must be in
                ' place before the first of those reads.
                If gGeneralConfig Is Nothing Then
                    ' The configuration is loaded with this instance's ConnectionString only when
                    ' no other code has loaded it yet. Later calls reuse the cached object even if
                    ' the connection string differs.
                    gGeneralConfig = (New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}).LoadGeneralConfiguracion
                End If

                'Obtener Informacion de la Empresa             
                Dim EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}).GetCompaniaInfo()
                ' The company record is required because Convert2Comprobante33 takes the emisor
                ' RFC and name from it.
                If EmisorInfo Is Nothing Then
                    ' Thrown before the transaction exists, so the outer handler only logs it and
                    ' rethrows it wrapped.
                    Throw New Exception("No se ha configurado la informacion de la empresa en catalogos")
                End If

                ' The application folder serves as the temp path both for the certificate restore
                ' and for GeneraFacturaEx.
                TempPath = Application.StartupPath
                ' esProduccion is always True here, so the invoice-control insert and
                ' SetAsProcessed always run.
                esProduccion = True

                ' The certificate BAL needs both ConnectionString and TempPath before
                ' GetCertificadoActivo and RestoreCertificadoFileFromDb run.
                CertificateBAL = New CLS_CertificadoBAL
                CertificateBAL.ConnectionString = ConnectionString
                CertificateBAL.TempPath = TempPath
                ' The certificate is chosen for the operation's FechaFactura, not for the current
                ' time, while the CFDI itself is dated at Now by Convert2Comprobante33.
                Dim CertificadoInfo As Facturak.CLS_CertificadoInfo = CertificateBAL.GetCertificadoActivo(OperacionInfo.FechaFactura)

                ' Like the company check, this throws before any transaction is opened, so there
                ' is nothing to roll back.
                If CertificadoInfo Is Nothing Then
                    Throw New Exception("No existe un certificado activo en el catalogo de certificados")
                End If

                ' The key file must be restored before signing, because keyFileDecoded below reads
                ' ResultKeyFile from this same object.
                CertificadoInfo.ResultKeyFile = CertificateBAL.RestoreCertificadoFileFromDb(CertificadoInfo)
                'Validar ValidTo de Certificado  Asignar DiasExpiracion y Validar si es un Vencimiento Proximo, de ser asi pasar el nivel cuando el vencimiento ya esta muy proximo
                CertificateBAL.NotifyCertificateExpiration(CertificadoInfo, eConfig)

                Dim SerieInfo As CLS_SerieInfo


                ' From here on the serie lookup, the folio-control read and the invoice-control
                ' insert use this transaction. It is committed only after the comprobante has been
                ' saved.
                SQLCmdWT = New PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)

                Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
                ' The serie is looked up by the operation's serie and folio through SQLCmdWT, so
                ' the lookup takes part in the same transaction as the later insert and commit.
                SerieInfo = SerieBAL.GetSerieFolio(OperacionInfo.FolioSerie, OperacionInfo.FolioNumber, SQLCmdWT, False)

                ' This throw and every other failure up to the inner Try go straight to the outer
                ' handler, which rolls back SQLCmdWT because it now exists.
                If SerieInfo Is Nothing Then
                    Throw New Exception(String.Format("No se encuentra capturada la serie {0}", OperacionInfo.FolioSerie))
                End If

                Dim FolioControlInfo As CLS_FoliosControlInfo
                Dim FoliosControlBAL As New CLS_FoliosControlBAL
                Dim NumeroFolio As Integer
                FolioControlInfo = New CLS_FoliosControlInfo
                ' For any other CFDVersion, FolioControlInfo stays the empty object created just
                ' above, and no purchased-folio check runs.
                If gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFD33 Then
                    FolioControlInfo = FoliosControlBAL.GetFoliosControl(SQLCmdWT)
                    ' The check passes as long as consumed folios do not exceed purchased ones.
                    ' With 100 bought, 100 consumed still passes and 101 throws. It only runs for
                    ' CFD33.
                    If Not FolioControlInfo.FolioConsumidos <= FolioControlInfo.FoliosComprados Then
                        Throw New Exception($"La serie {OperacionInfo.FolioSerie} no cuenta con folios disponibles")
                    End If
                End If
                ' A positive FolioNumber on the operation wins, and zero or a negative value falls
                ' back to the serie's NextFolio. CreateOperacionPago fills FolioNumber from
                ' NextFolio, so for those operations the folio is fixed when the operation is
                ' built, not here.
                If OperacionInfo.FolioNumber > 0 Then
                    NumeroFolio = OperacionInfo.FolioNumber
                Else
                    NumeroFolio = SerieInfo.NextFolio
                End If


                ' The same object is kept so that SetAsProcessed, after the save, works on the
                ' serie, folio and RFC that this insert reserved.
                ComprobanteBalTran = New Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL With {.ConnectionString = ConnectionString}
                If esProduccion Then
                    ' Reserves the serie, folio and RFC row inside the transaction. SetAsProcessed
                    ' marks the same row after the comprobante is saved.
                    ComprobanteBalTran.Insert(SerieInfo.Serie, NumeroFolio, SerieInfo.Rfc, SQLCmdWT)
                End If

                ' NoDecimalesCFD is converted with CInt, so it must hold a whole number.
                Dim ConfiguracionCFDI As New CFDLib.Entities.ConfiguracionEntity With {
                    .CantidadDecimalesEnCFD = CInt(gGeneralConfig.NoDecimalesCFD),
                    .HideExchangeRate = gGeneralConfig.HideExchangeRateXML,
                    .SellarComprobante = True,
                    .IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion,
                                 PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador),
                                 PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador))
                }
                ' Proxy settings come from the client configuration, while the stamping
                ' credentials depend on CFDIEnProduccion.
                With ConfiguracionCFDI
                    ' In production each Konesh value is decoded from the matching gGeneralConfig
                    ' setting. In test mode it is decrypted from a fixed value in the code. All
                    ' four follow the same CFDIEnProduccion flag, so they switch together.
                    .Konesh_token = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_token), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_KONESH_TEST_TOKEN>"))
                    .Konesh_cuenta = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_KONESH_TEST_ACCOUNT>"))
                    .Konesh_usuario = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_KONESH_TEST_USER>"))
                    .Konesh_password = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_password), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_KONESH_TEST_PASSWORD>"))
                    ' The proxy settings are copied in both modes and come only from the client
                    ' configuration, not from gGeneralConfig.
                    .IsProxy = eConfig.IsProxy
                    .ProxyServer = eConfig.ProxyServer
                    .ProxyPort = eConfig.ProxyPort
                    .ProxyUser = eConfig.ProxyLogin
                    .ProxyPassword = eConfig.ProxyPass
                    ' The PAC user and password are read only in production and only for the SF
                    ' provider. If that provider has no configuration row, the call fails before
                    ' anything is signed. In test mode UsuarioPAC and PasswordPAC stay unset.
                    If gGeneralConfig.CFDIEnProduccion Then ' Obtiene las credenciales del PAC, solo para Produccion
                        If gGeneralConfig.PSECFDI = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SF Then
                            Dim ConfiguracionPacBal As New CLS_ConfiguracionPacBAL
                            ConfigurationPacInfo = ConfiguracionPacBal.GetConfiguracionPAC
                            If ConfigurationPacInfo IsNot Nothing Then
                                .UsuarioPAC = ConfigurationPacInfo.Usuario
                                .PasswordPAC = ConfigurationPacInfo.Password
                            Else
                                Throw New Exception("No se encuentra Registro de configuracion para el PAC")
                            End If
                        End If

                    End If
                End With
                ' Only the certificate metadata and its Data are copied into the library entity.
                ' The private key travels separately as keyFileDecoded.
                Dim CfdiCert As New CFDLib.Entities.CertificadoEntity
                CfdiCert.Active = CertificadoInfo.Active
                CfdiCert.Data = CertificadoInfo.Data
                CfdiCert.SerialNumber = CertificadoInfo.SerialNumber
                CfdiCert.ValidFrom = CertificadoInfo.ValidFrom
                CfdiCert.ValidTo = CertificadoInfo.ValidTo
                CfdiCert.PrivateKeyLength = CertificadoInfo.PrivateKeyLength
                ' FoliosTran and folio are the same object; the folio data below is set through
                ' FoliosTran.
                Dim folio As New CFDLib.Entities.FoliosEntity
                FoliosTran = folio
                With FoliosTran
                    .ApprovalNumber = SerieInfo.ApprovalNumber
                    .ApprovalYear = SerieInfo.ApprovalYear
                    .FirstFolio = SerieInfo.FirstFolio
                    .LastFolio = SerieInfo.LastFolio
                    ' NextFolio carries the folio actually issued, which may be the operation's
                    ' own positive FolioNumber rather than the serie's stored next value.
                    .NextFolio = NumeroFolio
                    .Rfc = SerieInfo.Rfc
                    .SerialKey = SerieInfo.SerialKey
                    .Serie = SerieInfo.Serie
                    ' A folio equal to LastFolio is still accepted and one past it throws. With
                    ' FirstFolio 1 and LastFolio 500, folio 500 is issued and 501 fails. This
                    ' check runs after the invoice-control insert, inside the same transaction.
                    If .NextFolio > .LastFolio Then
                        Throw New Exception($"Se han agotado los folios de la serie {SerieInfo.Serie}")
                    End If
                End With
                Dim ComprobanteFiscal As New CFDLib.Entities.Cfd33.Comprobante
                ' The converted comprobante replaces the empty one created on the line above.
                ComprobanteFiscal = Convert2Comprobante33(OperacionInfo, EmisorInfo)

                ' Complemento is created only when the conversion did not supply one.
                ' RecepcionPagos is always replaced, so each call carries exactly the Pagos passed
                ' in.
                If ComprobanteFiscal.Complemento Is Nothing Then
                    ComprobanteFiscal.Complemento = New CFDLib.Entities.Cfd33.Complemento
                End If
                ComprobanteFiscal.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos
                ' Keep this in step with the DefaultValue "1.0" of the Version field in
                ' GetTemplateFields.
                ComprobanteFiscal.Complemento.RecepcionPagos.Version = "1.0"
                ' The list is attached by reference, so the caller's list and the complement are
                ' the same object.
                ComprobanteFiscal.Complemento.RecepcionPagos.Pagos = Pagos


                If gGeneralConfig.CFDVersion = 1 OrElse gGeneralConfig.CFDVersion = 3 Then 'Valida la Codificacion para los proveedores EDICOM Y ECODEX
                    If gGeneralConfig.CFDIEnProduccion Then

                    End If
                End If
                ' First holds the signed CFDI from GeneraFacturaEx, then, when stamping runs, the
                ' result returned by the chosen provider. The record is built from whichever value
                ' it holds last.
                Dim ResultadoCFDI As CFDLib.Entities.CfdEntity
                ' Failures from this point on roll back SQLCmdWT before being rethrown to the
                ' outer handler.
                Try

                    ' The key restored into ResultKeyFile before the transaction opened is handed
                    ' to GeneraFacturaEx as a string.
                    Dim keyFileDecoded As String = CertificadoInfo.ResultKeyFile
                    ' The output path is TempPath itself, the application folder, formatted as a
                    ' string.
                    Dim xmlPath As String = String.Format("{0}", TempPath)
                    ResultadoCFDI = Nothing

                    ' Only CFD33 is generated. For any other CFDVersion, ResultadoCFDI stays
                    ' Nothing and the next line throws, which rolls the transaction back.
                    Select Case gGeneralConfig.CFDVersion
                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFD33
                            ' Signing uses the certificate entity, the folio data with the issued
                            ' folio, the converted comprobante and the configuration built above,
                            ' in which SellarComprobante is True.
                            ResultadoCFDI = (New CFDLib.CFD33).GeneraFacturaEx(CfdiCert, FoliosTran, ComprobanteFiscal, keyFileDecoded, xmlPath, ConfiguracionCFDI, gGeneralConfig.CFDIEnProduccion)

                    End Select

                    ' The stamping call receives the same Fecha that was written into the
                    ' comprobante.
                    ResultadoCFDI.Fecha = ComprobanteFiscal.Fecha

                    ' The stamping provider is picked from PSECFDI. Each call receives
                    ' CFDIEnProduccion And SendCFDIToMinetra, so that flag is True only when both
                    ' settings are. Providers that have no case here, including ePlanning and
                    ' FacturacionModerna, reach Case Else and throw.
                    If Timbrar AndAlso gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFD33 Then
                        ' Stamping uses a second CFD33 instance, and each provider receives the
                        ' signed result and returns its replacement. With Timbrar False this block
                        ' is skipped and the signed, unstamped result is saved.
                        With New CFDLib.CFD33
                            Select Case gGeneralConfig.PSECFDI
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Edicom
                                    ' Each provider method is called with the same arguments: the
                                    ' comprobante, the signed result, the configuration, the
                                    ' gGeneralConfig user and password, the combined flag, and the
                                    ' license and project codes from the global configuration.
                                    ResultadoCFDI = .CertifyInvoiceWithEdicom(ComprobanteFiscal, ResultadoCFDI, ConfiguracionCFDI, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Ecodex
                                    ResultadoCFDI = .CertifyInvoiceWithEcodexEx(ComprobanteFiscal, ResultadoCFDI, ConfiguracionCFDI, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Konesh
                                    ResultadoCFDI = .CertifyInvoiceWithKonesh(ComprobanteFiscal, ResultadoCFDI, ConfiguracionCFDI, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SF
                                    ResultadoCFDI = .CertifyInvoiceWithSolucionFactible(ComprobanteFiscal, ResultadoCFDI, ConfiguracionCFDI, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.EcomercioDigital
                                    ResultadoCFDI = .CertifyInvoiceWithComercioDigitalHTML(ComprobanteFiscal, ResultadoCFDI, ConfiguracionCFDI, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                                    ResultadoCFDI = .CertifyInvoiceWithInvoiceOne(ComprobanteFiscal, ResultadoCFDI, ConfiguracionCFDI, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                                Case Else
#Disable Warning BC40000 ' El tipo o miembro están obsoletos.
                                    ' Raised inside the inner Try, so the transaction is rolled
                                    ' back before the outer handler logs and wraps the message.
                                    Throw New Exception("PSE no soportado. CLS_GeneralConfigInfo.ePSECFDI = " & gGeneralConfig.PSECFDI)
#Enable Warning BC40000 ' El tipo o miembro están obsoletos.
                            End Select
                        End With
                    End If

                    ' A Nothing result is treated as a failure and rolled back.
                    If ResultadoCFDI IsNot Nothing Then
                        ' The record is assembled from three sources: the library result for seal,
                        ' certificate, folio and XML data; the converted comprobante for date and
                        ' parties; and the operation and serie for totals and ids.
                        CfdRecord = New CLS_ComprobanteInfo
                        CfdRecord.CertificateSerialNumber = ResultadoCFDI.NoCertificado
                        ' Trim is called on CFDXML, so a result without XML text throws here, and
                        ' the inner handler rolls the transaction back.
                        CfdRecord.CFDXML = ResultadoCFDI.CFDXML.Trim
                        CfdRecord.DigitalSeal = ResultadoCFDI.Sello
                        CfdRecord.FolioApprovalNumber = ResultadoCFDI.ApprovalNumber
                        CfdRecord.FolioApprovalYear = ResultadoCFDI.ApprovalYear
                        CfdRecord.FolioSeries = ResultadoCFDI.Serie
                        CfdRecord.FolioNumber = ResultadoCFDI.Folio
                        CfdRecord.OriginalString = ResultadoCFDI.CadenaOriginal
                        CfdRecord.Version = ResultadoCFDI.Version
                        ' InvoiceDate is the comprobante's Fecha in whole seconds at conversion
                        ' time, not OperacionInfo.FechaFactura.
                        CfdRecord.InvoiceDate = ComprobanteFiscal.Fecha
                        CfdRecord.ReceptorRfc = ComprobanteFiscal.Receptor.Rfc
                        CfdRecord.ReceptorName = ComprobanteFiscal.Receptor.Nombre
                        CfdRecord.EmisorRFC = ComprobanteFiscal.Emisor.Rfc

                        CfdRecord.EmisorName = ComprobanteFiscal.Emisor.Nombre
                        CfdRecord.Email = OperacionInfo.Receptor.Email
                        ' SubTotal, Iva and Total are copied from the operation rather than from
                        ' the XML. For operations built by CreateOperacionPago, SubTotal and Total
                        ' are 0.
                        CfdRecord.SubTotal = OperacionInfo.Subtotal
                        CfdRecord.Iva = OperacionInfo.TotalIva
                        CfdRecord.Total = OperacionInfo.TotalImporte
                        CfdRecord.IsCancelled = False
                        CfdRecord.IsSent = False
                        ' OperationType is read from TipoComprobante.Id, so TipoComprobante must
                        ' be non-Nothing. CreateOperacionPago creates it but sets only
                        ' TipoOperacion on it.
                        CfdRecord.OperationType = OperacionInfo.TipoComprobante.Id
                        ' The book and serie ids come from the serie record read inside the
                        ' transaction, not from the operation.
                        CfdRecord.OperationBookId = SerieInfo.BookId
                        CfdRecord.OperationId = OperacionInfo.Id
                        CfdRecord.SerieId = SerieInfo.Id
                        CfdRecord.Impresiones = OperacionInfo.Impresiones
                        CfdRecord.IsEspecial = OperacionInfo.IsEspecial
                        ' IsPaid is True only when CondicionesPago equals "CONTADO", ignoring
                        ' case. Any other value, including Nothing, gives False.
                        CfdRecord.IsPaid = (String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0)
                        CfdRecord.NumeroControl = OperacionInfo.NumeroControl
                        CfdRecord.NumeroOrden = OperacionInfo.NumeroOrden
                        CfdRecord.NumeroRemision = OperacionInfo.NumeroRemision
                        CfdRecord.Moneda = OperacionInfo.Moneda
                        CfdRecord.Paridad = OperacionInfo.Paridad
                        ' UUID and FechaTimbrado come from the stamp; an unstamped CFDI has neither.
                        If ResultadoCFDI.TimbreFiscalDigital IsNot Nothing Then
                            CfdRecord.UUID = ResultadoCFDI.TimbreFiscalDigital.UUID
                            CfdRecord.FechaTimbrado = ResultadoCFDI.TimbreFiscalDigital.FechaTimbrado
                        End If
                        ' For CFDVersion 1, 3 or 4, the provider is copied across the two enums by
                        ' name. For any other version, PSECFDI keeps the record's default.
                        If gGeneralConfig.CFDVersion = 1 Or gGeneralConfig.CFDVersion = 3 Or gGeneralConfig.CFDVersion = 4 Then 'Versiones con PSE
                            Select Case gGeneralConfig.PSECFDI
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Edicom
                                    CfdRecord.PSECFDI = CLS_ComprobanteInfo.ePSECFDI.Edicom
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Ecodex
                                    CfdRecord.PSECFDI = CLS_ComprobanteInfo.ePSECFDI.Ecodex
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Konesh
                                    CfdRecord.PSECFDI = CLS_ComprobanteInfo.ePSECFDI.Konesh
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SF
                                    CfdRecord.PSECFDI = CLS_ComprobanteInfo.ePSECFDI.SF
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.EcomercioDigital
                                    CfdRecord.PSECFDI = CLS_ComprobanteInfo.ePSECFDI.EcomercioDigital
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.ePlanning
                                    CfdRecord.PSECFDI = CLS_ComprobanteInfo.ePSECFDI.ePlanning
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FacturacionModerna
                                    CfdRecord.PSECFDI = CLS_ComprobanteInfo.ePSECFDI.FacturacionModerna
                                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                                    CfdRecord.PSECFDI = CLS_ComprobanteInfo.ePSECFDI.InvoiceOne
                            End Select
                        End If

                        ' GenerarComprobante is always True in this method, so on success the
                        ' save, commit and notification always run.
                        If GenerarComprobante Then

                            ' A Save result of zero or less counts as failure and rolls the
                            ' transaction back.
                            If (New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}).Save(CfdRecord, SQLCmdWT) <= 0 Then
                                Throw New Exception(String.Format("No se pudo insertar el comprobante serie {0}, folio {1} en la tabla de comprobantes", SerieInfo.Serie, NumeroFolio))
                            End If
                            If esProduccion Then
                                ' Runs after the save, so the invoice-control row is marked only
                                ' once the comprobante exists.
                                ComprobanteBalTran.SetAsProcessed(SerieInfo.Serie, NumeroFolio, SerieInfo.Rfc, SQLCmdWT)
                            End If

                            ' The commit comes after both the save and SetAsProcessed. The
                            ' folio-count notification follows it, so it is sent only for a folio
                            ' that was committed.
                            SQLCmdWT.CommitTransaction()
                            ' The command is disposed right after the commit. If
                            ' NotifyCantidadFolios then throws, the caller still receives an
                            ' exception even though the comprobante is already committed.
                            SQLCmdWT.Dispose()
                            SerieBAL.NotifyCantidadFolios(NumeroFolio, SerieInfo, eConfig)
                        End If
                        ' Reached only after a successful save, SetAsProcessed and commit, since
                        ' GenerarComprobante is True throughout this method.
                        Return CfdRecord
                    Else
                        Throw New Exception("No se genero el nodo CFD")
                    End If
                Catch ex As Exception
                    ' Rollback runs only when a transaction was opened. Errors raised while
                    ' rolling back or disposing are swallowed, so the original exception is the
                    ' one rethrown. SQLCmdWT is set to Nothing so the outer handler does not roll
                    ' back a second time.
                    If SQLCmdWT IsNot Nothing AndAlso SQLCmdWT.Transaction IsNot Nothing Then
                        Try
                            SQLCmdWT.RollBackTransaction()
                            SQLCmdWT.Dispose()
                            SQLCmdWT = Nothing
                        Catch
                        End Try
                    End If
                    ' Throw ex restarts the exception's stack trace at this line, so the
                    ' StackTrace text that the outer handler adds to its message begins here.
                    Throw ex
                End Try
            Catch ex As Exception
                ' For failures before the inner Try this is the only rollback. After a successful
                ' inner rollback SQLCmdWT is Nothing, so this branch is skipped.
                If SQLCmdWT IsNot Nothing AndAlso SQLCmdWT.Transaction IsNot Nothing Then
                    Try
                        SQLCmdWT.RollBackTransaction()
                        SQLCmdWT.Dispose()
                    Catch
                    End Try
                End If
                ' Logging failures are ignored so they never hide the original error. Callers
                ' receive a plain Exception that carries the message and stack trace as text.
                Dim Bitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                Try
                    ' Only the message is logged, with the fixed codes 1 and 12. The stack trace
                    ' appears only in the rethrown exception.
                    Bitacora.PushBitacora(1, 12, ex.Message)
                Catch
                End Try
                Throw New Exception(String.Format("{0}. StackTrace: {1}", ex.Message, ex.StackTrace))
            End Try
        End Function

        ''' <summary>
        ''' Maps an operation to a CFDI 3.3 comprobante of type "P". The result has a single concept
        ''' taken from Detalle(0) and no comprobante-level Impuestos. It requires gGeneralConfig to
        ''' be loaded, a non-empty Detalle, and ExpedidoEn.CodigoPostal and Receptor.Rfc to be set.
        ''' Any failure is printed to the console and rethrown as "No se pudo convertir a
        ''' comprobante fiscal" followed by the original message.
        ''' </summary>
        Public Function Convert2Comprobante33(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EmisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo) As CFDLib.Entities.Cfd33.Comprobante
            ' Assigned only after the whole mapping has succeeded. Any failure throws, so a partly
            ' built comprobante is never returned.
            Dim ComprobanteFiscal As CFDLib.Entities.Cfd33.Comprobante = Nothing
            Dim Hoy As DateTime
            Try
                ' A Nothing operation is reported through the same wrapped "No se pudo convertir"
                ' message as any other mapping failure.
                If OperacionInfo Is Nothing Then
                    Throw New Exception("No se Proporciono la Informacion de la Operacion")
                End If
                Dim ComprobanteFiscalTemp As New CFDLib.Entities.Cfd33.Comprobante
                With ComprobanteFiscalTemp
                    ' When CFDVersion is not CFD33, Version keeps whatever value a new Comprobante
                    ' starts with.
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFD33 Then 'Ya no es necesario pues siempre es 3.3
                        .Version = CFDLib.Entities.Cfd33.Comprobante.VersionCfdi33
                    End If
                    Hoy = Now()
                    ' Fractions of a second are dropped, so 10:15:42.873 local time becomes
                    ' 10:15:42.
                    .Fecha = New Date(Hoy.Year, Hoy.Month, Hoy.Day, Hoy.Hour, Hoy.Minute, Hoy.Second) 'Si se ocupa la fecha 
                    ' SubTotal, Moneda and Total are copied as they are, without being recomputed
                    ' from the Detalle lines.
                    .SubTotal = OperacionInfo.Subtotal
                    .Moneda = OperacionInfo.Moneda
                    .Total = OperacionInfo.TotalImporte
                    .TipoDeComprobante = "P"
                    .LugarExpedicion = OperacionInfo.ExpedidoEn.CodigoPostal.Trim

                    ' CfdiRelacionados is always created, even when there are no related UUIDs. In
                    ' that case TipoRelacion stays unset.
                    .CfdiRelacionados = New CFDLib.Entities.Cfd33.CfdiRelacionados
                    ' Related UUIDs are added only when both the relation type and the UUID list
                    ' are present.
                    If OperacionInfo.TipoRelacionCFDIRelacionado IsNot Nothing AndAlso OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                        ' TipoRelacion is trimmed. CreateOperacionPago sets it to "04" whenever it
                        ' receives a related UUID.
                        .CfdiRelacionados.TipoRelacion = OperacionInfo.TipoRelacionCFDIRelacionado.Trim
                        ' This repeats the Nothing test of the enclosing If, so it is always true
                        ' when reached.
                        If OperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                            Dim CfdiRelacionadosTemp As List(Of CFDLib.Entities.Cfd33.CfdiRelacionado) = New List(Of CFDLib.Entities.Cfd33.CfdiRelacionado)
                            Dim CfdiRelacionadosList As New List(Of String)
                            ' The UUID list is comma-separated and each entry is trimmed, so "A,
                            ' B" gives two nodes, "A" and "B". A trailing comma yields an extra
                            ' node with an empty UUID.
                            CfdiRelacionadosList = OperacionInfo.UUIDCFDIRelacionado.Split(",").ToList()
                            For Each CfdiRelacionadoTemp As String In CfdiRelacionadosList
                                CfdiRelacionadosTemp.Add(New CFDLib.Entities.Cfd33.CfdiRelacionado With {.UUID = CfdiRelacionadoTemp.Trim})
                            Next
                            .CfdiRelacionados.CfdiRelacionado = CfdiRelacionadosTemp
                        End If
                    End If

                    .Emisor = New CFDLib.Entities.Cfd33.Emisor
                    ' The emisor RFC is copied untrimmed from the company record. EmisorInfo must
                    ' be non-Nothing, which CreateCfdWithLorvavexLibrary2 checks before calling.
                    .Emisor.Rfc = EmisorInfo.Rfc
                    ' RegimenFiscal comes from the general configuration, not from EmisorInfo.
                    .Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.Trim()
                    ' The emisor name is taken untrimmed, unlike the receptor name.
                    If Not EmisorInfo.RazonSocial Is Nothing Then
                        .Emisor.Nombre = EmisorInfo.RazonSocial
                    End If

                    .Receptor = New CFDLib.Entities.Cfd33.Receptor
                    ' Receptor.Rfc is trimmed and must not be Nothing.
                    .Receptor.Rfc = OperacionInfo.Receptor.Rfc.Trim
                    If Not OperacionInfo.Receptor.RazonSocial Is Nothing Then
                        .Receptor.Nombre = OperacionInfo.Receptor.RazonSocial.Trim
                    End If
                    ' ResidenciaFiscal is set only when the operation has one, and is trimmed.
                    ' Left unset, the receptor keeps its default.
                    If OperacionInfo.ResidenciaFiscal IsNot Nothing Then
                        .Receptor.ResidenciaFiscal = OperacionInfo.ResidenciaFiscal.Trim
                    End If
                    If OperacionInfo.NumRegIdTrib IsNot Nothing Then
                        ' NumRegIdTrib is copied untrimmed.
                        .Receptor.NumRegIdTrib = OperacionInfo.NumRegIdTrib
                    End If
                    ' UsoCFDI is copied without checks. Operations from CreateOperacionPago always
                    ' carry P01 here.
                    .Receptor.UsoCFDI = OperacionInfo.UsoCFDI

                    ' The concept list is created fresh and receives exactly one concept below,
                    ' whatever the length of Detalle.
                    .Conceptos = New CFDLib.Entities.Cfd33.Conceptos
                    .Conceptos.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto)
                    ' A type P comprobante carries no Impuestos node; the taxes travel inside the
                    ' Pago nodes instead.
                    .Impuestos = Nothing
                    Dim Concepto As New CFDLib.Entities.Cfd33.Concepto
                    ' Only the first detail line is used and any further lines are ignored. An
                    ' empty Detalle throws, and the handler below wraps that error.
                    Concepto.ClaveProdServ = OperacionInfo.Detalle(0).ClaveProdServ
                    Concepto.Cantidad = OperacionInfo.Detalle(0).Cantidad
                    Concepto.ClaveUnidad = OperacionInfo.Detalle(0).ClaveUnidad
                    Concepto.Descripcion = OperacionInfo.Detalle(0).Descripcion
                    Concepto.ValorUnitario = OperacionInfo.Detalle(0).ValorUnitario
                    Concepto.Importe = OperacionInfo.Detalle(0).Importe
                    .Conceptos.Concepto.Add(Concepto)

                End With
                ComprobanteFiscal = ComprobanteFiscalTemp

            Catch ex As Exception
                Dim msg As String = String.Format("No se pudo convertir a comprobante fiscal. {0}", ex.Message)
                ' The message is written to the console and then rethrown as a new exception. The
                ' original exception is not attached as InnerException, so its stack trace is lost
                ' here.
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return ComprobanteFiscal
        End Function

        ''' <summary>
        ''' Copies application payment entities into CFDLib payment entities, keeping their order
        ''' and nesting: pago, related documents, tax groups, retentions and transfers. Every
        ''' Documentos, Impuestos, Retenciones and Traslados list on the input must be non-Nothing,
        ''' because For Each over Nothing throws. Empty lists produce empty lists. Fields such as
        ''' RFC, IsGenerated and the comprobante ids are not carried over.
        ''' </summary>
        Public Function ConvertPagotoCFDPago(ByVal PagoList As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago)) As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)
            ' The result is always a new list. Each input pago produces one new CFDLib pago at the
            ' same position, so the order of PagoList is kept.
            Dim CFDPagos As New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago)
            Dim CFDPago As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago
            Dim Pago As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago
            Dim CFDDR As CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado
            Dim DR As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado
            Dim GroupImp As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
            Dim ImpTrasl As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
            Dim Impuestos As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Impuestos
            Dim Trasl As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Traslado
            Dim Ret As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
            Dim Retencion As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Retencion

            ' A Nothing PagoList throws at once; an empty list returns an empty result.
            For Each Pago In PagoList
                CFDPago = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago
                ' The scalar fields are assigned one by one, without validation or defaults, so a
                ' Nothing or zero value on the input reaches the CFDI unchanged.
                CFDPago.FechaPago = Pago.FechaPago
                CFDPago.FormaDePagoP = Pago.FormaDePagoP
                CFDPago.MonedaP = Pago.MonedaP
                CFDPago.TipoCambioP = Pago.TipoCambioP
                CFDPago.Monto = Pago.Monto
                CFDPago.NumOperacion = Pago.NumOperacion
                CFDPago.RfcEmisorCtaOrd = Pago.RfcEmisorCtaOrd
                CFDPago.NomBancoOrdExt = Pago.NomBancoOrdExt
                CFDPago.CtaOrdenante = Pago.CtaOrdenante
                CFDPago.RfcEmisorCtaBen = Pago.RfcEmisorCtaBen
                CFDPago.CtaBeneficiario = Pago.CtaBeneficiario
                CFDPago.TipoCadPago = Pago.TipoCadPago
                CFDPago.CertPago = Pago.CertPago
                CFDPago.CadPago = Pago.CadPago
                CFDPago.SelloPago = Pago.SelloPago

                'Docto Relacionado
                CFDPago.Documentos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado)
                ' Related documents are copied in input order into a list created for this pago,
                ' so no two output pagos share a list.
                For Each DR In Pago.Documentos
                    CFDDR = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_DoctoRelacionado
                    CFDDR.IdDocumento = DR.IdDocumento
                    CFDDR.Serie = DR.Serie
                    CFDDR.Folio = DR.Folio
                    CFDDR.MonedaDR = DR.MonedaDR
                    CFDDR.TipoCambioDR = DR.TipoCambioDR
                    CFDDR.MetodoDePagoDR = DR.MetodoDePagoDR
                    CFDDR.NumParcialidad = DR.NumParcialidad
                    CFDDR.ImpSaldoAnt = DR.ImpSaldoAnt
                    CFDDR.ImpPagado = DR.ImpPagado
                    ' ImpSaldoInsoluto is copied as stored rather than computed as ImpSaldoAnt
                    ' minus ImpPagado. For a document from InsPagoInmediato with 1160 paid in
                    ' full, the stored 0 is what is copied.
                    CFDDR.ImpSaldoInsoluto = DR.ImpSaldoInsoluto
                    CFDPago.Documentos.Add(CFDDR)
                Next

                ' Each input tax group becomes one CFDLib tax group. The totals are copied, not
                ' recomputed from the retentions and transfers.
                CFDPago.Impuestos = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos)
                ' Impuestos is a list of groups, and each group gets its own new retention and
                ' transfer lists below, so nesting matches the input one to one.
                For Each Impuestos In Pago.Impuestos
                    GroupImp = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Impuestos
                    GroupImp.TotalImpuestosRetenidos = Impuestos.TotalImpuestosRetenidos
                    GroupImp.TotalImpuestosTrasladados = Impuestos.TotalImpuestosTrasladados

                    'Retencion
                    GroupImp.Retenciones = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion)
                    For Each Retencion In Impuestos.Retenciones
                        Ret = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Retencion
                        ' A retention carries only its tax code and amount.
                        Ret.Impuesto = Retencion.Impuesto
                        Ret.Importe = Retencion.Importe
                        GroupImp.Retenciones.Add(Ret)
                    Next

                    'Traslados
                    GroupImp.Traslados = New List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado)
                    For Each Trasl In Impuestos.Traslados
                        ImpTrasl = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_Traslado
                        ImpTrasl.Impuesto = Trasl.Impuesto
                        ' A transfer carries four fields, Impuesto, TipoFactor, TasaOCuota and
                        ' Importe, copied without recalculating Importe from the rate.
                        ImpTrasl.TipoFactor = Trasl.TipoFactor
                        ImpTrasl.TasaOCuota = Trasl.TasaOCuota
                        ImpTrasl.Importe = Trasl.Importe
                        GroupImp.Traslados.Add(ImpTrasl)
                    Next
                    CFDPago.Impuestos.Add(GroupImp)
                Next
                CFDPagos.Add(CFDPago)
            Next
            Return CFDPagos
        End Function
        ''' <summary>
        ''' Builds an in-memory payment operation for CreateCfdWithLorvavexLibrary2. It uses serie
        ''' "P", zero amounts, Moneda "XXX" and the single concept a type P CFDI needs. If no serie
        ''' "P" of TypeCFD.Pago exists and a matching comprobante type is found, a new serie "P" is
        ''' saved first. Nothing else is written.
        ''' </summary>
        Public Function CreateOperacionPago(ByVal CodigoPostal As String, ByVal RFC As String, ByVal RazonSocial As String, ByVal ResidenciaFiscal As String, ByVal NumRegIdTrib As String, ByVal UUIDCFDIRelacionado As String) As CLS_OperacionInfo
            Dim Operaciones As New CLS_OperacionInfo
            Dim SerieInfo As New CLS_SerieInfo
            Dim serieBAL As New CLS_SerieBAL
            Dim Serie As CLS_SerieInfo
            ' When several series match, the last one in GetSeries order is used.
            For Each Serie In serieBAL.GetSeries()
                If Serie.Serie = "P" Then
                    ' GetTipoComprobante is called with the serie's OperationType. A Nothing
                    ' result would throw here, before any serie is created.
                    If (New CLS_TipoComprobanteBAL).GetTipoComprobante(Serie.OperationType).TipoCfd = TypeCFD.Pago Then
                        SerieInfo = Serie
                    End If
                End If
            Next

            ' Reached when the loop found no matching serie and SerieInfo is still as created
            ' above.
            If SerieInfo.Serie = String.Empty Then
                Dim TipoOperacionBAL As New CLS_TipoOperacionBAL
                ' The payment operation type must exist. A Nothing result throws when its Id is
                ' read on the next lines.
                Dim TipoOperacionInfo As CLS_TipoOperacionInfo = TipoOperacionBAL.GetTipoOperacionByTypeCFD(TypeCFD.Pago)

                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfoFind As New CLS_TipoComprobanteInfo
                TipoComprobanteInfoFind.TipoOperacion = TipoOperacionInfo.Id
                TipoComprobanteInfoFind.TipoCfd = TypeCFD.Pago
                ' FindBy is filtered by that operation type id and TypeCFD.Pago, and only the
                ' first match supplies the OperationType of the new serie.
                Dim ListTipoComprobante As List(Of CLS_TipoComprobanteInfo) = TipoComprobanteBAL.FindBy(TipoComprobanteInfoFind)
                ' Without a matching comprobante type nothing is saved, and the operation is built
                ' from the unpopulated SerieInfo.
                If ListTipoComprobante.Count > 0 Then
                    SerieInfo.Serie = "P"
                    ' The new serie starts at folio 1, so the first payment operation built from
                    ' it carries FolioNumber 1, which CreateCfdWithLorvavexLibrary2 then issues.
                    SerieInfo.NextFolio = 1
                    SerieInfo.OperationType = ListTipoComprobante(0).Id
                    SerieInfo.Active = True
                    SerieInfo.IsRetencion = False
                    SerieInfo.TimbraFactura = "SI"
                    SerieInfo.OmitirFactura = False
                    SerieInfo.Folios = New List(Of CLS_FoliosInfo)
                    Dim FoliosInfo As New CLS_FoliosInfo
                    ' ApprovalNumber and ApprovalYear are fixed literals for every serie created
                    ' here and are copied into the folio data used for signing.
                    FoliosInfo.ApprovalNumber = 1234
                    FoliosInfo.ApprovalYear = 2017
                    FoliosInfo.FirstFolio = 1
                    ' The new serie starts at folio 1 and allows folios up to 9999999. That is the
                    ' LastFolio CreateCfdWithLorvavexLibrary2 checks against.
                    FoliosInfo.LastFolio = 9999999
                    FoliosInfo.SerialKey = "S/N"
                    SerieInfo.Folios.Add(FoliosInfo)
                    ' SerieInfo is used as it was before the save, so the operation below takes
                    ' serie "P" and folio 1 from it without reading the serie again.
                    serieBAL.Save(SerieInfo, False)
                End If
            End If

            ' The build time becomes FechaFactura, which CreateCfdWithLorvavexLibrary2 later uses
            ' to pick the active certificate.
            Operaciones.FechaFactura = Now
            ' CreateCfdWithLorvavexLibrary2 uses this FolioNumber when it is positive, so the
            ' folio is fixed here rather than at stamping time.
            Operaciones.FolioNumber = SerieInfo.NextFolio
            Operaciones.FolioSerie = SerieInfo.Serie
            Operaciones.Subtotal = 0
            ' A type P comprobante carries Moneda "XXX" with zero SubTotal and Total, while the
            ' paid amounts travel in the Pago nodes.
            Operaciones.Moneda = "XXX"
            Operaciones.TotalImporte = 0
            ' Only TipoOperacion is set on the new TipoComprobante. Its Id, which
            ' CreateCfdWithLorvavexLibrary2 saves as OperationType, keeps the value a new object
            ' starts with.
            Operaciones.TipoComprobante = New CLS_TipoComprobanteInfo
            Operaciones.TipoComprobante.TipoOperacion = TipoOperacion.Nomina
            ' ExpedidoEn carries only the postal code, which Convert2Comprobante33 trims into
            ' LugarExpedicion.
            Operaciones.ExpedidoEn = New CLS_SurcursalInfo
            Operaciones.ExpedidoEn.CodigoPostal = CodigoPostal
            ' In Visual Basic a Nothing string compares equal to String.Empty, so Nothing also
            ' skips the related-CFDI fields.
            If UUIDCFDIRelacionado <> String.Empty Then
                Operaciones.TipoRelacionCFDIRelacionado = "04"
                Operaciones.UUIDCFDIRelacionado = UUIDCFDIRelacionado
            End If
            ' Receptor gets only RFC and name. Email, which CreateCfdWithLorvavexLibrary2 copies
            ' into the saved record, keeps its default.
            Operaciones.Receptor = New CLS_ClienteInfo
            Operaciones.Receptor.Rfc = RFC    'RFCReceptor
            Operaciones.Receptor.RazonSocial = RazonSocial 'NombreReceptor
            Operaciones.ResidenciaFiscal = ResidenciaFiscal
            Operaciones.NumRegIdTrib = NumRegIdTrib
            ' P01 is the fixed UsoCFDI of a CFDI 3.3 payment receipt.
            Operaciones.UsoCFDI = "P01"
            Operaciones.Detalle = New List(Of CLS_OperacionDetalleInfo)
            ' A CFDI 3.3 payment receipt requires exactly this concept: 84111506, ACT, quantity 1,
            ' "Pago" and zero amounts. Convert2Comprobante33 reads only this first detail line.
            Operaciones.Detalle.Add(New CLS_OperacionDetalleInfo With {.ClaveProdServ = "84111506", .Cantidad = 1, .ClaveUnidad = "ACT", .Descripcion = "Pago", .ValorUnitario = 0, .Importe = 0})

            Return Operaciones
        End Function

        ''' <summary>
        ''' The three FieldNames holders are handed to the DAL unchanged, together with the UUIDs in
        ''' one string.
        ''' </summary>
        Public Function GetPagosDtByUUIDs(ByVal UUIDs As String, FieldsMaestra As Entity.CLS_gMaestraInfo.FieldNames, FieldsPago As CLS_Pago.FieldNames, FieldsDocto As CLS_DoctoRelacionado.FieldNames) As DataTable
            Return _ComplementoPagosDAL.GetPagosDtByUUIDs(UUIDs, FieldsMaestra, FieldsPago, FieldsDocto)
        End Function

        ''' <summary>
        ''' Connection is passed ByRef through both layers, so the DAL can replace the caller's
        ''' connection object as well as use it.
        ''' </summary>
        Public Function GetPagosDtByUUIDs2(ByVal FieldsMaestra As Entity.CLS_gMaestraInfo.FieldNames, FieldsPago As CLS_Pago.FieldNames, FieldsDocto As CLS_DoctoRelacionado.FieldNames, ByVal TableNameUUIDs As String, ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return _ComplementoPagosDAL.GetPagosDtByUUIDs2(FieldsMaestra, FieldsPago, FieldsDocto, TableNameUUIDs, Connection)
        End Function

        ''' <summary>
        ''' Like GetPagosDtByUUIDs2, this passes the caller's connection ByRef, but it takes no
        ''' table name for the UUIDs.
        ''' </summary>
        Public Function GetPagosDtByUUIDsCalculado(ByVal FieldsMaestra As Entity.CLS_gMaestraInfo.FieldNames, FieldsPago As CLS_Pago.FieldNames, FieldsDocto As CLS_DoctoRelacionado.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return _ComplementoPagosDAL.GetPagosDtByUUIDsCalculado(FieldsMaestra, FieldsPago, FieldsDocto, Connection)
        End Function

        ''' <summary>
        ''' Reads the Pago nodes of a payment CFDI into CLS_Pago objects, each with its related
        ''' documents and tax groups. FileName is a path when esArchivo is True and the XML text
        ''' itself otherwise. Returns an empty list when the XML has no Pago rows.
        ''' </summary>
        Public Function GetListPagosFromXML(ByVal FileName As String, ByVal esArchivo As Boolean) As List(Of CLS_Pago)

            Dim PagosInfo As New CLS_ComplementosPagosInfo
            Dim Pago As New CLS_Pago
            Dim CLSComplementosPagosBAL As New CLS_ComplementosPagosBAL
            ' cfdInfo2 only carries the XML text through the addenda removal and ConservarPagos
            ' steps before parsing.
            Dim cfdInfo2 As New CLS_ComprobanteInfo 'Info XMLPAGO    
            Dim ListPagos As New List(Of CLS_Pago)

            'Recuperamos los datos del XMLPago            
            Dim ListDoctoRelacionado As List(Of CLS_DoctoRelacionado)
            Dim ListImpuestos As List(Of CLS_Impuestos)
            Dim ListRetencion As List(Of CLS_Retencion)
            Dim ListTraslado As List(Of CLS_Traslado)

            Dim PagoInfo As CLS_Pago
            Dim DoctoRelacionadoInfo As CLS_DoctoRelacionado
            Dim ImpuestosInfo As CLS_Impuestos
            Dim RetencionInfo As CLS_Retencion
            Dim TrasladoInfo As CLS_Traslado

            PagoInfo = New CLS_Pago
            DoctoRelacionadoInfo = New CLS_DoctoRelacionado
            ListDoctoRelacionado = New List(Of CLS_DoctoRelacionado)
            ListImpuestos = New List(Of CLS_Impuestos)
            ListRetencion = New List(Of CLS_Retencion)
            ListTraslado = New List(Of CLS_Traslado)

            If esArchivo Then
                ' Errors from ReadTextFile, such as a missing file, are not caught here and reach
                ' the caller.
                cfdInfo2.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)
            Else
                ' With esArchivo False the argument is taken as XML text and is never opened as a
                ' path.
                cfdInfo2.CFDXML = FileName
            End If

            Dim AddendaBal = New CLS_AddendaBAL
            ' The addenda is removed and ConservarPagos is applied to cfdInfo2 before parsing, so
            ' the DataSet sees the XML as those two steps leave it.
            AddendaBal.RemoveAddendaNode(cfdInfo2)

            Dim IOXMLBAL As New CLS_IoXMLBAL
            IOXMLBAL.ConservarPagos(cfdInfo2)


            ' The reader is built from the text as left by both preprocessing steps, not from the
            ' original file or string.
            Dim textReader = New StringReader(cfdInfo2.CFDXML)

            '---- MAESTRA
            Dim dsDocumentosXMLPago As New DataSet
            Dim Row As DataRow
            Dim RowDR As DataRow
            Dim RowImpuestos As DataRow
            Dim Contain As Boolean


            ' ReadXml infers one table per repeated element name. That is why the code below finds
            ' nodes by table names such as "Pago", "DoctoRelacionado", "Impuestos" and
            ' "Comprobante".
            dsDocumentosXMLPago.ReadXml(textReader)

            ' The DataSet is created just above, so this test always passes. The table checks that
            ' follow are the real guards.
            If dsDocumentosXMLPago IsNot Nothing Then

                ' Without a Pago table or without rows in it, nothing is parsed and the empty list
                ' is returned.
                If dsDocumentosXMLPago.Tables.Contains("Pago") Then
                    If dsDocumentosXMLPago.Tables("Pago").Rows.Count > 0 Then
                        ' Each Pago row yields one new CLS_Pago, so the output keeps the order in
                        ' which the Pago nodes appear.
                        For Each Row In dsDocumentosXMLPago.Tables("Pago").Rows
                            PagoInfo = New CLS_Pago

                            ' Each attribute is copied only when ReadXml created a column for it.
                            ' A column absent from the table leaves the property at the value a
                            ' new CLS_Pago has.
                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("FechaPago")
                            ' Contain.ToString gives "True" or "False", which converts back to
                            ' Boolean for the If, so the test follows Contain.
                            If Contain.ToString Then
                                ' A column that exists but holds DBNull for this row gives an
                                ' empty string through ToString.
                                PagoInfo.FechaPago = Row("FechaPago").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("FormaDePagoP")
                            If Contain.ToString Then
                                PagoInfo.FormaDePagoP = Row("FormaDePagoP").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("MonedaP")
                            If Contain.ToString Then
                                PagoInfo.MonedaP = Row("MonedaP").ToString()
                            End If

                            ' The field is read a second time so that an empty FormaDePagoP is
                            ' stored as 0.
                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("FormaDePagoP")
                            If Contain.ToString Then
                                PagoInfo.FormaDePagoP = IIf(Row("FormaDePagoP").ToString() = String.Empty, 0, Row("FormaDePagoP").ToString())
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("Monto")
                            If Contain.ToString Then
                                ' An empty Monto is stored as 0. Otherwise the text is converted
                                ' on assignment.
                                PagoInfo.Monto = IIf(Row("Monto").ToString() = String.Empty, 0, Row("Monto").ToString())
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("NumOperacion")
                            If Contain.ToString Then
                                PagoInfo.NumOperacion = Row("NumOperacion").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd")
                            If Contain.ToString Then
                                PagoInfo.RfcEmisorCtaOrd = Row("RfcEmisorCtaOrd").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("NomBancoOrdExt")
                            If Contain.ToString Then
                                PagoInfo.NomBancoOrdExt = Row("NomBancoOrdExt").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("CtaOrdenante")
                            If Contain.ToString Then
                                PagoInfo.CtaOrdenante = Row("CtaOrdenante").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("RfcEmisorCtaBen")
                            If Contain.ToString Then
                                PagoInfo.RfcEmisorCtaBen = Row("RfcEmisorCtaBen").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("CtaBeneficiario")
                            If Contain.ToString Then
                                PagoInfo.CtaBeneficiario = Row("CtaBeneficiario").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("TipoCadPago")
                            If Contain.ToString Then
                                ' The payment-chain fields TipoCadPago, CertPago, CadPago and
                                ' SelloPago are copied as raw text with no empty-to-0
                                ' substitution.
                                PagoInfo.TipoCadPago = Row("TipoCadPago").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("CertPago")
                            If Contain.ToString Then
                                PagoInfo.CertPago = Row("CertPago").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("CadPago")
                            If Contain.ToString Then
                                PagoInfo.CadPago = Row("CadPago").ToString()
                            End If

                            Contain = dsDocumentosXMLPago.Tables("Pago").Columns.Contains("SelloPago")
                            If Contain.ToString Then
                                PagoInfo.SelloPago = Row("SelloPago").ToString()
                            End If

                            ' Every Pago gets the RFC from the EmisorRfc column of the first
                            ' Comprobante row. A missing table or column throws.
                            PagoInfo.RFC = dsDocumentosXMLPago.Tables("Comprobante").Rows(0)("EmisorRfc")

                            '---------------------------- Pagos Documentos Relacionados ----------------------------------
                            If dsDocumentosXMLPago IsNot Nothing Then

                                ' The whole DoctoRelacionado table is scanned again for every Pago
                                ' row, so work grows with pagos times documents.
                                If dsDocumentosXMLPago.Tables.Contains("DoctoRelacionado") Then

                                    If dsDocumentosXMLPago.Tables("DoctoRelacionado").Rows.Count > 0 Then

                                        ' A fresh list for each Pago keeps related documents from
                                        ' being shared between pagos.
                                        ListDoctoRelacionado = New List(Of CLS_DoctoRelacionado)

                                        For Each RowDR In dsDocumentosXMLPago.Tables("DoctoRelacionado").Rows

                                            ' A related document belongs to this Pago when both
                                            ' rows hold the same PagoId text. The DoctoRelacionado
                                            ' table must therefore have a PagoId column.
                                            If RowDR("PagoId").ToString() = Row("PagoId").ToString() Then 'Existe una relacion Documento Relacionado - Pago

                                                ' A new object is created for each matching row, so
                                                ' no two entries in the list share an object.
                                                DoctoRelacionadoInfo = New CLS_DoctoRelacionado

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("IdDocumento")
                                                If Contain.ToString Then
                                                    DoctoRelacionadoInfo.IdDocumento = RowDR("IdDocumento").ToString()
                                                End If

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("Serie")
                                                If Contain.ToString Then
                                                    DoctoRelacionadoInfo.Serie = RowDR("Serie").ToString()
                                                End If

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("Folio")
                                                If Contain.ToString Then
                                                    DoctoRelacionadoInfo.Folio = RowDR("Folio").ToString()
                                                End If

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("MonedaDR")
                                                If Contain.ToString Then
                                                    DoctoRelacionadoInfo.MonedaDR = RowDR("MonedaDR").ToString()
                                                End If

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR")
                                                If Contain.ToString Then
                                                    ' An empty TipoCambioDR is stored as 0.
                                                    DoctoRelacionadoInfo.TipoCambioDR = IIf(RowDR("TipoCambioDR").ToString() = String.Empty, 0, RowDR("TipoCambioDR"))
                                                End If

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR")
                                                If Contain.ToString Then
                                                    DoctoRelacionadoInfo.MetodoDePagoDR = RowDR("MetodoDePagoDR").ToString()
                                                End If

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad")
                                                If Contain.ToString Then
                                                    ' Unlike the amounts below, NumParcialidad gets no
                                                    ' empty-to-0 substitution and is assigned from the
                                                    ' text as it is.
                                                    DoctoRelacionadoInfo.NumParcialidad = RowDR("NumParcialidad").ToString()
                                                End If


                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt")
                                                If Contain.ToString Then
                                                    ' Empty amounts on the related document are stored
                                                    ' as 0, here and in the two fields below.
                                                    DoctoRelacionadoInfo.ImpSaldoAnt = IIf(RowDR("ImpSaldoAnt").ToString() = String.Empty, 0, RowDR("ImpSaldoAnt").ToString())
                                                End If

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("ImpPagado")
                                                If Contain.ToString Then
                                                    DoctoRelacionadoInfo.ImpPagado = IIf(RowDR("ImpPagado").ToString() = String.Empty, 0, RowDR("ImpPagado").ToString())
                                                End If

                                                Contain = dsDocumentosXMLPago.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto")
                                                If Contain.ToString Then
                                                    DoctoRelacionadoInfo.ImpSaldoInsoluto = IIf(RowDR("ImpSaldoInsoluto").ToString() = String.Empty, 0, RowDR("ImpSaldoInsoluto").ToString())
                                                End If

                                                ListDoctoRelacionado.Add(DoctoRelacionadoInfo)

                                            End If
                                        Next

                                        ' Documentos is assigned only when at least one row
                                        ' matched. Otherwise it keeps whatever value CLS_Pago was
                                        ' created with.
                                        If ListDoctoRelacionado.Count > 0 Then
                                            PagoInfo.Documentos = ListDoctoRelacionado
                                        End If
                                    End If
                                End If
                            End If


                            '---------------------------- TRASLADADOS Y RETENCIONES ----------------------------------
                            If dsDocumentosXMLPago IsNot Nothing Then

                                If dsDocumentosXMLPago.Tables.Contains("Impuestos") Then

                                    If dsDocumentosXMLPago.Tables("Impuestos").Rows.Count > 0 Then

                                        ' Without a PagoId column in the Impuestos table, no tax
                                        ' groups are read for any Pago.
                                        If dsDocumentosXMLPago.Tables("Impuestos").Columns.Contains("PagoId") Then

                                            ' ListImpuestos is recreated for each Pago, so tax
                                            ' groups are never shared between pagos.
                                            ListImpuestos = New List(Of CLS_Impuestos)

                                            For Each RowImpuestos In dsDocumentosXMLPago.Tables("Impuestos").Rows

                                                ' Tax groups are matched to the Pago by the same
                                                ' PagoId rule as related documents.
                                                If RowImpuestos("PagoId").ToString() = Row("PagoId").ToString() Then 'Existe una relacion entre ambos

                                                    ' A new tax group object is created for each
                                                    ' matching Impuestos row, and its retention and
                                                    ' transfer lists are filled below.
                                                    ImpuestosInfo = New CLS_Impuestos

                                                    'Totales de Impuestos Retenidos y Trasladados
                                                    Contain = dsDocumentosXMLPago.Tables("Impuestos").Columns.Contains("TotalImpuestosRetenidos")
                                                    If Contain.ToString Then
                                                        ' Empty totals are stored as 0, in the same way as
                                                        ' the related-document amounts.
                                                        ImpuestosInfo.TotalImpuestosRetenidos = IIf(RowImpuestos("TotalImpuestosRetenidos").ToString() = String.Empty, 0, RowImpuestos("TotalImpuestosRetenidos").ToString())
                                                    End If

                                                    Contain = dsDocumentosXMLPago.Tables("Impuestos").Columns.Contains("TotalImpuestosTrasladados")
                                                    If Contain.ToString Then
                                                        ImpuestosInfo.TotalImpuestosTrasladados = IIf(RowImpuestos("TotalImpuestosTrasladados").ToString() = String.Empty, 0, RowImpuestos("TotalImpuestosTrasladados").ToString())
                                                    End If

                                                    If dsDocumentosXMLPago IsNot Nothing Then

                                                        If dsDocumentosXMLPago.Tables.Contains("") Then

                                                            If dsDocumentosXMLPago.Tables("").Rows.Count > 0 Then

                                                                ' A fresh retention list is started for each tax
                                                                ' group, so retentions from one group do not leak
                                                                ' into the next.
                                                                ListRetencion = New List(Of CLS_Retencion)
                                                                Dim RowRetenciones As DataRow

                                                                For Each RowRetenciones In dsDocumentosXMLPago.Tables("").Rows

                                                                    ' Retention rows are tied to the current tax group
                                                                    ' by equal ImpuestosId text, the same matching rule
                                                                    ' PagoId uses one level up.
                                                                    If RowRetenciones("ImpuestosId").ToString() = RowImpuestos("ImpuestosId").ToString() Then 'Existe una relacion entre ambos
                                                                        If dsDocumentosXMLPago IsNot Nothing Then
                                                                            If dsDocumentosXMLPago.Tables.Contains("Retencion") Then
                                                                                If dsDocumentosXMLPago.Tables("Retencion").Rows.Count > 0 Then
                                                                                    Dim RowRetencion As DataRow

                                                                                    For Each RowRetencion In dsDocumentosXMLPago.Tables("Retencion").Rows

                                                                                        If RowRetencion("").ToString() = RowRetenciones("").ToString() Then 'Existe una relacion entre ambos
                                                                                            RetencionInfo = New CLS_Retencion

                                                                                            Contain = dsDocumentosXMLPago.Tables("Retencion").Columns.Contains("Impuesto")
                                                                                            If Contain.ToString Then
                                                                                                RetencionInfo.Impuesto = RowRetencion("Impuesto").ToString()
                                                                                            End If

                                                                                            Contain = dsDocumentosXMLPago.Tables("Retencion").Columns.Contains("Importe")
                                                                                            If Contain.ToString Then
                                                                                                ' An empty retention Importe is stored as 0;
                                                                                                ' Impuesto is copied as text.
                                                                                                RetencionInfo.Importe = IIf(RowRetencion("Importe").ToString() = String.Empty, 0, RowRetencion("Importe").ToString())
                                                                                            End If

                                                                                            ListRetencion.Add(RetencionInfo)

                                                                                        End If

                                                                                    Next
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                Next

                                                                ' Retenciones is set only when at least one
                                                                ' retention matched. Otherwise it keeps the value a
                                                                ' new CLS_Impuestos has.
                                                                If ListRetencion.Count > 0 Then
                                                                    ImpuestosInfo.Retenciones = ListRetencion
                                                                End If

                                                            End If

                                                        End If

                                                        If dsDocumentosXMLPago.Tables.Contains("") Then

                                                            If dsDocumentosXMLPago.Tables("").Rows.Count > 0 Then

                                                                ' Transfers follow the same scheme as retentions,
                                                                ' with their own fresh list for each tax group.
                                                                ListTraslado = New List(Of CLS_Traslado)
                                                                Dim RowTraslados As DataRow

                                                                For Each RowTraslados In dsDocumentosXMLPago.Tables("").Rows

                                                                    If RowTraslados("ImpuestosId").ToString() = RowImpuestos("ImpuestosId").ToString() Then 'Existe una relacion entre ambos
                                                                        If dsDocumentosXMLPago IsNot Nothing Then
                                                                            If dsDocumentosXMLPago.Tables.Contains("Traslado") Then
                                                                                If dsDocumentosXMLPago.Tables("Traslado").Rows.Count > 0 Then
                                                                                    Dim RowTraslado As DataRow

                                                                                    For Each RowTraslado In dsDocumentosXMLPago.Tables("Traslado").Rows

                                                                                        If RowTraslado("").ToString() = RowTraslados("").ToString() Then 'Existe una relacion entre ambos
                                                                                            TrasladoInfo = New CLS_Traslado

                                                                                            Contain = dsDocumentosXMLPago.Tables("Traslado").Columns.Contains("Impuesto")
                                                                                            If Contain.ToString Then
                                                                                                TrasladoInfo.Impuesto = RowTraslado("Impuesto").ToString()
                                                                                            End If

                                                                                            Contain = dsDocumentosXMLPago.Tables("Traslado").Columns.Contains("TipoFactor")
                                                                                            If Contain.ToString Then
                                                                                                TrasladoInfo.TipoFactor = RowTraslado("TipoFactor").ToString()
                                                                                            End If

                                                                                            Contain = dsDocumentosXMLPago.Tables("Traslado").Columns.Contains("TasaOCuota")
                                                                                            If Contain.ToString Then
                                                                                                ' Empty TasaOCuota and Importe values on a transfer
                                                                                                ' are stored as 0, while Impuesto and TipoFactor are
                                                                                                ' copied as text.
                                                                                                TrasladoInfo.TasaOCuota = IIf(RowTraslado("TasaOCuota").ToString() = String.Empty, 0, RowTraslado("TasaOCuota").ToString())
                                                                                            End If

                                                                                            Contain = dsDocumentosXMLPago.Tables("Traslado").Columns.Contains("Importe")
                                                                                            If Contain.ToString Then
                                                                                                TrasladoInfo.Importe = IIf(RowTraslado("Importe").ToString() = String.Empty, 0, RowTraslado("Importe").ToString())
                                                                                            End If

                                                                                            ListTraslado.Add(TrasladoInfo)

                                                                                        End If

                                                                                    Next
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                Next

                                                                If ListTraslado.Count > 0 Then
                                                                    ' As with retentions, Traslados is set only when at
                                                                    ' least one transfer matched.
                                                                    ImpuestosInfo.Traslados = ListTraslado
                                                                End If

                                                            End If

                                                        End If

                                                    End If

                                                    ' A tax group is added even when no retentions or
                                                    ' transfers were linked to it.
                                                    ListImpuestos.Add(ImpuestosInfo)

                                                End If
                                            Next

                                            ' Impuestos on the Pago is set only when at least one
                                            ' group matched, mirroring how Documentos is handled.
                                            If ListImpuestos.Count > 0 Then
                                                PagoInfo.Impuestos = ListImpuestos
                                            End If

                                        End If
                                    End If
                                End If
                            End If

                            ' The Pago is added even when no related document or tax group matched
                            ' it.
                            ListPagos.Add(PagoInfo)


                        Next
                    End If
                End If
            End If


            ' The list holds one entry for each Pago row found, or none when the XML has no Pago
            ' table or rows.
            Return ListPagos
        End Function

        ''' <summary>
        ''' The connection string lives only on the DAL, so setting it here changes it for every DAL
        ''' call of this instance. The helper BALs in CreateCfdWithLorvavexLibrary2 receive it
        ''' through this property.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return _ComplementoPagosDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                _ComplementoPagosDAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the record-book definition for the ComplementosPagos table. The book and template
        ''' are both named BookName, tied to module Modulo and versioned with _Version. Errors are
        ''' rethrown with the original kept as InnerException.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Either assigned or the method throws, so callers never receive Nothing.
            Dim BookStructure As CLS_BookStructure = Nothing
            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                BookInfo.Description = BookName
                BookInfo.IsForModule = True
                BookInfo.Name = BookName
                BookInfo.ModuleName = Modulo
                Dim Template As New CLS_Template
                Template.Description = BookName
                ' The field list is rebuilt on every call; nothing is cached between calls.
                Template.Fields = GetTemplateFields()
                Template.Version = _Version
                BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, "", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("", ex.Message), ex)
            End Try
            Return BookStructure
        End Function

        ''' <summary>
        ''' Field layout for ComplementosPagos. Visible fields come first with low TabIndex values,
        ''' and the hidden id links are numbered from 29 on.
        ''' </summary>
        Private Function GetTemplateFields() As CLS_Template_Field_Collection
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields

                Field = New CLS_Template_Fields
                ' Version is the only visible field: mandatory and read-only, so users see the
                ' complement version but cannot edit it.
                Field.Coord_X = 5
                Field.Coord_Y = 20
                Field.Description = FieldName.Version
                Field.FieldName = FieldName.Version
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = True
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                ' Keep this in step with the RecepcionPagos.Version set in
                ' CreateCfdWithLorvavexLibrary2.
                Field.DefaultValue = "1.0"
                Field.Documentation = ""
                Fields.Add(Field)

                ' OperacionId sets no Length, so it keeps the default of the field class, unlike
                ' the two links after it.
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 40
                Field.Description = FieldName.OperacionId
                Field.Documentation = ""
                Field.FieldName = FieldName.OperacionId
                Field.FieldType = ""
                Field.Hide = True
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 29
                Field.Width = 112
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                ' The two remaining links sit at X 50 instead of 5 and, unlike OperacionId, are
                ' writable and default to 0.
                Field.Coord_X = 50
                Field.Coord_Y = 60
                Field.Description = FieldName.OperacionBookId
                Field.Documentation = ""
                Field.FieldName = FieldName.OperacionBookId
                Field.FieldType = ""
                Field.Hide = True
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 30
                Field.Width = 112
                Field.DefaultValue = 0
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 50
                Field.Coord_Y = 80
                Field.Description = FieldName.OperacionGenericId
                Field.Documentation = ""
                Field.FieldName = FieldName.OperacionGenericId
                Field.FieldType = ""
                Field.Hide = True
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 31
                Field.Width = 112
                Field.DefaultValue = 0
                Fields.Add(Field)

                Return Fields
            Catch ex As Exception
                ' Only the message is kept when rethrowing, so the original exception type and
                ' stack trace are lost.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same as GetBookStructure, but for the ComplementosPagosPago table.
        ''' </summary>
        Public Function GetBookStructure2(ByVal AssemblyName As String) As CLS_BookStructure
            Dim BookStructure As CLS_BookStructure = Nothing
            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                BookInfo.Description = BookName2
                BookInfo.IsForModule = True
                BookInfo.Name = BookName2
                BookInfo.ModuleName = Modulo
                Dim Template As New CLS_Template
                Template.Description = BookName2
                Template.Fields = GetTemplateFields2()
                Template.Version = _Version
                BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, "", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("", ex.Message), ex)
            End Try
            Return BookStructure
        End Function

        ''' <summary>
        ''' Field layout for a payment, with rows 20 apart at X 5. Lengths follow the content: 100
        ''' for NumOperacion, 300 for NomBancoOrdExt, 500 for CertPago and SelloPago, and 8200 for
        ''' CadPago.
        ''' </summary>
        Private Function GetTemplateFields2() As CLS_Template_Field_Collection
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields

                ' All fourteen visible payment fields share TabIndex 1. Only the hidden fields get
                ' distinct values, from 29 to 33.
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 20
                Field.Description = FieldName2.FechaPago
                Field.FieldName = FieldName2.FechaPago
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = ""
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 40
                Field.Description = FieldName2.FormaDePagoP
                Field.FieldName = FieldName2.FormaDePagoP
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = ""
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 60
                Field.Description = FieldName2.MonedaP
                Field.FieldName = FieldName2.MonedaP
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "MonedaP"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 80
                Field.Description = FieldName2.TipoCambioP
                Field.FieldName = FieldName2.TipoCambioP
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = ""
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 100
                Field.Description = FieldName2.Monto
                Field.FieldName = FieldName2.Monto
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "Monto"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 120
                ' NumOperacion is at Y 120 and RfcEmisorCtaOrd at Y 160, a gap of 40 where the
                ' other rows step by 20.
                Field.Description = FieldName2.NumOperacion
                Field.FieldName = FieldName2.NumOperacion
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 100
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "NumOperacion"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 160
                Field.Description = FieldName2.RfcEmisorCtaOrd
                Field.FieldName = FieldName2.RfcEmisorCtaOrd
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "RfcEmisorCtaOrd"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 180
                Field.Description = FieldName2.NomBancoOrdExt
                Field.FieldName = FieldName2.NomBancoOrdExt
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 300
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "NomBancoOrdExt"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 200
                Field.Description = FieldName2.CtaOrdenante
                Field.FieldName = FieldName2.CtaOrdenante
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "CtaOrdenante"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 220
                Field.Description = FieldName2.RfcEmisorCtaBen
                Field.FieldName = FieldName2.RfcEmisorCtaBen
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "RfcEmisorCtaBen"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 240
                Field.Description = FieldName2.CtaBeneficiario
                Field.FieldName = FieldName2.CtaBeneficiario
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "CtaBeneficiario"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 260
                Field.Description = FieldName2.TipoCadPago
                Field.FieldName = FieldName2.TipoCadPago
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "TipoCadPago"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 280
                Field.Description = FieldName2.CertPago
                Field.FieldName = FieldName2.CertPago
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 500
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "CertPago"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 300
                Field.Description = FieldName2.CadPago
                Field.FieldName = FieldName2.CadPago
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 8200
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "CadPago"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 320
                Field.Description = FieldName2.SelloPago
                Field.FieldName = FieldName2.SelloPago
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 500
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "SelloPago"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 340
                Field.Description = FieldName2.OperacionId
                ' OperacionId sets no Length, unlike the four hidden fields after it, which each
                ' set 50.
                Field.Documentation = ""
                Field.FieldName = FieldName2.OperacionId
                Field.FieldType = ""
                Field.Hide = True
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 29
                Field.Width = 112
                Fields.Add(Field)

                ' These hidden, read-only fields are set by code rather than typed by the user.
                ' InsPagoInmediato fills RFC, IsGenerated and the two comprobante ids.
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 360
                Field.Description = FieldName2.RFC
                Field.Documentation = ""
                Field.FieldName = FieldName2.RFC
                Field.FieldType = ""
                Field.Hide = True
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 30
                Field.Width = 112
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 380
                Field.Description = FieldName2.IsGenerated
                Field.Documentation = ""
                Field.FieldName = FieldName2.IsGenerated
                Field.FieldType = ""
                Field.Hide = True
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 31
                Field.Width = 112
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 400
                Field.Description = FieldName2.ComprobanteId
                Field.Documentation = ""
                Field.FieldName = FieldName2.ComprobanteId
                Field.FieldType = ""
                Field.Hide = True
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 32
                Field.Width = 112
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 420
                Field.Description = FieldName2.ComprobanteBookId
                Field.Documentation = ""
                Field.FieldName = FieldName2.ComprobanteBookId
                Field.FieldType = ""
                Field.Hide = True
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 33
                Field.Width = 112
                Fields.Add(Field)

                Return Fields
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same as GetBookStructure, but for the ComplementosPagosDoctoRelacionado table.
        ''' </summary>
        Public Function GetBookStructure3(ByVal AssemblyName As String) As CLS_BookStructure
            Dim BookStructure As CLS_BookStructure = Nothing
            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                BookInfo.Description = BookName3
                BookInfo.IsForModule = True
                BookInfo.Name = BookName3
                BookInfo.ModuleName = Modulo
                Dim Template As New CLS_Template
                Template.Description = BookName3
                Template.Fields = GetTemplateFields3()
                Template.Version = _Version
                BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, "", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("", ex.Message), ex)
            End Try
            Return BookStructure
        End Function

        ''' <summary>
        ''' Field layout for a related document. The visible fields mirror the DoctoRelacionado
        ''' attributes copied in ConvertPagotoCFDPago.
        ''' </summary>
        Private Function GetTemplateFields3() As CLS_Template_Field_Collection
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 20
                ' These ten visible fields are also the DoctoRelacionado columns that
                ' GetListPagosFromXML reads from a parsed XML, in the same order.
                Field.Description = FieldName3.IdDocumento
                Field.FieldName = FieldName3.IdDocumento
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "IdDocumento"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 40
                Field.Description = FieldName3.Serie
                Field.FieldName = FieldName3.Serie
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "Serie"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 60
                Field.Description = FieldName3.Folio
                Field.FieldName = FieldName3.Folio
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "Folio"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 80
                Field.Description = FieldName3.MonedaDR
                Field.FieldName = FieldName3.MonedaDR
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "MonedaDR"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 100
                Field.Description = FieldName3.TipoCambioDR
                Field.FieldName = FieldName3.TipoCambioDR
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "TipoCambioDR"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 120
                Field.Description = FieldName3.MetodoDePagoDR
                Field.FieldName = FieldName3.MetodoDePagoDR
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "MetodoDePagoDR"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 140
                Field.Description = FieldName3.NumParcialidad
                Field.FieldName = FieldName3.NumParcialidad
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "NumParcialidad"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 160
                Field.Description = FieldName3.ImpSaldoAnt
                Field.FieldName = FieldName3.ImpSaldoAnt
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "ImpSaldoAnt"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 180
                Field.Description = FieldName3.ImpPagado
                Field.FieldName = FieldName3.ImpPagado
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "ImpPagado"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 200
                Field.Description = FieldName3.ImpSaldoInsoluto
                Field.FieldName = FieldName3.ImpSaldoInsoluto
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "ImpSaldoInsoluto"
                ' ImpSaldoInsoluto is stored as entered. Nothing in this template derives it from
                ' ImpSaldoAnt and ImpPagado.
                Fields.Add(Field)

                ' OperacionId links the document to its Pago. InsPagoInmediato fills it with the
                ' id returned by Insert2.
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 220
                Field.Description = FieldName3.OperacionId
                Field.Documentation = ""
                Field.FieldName = FieldName3.OperacionId
                Field.FieldType = ""
                Field.Hide = True
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 29
                Field.Width = 112
                Fields.Add(Field)

                Return Fields
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same as GetBookStructure, but for the ComplementosPagosImpuestos table.
        ''' </summary>
        Public Function GetBookStructure4(ByVal AssemblyName As String) As CLS_BookStructure
            Dim BookStructure As CLS_BookStructure = Nothing
            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                BookInfo.Description = BookName4
                BookInfo.IsForModule = True
                BookInfo.Name = BookName4
                BookInfo.ModuleName = Modulo
                Dim Template As New CLS_Template
                Template.Description = BookName4
                Template.Fields = GetTemplateFields4()
                Template.Version = _Version
                BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, "", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("", ex.Message), ex)
            End Try
            Return BookStructure
        End Function

        ''' <summary>
        ''' Field layout for a tax group: the two totals, visible and editable, followed by the
        ''' hidden OperacionId link.
        ''' </summary>
        Private Function GetTemplateFields4() As CLS_Template_Field_Collection
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 20
                ' The totals are entered directly. This template does not tie them to the sums of
                ' the retention and transfer rows.
                Field.Description = FieldName4.TotalImpuestosRetenidos
                Field.FieldName = FieldName4.TotalImpuestosRetenidos
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "TotalImpuestosRetenidos"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 40
                Field.Description = FieldName4.TotalImpuestosTrasladados
                Field.FieldName = FieldName4.TotalImpuestosTrasladados
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "TotalImpuestosTrasladados"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 60
                ' As in the other child templates, OperacionId is hidden, read-only and at
                ' TabIndex 29, with no Length set.
                Field.Description = FieldName4.OperacionId
                Field.Documentation = ""
                Field.FieldName = FieldName4.OperacionId
                Field.FieldType = ""
                Field.Hide = True
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 29
                Field.Width = 112
                Fields.Add(Field)

                Return Fields
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same as GetBookStructure, but for the ComplementosPagosRetencion table.
        ''' </summary>
        Public Function GetBookStructure5(ByVal AssemblyName As String) As CLS_BookStructure
            Dim BookStructure As CLS_BookStructure = Nothing
            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                BookInfo.Description = BookName5
                BookInfo.IsForModule = True
                BookInfo.Name = BookName5
                BookInfo.ModuleName = Modulo
                Dim Template As New CLS_Template
                Template.Description = BookName5
                Template.Fields = GetTemplateFields5()
                Template.Version = _Version
                BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, "", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("", ex.Message), ex)
            End Try
            Return BookStructure
        End Function

        ''' <summary>
        ''' Field layout for a retention: tax code and amount in two visible rows, then the hidden
        ''' OperacionId link at Y 60.
        ''' </summary>
        Private Function GetTemplateFields5() As CLS_Template_Field_Collection
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 20
                ' Impuesto and Importe are the only two retention attributes that
                ' ConvertPagotoCFDPago and GetListPagosFromXML carry.
                Field.Description = FieldName5.Impuesto
                Field.FieldName = FieldName5.Impuesto
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "Impuesto"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 40
                Field.Description = FieldName5.Importe
                Field.FieldName = FieldName5.Importe
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "Importe"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 60
                Field.Description = FieldName5.OperacionId
                Field.Documentation = ""
                Field.FieldName = FieldName5.OperacionId
                Field.FieldType = ""
                Field.Hide = True
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 29
                Field.Width = 112
                Fields.Add(Field)

                Return Fields
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same as GetBookStructure, but for the ComplementosPagosTraslado table.
        ''' </summary>
        Public Function GetBookStructure6(ByVal AssemblyName As String) As CLS_BookStructure
            Dim BookStructure As CLS_BookStructure = Nothing
            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                BookInfo.Description = BookName6
                BookInfo.IsForModule = True
                BookInfo.Name = BookName6
                BookInfo.ModuleName = Modulo
                Dim Template As New CLS_Template
                Template.Description = BookName6
                Template.Fields = GetTemplateFields6()
                Template.Version = _Version
                BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, "", Template)
            Catch ex As Exception
                Throw New Exception(String.Format("", ex.Message), ex)
            End Try
            Return BookStructure
        End Function

        ''' <summary>
        ''' Field layout for a transfer: Impuesto, TipoFactor, TasaOCuota and Importe in rows 20
        ''' apart, then OperacionId at Y 100.
        ''' </summary>
        Private Function GetTemplateFields6() As CLS_Template_Field_Collection
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 20
                ' The four visible fields are the four transfer attributes that
                ' ConvertPagotoCFDPago copies into the CFDI.
                Field.Description = FieldName6.Impuesto
                Field.FieldName = FieldName6.Impuesto
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "Impuesto"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 40
                Field.Description = FieldName6.TipoFactor
                Field.FieldName = FieldName6.TipoFactor
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "TipoFactor"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 60
                Field.Description = FieldName6.TasaOCuota
                Field.FieldName = FieldName6.TasaOCuota
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "TasaOCuota"
                Fields.Add(Field)

                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 80
                Field.Description = FieldName6.Importe
                Field.FieldName = FieldName6.Importe
                Field.FieldType = ""
                Field.Hide = False
                Field.Length = 50
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"c
                Field.TabIndex = 1
                Field.Width = 112
                Field.Documentation = "Importe"
                Fields.Add(Field)

                ' OperacionId again closes the layout as a hidden, read-only link, like the other
                ' child templates.
                Field = New CLS_Template_Fields
                Field.Coord_X = 5
                Field.Coord_Y = 100
                Field.Description = FieldName6.OperacionId
                Field.Documentation = ""
                Field.FieldName = FieldName6.OperacionId
                Field.FieldType = ""
                Field.Hide = True
                Field.isMandatory = False
                Field.Letter = String.Empty
                Field.Read_Only = True
                Field.SectionType = "E"c
                Field.TabIndex = 29
                Field.Width = 112
                Fields.Add(Field)

                Return Fields
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

    End Class

End Namespace
