' Turns invoice data into this project's entity objects and moves processed invoice files into
' output folders. Local transfer taxes are read from the implocal:ImpuestosLocales complement of
' parsed 3.2 and 3.3 comprobantes. Master records are filled from DataRows. Each
' CreategMaestraObject overload maps one row onto a CLS_gMaestraInfo, then asks
' CLS_AgrupacionesBAL for an unclassified grouping keyed by origin and normalized voucher type.
' CreategComprobanteObject and ImpuestosTrasladosComprobante only switch on a version string to
' pick a version-specific overload. Movexml places a file into a date-named or caller-named
' subfolder, replacing any file of the same name there.
Imports System.IO
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Math
Namespace Business
Partial Public Class CLS_IoXMLBAL

#Region " Propiedades "

#End Region

#Region " Funciones Para Comprobantes Version 3.3 "

    ''' <summary>
    ''' Consulta los TRASLADOS LOCALES de un comprobante 3.3
    ''' </summary>
    Public Function GetTrasladosLocales33(ByVal IdComprobante As Integer, ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante) As List(Of CLS_gTrasladosInfo)
        ' Any failure in the parse, such as a null Complemento, a fragment DataSet cannot read or
        ' a missing @ImpLocTraslado column, is rethrown as a new Exception. Its message is
        ' formatted around the inner message, and the original exception is not attached.
        Try
            Dim Trasladoslist As New List(Of CLS_gTrasladosInfo)
            ' Complemento.Any holds the complement's elements as raw XmlElements. Each one is
            ' tested by name, so complements of other kinds pass through untouched.
            For Each elem As XmlElement In Comprobante.Complemento.Any
                ' The match is on the qualified name including the implocal prefix, so the same
                ' element written under another prefix is not recognised.
                If elem.Name = "implocal:ImpuestosLocales" Then
                    If (elem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0) Then
                        ' GetElementsByTagName searches all descendants, so every TrasladosLocales
                        ' node under the complement is handled in turn, each into its own DataSet.
                        For c = 0 To elem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                            Dim oNode As XmlNode = elem.GetElementsByTagName("implocal:TrasladosLocales").Item(c)
                            ' The node's OuterXml is re-read as a standalone element fragment so
                            ' DataSet.ReadXml can infer a table from it. Each TrasladosLocales
                            ' node is expected to yield rows exposing @ImpLocTraslado and
                            ' @Importe.
                            Dim newXmlReader As XmlTextReader = New XmlTextReader(oNode.OuterXml, XmlNodeType.Element, Nothing)
                            Dim dsBase As New DataSet
                            dsBase.ReadXml(newXmlReader)
                            ' These two checks make a fragment that infers no table contribute
                            ' nothing, instead of failing on Tables(0).
                            If dsBase.Tables IsNot Nothing Then
                                If dsBase.Tables.Count > 0 Then
                                    Dim dtBase As DataTable = dsBase.Tables(0)
                                    Dim TRLocal As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gTrasladosInfo
                                    For Each rower As DataRow In dtBase.Rows
                                        ' The tax name is upper-cased before matching, so "iva"
                                        ' and "Isr" are accepted. Rows with any other tax name add
                                        ' nothing to the list.
                                        Select Case rower("@ImpLocTraslado").ToString().ToUpper()
                                            Case "IVA", "ISR"
                                                TRLocal = New CLS_gTrasladosInfo
                                                TRLocal.Id = 0
                                                TRLocal.IdComprobante = IdComprobante
                                                TRLocal.impuesto = "IVA"
                                                ' Importe is copied only when the column exists and
                                                ' is not DBNull; otherwise the entry keeps the
                                                ' default value of CLS_gTrasladosInfo.
                                                If dtBase.Columns.Contains("@Importe") AndAlso Not IsDBNull(rower("@Importe")) Then TRLocal.importe = rower("@Importe")
                                                Trasladoslist.Add(TRLocal)
                                        End Select
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            ' When no ImpuestosLocales element or no qualifying row is found, the result is an
            ' empty list, not Nothing.
            Return Trasladoslist
        Catch ex As Exception
            Throw New Exception(String.Format(p.a(917051043), ex.Message))
        End Try
    End Function

#End Region

#Region " Sub Funciones "

    ''' <summary>
    ''' Mueve un archivo a la ruta con los subdirectorios correspondientes
    ''' </summary>
    ''' <param name="fullFileName">
    ''' Ruta completa del archivo
    ''' </param>
    ''' <param name="OutputDirectory">
    ''' Ruta de salida donde se colocara el archivo
    ''' Ejemplo:
    ''' D:\Facturacion
    ''' </param>
    ''' <param name="OutputSubDirectory">
    ''' Subdirectorio donde se colocara el archivo 
    ''' </param>
    ''' <remarks>
    ''' Si no se indica subdirectorio, en la RUTA DE SALIDA se creara un subdirectorio con la fecha actual
    ''' </remarks>
    Public Shared Sub Movexml(ByVal fullFileName As String, ByVal OutputDirectory As String, Optional ByVal OutputSubDirectory As String = "")
        Try
            ' If either the file name or the output directory is null or empty, the call does
            ' nothing and reports nothing.
            If Not String.IsNullOrEmpty(OutputDirectory) AndAlso Not String.IsNullOrEmpty(fullFileName) Then
                'Extrae el nombre del archivo
                Dim filtered As String = fullFileName.Split("\"c).Last
                Dim FechaCarpeta As String
                ' A whitespace-only subdirectory counts as absent because of Trim. Passing Nothing
                ' explicitly instead of relying on the default throws here.
                If OutputSubDirectory.Trim = String.Empty Then
                    ' The folder name is built by formatting today's day and month, each
                    ' left-padded to two digits, with the year unpadded. Day 5 of month 3 supplies
                    ' "05" and "03".
                    FechaCarpeta = Path.Combine(OutputDirectory, String.Format(p.a(917050981), Now.Day.ToString.PadLeft(2, "0"c), Now.Month.ToString.PadLeft(2, "0"c), Now.Year))
                Else
                    FechaCarpeta = Path.Combine(OutputDirectory, OutputSubDirectory)
                End If

                'Verificamos si existen las subrutas y las creamos si no existen
                If Not Directory.Exists(FechaCarpeta) Then Directory.CreateDirectory(FechaCarpeta)

                'Generamos la ruta de salida completa
                Dim ndulldestinationfullfile As String = Path.Combine(FechaCarpeta, filtered)

                'Movemos el archivo
                If File.Exists(fullFileName) AndAlso Not String.Equals(Path.GetFullPath(fullFileName), Path.GetFullPath(ndulldestinationfullfile), StringComparison.OrdinalIgnoreCase) Then
                    ' File.Move throws when the destination exists, so an older file of the same
                    ' name is deleted first and the new one replaces it.
                    If File.Exists(ndulldestinationfullfile) Then File.Delete(ndulldestinationfullfile)
                    File.Move(fullFileName, ndulldestinationfullfile)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Only the month of FechaPago matters; the day and year play no part, and each of the twelve
    ''' months has its own keyed return value.
    ''' </summary>
    Public Function GetMonthName(ByVal FechaPago As DateTime) As String
        Select Case FechaPago.Month
            Case 1
                Return p.a(917058627)
            Case 2
                Return p.a(917058647)
            Case 3
                Return p.a(917058621)
            Case 4
                Return p.a(917058561)
            Case 5
                Return p.a(917058589)
            Case 6
                Return p.a(917059566)
            Case 7
                Return p.a(917059570)
            Case 8
                Return p.a(917059526)
            Case 9
                Return p.a(917059501)
            Case 10
                Return p.a(917059516)
            Case 11
                Return p.a(917059461)
            Case 12
                Return p.a(917059436)
        End Select
        Return Nothing
    End Function

    Public Shared Function GetCFDValidateDT() As DataTable
        Dim dtResultados As New DataTable
        ' The table gets only the columns and types declared in the schema resource and starts
        ' with no rows. Callers fill it with validation results.
        dtResultados.ReadXmlSchema(New StringReader(My.Resources.New_Schemas_1))
        Return dtResultados
    End Function

#End Region

#Region " Creacion de Objetos "

    ''' <summary>
    ''' Returns Nothing when Row is Nothing. Any conversion or parse error is rethrown to the
    ''' caller.
    ''' </summary>
    Public Shared Function CreategMaestraObject(ByVal Row As System.Data.DataRow) As CLS_gMaestraInfo
        Try
            If Row IsNot Nothing Then
                Dim infoGMaestraInfo As New CLS_gMaestraInfo
                ' This CLS_AgrupacionesBAL is created without setting ConnectionString, unlike the
                ' overload that receives one.
                Dim AgrupacionesBAL As New CLS_AgrupacionesBAL
                Dim Agrupacion As CLS_AgrupacionesInfo

                ' A DBNull folio becomes an empty string; otherwise the value is trimmed.
                infoGMaestraInfo.Folio = If(Row(p.a(917062968)) Is DBNull.Value, String.Empty, Row(p.a(917062968)).ToString.Trim)
                ' DateTime.Parse here throws on DBNull or on text it cannot read, so the
                ' stamping-date column must always hold a date.
                Dim dtFecha As DateTime = DateTime.Parse(Row(p.a(917064432)))
                If Not String.IsNullOrEmpty(dtFecha.ToString(p.a(917050996))) Then
                    ' DateTimeOffset.Parse keeps any offset written in the text and UtcDateTime
                    ' shifts to UTC. A value ending 10:00:00-06:00 is stored as 16:00 UTC. Text
                    ' without an offset is taken as local time.
                    Dim FechaTimbrado As DateTimeOffset = DateTimeOffset.Parse(Row(p.a(917064432)), Nothing)
                    infoGMaestraInfo.FechaTimbrado = FechaTimbrado.UtcDateTime
                Else
                    infoGMaestraInfo.FechaTimbrado = DateTime.Parse(Row(p.a(917064432)))
                End If

                ' The billing date goes through the same parse and UTC conversion as the stamping
                ' date above.
                dtFecha = DateTime.Parse(Row(p.a(917056439)))
                If Not String.IsNullOrEmpty(dtFecha.ToString(p.a(917050996))) Then
                    Dim FechaFacturacion As DateTimeOffset = DateTimeOffset.Parse(Row(p.a(917056439)), Nothing)
                    infoGMaestraInfo.FechaFacturacion = FechaFacturacion.UtcDateTime
                Else
                    infoGMaestraInfo.FechaFacturacion = DateTime.Parse(Row(p.a(917056439)))
                End If

                ' Columns read through ToString become an empty string on DBNull, but directly
                ' assigned columns such as this one go through Object conversion and fail on
                ' DBNull.
                infoGMaestraInfo.Iva = Row(p.a(917064388))
                infoGMaestraInfo.Origen = Row(p.a(917076109))
                infoGMaestraInfo.RazonSocialEmisor = Row(p.a(917056412)).ToString.Trim()
                infoGMaestraInfo.RazonSocialReceptor = Row(p.a(917056356)).ToString.Trim()
                infoGMaestraInfo.RFCEmisor = Row(p.a(917056334)).ToString.Trim()
                infoGMaestraInfo.RFCReceptor = Row(p.a(917056350)).ToString.Trim()
                infoGMaestraInfo.Serie = If(Row(p.a(917062956)) Is DBNull.Value, String.Empty, Row(p.a(917062956)).ToString)
                infoGMaestraInfo.Subtotal = Row(p.a(917065071))
                infoGMaestraInfo.Total = Row(p.a(917065084))
                infoGMaestraInfo.uuid = If(Row(p.a(917050959)) Is DBNull.Value, String.Empty, Row(p.a(917050959)).ToString.Trim())
                infoGMaestraInfo.XML = Row(p.a(917076543)).ToString
                infoGMaestraInfo.VersionCFDI = Row(p.a(917056441)).ToString()
                ' The raw voucher-type code is normalized to one of a few target values. The codes
                ' at the first and fourth Case both map to the same target, and any unlisted code
                ' is copied unchanged.
                Select Case Trim(Row(p.a(917076120)))
                    Case p.a(917075266)
                        infoGMaestraInfo.TipoComprobante = p.a(917076232)
                    Case p.a(917066505)
                        infoGMaestraInfo.TipoComprobante = p.a(917076230)
                    Case p.a(917050968)
                        infoGMaestraInfo.TipoComprobante = p.a(917076245)
                    Case p.a(917050960)
                        infoGMaestraInfo.TipoComprobante = p.a(917076230)
                    Case p.a(917075309)
                        infoGMaestraInfo.TipoComprobante = p.a(917076256)
                    Case Else 'En caso que sea TipoComprobante diferente se toma del Resultado de la consulta
                        infoGMaestraInfo.TipoComprobante = Row(p.a(917076120))
                End Select
                infoGMaestraInfo.Año = Row(p.a(917050734))
                infoGMaestraInfo.Mes = Row(p.a(917059410))
                infoGMaestraInfo.Moneda = Row(p.a(917066874)).ToString.Trim()
                ' TipoDeCambio is set only when the value passes IsNumeric; otherwise the property
                ' keeps its default.
                If IsNumeric(Row(p.a(917056288))) Then infoGMaestraInfo.TipoDeCambio = CType(IIf(IsDBNull(Row(p.a(917056288))), 0, Row(p.a(917056288))), Double)
                ' Sucursal is optional: it is read only when the result set has that column and
                ' the value is not DBNull.
                If Row.Table.Columns.Contains(p.a(917050920)) AndAlso Not IsDBNull(Row(p.a(917050920))) Then infoGMaestraInfo.Sucursal = Row(p.a(917050920))
                infoGMaestraInfo.Informacion = p.a(917050937)
                ' The grouping search runs from most to least specific. First it tries origin plus
                ' the normalized type.
                Agrupacion = AgrupacionesBAL.GetAgrupacionSinClasificar(infoGMaestraInfo.Origen, infoGMaestraInfo.TipoComprobante)
                ' Only for the one raw code matched here, a failed first search is retried with
                ' the type that the second Case produces.
                If Trim(Row(p.a(917076120))) = p.a(917050960) Then
                    If Agrupacion Is Nothing Then
                        Agrupacion = AgrupacionesBAL.GetAgrupacionSinClasificar(infoGMaestraInfo.Origen, p.a(917076230))
                    End If
                End If
                ' If every earlier search failed, the type assigned by the first Case is used as
                ' the last fallback, whatever the row's own type was.
                If Agrupacion Is Nothing Then
                    Agrupacion = AgrupacionesBAL.GetAgrupacionSinClasificar(infoGMaestraInfo.Origen, p.a(917076232))
                End If
                ' When even the fallback finds nothing, AgrupacionId keeps its default value.
                If Agrupacion IsNot Nothing Then infoGMaestraInfo.AgrupacionId = Agrupacion.Id

                infoGMaestraInfo.FormaDePago = Row(p.a(917071562))
                infoGMaestraInfo.MetodoDePago = Row(p.a(917076435))

                Return infoGMaestraInfo
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' This overload performs no DBNull handling, no trimming and no UTC conversion. Values are
    ''' assigned straight from the row through Object conversion.
    ''' </summary>
    Public Shared Function CreategMaestraObject(ByVal Row As System.Data.DataRow, ByVal ConnectionString As String) As CLS_gMaestraInfo
        Try
            If Row IsNot Nothing Then
                Dim infoGMaestraInfo As New CLS_gMaestraInfo
                Dim AgrupacionesBAL As New CLS_AgrupacionesBAL
                ' The connection string is passed on so the grouping search below runs against the
                ' caller's database.
                AgrupacionesBAL.ConnectionString = ConnectionString
                With infoGMaestraInfo
                    .FechaTimbrado = Row(p.a(917064432))
                    .FechaFacturacion = Row(p.a(917056439))
                    .Folio = Row(p.a(917062968))
                    .Iva = Row(p.a(917064388))
                    .Origen = Row(p.a(917076109))
                    .RazonSocialEmisor = Convert.ToString(Row(p.a(917056412)))
                    .RazonSocialReceptor = Convert.ToString(Row(p.a(917056356)))
                    .RFCEmisor = Row(p.a(917056334))
                    .RFCReceptor = Row(p.a(917056350))
                    .Serie = Row(p.a(917062956))
                    .Subtotal = Row(p.a(917065071))
                    .Total = Row(p.a(917065084))
                    .uuid = Row(p.a(917050959))
                    .XML = Row(p.a(917076543))
                    .VersionCFDI = Row(p.a(917056441)).ToString()
                    If Trim(Row(p.a(917076120))) = p.a(917075266) Then
                        .TipoComprobante = p.a(917076232)
                    ElseIf Trim(Row(p.a(917076120))) = p.a(917066505) Then
                        .TipoComprobante = p.a(917076230)
                    ElseIf Trim(Row(p.a(917076120))) = p.a(917050968) Then
                        .TipoComprobante = p.a(917076245)
                    ElseIf Trim(Row(p.a(917076120))) = p.a(917050960) Then
                        .TipoComprobante = p.a(917076285)
                    ElseIf Trim(Row(p.a(917076120))) = p.a(917075309) Then
                        .TipoComprobante = p.a(917076256)
                    Else
                        .TipoComprobante = Row(p.a(917076120))
                    End If
                    .Año = Row(p.a(917050734))
                    .Mes = Row(p.a(917059410))
                    .Moneda = Row(p.a(917066874))
                    .TipoDeCambio = Row(p.a(917056288))
                    .Informacion = p.a(917050937)
                    Dim Agrupacion As CLS_AgrupacionesInfo
                    Agrupacion = AgrupacionesBAL.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)
                    ' There is no fallback here: if no grouping matches, AgrupacionId keeps its
                    ' default.
                    If Agrupacion IsNot Nothing Then .AgrupacionId = Agrupacion.Id
                End With
                Return infoGMaestraInfo
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Regresa un obejto de tipo CLS_gComprobanteInfo
    ''' </summary>
    Public Shared Function CreategComprobanteObject(ByVal FullFileName As String, ByVal Id As Integer, ByVal version_comprobante As String, Optional ByVal _ConnectionString As String = "") As CLS_gComprobanteInfo
        ' Each of the first two keyed versions goes to its own builder. Every other value,
        ' including an empty one, goes to the 3.3 builder, the only path that receives the
        ' connection string.
        If version_comprobante = p.a(917050839) Then
            Return CreategComprobanteObject2_2(Nothing, FullFileName, Id)
        ElseIf version_comprobante = p.a(917049731) Then
            Return CreategComprobanteObject(Nothing, FullFileName, Id)
        Else
            Return CreategComprobanteObject3_3(Nothing, FullFileName, Id, _ConnectionString)
        End If
    End Function


    Public Shared Function ImpuestosTrasladosComprobante(ByVal FullFileName As String, ByVal Id As Integer, ByVal version_comprobante As String) As List(Of CLS_gTrasladosInfo)
        ' Only the exact strings "2.2" and "2.0" select the older parsers; anything else, even an
        ' unknown version, is parsed as 3.3.
        If version_comprobante = "2.2" Then
            Return ImpuestosTrasladosComprobante2_2(Nothing, FullFileName, Id)
        ElseIf version_comprobante = "2.0" Then
            Return ImpuestosTrasladosComprobante(Nothing, FullFileName, Id)
        Else
            Return ImpuestosTrasladosComprobante3_3(Nothing, FullFileName, Id)
        End If
    End Function

    ''' <summary>
    ''' Consulta los TRASLADOS LOCALES de un comprobante 3.2
    ''' </summary>
    Public Function GetTrasladosLocales32(ByVal IdComprobante As Integer, ByVal Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante) As List(Of CLS_gTrasladosInfo)
        ' Follows the same flow as GetTrasladosLocales33. Errors are rewrapped the same way, with
        ' a different message key.
        Try
            Dim Trasladoslist As New List(Of CLS_gTrasladosInfo)
            For Each elem As XmlElement In Comprobante.Complemento.Any
                If elem.Name = "implocal:ImpuestosLocales" Then
                    If (elem.GetElementsByTagName("implocal:TrasladosLocales").Count) > 0 Then
                        For c = 0 To elem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                            Dim oNode As XmlNode = elem.GetElementsByTagName("implocal:TrasladosLocales").Item(c)
                            Dim newXmlReader As XmlTextReader = New XmlTextReader(oNode.OuterXml, XmlNodeType.Element, Nothing)
                            Dim dsBase As New DataSet
                            dsBase.ReadXml(newXmlReader)
                            ' Tables(0) is taken without a count check; a fragment that infers no
                            ' table throws here, and the Catch rewraps the error.
                            Dim dtBase As DataTable = dsBase.Tables(0)
                            Dim TRLocal As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gTrasladosInfo
                            For Each rower As DataRow In dtBase.Rows
                                Select Case rower("@ImpLocTraslado").ToString().ToUpper()
                                    Case "IVA", "ISR"
                                        TRLocal = New CLS_gTrasladosInfo()
                                        TRLocal.Id = 0
                                        TRLocal.IdComprobante = IdComprobante
                                        TRLocal.impuesto = "IVA"
                                        ' @Importe is read unconditionally, so a missing column or
                                        ' a DBNull value raises an error that is rewrapped by the
                                        ' Catch below.
                                        TRLocal.importe = rower("@Importe")
                                        Trasladoslist.Add(TRLocal)
                                End Select
                            Next
                        Next
                    End If
                End If
            Next
            Return Trasladoslist
        Catch ex As Exception
            Throw New Exception(String.Format(p.a(917051010), ex.Message))
        End Try
    End Function

#End Region


End Class
End Namespace
