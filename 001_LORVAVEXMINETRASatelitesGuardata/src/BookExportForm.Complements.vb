' Pulls data out of the voucher XML stored in a record's XML string: discount totals for two
' voucher schema types, an order number, and food voucher headers with detail lines. It also
' checks file creation times against two date editors. Each parser loads the text into its own
' XmlDocument and answers Nothing when loading or reading fails. The methods share no state beyond
' those editors.
Imports System.IO
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Partial Public NotInheritable Class BookExportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' When the header discount is zero, sums only line discounts greater than zero. For example,
    ''' lines of 5, -2 and 3 give 8. A non-zero header value is returned as is.
    ''' </summary>
    Private Function SumDiscountV32(ByVal voucher As cfdv3_3.Comprobante) As Decimal
        Dim discount As Double = CDbl(voucher.Descuento)
        If discount = 0 Then
            For i As Integer = 0 To voucher.Conceptos.Count - 1
                discount = discount + If(Decimal.Compare(voucher.Conceptos(i).Descuento, Decimal.Zero) > 0, voucher.Conceptos(i).Descuento, 0)
            Next

        End If
        Return discount
    End Function

    ''' <summary>
    ''' Unlike the other overload, uses only the header discount, with no fallback to line values.
    ''' </summary>
    Private Function SumDiscountV32(ByVal voucher As cfdv3_2.Comprobante) As Decimal
        Dim discount As Double = CDbl(voucher.descuento)
        Return discount
    End Function

    ''' <summary>
    ''' Fills and returns the caller's orderInfo object with the first non-blank text found and the
    ''' record's uuid. Returns Nothing if the XML fails to load, no matching element has text, or
    ''' anything throws.
    ''' </summary>
    Public Function ReadOrderNumber(ByVal record As CLS_gMaestraInfo, ByVal orderInfo As CLS_AddendaNumOrden_Info) As CLS_AddendaNumOrden_Info
        Try
            Dim orderNumber As String = String.Empty
            Dim document As XmlDocument
            Dim xmlText As String = record.XML
            document = New XmlDocument()
            Try
                document.LoadXml(xmlText)
            Catch
                Return Nothing
            End Try

            ' A document without a root element skips the search, so orderInfo comes back
            ' unchanged.
            If Not (document Is Nothing OrElse document.DocumentElement Is Nothing) Then
                ' If every match is blank, orderNumber ends up holding blank text and the method
                ' returns Nothing.
                For Each node As XmlNode In document.GetElementsByTagName(StringLookup.a(1663669907))
                    orderNumber = node.InnerText
                    If Not String.IsNullOrWhiteSpace(orderNumber) Then
                        Exit For
                    End If
                Next
                If Not String.IsNullOrWhiteSpace(orderNumber) Then
                    orderInfo.numOrden = orderNumber
                    orderInfo.UUID = record.uuid
                Else
                    Return Nothing
                End If
            End If
        Catch
            Return Nothing
        End Try

        Return orderInfo
    End Function

    ''' <summary>
    ''' Reads attributes from every matching header element, so a later element overwrites values
    ''' from an earlier one. Detail lines are taken only from the first container element.
    ''' </summary>
    Public Function ParseFoodVouchers(ByVal record As CLS_gMaestraInfo) As CLS_ValesDeDespensa_Info
        Dim result As CLS_ValesDeDespensa_Info
        Dim vouchers As CLS_ValesDeDespensa_Info = New CLS_ValesDeDespensa_Info()
        Dim details As List(Of CLS_ValesDeDespensaDET_Info) = New List(Of CLS_ValesDeDespensaDET_Info)
        Dim xmlText As String = record.XML
        Dim document As XmlDocument = New XmlDocument()
        Try
            document.LoadXml(xmlText)
        Catch ex As Exception
            result = Nothing
            Return result
        End Try

        Try

            For Each headerNode As XmlNode In document.GetElementsByTagName(StringLookup.a(1663669888))
                For Each headerAttribute As XmlAttribute In headerNode.Attributes
                    ' Attribute names are lowercased before they are compared.
                    Select Case headerAttribute.Name.ToLower()
                        Case StringLookup.a(1663669926)
                            vouchers.version = CDbl(headerAttribute.Value)
                        Case StringLookup.a(1663669972)
                            vouchers.tipoOperacion = headerAttribute.Value
                        Case StringLookup.a(1663670008)
                            vouchers.registroPatronal = headerAttribute.Value
                        Case StringLookup.a(1663669985)
                            vouchers.numeroDeCuenta = headerAttribute.Value
                        Case StringLookup.a(1663666744)
                            vouchers.total = CDbl(headerAttribute.Value)
                            ' UUID is set only when the total attribute is present.
                            vouchers.UUID = record.uuid
                    End Select
                Next
            Next

            ' If there is no container element, the indexer gives Nothing and the call on it
            ' throws. The Catch then returns Nothing.
            Dim detailNodes As XmlNodeList = DirectCast(document.GetElementsByTagName(StringLookup.a(1663670036))(0), XmlElement).GetElementsByTagName(StringLookup.a(1663670068))
            For Each detailNode As XmlNode In detailNodes
                Dim detail As CLS_ValesDeDespensaDET_Info = New CLS_ValesDeDespensaDET_Info()
                For Each detailAttribute As XmlAttribute In detailNode.Attributes
                    Dim attributeName As String = detailAttribute.Name.ToLower()

                    Select Case attributeName

                        Case StringLookup.a(1663670101)
                            detail.identificador = detailAttribute.Value
                        Case StringLookup.a(1663670137)
                            ' Date and number conversions use the current culture. A malformed
                            ' value throws and discards the whole parse.
                            detail.fecha = Convert.ToDateTime(detailAttribute.Value)
                        Case StringLookup.a(1663636666)
                            detail.rfc = detailAttribute.Value
                        Case StringLookup.a(1663670133)
                            detail.curp = detailAttribute.Value
                        Case StringLookup.a(1663670126)
                            detail.nombre = detailAttribute.Value
                        Case StringLookup.a(1663670173)
                            detail.numSeguridadSocial = detailAttribute.Value
                        Case StringLookup.a(1663670148)
                            detail.importe = CDbl(detailAttribute.Value)

                    End Select
                Next detailAttribute
                ' A node is added even when none of its attributes match, so it keeps default
                ' field values.
                details.Add(detail)
            Next


            ' Detalle is replaced only when at least one line was read.
            If details.Count > 0 Then
                vouchers.Detalle = details
            End If

        Catch
            result = Nothing
            Return result
        End Try

        ' A parse with no detail lines gives Nothing, not an empty header.
        If vouchers IsNot Nothing AndAlso vouchers.Detalle.Count > 0 Then
            result = vouchers
            Return result
        Else
            result = Nothing
            Return result
        End If

    End Function

    ''' <summary>
    ''' An empty start editor gives DateTime.MinValue, so there is no lower bound. An end date D
    ''' moves the exclusive cutoff to midnight after D, so files created at any time on D pass. An
    ''' empty end editor uses the current time instead.
    ''' </summary>
    Private Function IsCreatedInRange(ByVal file As FileInfo) As Boolean
        Return file.CreationTime >= IIf(da6ja().EditValue IsNot Nothing, da6ja().DateTime, DateTime.MinValue) AndAlso file.CreationTime < IIf(da6jb().EditValue IsNot Nothing, da6jb().DateTime.AddDays(1), DateTime.Now)
    End Function

End Class
