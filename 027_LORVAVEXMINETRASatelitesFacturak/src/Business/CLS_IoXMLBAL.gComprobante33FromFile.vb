' Builds a CLS_gComprobanteInfo from an invoice XML file by reading the same file twice. The first
' read gets the file as text, applies two string replacements, and passes the result through
' CLS_AddendaBAL.RemoveAddendaNode and RemoveComplementosNode. The edited text is then loaded into
' a DataSet. The second read uses cfdv3_3.Comprobante.LoadFromFile and supplies most header
' fields. Seals, certificate number, stamp date, UUID and the line items from GetConceptos3_3 come
' from the DataSet, so they reflect the edited text.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.ROUTINES.GENERAL
Imports LORVAVEX.EVRERA.DATABASE.CONNECTIONS
Imports LORVAVEX.MINETRA.Satelites.Facturak.Utilities
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.IO

Namespace Business
Partial Public Class CLS_IoXMLBAL

#Region "FUNCIONES"

    ''' <summary>
    ''' Fills the object passed in, or a new one when Nothing is passed, and returns it. Id is
    ''' stored as IdgMaestra. Any exception is rethrown to the caller.
    ''' </summary>
    Public Shared Function CreategComprobanteObject3_3(
        gComprobanteInfo As CLS_gComprobanteInfo,
        FullFileName As String,
        Id As Integer,
        Optional _ConnectionString As String = ""
    ) As CLS_gComprobanteInfo

        Try

            ' An omitted or empty connection string falls back to CONFIG.SystemConnectionString,
            ' and both helper instances below receive that value.
            If String.IsNullOrEmpty(_ConnectionString) Then
                _ConnectionString = CONFIG.SystemConnectionString
            End If

            Dim _CLS_ComprobanteInfo As New CLS_ComprobanteInfo

            ' The replacements run in sequence, so the second one works on the output of the
            ' first.
            _CLS_ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace(p.a(917050849), p.a(917050872)).Replace(p.a(917050864), p.a(917050829))

            With New CLS_AddendaBAL With {
                    .ConnectionString = _ConnectionString
                    }
                ' Both removals edit the CFDXML of the same CLS_ComprobanteInfo, so the DataSet
                ' reads the text only after both have run.
                .RemoveAddendaNode(_CLS_ComprobanteInfo)
            End With

            With New CLS_IoXMLBAL With {
                    .ConnectionString = _ConnectionString
                    }
                .RemoveComplementosNode(_CLS_ComprobanteInfo)
            End With

            Dim _StringReader As New StringReader(_CLS_ComprobanteInfo.CFDXML)

            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo()
            End If

            Dim _DataSet As New DataSet()

            ' ReadXml builds tables from element names. The table named by p.a(917050697) must
            ' exist and have at least one row, because every Rows(0) lookup below depends on it.
            _DataSet.ReadXml(_StringReader)

            ' Loaded from the original file, not the edited text, so these fields are not affected
            ' by the node removals. The result is typed as Object, so member access is late bound.
            Dim _Comprobante As Object = cfdv3_3.Comprobante.LoadFromFile(FullFileName)

            If _Comprobante.Complemento Is Nothing Then
                _Comprobante.Complemento = String.Empty
            End If

            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo()
            End If

            With gComprobanteInfo
                .CondicionesDePago = _Comprobante.CondicionesDePago
                .Descuento = _Comprobante.Descuento
                .EmisorRazonSocial = _Comprobante.Emisor.Nombre
                .EmisorRFC = _Comprobante.Emisor.Rfc
                .InvoiceDate = _Comprobante.Fecha
                .FechaTimbrado = _DataSet.Tables(p.a(917050697)).Rows(0)(p.a(917064432)).ToString
                .Folio = _Comprobante.Folio
                .FormaDePago = _Comprobante.FormaPago
                .IdgMaestra = Id
                ' Only traslados whose Impuesto matches p.a(917050639) count. Iva uses +=, so a
                ' value already in a passed-in object is added to. For example, matching Importe
                ' values of 16.00 and 8.00 add 24.00.
                If _Comprobante.Impuestos.Traslados.Consume > 0 Then
                    For Each oComprobanteImpuestosTraslado As cfdv3_3.ComprobanteImpuestosTraslado In _Comprobante.Impuestos.Traslados
                        Select Case oComprobanteImpuestosTraslado.Impuesto
                            Case p.a(917050639)
                                .Iva += Convert.ToDouble(oComprobanteImpuestosTraslado.Importe)
                        End Select
                    Next
                End If
                'Nueva solicitud de Requermientos
                .NoCertificadoSAT = _DataSet.Tables(p.a(917050697)).Rows(0)(p.a(917051622)).ToString
                'Nueva solicitud de Requermientos
                .Confirmacion = _Comprobante.Confirmacion
                .CfdiRelacionadoTipoRelacion = _Comprobante.CfdiRelacionados.TipoRelacion
                Dim intRegistros As Object
                intRegistros = _Comprobante.CfdiRelacionados.CfdiRelacionado.Consume
                If intRegistros > 0 Then
                    Dim iCont As Integer
                    Dim strString As String
                    strString = String.Empty
                    For iCont = 0 To intRegistros - 1
                        ' The separator goes between entries but not after the last one. Three
                        ' UUIDs A, B and C become A, separator, B, separator, C. With no related
                        ' CFDIs, CfdiRelacionadoUUID keeps whatever value it already had.
                        strString += _Comprobante.CfdiRelacionados.CfdiRelacionado(iCont).UUID + IIf(iCont < intRegistros - 1, p.a(917051521), String.Empty)
                    Next
                    .CfdiRelacionadoUUID = strString
                End If
                .ReceptorRazonSocial = _Comprobante.Receptor.Nombre
                .ReceptorRFC = _Comprobante.Receptor.Rfc
                .ReceptorResidenciafiscal = _Comprobante.Receptor.ResidenciaFiscal
                .ReceptorNumregidtrib = _Comprobante.Receptor.NumRegIdTrib
                .ReceptorUsoCFDI = _Comprobante.Receptor.UsoCFDI
                .SelloCFD = _DataSet.Tables(p.a(917050697)).Rows(0)(p.a(917065089)).ToString
                .SelloSAT = _DataSet.Tables(p.a(917050697)).Rows(0)(p.a(917065118)).ToString
                .Serie = _Comprobante.Serie
                .Subtotal = _Comprobante.SubTotal
                .Total = _Comprobante.Total
                .UUID = _DataSet.Tables(p.a(917050697)).Rows(0)(p.a(917077756)).ToString
                ' The line items are built from the DataSet, so they come from the edited text
                ' rather than from the loaded Comprobante.
                .Detalle = GetConceptos3_3(_DataSet)
            End With

            Return gComprobanteInfo

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region


End Class
End Namespace
