' Reads stored CFDI invoice XML files and maps them into the flat info objects used by the rest of
' the layer. Three near-identical functions load the file into the typed Comprobante model for one
' schema version and turn each tax withholding (retención) into a CLS_gRetencionesInfo tagged with
' the caller's Id. CreategComprobanteObject3_3 builds the invoice header for version 3.3 from two
' views of the same file. It reads stamp fields from a DataSet parsed from the cleaned XML text,
' and reads everything else from the typed model loaded straight from disk.
Imports System.IO
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Data
Imports System.Math
Imports System.Data.OracleClient
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.WebServiceSats
Imports ConcentradorGuardata

Namespace BusinessLayer
Partial Public Class CLS_IoXMLBAL

    ''' <summary>
    ''' Loads the file as a 3.2 comprobante and returns one entry per withholding in document order,
    ''' or an empty list when there are none. The gComprobanteInfo argument is not read here.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gRetencionesInfo)
        Try
            Dim gRetencionesInfo As CLS_gRetencionesInfo = New CLS_gRetencionesInfo
            Dim lgRetencionesInfo As List(Of CLS_gRetencionesInfo) = New List(Of CLS_gRetencionesInfo)
            Dim comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FullFileName)
            For i As Int32 = 0 To comprobante.Impuestos.Retenciones.Count - 1 Step 1
                gRetencionesInfo = New CLS_gRetencionesInfo
                With gRetencionesInfo
                    Dim _Impuesto As String = String.Empty
                    Dim _Importe As Double

                    ' Version 3.2 files may carry either the numeric code or the tax name, so both
                    ' spellings map to the same name; any other value leaves _Impuesto as an empty
                    ' string.
                    Select Case comprobante.Impuestos.Retenciones(i).impuesto.ToString()
                        Case "001", "ISR"
                            _Impuesto = "ISR"
                        Case "002", "IVA"
                            _Impuesto = "IVA"
                        Case "003", "IEPS"
                            _Impuesto = "IEPS"
                    End Select
                    ' The amount goes through its string form, so Double.Parse follows the current
                    ' culture's number format.
                    _Importe = Double.Parse(comprobante.Impuestos.Retenciones(i).importe.ToString())
                    .IdComprobante = Id

                    ' Older schemas have no separate tax key, so the key column is stored empty
                    ' and only the name is kept.
                    .Clave_Impuesto = ""
                    .impuesto = _Impuesto
                    .importe = _Importe

                    lgRetencionesInfo.Add(gRetencionesInfo)
                End With
            Next
            Return lgRetencionesInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same mapping as the 3.2 function, but it loads the file with the 2.2 model; the output shape
    ''' and the accepted tax spellings are identical.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante2_2(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gRetencionesInfo)
        Try
            Dim gRetencionesInfo As CLS_gRetencionesInfo = New CLS_gRetencionesInfo
            Dim lgRetencionesInfo As List(Of CLS_gRetencionesInfo) = New List(Of CLS_gRetencionesInfo)
            Dim comprobante As Facturak.EntityObjects.cfdv2_2.Comprobante = Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FullFileName)
            For i As Int32 = 0 To comprobante.Impuestos.Retenciones.Count - 1 Step 1
                gRetencionesInfo = New CLS_gRetencionesInfo
                With gRetencionesInfo
                    Dim _Impuesto As String = String.Empty
                    Dim _Importe As Double

                    Select Case comprobante.Impuestos.Retenciones(i).impuesto.ToString()
                        Case "001", "ISR"
                            _Impuesto = "ISR"
                        Case "002", "IVA"
                            _Impuesto = "IVA"
                        Case "003", "IEPS"
                            _Impuesto = "IEPS"
                    End Select
                    _Importe = Double.Parse(comprobante.Impuestos.Retenciones(i).importe.ToString())
                    .IdComprobante = Id

                    .Clave_Impuesto = ""
                    .impuesto = _Impuesto
                    .importe = _Importe

                    lgRetencionesInfo.Add(gRetencionesInfo)
                End With
            Next
            Return lgRetencionesInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Version 3.3 variant: the same per-withholding mapping, but the model exposes capitalised
    ''' Impuesto/Importe members and only numeric codes are recognised.
    ''' </summary>
    Public Shared Function ImpuestosRetencionesComprobante3_3(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer) As List(Of CLS_gRetencionesInfo)
        Try
            Dim gRetencionesInfo As CLS_gRetencionesInfo = New CLS_gRetencionesInfo
            Dim lgRetencionesInfo As List(Of CLS_gRetencionesInfo) = New List(Of CLS_gRetencionesInfo)
            Dim comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FullFileName)
            For i As Int32 = 0 To comprobante.Impuestos.Retenciones.Count - 1 Step 1
                gRetencionesInfo = New CLS_gRetencionesInfo
                With gRetencionesInfo
                    Dim _Impuesto As String = String.Empty
                    Dim _Importe As Double

                    ' Only 001, 002 and 003 get a name; a name such as "ISR" in this field yields
                    ' an empty impuesto, while Clave_Impuesto still keeps the raw value.
                    Select Case comprobante.Impuestos.Retenciones(i).Impuesto.ToString()
                        Case "001"
                            _Impuesto = "ISR"
                        Case "002"
                            _Impuesto = "IVA"
                        Case "003"
                            _Impuesto = "IEPS"
                    End Select
                    _Importe = Double.Parse(comprobante.Impuestos.Retenciones(i).Importe.ToString())

                    .IdComprobante = Id
                    ' Unlike the older versions, the raw code is kept as well, so a code of 002
                    ' yields Clave_Impuesto "002" and impuesto "IVA".
                    .Clave_Impuesto = comprobante.Impuestos.Retenciones(i).Impuesto.ToString()
                    .impuesto = _Impuesto
                    .importe = _Importe

                    lgRetencionesInfo.Add(gRetencionesInfo)
                End With
            Next
            Return lgRetencionesInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fills gComprobanteInfo, or a new instance when Nothing is passed, with header, receptor,
    ''' stamp and concept data from a 3.3 file, and returns it. Any failure, including a missing
    ''' stamp table, is rethrown to the caller.
    ''' </summary>
    Public Shared Function CreategComprobanteObject3_3(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal FullFileName As String, ByVal Id As Integer, Optional _ConnectionString As String = "") As CLS_gComprobanteInfo
        Try
            ' An empty or missing connection string falls back to the system-wide one; the helper
            ' instance below carries it for its file and node operations.
            If String.IsNullOrEmpty(_ConnectionString) Then _ConnectionString = CONFIG.SystemConnectionString

            Dim oComprobanteInfo As CLS_ComprobanteInfo = New CLS_ComprobanteInfo
            Dim oCLS_IoXMLBAL As New CLS_IoXMLBAL With {.ConnectionString = _ConnectionString}

            ' The raw text has the two-character sequences shown turned into ü and Ü before the
            ' addenda and complement nodes are stripped from CFDXML.
            oComprobanteInfo.CFDXML = (oCLS_IoXMLBAL.ReadTextFile(FullFileName, Nothing)).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
            oCLS_IoXMLBAL.RemoveAddendaNode(oComprobanteInfo)
            oCLS_IoXMLBAL.RemoveComplementosNode(oComprobanteInfo)

            Dim StringReader As New StringReader(oComprobanteInfo.CFDXML)

            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If
            Dim dataSet As New DataSet
            ' The DataSet is parsed from the cleaned text, whereas the typed model below reloads
            ' the original file, so both sources must describe the same document.
            dataSet.ReadXml(StringReader)
            ' Declared as Object, so member access on comprobante is late-bound and a misspelled
            ' member only fails at run time.
            Dim comprobante As Object = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FullFileName)
            Dim conceptos As New List(Of CLS_gComprobanteDetalleInfo)
            ' Normalising a missing Serie to an empty string means .Serie below is never Nothing.
            If comprobante.Serie Is Nothing Then
                comprobante.Serie = String.Empty
            End If
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If
            With gComprobanteInfo
                .CondicionesDePago = comprobante.CondicionesDePago
                .Descuento = comprobante.Descuento
                .EmisorRazonSocial = comprobante.Emisor.Nombre
                .EmisorRFC = comprobante.Emisor.Rfc

                .InvoiceDate = comprobante.Fecha
                ' All stamp fields come from the first row of the TimbreFiscalDigital table; if
                ' that table or row is absent, the lookup throws.
                .FechaTimbrado = dataSet.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado").ToString

                .Folio = comprobante.Folio

                .FormaDePago = comprobante.FormaPago
                .IdgMaestra = Id

                'IEPS IMPUESTO NO TRANSLADADO

                If comprobante.Impuestos.Traslados.Count > 0 Then
                    ' Only transfers with code 002 are added to .Iva, and the += accumulates onto
                    ' any value already present. For example, 16.00 and 4.00 transfers add 20.00,
                    ' while IEPS and ISR transfers are ignored.
                    For Each item As Facturak.EntityObjects.cfdv3_3.ComprobanteImpuestosTraslado In comprobante.Impuestos.Traslados

                        Select Case item.Impuesto

                            Case "002" 'iva
                                .Iva += Convert.ToDouble(item.Importe)
                            Case Else
                        End Select
                    Next

                End If
                .NoCertificadoSAT = dataSet.Tables("TimbreFiscalDigital").Rows(0)("noCertificadoSAT").ToString

                .Confirmacion = comprobante.Confirmacion

                .CfdiRelacionadoTipoRelacion = comprobante.CfdiRelacionados.TipoRelacion
                ' The related UUIDs are joined into one comma-separated string. With three entries
                ' A, B and C, the IIf appends a comma after i=0 and i=1 but not after i=2, giving
                ' "A,B,C".
                Dim TotalRelacionados As Object = comprobante.CfdiRelacionados.CfdiRelacionado.Count
                If TotalRelacionados > 0 Then

                    Dim strUUIDS As String = ""
                    For i As Int32 = 0 To TotalRelacionados - 1
                        strUUIDS += comprobante.CfdiRelacionados.CfdiRelacionado(i).UUID + IIf(i < TotalRelacionados - 1, ",", "")
                    Next

                    ' When there are no related documents, CfdiRelacionadoUUID keeps whatever
                    ' value the passed-in object already had.
                    .CfdiRelacionadoUUID = strUUIDS
                End If

                .ReceptorRazonSocial = comprobante.Receptor.Nombre
                .ReceptorRFC = comprobante.Receptor.Rfc

                .ReceptorResidenciafiscal = comprobante.Receptor.ResidenciaFiscal
                .ReceptorNumregidtrib = comprobante.Receptor.NumRegIdTrib
                .ReceptorUsoCFDI = comprobante.Receptor.UsoCFDI

                .SelloCFD = dataSet.Tables("TimbreFiscalDigital").Rows(0)("SelloCFD").ToString

                .SelloSAT = dataSet.Tables("TimbreFiscalDigital").Rows(0)("SelloSAT").ToString
                .Serie = comprobante.Serie
                .Subtotal = comprobante.SubTotal
                .Total = comprobante.Total
                .UUID = dataSet.Tables("TimbreFiscalDigital").Rows(0)("UUID").ToString

                ' Concept lines come from the same DataSet, not from the typed model.
                .Detalle = GetConceptos3_3(dataSet)
            End With

            Return gComprobanteInfo

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
