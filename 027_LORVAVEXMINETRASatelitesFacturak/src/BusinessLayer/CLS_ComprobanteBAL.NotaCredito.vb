' Generates a credit note or a cancellation for an operation, and parses a semicolon-delimited
' compliance line into a fixed array. GeneraNotaCredito resolves the operation's series and that
' series' book, then reads the book header view row whose ExtraNumerico8 matches the operation's.
' The sign of ExtraNumerico8 picks the path. A negative value cancels the CFDI recorded in that
' row. Otherwise the operation is rewritten against the series named "<serie>-NC", saved, turned
' into a CFDI and printed or mailed. The rewrite changes the OperationInfo the caller passed in,
' so the caller sees the new credit note's data afterwards.
Option Strict Off

Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.Satelites.Facturak.Common.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Parsers
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.IO.Path
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.Utils.Drawing.Helpers
Imports DevExpress.Office.History
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports DevExpress.Utils.Behaviors.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Rules.Comprobante
Imports LORVAVEX.MINETRA.CoreFoundation.Rules
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL
    Dim ProcessType As Boolean

    ''' <summary>
    ''' Splits the line on ";" and splits each non-empty piece at its first ":" into a key and its
    ''' content, then reads four long keys back in a fixed order. Example:
    ''' "DocumentoOriginal:I;Cumplimiento:E;Validacion:OK;Referencia:R1;" gives I, E, OK, R1 in
    ''' slots 0 to 3, and the empty piece after the last ";" is skipped. Slot 4 of the five-slot
    ''' array is never assigned and stays Nothing.
    ''' </summary>
    Private Function RecuperarComprobanteCumplimientoFiscal(ByVal line As String) As String()

        Dim stringsplit() As String
        Dim dataArray(4) As String
        Dim encabezado As String
        Dim arregloEncabezado As Hashtable
        stringsplit = line.Split(";")
        arregloEncabezado = New Hashtable

        For Each word As String In stringsplit
            If (word <> String.Empty) Then
                ' A piece with no ":" gives -1 here, and Substring(0, -1) then throws. A content
                ' containing more ":" keeps them, since only the first one splits.
                Dim indexNumero As Integer = word.IndexOf(":")
                encabezado = word.Substring(0, indexNumero)
                Dim contenidoTag As String
                contenidoTag = word.Substring(indexNumero + 1)
                ' Keys already in their long form pass through unchanged, so both spellings are
                ' accepted. Matching is case-sensitive.
                Select Case encabezado
                    Case "DocumentoOriginal"
                        encabezado = "TipoDocumentoOriginal"
                    Case "Cumplimiento"
                        encabezado = "TipoDocumentoCumplimiento"
                    Case "Validacion"
                        encabezado = "EstadoValidacion"
                    Case "Referencia"
                        encabezado = "ReferenciaCumplimiento"
                End Select
                ' Hashtable.Add throws on a repeated key, so naming a field twice fails, even when
                ' one uses the short form and one the long form.
                arregloEncabezado.Add(encabezado, contenidoTag)
            End If
        Next
        ' A key missing from the line reads back as Nothing and ToString then throws, so all four
        ' fields are required. Any other keys are stored but ignored.
        dataArray(0) = arregloEncabezado("TipoDocumentoOriginal").ToString
        dataArray(1) = arregloEncabezado("TipoDocumentoCumplimiento").ToString
        dataArray(2) = arregloEncabezado("EstadoValidacion").ToString
        dataArray(3) = arregloEncabezado("ReferenciaCumplimiento").ToString


        Return dataArray

    End Function

    Public Sub GeneraNotaCredito(ByVal OperationInfo As CLS_OperacionInfo, ByVal Print As Boolean, ByVal RenvovikOnQConfigInfo As EntityObjects.Interfaces.CLS_GalbedexOnQInfo)
        Try
            Dim OperationBAL As New CLS_OperacionBAL
            Dim serieBAL As New CLS_SerieBAL
            Dim serieInfoNew As New CLS_SerieInfo
            Dim comprobanteTypeBal As New CLS_TipoComprobanteBAL
            Dim comprobanteTypeNewInfo As New CLS_TipoComprobanteInfo
            Dim bookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
            Dim bookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            Dim serieNew As String

            serieInfoNew = serieBAL.GetSeriesBySerie(OperationInfo.FolioSerie)

            bookInfo = bookBAL.GetBook(serieInfoNew.BookId)
            ' The view name comes from the book's HeaderTableName, and the match uses the absolute
            ' value of ExtraNumerico8, so -57 and 57 both select rows where ExtraNumerico8 = 57.
            Dim sqlCommandText As String = String.Format("select * from v_{0} where ExtraNumerico8 = {1}", bookInfo.HeaderTableName, If(OperationInfo.ExtraNumerico8 >= 0, OperationInfo.ExtraNumerico8, OperationInfo.ExtraNumerico8 * -1))
            Dim objDataSet As DataTable = SqlHelper.ExecuteDatatable(sqlCommandText, CONFIG.SystemConnectionString, 300)

            ' Negative means cancellation, while zero and positive values go to the credit-note
            ' branch. Both branches read only Rows(0), so an empty result throws and any further
            ' matching rows are ignored.
            If OperationInfo.ExtraNumerico8 < 0 Then
                Dim cfdComprobanteCanselBAL As New CLS_ComprobanteBAL
                Dim cfdComprobanteCanselInfo As New CLS_ComprobanteInfo
                Dim generalConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                ' DBNull becomes an empty string. CfdId, CfdBookId and SerieId are what
                ' GetComprobante receives to load the full record that CancelaCFDI then cancels.
                cfdComprobanteCanselInfo.Id = IIf(IsDBNull(objDataSet.Rows(0)("CfdId")), String.Empty, objDataSet.Rows(0)("CfdId"))
                cfdComprobanteCanselInfo.SerieId = serieInfoNew.Id
                cfdComprobanteCanselInfo.ComprobanteBookId = IIf(IsDBNull(objDataSet.Rows(0)("CfdBookId")), String.Empty, objDataSet.Rows(0)("CfdBookId"))

                cfdComprobanteCanselInfo = cfdComprobanteCanselBAL.GetComprobante(cfdComprobanteCanselInfo)
                cfdComprobanteCanselBAL.CancelaCFDI(cfdComprobanteCanselInfo, generalConfig, False)
            Else

                ' The credit-note series is the original code with "-NC" appended, e.g. "A"
                ' becomes "A-NC". If no such series exists, the branch does nothing and raises no
                ' error.
                serieNew = String.Format("{0}-NC", serieInfoNew.Serie)
                serieInfoNew = New CLS_SerieInfo
                serieInfoNew = serieBAL.GetSeriesBySerie(serieNew)
                ' This text is built before OperationInfo is overwritten because it quotes the
                ' original FolioSerie, FolioNumber and NumeroOrden, which the block below resets.
                Dim observaciones As String = String.Format("DOCUMENTO RELACIONADO; RFC:{0}; CFDI:{1}; Serie:{2}; Folio:{3}; Tipo de Relación:04 Sustitución de los CFDI previos; NumeroOrden:{4}", objDataSet.Rows(0)("Rfc"), objDataSet.Rows(0)("Foliofiscal"), OperationInfo.FolioSerie, OperationInfo.FolioNumber.ToString, OperationInfo.NumeroOrden)

                If Not IsNothing(serieInfoNew) Then

                    comprobanteTypeNewInfo = comprobanteTypeBal.GetTipoComprobante(serieInfoNew.OperationType)

                    ' The caller's operation object is reused as the new credit note: ids, folio,
                    ' order number and CFD links are cleared, and the receptor is reloaded from
                    ' the view row. Rfc and Foliofiscal are assigned without a DBNull check.
                    OperationInfo.Id = 0
                    OperationInfo.ExtraNumerico8 = 0
                    OperationInfo.Receptor.Rfc = objDataSet.Rows(0)("Rfc")
                    OperationInfo.Receptor.NombreComercial = IIf(IsDBNull(objDataSet.Rows(0)("NombreComercial")), String.Empty, objDataSet.Rows(0)("NombreComercial"))
                    OperationInfo.Receptor.RazonSocial = IIf(IsDBNull(objDataSet.Rows(0)("RazonSocial")), String.Empty, objDataSet.Rows(0)("RazonSocial"))
                    OperationInfo.Receptor.DomicilioFical.Calle = IIf(IsDBNull(objDataSet.Rows(0)("Calle")), String.Empty, objDataSet.Rows(0)("Calle"))
                    OperationInfo.Receptor.DomicilioFical.noExterior = IIf(IsDBNull(objDataSet.Rows(0)("NoExterior")), String.Empty, objDataSet.Rows(0)("NoExterior"))
                    OperationInfo.Receptor.DomicilioFical.noInterior = IIf(IsDBNull(objDataSet.Rows(0)("NoInterior")), String.Empty, objDataSet.Rows(0)("NoInterior"))
                    OperationInfo.Receptor.DomicilioFical.Colonia = IIf(IsDBNull(objDataSet.Rows(0)("Colonia")), String.Empty, objDataSet.Rows(0)("Colonia"))
                    OperationInfo.Receptor.DomicilioFical.Municipio = IIf(IsDBNull(objDataSet.Rows(0)("Municipio")), String.Empty, objDataSet.Rows(0)("Municipio"))
                    OperationInfo.Receptor.DomicilioFical.Estado = IIf(IsDBNull(objDataSet.Rows(0)("Estado")), String.Empty, objDataSet.Rows(0)("Estado"))
                    OperationInfo.Receptor.DomicilioFical.Pais = IIf(IsDBNull(objDataSet.Rows(0)("Pais")), String.Empty, objDataSet.Rows(0)("Pais"))
                    OperationInfo.Receptor.DomicilioFical.CodigoPostal = IIf(IsDBNull(objDataSet.Rows(0)("CodigoPostal")), String.Empty, objDataSet.Rows(0)("CodigoPostal"))
                    OperationInfo.NumeroOrden = String.Empty
                    OperationInfo.Serie = serieInfoNew
                    OperationInfo.TipoComprobante = comprobanteTypeNewInfo
                    OperationInfo.BookId = serieInfoNew.BookId
                    OperationInfo.BookName = bookBAL.GetBook(serieInfoNew.BookId).HeaderTableName
                    OperationInfo.FolioSerie = serieNew
                    OperationInfo.ExtraNumerico9 = 0
                    OperationInfo.Observaciones1 = observaciones
                    OperationInfo.CfdBookId = 0
                    OperationInfo.CfdId = 0
                    OperationInfo.FolioNumber = 0
                    OperationInfo.IsGenerated = False
                    OperationInfo.Id = 0
                    OperationInfo.NumeroControl = String.Empty
                    ' When Correo1 is DBNull, the receptor mail falls back to CorreoFG.
                    OperationInfo.Receptor.Email = IIf(IsDBNull(objDataSet.Rows(0)("Correo1")), RenvovikOnQConfigInfo.CorreoFG, objDataSet.Rows(0)("Correo1"))
                    OperationInfo.UUIDCFDIRelacionado = objDataSet.Rows(0)("Foliofiscal")
                    OperationInfo.TipoRelacionCFDIRelacionado = "04 Sustitución de los CFDI previos"
                    ' Save receives Id = 0, and the id it returns replaces it before CFDI
                    ' creation.
                    Dim NewId As Integer = OperationBAL.Save(serieInfoNew, OperationInfo)
                    OperationInfo.Id = NewId
                    ' InvoiceDate is assigned only after Save returns, so only
                    ' CreateCfdWithLorvavexLibrary2 is called with the current time.
                    OperationInfo.InvoiceDate = Now


                    Dim NewComprobante As New CLS_ComprobanteInfo
                    NewComprobante = OperationBAL.CreateCfdWithLorvavexLibrary2(OperationInfo)

                    Dim cfdBAL As New CLS_ComprobanteBAL
                    cfdBAL.PrintAndSendByMail(NewComprobante, Print, True)


                End If
            End If

        Catch ex As Exception
            ' The rethrown exception keeps the original message and stack trace as text but
            ' carries no inner exception.
            Throw New Exception(String.Format("Error al generar la Nota de Crédito. {0} {1}", ex.Message, ex.StackTrace))
        End Try
    End Sub

End Class
End Namespace
