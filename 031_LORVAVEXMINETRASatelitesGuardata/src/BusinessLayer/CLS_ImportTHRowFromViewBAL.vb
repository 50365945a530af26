' Turns one row read from an invoice view into a master-record entity, and offers two helpers that
' pull a text or decimal field out of a string array split on the pipe character.
' ImportRowFromView first replaces a null VERSION with an empty string on the caller's row. It
' then copies each column into a new CLS_gMaestraInfo, turning database nulls into empty text,
' zero, False or Nothing, and picks the periodicity and XML columns by view type. Both value
' helpers check bounds first; any failure is written to the console and rethrown as a plain
' Exception whose message has a method label prefixed. ConnectionString is filled from CONFIG at
' construction when that setting is not blank.
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.LOGIC.FILES
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Namespace BusinessLayer
Public Class CLS_ImportTHRowFromViewBAL


#Region "-- Propiedades --"
    ''' <summary>
    ''' Set by the constructor; the setter is public, so callers may replace it afterwards.
    ''' </summary>
    Public Property ConnectionString As String


#End Region

#Region "-- Constructor --"
    Public Sub New()
        ' A blank or whitespace-only setting is skipped, so ConnectionString keeps its default of
        ' Nothing rather than an empty string.
        If Not String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) Then
            ConnectionString = CONFIG.SystemConnectionString
        End If
    End Sub


#End Region

#Region "-- Métodos Públicos --"
    ''' <summary>
    ''' Returns a list holding one entity when the row is given and every read succeeds, and an
    ''' empty list when RowFromView is Nothing. It returns Nothing when any step throws, for example
    ''' a column name the row does not have, or date text that Convert.ToDateTime cannot parse.
    ''' Callers must test for Nothing before using the count.
    ''' </summary>
    Public Function ImportRowFromView(RowFromView As DataRow, TypeView As Facturak.Entity.CLS_ImportTHFromView_Info.Vistas) As List(Of Facturak.Entity.CLS_gMaestraInfo)
        Dim listEMaestra As New List(Of Facturak.Entity.CLS_gMaestraInfo)
        Dim RegistrosConformes As Boolean = True
        If RowFromView IsNot Nothing Then
            Try
                'Si la factura es generada por la versión 2.2 de CFDi
                If IsDBNull(RowFromView("VERSION")) = True Then RowFromView("VERSION") = ""
                ' Only the exact texts "3.3" and "3.2" take this branch. Values such as " 3.3",
                ' "3.30" or the empty string from the line above go to the Else branch, which
                ' fills the same fields from the same columns.
                If RowFromView("VERSION") = "3.3" Or RowFromView("VERSION") = "3.2" Then
                    'Nueva lógica 
                    Dim nMaestraInfoV As New Facturak.Entity.CLS_gMaestraInfo()
                    With nMaestraInfoV
                        .Version = RowFromView("VERSION")
                        ' Each field follows one rule: a DBNull column becomes an empty string for
                        ' text, 0 for the amounts and exchange rate, False for Cancelado and
                        ' Nothing for the two dates. Non-null values are assigned as read.
                        If IsDBNull(RowFromView("TIPO_COMPROBANTE")) = False Then .TipoComprobante = RowFromView("TIPO_COMPROBANTE") Else .TipoComprobante = ""
                        If IsDBNull(RowFromView("FACTURA")) = False Then .Folio = RowFromView("FACTURA") Else .Folio = ""
                        If IsDBNull(RowFromView("SERIE")) = False Then .Serie = RowFromView("SERIE") Else .Serie = ""
                        If IsDBNull(RowFromView("UUID")) = False Then .uuid = RowFromView("UUID") Else .uuid = ""
                        If IsDBNull(RowFromView("ORIGEN")) = False Then .Origen = RowFromView("ORIGEN") Else .Origen = ""
                        ' Convert.ToDateTime takes a date column value directly or parses text
                        ' with the current culture; text it cannot parse throws, and the whole
                        ' method then returns Nothing.
                        If IsDBNull(RowFromView("FECHA_TIMBRADO")) = False Then .FechaTimbrado = Convert.ToDateTime(RowFromView("FECHA_TIMBRADO")) Else .FechaTimbrado = Nothing
                        If IsDBNull(RowFromView("NOMBRE_EMISOR")) = False Then .RazonSocialEmisor = RowFromView("NOMBRE_EMISOR") Else .RazonSocialEmisor = ""
                        If IsDBNull(RowFromView("NOMBRE_RECEPTOR")) = False Then .RazonSocialReceptor = RowFromView("NOMBRE_RECEPTOR") Else .RazonSocialReceptor = ""
                        If IsDBNull(RowFromView("RFC_EMISOR")) = False Then .RFCEmisor = RowFromView("RFC_EMISOR") Else .RFCEmisor = ""
                        If IsDBNull(RowFromView("RFC_RECEPTOR")) = False Then .RFCReceptor = RowFromView("RFC_RECEPTOR") Else .RFCReceptor = ""
                        If IsDBNull(RowFromView("FECHA_FACTURACION")) = False Then .FechaFacturacion = Convert.ToDateTime(RowFromView("FECHA_FACTURACION")) Else .FechaFacturacion = Nothing
                        If IsDBNull(RowFromView("FORMA_PAGO")) = False Then .FormaDePago = RowFromView("FORMA_PAGO") Else .FormaDePago = ""
                        If IsDBNull(RowFromView("METODO_PAGO")) = False Then .MetodoDePago = RowFromView("METODO_PAGO") Else .MetodoDePago = ""
                        If IsDBNull(RowFromView("MONEDA")) = False Then .Moneda = RowFromView("MONEDA") Else .Moneda = ""
                        If IsDBNull(RowFromView("TIPO_CAMBIO")) = False Then .TipoDeCambio = RowFromView("TIPO_CAMBIO") Else .TipoDeCambio = 0
                        If IsDBNull(RowFromView("SUBTOTAL")) = False Then .Subtotal = RowFromView("SUBTOTAL") Else .Subtotal = 0
                        If IsDBNull(RowFromView("IVA")) = False Then .Iva = RowFromView("IVA") Else .Iva = 0
                        If IsDBNull(RowFromView("TOTAL")) = False Then .Total = RowFromView("TOTAL") Else .Total = 0
                        If IsDBNull(RowFromView("CANCELADO")) = False Then .Cancelado = RowFromView("CANCELADO") Else .Cancelado = False
                        If IsDBNull(RowFromView("CLAVE_NOMINA")) = False Then .ClaveNomina = RowFromView("CLAVE_NOMINA") Else .ClaveNomina = ""
                        If IsDBNull(RowFromView("TIPO_NOMINA")) = False Then .TipoNomina = RowFromView("TIPO_NOMINA") Else .TipoNomina = ""
                        ' Emitted and received views use different column names. Emitidos reads
                        ' PERIODICIDAD_NOMINA and XML_CADENA, while Recibidos reads
                        ' PERIODICIDAD_PAGO and XML_VALUE. Any other Vistas value falls to Case
                        ' Else, which reads the XML from XML_CADENA. A row missing a named column
                        ' throws.
                        Select Case TypeView
                            Case Facturak.Entity.CLS_ImportTHFromView_Info.Vistas.Emitidos
                                If IsDBNull(RowFromView("PERIODICIDAD_NOMINA")) = False Then .PeriodicidadPago = RowFromView("PERIODICIDAD_NOMINA") Else .PeriodicidadPago = ""
                                If IsDBNull(RowFromView("XML_CADENA")) = False Then .XML = RowFromView("XML_CADENA") Else .XML = ""
                            Case Facturak.Entity.CLS_ImportTHFromView_Info.Vistas.Recibidos
                                If IsDBNull(RowFromView("PERIODICIDAD_PAGO")) = False Then .PeriodicidadPago = RowFromView("PERIODICIDAD_PAGO") Else .PeriodicidadPago = ""
                                If IsDBNull(RowFromView("XML_VALUE")) = False Then .XML = RowFromView("XML_VALUE") Else .XML = ""
                            Case Else
                                If IsDBNull(RowFromView("PERIODICIDAD_NOMINA")) = False Then .PeriodicidadPago = RowFromView("PERIODICIDAD_PAGO") Else .PeriodicidadPago = ""
                                If IsDBNull(RowFromView("XML_CADENA")) = False Then .XML = RowFromView("XML_CADENA") Else .XML = ""
                        End Select

                    End With
                    ' Each branch adds exactly one entity, so the returned list never holds more
                    ' than one item.
                    listEMaestra.Add(nMaestraInfoV)
                Else
                    'Nueva lógica 
                    Dim nMaestraInfoV As New Facturak.Entity.CLS_gMaestraInfo()
                    With nMaestraInfoV
                        ' A null VERSION was already replaced with an empty string, so this test
                        ' passes for every row and Version is always set, possibly to the empty
                        ' string.
                        If IsDBNull(RowFromView("VERSION")) = False Then .Version = RowFromView("VERSION")
                        If IsDBNull(RowFromView("TIPO_COMPROBANTE")) = False Then .TipoComprobante = RowFromView("TIPO_COMPROBANTE") Else .TipoComprobante = ""

                        If IsDBNull(RowFromView("FACTURA")) = False Then .Folio = RowFromView("FACTURA") Else .Folio = ""
                        If IsDBNull(RowFromView("SERIE")) = False Then .Serie = RowFromView("SERIE") Else .Serie = ""
                        If IsDBNull(RowFromView("UUID")) = False Then .uuid = RowFromView("UUID") Else .uuid = ""
                        If IsDBNull(RowFromView("ORIGEN")) = False Then .Origen = RowFromView("ORIGEN") Else .Origen = ""
                        If IsDBNull(RowFromView("FECHA_TIMBRADO")) = False Then .FechaTimbrado = Convert.ToDateTime(RowFromView("FECHA_TIMBRADO")) Else .FechaTimbrado = Nothing
                        If IsDBNull(RowFromView("NOMBRE_EMISOR")) = False Then .RazonSocialEmisor = RowFromView("NOMBRE_EMISOR") Else .RazonSocialEmisor = ""
                        If IsDBNull(RowFromView("NOMBRE_RECEPTOR")) = False Then .RazonSocialReceptor = RowFromView("NOMBRE_RECEPTOR") Else .RazonSocialReceptor = ""
                        If IsDBNull(RowFromView("RFC_EMISOR")) = False Then .RFCEmisor = RowFromView("RFC_EMISOR") Else .RFCEmisor = ""
                        If IsDBNull(RowFromView("RFC_RECEPTOR")) = False Then .RFCReceptor = RowFromView("RFC_RECEPTOR") Else .RFCReceptor = ""
                        If IsDBNull(RowFromView("FECHA_FACTURACION")) = False Then .FechaFacturacion = Convert.ToDateTime(RowFromView("FECHA_FACTURACION")) Else .FechaFacturacion = Nothing
                        If IsDBNull(RowFromView("FORMA_PAGO")) = False Then .FormaDePago = RowFromView("FORMA_PAGO") Else .FormaDePago = ""
                        If IsDBNull(RowFromView("METODO_PAGO")) = False Then .MetodoDePago = RowFromView("METODO_PAGO") Else .MetodoDePago = ""
                        If IsDBNull(RowFromView("MONEDA")) = False Then .Moneda = RowFromView("MONEDA") Else .Moneda = ""
                        If IsDBNull(RowFromView("TIPO_CAMBIO")) = False Then .TipoDeCambio = RowFromView("TIPO_CAMBIO") Else .TipoDeCambio = 0
                        If IsDBNull(RowFromView("SUBTOTAL")) = False Then .Subtotal = RowFromView("SUBTOTAL") Else .Subtotal = 0
                        If IsDBNull(RowFromView("IVA")) = False Then .Iva = RowFromView("IVA") Else .Iva = 0
                        If IsDBNull(RowFromView("TOTAL")) = False Then .Total = RowFromView("TOTAL") Else .Total = 0
                        If IsDBNull(RowFromView("CANCELADO")) = False Then .Cancelado = RowFromView("CANCELADO") Else .Cancelado = False
                        If IsDBNull(RowFromView("CLAVE_NOMINA")) = False Then .ClaveNomina = RowFromView("CLAVE_NOMINA") Else .ClaveNomina = ""
                        If IsDBNull(RowFromView("TIPO_NOMINA")) = False Then .TipoNomina = RowFromView("TIPO_NOMINA") Else .TipoNomina = ""
                        ' Same column selection by view type as in the 3.x branch above.
                        Select Case TypeView
                            Case Facturak.Entity.CLS_ImportTHFromView_Info.Vistas.Emitidos
                                If IsDBNull(RowFromView("PERIODICIDAD_NOMINA")) = False Then .PeriodicidadPago = RowFromView("PERIODICIDAD_NOMINA") Else .PeriodicidadPago = ""
                                If IsDBNull(RowFromView("XML_CADENA")) = False Then .XML = RowFromView("XML_CADENA") Else .XML = ""
                            Case Facturak.Entity.CLS_ImportTHFromView_Info.Vistas.Recibidos
                                If IsDBNull(RowFromView("PERIODICIDAD_PAGO")) = False Then .PeriodicidadPago = RowFromView("PERIODICIDAD_PAGO") Else .PeriodicidadPago = ""
                                If IsDBNull(RowFromView("XML_VALUE")) = False Then .XML = RowFromView("XML_VALUE") Else .XML = ""
                            Case Else
                                If IsDBNull(RowFromView("PERIODICIDAD_NOMINA")) = False Then .PeriodicidadPago = RowFromView("PERIODICIDAD_PAGO") Else .PeriodicidadPago = ""
                                If IsDBNull(RowFromView("XML_CADENA")) = False Then .XML = RowFromView("XML_CADENA") Else .XML = ""
                        End Select

                    End With
                    listEMaestra.Add(nMaestraInfoV)
                End If

            Catch ex As Exception
                ' The exception is discarded, so callers see only Nothing and not the cause of the
                ' failure.
                Return Nothing
            End Try
        End If
        ' Reached with an empty list when RowFromView was Nothing.
        Return listEMaestra
    End Function


    ''' <summary>
    ''' Reads one field from an already split row and returns it trimmed. For example, with {"A", "
    ''' B "}, position 1 gives "B" and position 2 raises the not-enough-fields error. A negative
    ''' position passes the length check, fails on the array index, and that error is rewrapped the
    ''' same way.
    ''' </summary>
    Public Function GetStringValue(ByVal DataArray() As String, ByVal Position As Integer) As String
        Try
            ' A null or empty array is rejected before the position is looked at.
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Return DataArray(Position).ToString.Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' Every failure, including the two thrown just above, lands here. It is written to the
            ' console and rethrown as a new Exception with the prefixed message, and the original
            ' exception is not attached as InnerException.
            Dim Msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the field at Position as a Decimal after stripping commas. For example, "1,234.50"
    ''' becomes "1234.50", passes IsNumeric, and Val yields 1234.5.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray() As String, ByVal Position As Integer) As Decimal
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim Value = DataArray(Position)
                    ' Every comma in the text is removed, so a value that uses the comma as its
                    ' decimal separator, such as "12,5", is read as 125.
                    If Not String.IsNullOrEmpty(Value) Then Value = Value.Replace(",", "")
                    ' An empty field yields 0; text that is not a number, such as "12abc",
                    ' raises.
                    If String.IsNullOrWhiteSpace(Value) OrElse IsNumeric(Value) Then
                        ' Val reads the period as the decimal point whatever the culture and
                        ' returns a Double, which is converted to the Decimal return type.
                        Return Val(Value.ToString.Trim)
                    Else
                        ' The position is put in the message so the caller can find the bad field;
                        ' the Catch below then wraps it again with the method label.
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' Same wrapping as GetStringValue: the message is logged to the console and rethrown,
            ' so callers only ever see a plain Exception with a prefixed message.
            Dim Msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

#End Region

End Class
End Namespace
