' Turns stored invoice (CFDI) rows and XML files into the entity objects the rest of the program
' persists. CreategMaestraObject copies a DataRow's columns into a CLS_gMaestraInfo. It maps the
' one-letter TipoComprobante code to a word and uses that word to look up an unclassified grouping
' through CLS_AgrupacionesBAL. The version-dispatch overloads take a file path, or read it from a
' row's FullFileName column, and choose a parser by the version string: "2.2" and "3.2" get their
' own, and every other value goes to the 3.3 path. Each traslado parser loads the XML into a
' version-specific Comprobante and emits one CLS_gTrasladosInfo per transferred tax, stamped with
' the caller's Id.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports System.IO.Compression
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3

Namespace BusinessLayer
    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Returns Nothing only when Row is Nothing. Otherwise every column below except Sucursal
        ''' must exist in the table, and any failure propagates to the caller.
        ''' </summary>
        Public Shared Function CreategMaestraObject(Row As DataRow) As CLS_gMaestraInfo
            Try
                If Row IsNot Nothing Then
                    Dim gMaestraInfo As New CLS_gMaestraInfo
                    Dim AgrupacionesBAL As New CLS_AgrupacionesBAL
                    With gMaestraInfo
                        ' Folio and uuid turn DBNull into an empty string and are trimmed.
                        .Folio = If(Row("Folio") IsNot DBNull.Value, Row("Folio").ToString.Trim, "")
                        ' The "%K" format is non-empty only when the parsed text carried a zone,
                        ' either an offset or Z. Such values are normalised to UTC, so 10:00-06:00
                        ' is stored as 16:00. A value without a zone is stored unchanged.
                        If Not String.IsNullOrEmpty(DateTime.Parse(Row("FechaTimbrado")).ToString("%K")) Then
                            .FechaTimbrado = DateTimeOffset.Parse(Row("FechaTimbrado")).UtcDateTime
                        Else
                            .FechaTimbrado = DateTime.Parse(Row("FechaTimbrado"))
                        End If
                        If Not String.IsNullOrEmpty(DateTime.Parse(Row("FechaFacturacion")).ToString("%K")) Then
                            .FechaFacturacion = DateTimeOffset.Parse(Row("FechaFacturacion")).UtcDateTime
                        Else
                            .FechaFacturacion = DateTime.Parse(Row("FechaFacturacion"))
                        End If
                        ' These numeric and CStr conversions have no DBNull guard, so a null Iva,
                        ' Origen, Subtotal or Total throws here.
                        .Iva = CDbl(Row("Iva"))
                        .Origen = CStr(Row("Origen"))
                        ' DBNull.ToString gives an empty string, so null names and RFCs become ""
                        ' rather than throwing.
                        .RazonSocialEmisor = Row("RazonSocialEmisor").ToString.Trim
                        .RazonSocialReceptor = Row("RazonSocialReceptor").ToString.Trim
                        .RFCEmisor = Row("RFCEmisor").ToString.Trim
                        .RFCReceptor = Row("RFCReceptor").ToString.Trim
                        ' Serie is null-guarded like Folio, but it is kept untrimmed.
                        .Serie = If(Row("Serie") IsNot DBNull.Value, Row("Serie").ToString, "")
                        .Subtotal = CDbl(Row("Subtotal"))
                        .Total = CDbl(Row("Total"))
                        .uuid = If(Row("uuid") IsNot DBNull.Value, Row("uuid").ToString.Trim, "")
                        .XML = Row("XML").ToString
                        .VersionCFDI = Row("Version").ToString
                        ' Each test compares the trimmed code. Here N maps to "egreso", while the
                        ' ConnectionString overload maps it to "nomina".
                        If Trim(CStr(Row("TipoComprobante"))) = "I" Then .TipoComprobante = "ingreso"
                        If Trim(CStr(Row("TipoComprobante"))) = "E" Then .TipoComprobante = "egreso"
                        If Trim(CStr(Row("TipoComprobante"))) = "T" Then .TipoComprobante = "traslado"
                        If Trim(CStr(Row("TipoComprobante"))) = "N" Then .TipoComprobante = "egreso"
                        If Trim(CStr(Row("TipoComprobante"))) = "P" Then .TipoComprobante = "pago"
                        ' Any code outside I, E, T, N and P is kept as-is, untrimmed. For example,
                        ' " X " stays " X ".
                        If Trim(CStr(Row("TipoComprobante"))) <> "I" AndAlso Trim(CStr(Row("TipoComprobante"))) <> "E" AndAlso Trim(CStr(Row("TipoComprobante"))) <> "T" AndAlso Trim(CStr(Row("TipoComprobante"))) <> "N" AndAlso Trim(CStr(Row("TipoComprobante"))) <> "P" Then .TipoComprobante = CStr(Row("TipoComprobante"))
                        ' The source column Anio fills the Año property.
                        .Año = CInt(Row("Anio"))
                        .Mes = CStr(Row("Mes"))
                        .Moneda = Row("Moneda").ToString.Trim
                        ' TipoDeCambio is set only when the column passes IsNumeric. For example,
                        ' "17.5" gives 17.5, while an empty or null value leaves the property at
                        ' its default.
                        If IsNumeric(Row("TipoCambio")) Then .TipoDeCambio = CDbl(IIf(IsDBNull(Row("TipoCambio")), 0, Row("TipoCambio")))
                        ' Sucursal is optional: tables without the column, or rows where it is
                        ' null, leave the property untouched.
                        If Row.Table.Columns.Contains("Sucursal") AndAlso Not IsDBNull(Row("Sucursal")) Then .Sucursal = CInt(Row("Sucursal"))
                        .Informacion = "No se ha validado este documento."
                        ' The grouping search runs in this order: the mapped type first, then
                        ' "egreso" for N codes, then "ingreso" for any type. For example, a "pago"
                        ' row from an origin with no pago grouping gets the ingreso grouping. If
                        ' every lookup misses, AgrupacionId keeps its default.
                        Dim AgrupacionInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)
                        If Trim(CStr(Row("TipoComprobante"))) = "N" Then
                            If AgrupacionInfo Is Nothing Then
                                AgrupacionInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(.Origen, "egreso")
                            End If
                        End If
                        If AgrupacionInfo Is Nothing Then
                            AgrupacionInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(.Origen, "ingreso")
                        End If
                        If AgrupacionInfo IsNot Nothing Then
                            .AgrupacionId = AgrupacionInfo.Id
                        End If
                        ' FormaDePago and MetodoDePago use CStr, and Cancelado uses CBool, so
                        ' nulls in these columns throw.
                        .FormaDePago = CStr(Row("FormaDePago"))
                        .MetodoDePago = CStr(Row("MetodoDePago"))
                        .Cancelado = CBool(Row("Cancelado"))
                    End With
                    Return gMaestraInfo
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Unlike the overload above, this one uses implicit conversions, has no null handling and
        ''' no grouping fallback. With no grouping found, AgrupacionId keeps its default.
        ''' </summary>
        Public Shared Function CreategMaestraObject(Row As DataRow, ConnectionString As String) As CLS_gMaestraInfo
            Try
                If Row IsNot Nothing Then
                    Dim gMaestraInfo As New CLS_gMaestraInfo
                    ' Unlike the first overload, the grouping lookup here runs against the
                    ' caller's connection string.
                    Dim AgrupacionesBAL As New CLS_AgrupacionesBAL With {.ConnectionString = ConnectionString}
                    With gMaestraInfo
                        ' Dates are assigned directly, without the zone check and UTC conversion
                        ' done by the first overload.
                        .FechaTimbrado = Row("FechaTimbrado")
                        .FechaFacturacion = Row("FechaFacturacion")
                        .Folio = Row("Folio")
                        .Iva = Row("Iva")
                        .Origen = Row("Origen")
                        .RazonSocialEmisor = Convert.ToString(Row("RazonSocialEmisor"))
                        .RazonSocialReceptor = Convert.ToString(Row("RazonSocialReceptor"))
                        .RFCEmisor = Row("RFCEmisor")
                        .RFCReceptor = Row("RFCReceptor")
                        .Serie = Row("Serie")
                        .Subtotal = Row("Subtotal")
                        .Total = Row("Total")
                        .uuid = Row("uuid")
                        .XML = Row("XML")
                        .VersionCFDI = Row("Version").ToString
                        If Trim(Row("TipoComprobante")) = "I" Then .TipoComprobante = "ingreso"
                        If Trim(Row("TipoComprobante")) = "E" Then .TipoComprobante = "egreso"
                        If Trim(Row("TipoComprobante")) = "T" Then .TipoComprobante = "traslado"
                        ' Because N becomes "nomina" here, the grouping lookup below searches for
                        ' a nomina grouping.
                        If Trim(Row("TipoComprobante")) = "N" Then .TipoComprobante = "nomina"
                        If Trim(Row("TipoComprobante")) = "P" Then .TipoComprobante = "pago"
                        If Trim(Row("TipoComprobante")) <> "I" AndAlso Trim(Row("TipoComprobante")) <> "E" AndAlso Trim(Row("TipoComprobante")) <> "T" AndAlso Trim(Row("TipoComprobante")) <> "N" AndAlso Trim(Row("TipoComprobante")) <> "P" Then .TipoComprobante = Row("TipoComprobante")
                        .Año = Row("Anio")
                        .Mes = Row("Mes")
                        .Moneda = Row("Moneda")
                        ' TipoCambio is assigned unconditionally. Sucursal, FormaDePago and
                        ' MetodoDePago are never set by this overload.
                        .TipoDeCambio = Row("TipoCambio")
                        .Informacion = "No se ha validado este documento."
                        ' There is a single lookup with the mapped type. A miss leaves
                        ' AgrupacionId unset, as the summary above states.
                        Dim AgrupacionInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)
                        If AgrupacionInfo IsNot Nothing Then .AgrupacionId = AgrupacionInfo.Id
                        .Cancelado = Row("Cancelado")
                    End With
                    Return gMaestraInfo
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads the path from the row's FullFileName column and delegates to the string overload.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(Row As DataRow, Id As Integer, version_comprobante As String, Optional _ConnectionString As String = "") As CLS_gComprobanteInfo
            Return CreategComprobanteObject(Row("FullFileName"), Id, version_comprobante, _ConnectionString)
        End Function
        ''' <summary>
        ''' The version must match exactly. "2.2" and "3.2" are routed explicitly, and anything
        ''' else, such as "3.3", "4.0" or "", falls to the 3.3 builder. _ConnectionString is
        ''' forwarded only on that last path.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(FullFileName As String, Id As Integer, version_comprobante As String, Optional _ConnectionString As String = "") As CLS_gComprobanteInfo
            If version_comprobante = "2.2" Then
                Return CreategComprobanteObject2_2(Nothing, FullFileName, Id)
            ElseIf version_comprobante = "3.2" Then
                Return CreategComprobanteObject(Nothing, FullFileName, Id)
            Else
                Return CreategComprobanteObject3_3(Nothing, FullFileName, Id, _ConnectionString)
            End If
        End Function
        ''' <summary>
        ''' Reads FullFileName from the row and dispatches by version, like
        ''' CreategComprobanteObject.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante(Row As DataRow, Id As Integer, version_comprobante As String) As List(Of CLS_gTrasladosInfo)
            Return ImpuestosTrasladosComprobante(Row("FullFileName"), Id, version_comprobante)
        End Function
        ''' <summary>
        ''' Exact string match again: values other than "2.2" and "3.2" use the 3.3 parser.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante(FullFileName As String, Id As Integer, version_comprobante As String) As List(Of CLS_gTrasladosInfo)
            If version_comprobante = "2.2" Then
                Return ImpuestosTrasladosComprobante2_2(Nothing, FullFileName, Id)
            ElseIf version_comprobante = "3.2" Then
                ' Passing Nothing first with a String path and an Integer Id selects the
                ' three-argument 3.2 parser below.
                Return ImpuestosTrasladosComprobante(Nothing, FullFileName, Id)
            Else
                Return ImpuestosTrasladosComprobante3_3(Nothing, FullFileName, Id)
            End If
        End Function
        ''' <summary>
        ''' Parses a 3.2 comprobante and returns one traslado entry per transferred tax, in document
        ''' order.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante(gComprobanteInfo As CLS_gComprobanteInfo, FullFileName As String, Id As Integer) As List(Of CLS_gTrasladosInfo)
            Try
                Dim gTrasladosInfo As New CLS_gTrasladosInfo
                Dim gTrasladosList As New List(Of CLS_gTrasladosInfo)
                Dim xComprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante
                ' Loads and deserialises the whole XML file. Load or parse errors propagate to the
                ' caller.
                xComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FullFileName)

                For i = 0 To xComprobante.Impuestos.Traslados.Count - 1
                    ' A fresh instance per iteration keeps the list entries independent.
                    gTrasladosInfo = New CLS_gTrasladosInfo
                    With gTrasladosInfo
                        Dim impuesto As String = String.Empty
                        Dim importe As Double
                        ' Both numeric codes and names are accepted. For example, "002" and "IVA"
                        ' both give "IVA", and any other value leaves impuesto empty.
                        Select Case xComprobante.Impuestos.Traslados(i).impuesto.ToString
                            Case "001", "ISR"
                                impuesto = "ISR"
                            Case "002", "IVA"
                                impuesto = "IVA"
                            Case "003", "IEPS"
                                impuesto = "IEPS"
                        End Select
                        ' An empty importe becomes 0. Otherwise Double.Parse reads the text using
                        ' the current culture.
                        importe = If(xComprobante.Impuestos.Traslados(i).importe.ToString = "", 0, Double.Parse(xComprobante.Impuestos.Traslados(i).importe.ToString))
                        .IdComprobante = Id
                        ' The 3.2 schema carries no tax key or factor type, so both are stored as
                        ' empty strings to keep rows uniform with 3.3.
                        .Clave_Impuesto = ""
                        .TipoFactor = ""
                        .impuesto = impuesto
                        .importe = importe
                        ' The rate goes from its string form into a Decimal through CDec.
                        .tasa = CDec(xComprobante.Impuestos.Traslados(i).tasa.ToString)
                        gTrasladosList.Add(gTrasladosInfo)
                    End With
                Next
                Return gTrasladosList
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Same mapping as the 3.2 parser, but it reads the file with the 2.2 schema classes.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante2_2(gComprobanteInfo As CLS_gComprobanteInfo, FullFileName As String, Id As Integer) As List(Of CLS_gTrasladosInfo)
            Try
                Dim gTrasladosInfo As New CLS_gTrasladosInfo
                Dim gTrasladosList As New List(Of CLS_gTrasladosInfo)
                Dim xComprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante
                xComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FullFileName)

                For i = 0 To xComprobante.Impuestos.Traslados.Count - 1
                    gTrasladosInfo = New CLS_gTrasladosInfo
                    With gTrasladosInfo
                        Dim impuesto As String = String.Empty
                        Dim importe As Double
                        ' Like the 3.2 parser, this accepts numeric codes or names, and unknown
                        ' values give an empty impuesto.
                        Select Case xComprobante.Impuestos.Traslados(i).impuesto.ToString
                            Case "001", "ISR"
                                impuesto = "ISR"
                            Case "002", "IVA"
                                impuesto = "IVA"
                            Case "003", "IEPS"
                                impuesto = "IEPS"
                        End Select
                        importe = If(xComprobante.Impuestos.Traslados(i).importe.ToString = "", 0, Double.Parse(xComprobante.Impuestos.Traslados(i).importe.ToString))
                        .IdComprobante = Id
                        ' As in 3.2, the key and factor type are blank because the schema lacks
                        ' them.
                        .Clave_Impuesto = ""
                        .TipoFactor = ""
                        .impuesto = impuesto
                        .importe = importe
                        .tasa = CDec(xComprobante.Impuestos.Traslados(i).tasa.ToString)
                        gTrasladosList.Add(gTrasladosInfo)
                    End With
                Next
                Return gTrasladosList
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' The 3.3 parser also fills the tax key and factor type, and takes the rate from
        ''' TasaOCuota.
        ''' </summary>
        Public Shared Function ImpuestosTrasladosComprobante3_3(gComprobanteInfo As CLS_gComprobanteInfo, FullFileName As String, Id As Integer) As List(Of CLS_gTrasladosInfo)
            Try
                Dim gTrasladosInfo As New CLS_gTrasladosInfo
                Dim gTrasladosList As New List(Of CLS_gTrasladosInfo)
                Dim xComprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante
                xComprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FullFileName)

                For i = 0 To xComprobante.Impuestos.Traslados.Count - 1
                    gTrasladosInfo = New CLS_gTrasladosInfo
                    With gTrasladosInfo
                        Dim impuesto As String = String.Empty
                        Dim importe As Double
                        ' Only the numeric codes are recognised here, so a name such as "IVA"
                        ' yields an empty impuesto.
                        Select Case xComprobante.Impuestos.Traslados(i).Impuesto.ToString
                            Case "001"
                                impuesto = "ISR"
                            Case "002"
                                impuesto = "IVA"
                            Case "003"
                                impuesto = "IEPS"
                        End Select
                        ' An empty Importe becomes 0, and any other value is parsed as a Double.
                        importe = If(xComprobante.Impuestos.Traslados(i).Importe.ToString = "", 0, Double.Parse(xComprobante.Impuestos.Traslados(i).Importe.ToString))
                        .IdComprobante = Id
                        ' Keeps the raw code alongside the mapped name. For example, Impuesto
                        ' "002" with TasaOCuota 0.160000 gives impuesto "IVA", Clave_Impuesto
                        ' "002" and tasa 0.16.
                        .Clave_Impuesto = xComprobante.Impuestos.Traslados(i).Impuesto.ToString
                        .TipoFactor = xComprobante.Impuestos.Traslados(i).TipoFactor.ToString
                        .impuesto = impuesto
                        .importe = importe
                        ' TasaOCuota holds either a rate or a fixed quota depending on TipoFactor,
                        ' and both are stored in tasa.
                        .tasa = CDec(xComprobante.Impuestos.Traslados(i).TasaOCuota.ToString)
                        gTrasladosList.Add(gTrasladosInfo)
                    End With
                Next
                Return gTrasladosList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Reads FullFileName from the row and delegates to the version dispatcher for retenciones.
        ''' </summary>
        Public Shared Function ImpuestosRetencionesComprobante(Row As DataRow, Id As Integer, version_comprobante As String) As List(Of CLS_gRetencionesInfo)
            Return ImpuestosRetencionesComprobante(Row("FullFileName"), Id, version_comprobante)
        End Function
        ''' <summary>
        ''' Uses the same routing rule as the traslado dispatcher: only exact "2.2" and "3.2" avoid
        ''' the 3.3 path.
        ''' </summary>
        Public Shared Function ImpuestosRetencionesComprobante(FullFileName As String, Id As Integer, version_comprobante As String) As List(Of CLS_gRetencionesInfo)
            If version_comprobante = "2.2" Then
                Return ImpuestosRetencionesComprobante2_2(Nothing, FullFileName, Id)
            ElseIf version_comprobante = "3.2" Then
                Return ImpuestosRetencionesComprobante(Nothing, FullFileName, Id)
            Else
                Return ImpuestosRetencionesComprobante3_3(Nothing, FullFileName, Id)
            End If
        End Function

    End Class
End Namespace
