' Turns external data into values for the satellite layer. A DataRow read from a view becomes a
' one-element list of CLS_gMaestraInfo, and cells of a string array are read as trimmed text or as
' a Decimal. ImportRowFromView fills every property from a fixed set of column names and uses a
' default for DBNull cells. It picks the XML source column by the view kind passed in. The two
' array readers share the same length checks. They also share the same error path, which logs the
' message to the console and rethrows it wrapped in a "Fila de Datos Excel" message. The only
' state is a connection string, which the constructor copies from global configuration.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.GLOBAL

Namespace BusinessLayer.Zalrevik
    ''' <summary>
    ''' Holds no state between calls except ConnectionString, so one instance can serve many rows,
    ''' and each method call stands alone.
    ''' </summary>
    Public Class CLS_ImportTHRowFromViewBAL

        ''' <summary>
        ''' Stays Nothing unless the constructor finds a non-blank configured value, and callers may
        ''' also set it directly.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Copies the global system connection string only when it has visible characters, so a
        ''' blank or whitespace configuration leaves ConnectionString at Nothing rather than "   ".
        ''' </summary>
        Sub New()

            If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If

        End Sub

        ''' <summary>
        ''' Gives three kinds of result: an empty list when RowFromView is Nothing, Nothing when any
        ''' column lookup or conversion throws, and otherwise a list holding exactly one filled
        ''' CLS_gMaestraInfo.
        ''' </summary>
        Public Function ImportRowFromView(RowFromView As DataRow, TypeView As CLS_ImportTHFromView_Info.Vistas) As List(Of CLS_gMaestraInfo)
            ' Created before the Nothing check, so a missing row still returns an empty list
            ' rather than Nothing.
            Dim list_maestra As New List(Of CLS_gMaestraInfo)
            Dim Maestra As CLS_gMaestraInfo
            ' Every column below is read by name, so the row's table must contain each one; a
            ' missing column makes the indexer throw, and the catch turns that into a Nothing
            ' result.
            If Not IsNothing(RowFromView) Then
                Try
                    ' Writes back into the caller's row, so a DBNull Version becomes "" in the
                    ' source DataRow itself, which can change its RowState. This also lets the
                    ' comparison below run against a string instead of DBNull.
                    If IsDBNull(RowFromView("Version")) Then
                        RowFromView("Version") = String.Empty
                    End If
                    ' Both operands of Or are always evaluated. A row with "3.3" or "3.0" takes
                    ' this branch, and any other value, including the "" set above, takes the Else
                    ' branch, which fills the same properties.
                    If RowFromView("Version") = "3.3" Or RowFromView("Version") = "3.0" Then
                        Dim M As New CLS_gMaestraInfo
                        ' Info and M point to the same object, so the properties set through Info
                        ' are the ones on M.
                        Dim Info = M
                        Info.Version = RowFromView("Version")
                        ' Each assignment converts the cell late-bound to the property's type; a
                        ' cell that cannot convert (for example text into a numeric property)
                        ' throws and the whole call returns Nothing.
                        If Not IsDBNull(RowFromView("TipoComprobante")) Then
                            Info.TipoComprobante = RowFromView("TipoComprobante")
                        Else
                            Info.TipoComprobante = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("Folio")) Then
                            Info.Folio = RowFromView("Folio")
                        Else
                            Info.Folio = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("Serie")) Then
                            Info.Serie = RowFromView("Serie")
                        Else
                            Info.Serie = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("UUID")) Then
                            Info.uuid = RowFromView("UUID")
                        Else
                            Info.uuid = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("Origen")) Then
                            Info.Origen = RowFromView("Origen")
                        Else
                            Info.Origen = String.Empty
                        End If
                        ' Goes through Convert.ToDateTime, so a string cell is parsed with the
                        ' current culture, and a value it cannot parse throws into the catch.
                        If Not IsDBNull(RowFromView("FechaTimbrado")) Then
                            Info.FechaTimbrado = Convert.ToDateTime(RowFromView("FechaTimbrado"))
                        Else
                            ' Nothing gives the property its type's default value rather than a
                            ' real date, so callers must treat that default as "no date".
                            Info.FechaTimbrado = Nothing
                        End If
                        If Not IsDBNull(RowFromView("RazonSocialEmisor")) Then
                            Info.RazonSocialEmisor = RowFromView("RazonSocialEmisor")
                        Else
                            Info.RazonSocialEmisor = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("RazonSocialReceptor")) Then
                            Info.RazonSocialReceptor = RowFromView("RazonSocialReceptor")
                        Else
                            Info.RazonSocialReceptor = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("RFCEmisor")) Then
                            Info.RFCEmisor = RowFromView("RFCEmisor")
                        Else
                            Info.RFCEmisor = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("RFCReceptor")) Then
                            Info.RFCReceptor = RowFromView("RFCReceptor")
                        Else
                            Info.RFCReceptor = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("FechaFacturacion")) Then
                            Info.FechaFacturacion = Convert.ToDateTime(RowFromView("FechaFacturacion"))
                        Else
                            Info.FechaFacturacion = Nothing
                        End If
                        If Not IsDBNull(RowFromView("FormaDePago")) Then
                            Info.FormaDePago = RowFromView("FormaDePago")
                        Else
                            Info.FormaDePago = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("MetodoDePago")) Then
                            Info.MetodoDePago = RowFromView("MetodoDePago")
                        Else
                            Info.MetodoDePago = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("Moneda")) Then
                            Info.Moneda = RowFromView("Moneda")
                        Else
                            Info.Moneda = String.Empty
                        End If
                        ' Numeric cells that are DBNull become 0, so a missing exchange rate or
                        ' amount cannot be told apart from a stored zero after import.
                        If Not IsDBNull(RowFromView("TipoDeCambio")) Then
                            Info.TipoDeCambio = RowFromView("TipoDeCambio")
                        Else
                            Info.TipoDeCambio = 0
                        End If
                        If Not IsDBNull(RowFromView("Subtotal")) Then
                            Info.Subtotal = RowFromView("Subtotal")
                        Else
                            Info.Subtotal = 0
                        End If
                        If Not IsDBNull(RowFromView("Iva")) Then
                            Info.Iva = RowFromView("Iva")
                        Else
                            Info.Iva = 0
                        End If
                        If Not IsDBNull(RowFromView("Total")) Then
                            Info.Total = RowFromView("Total")
                        Else
                            Info.Total = 0
                        End If
                        ' A DBNull flag is read as not cancelled.
                        If Not IsDBNull(RowFromView("Cancelado")) Then
                            Info.Cancelado = RowFromView("Cancelado")
                        Else
                            Info.Cancelado = False
                        End If
                        If Not IsDBNull(RowFromView("ClaveNomina")) Then
                            Info.ClaveNomina = RowFromView("ClaveNomina")
                        Else
                            Info.ClaveNomina = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("TipoNomina")) Then
                            Info.TipoNomina = RowFromView("TipoNomina")
                        Else
                            Info.TipoNomina = String.Empty
                        End If
                        ' Only the XML source differs by view. PeriodicidadPago comes from the
                        ' same column in all three cases, and each branch yields "" for DBNull.
                        Select Case TypeView
                            Case CLS_ImportTHFromView_Info.Vistas.Emitidos

                                If Not IsDBNull(RowFromView("PeriodicidadPago")) Then
                                    Info.PeriodicidadPago = RowFromView("PeriodicidadPago")
                                Else
                                    Info.PeriodicidadPago = String.Empty
                                End If
                                If Not IsDBNull(RowFromView("XML")) Then
                                    Info.XML = RowFromView("XML")
                                Else
                                    Info.XML = String.Empty
                                End If
                            ' For Recibidos the XML property is filled from
                            ' xmlArchivoComprobanteSinTimbrar, and the "XML" column is never read,
                            ' so that view need not have it.
                            Case CLS_ImportTHFromView_Info.Vistas.Recibidos
                                If Not IsDBNull(RowFromView("PeriodicidadPago")) Then
                                    Info.PeriodicidadPago = RowFromView("PeriodicidadPago")
                                Else
                                    Info.PeriodicidadPago = String.Empty
                                End If
                                If Not IsDBNull(RowFromView("xmlArchivoComprobanteSinTimbrar")) Then
                                    Info.XML = RowFromView("xmlArchivoComprobanteSinTimbrar")
                                Else
                                    Info.XML = String.Empty
                                End If
                            ' Any other view value reads the same two columns as Emitidos, so a
                            ' view kind added later behaves like Emitidos until it gets its own
                            ' case.
                            Case Else
                                If IsDBNull(RowFromView("PeriodicidadPago")) Then
                                    Info.PeriodicidadPago = String.Empty
                                Else
                                    Info.PeriodicidadPago = RowFromView("PeriodicidadPago")
                                End If
                                If Not IsDBNull(RowFromView("XML")) Then
                                    Info.XML = RowFromView("XML")
                                Else
                                    Info.XML = String.Empty
                                End If
                        End Select
                        ' Clearing M drops only that variable's reference; Info still points to
                        ' the filled object, and that object is what gets added.
                        M = Nothing
                        list_maestra.Add(Info)
                    Else

                        ' Builds the same property set with the same defaults as the first branch,
                        ' but through the Maestra variable.
                        Dim M As New CLS_gMaestraInfo
                        Maestra = M

                        ' By this point a DBNull Version has already become "", so Version is
                        ' always copied here; for example, "4.0" or "" is stored as is.
                        If Not IsDBNull(RowFromView("Version")) Then

                            Maestra.Version = RowFromView("Version")
                        End If
                        If Not IsDBNull(RowFromView("TipoComprobante")) Then
                            Maestra.TipoComprobante = RowFromView("TipoComprobante")
                        Else
                            Maestra.TipoComprobante = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("Folio")) Then
                            Maestra.Folio = RowFromView("Folio")
                        Else
                            Maestra.Folio = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("Serie")) Then
                            Maestra.Serie = RowFromView("Serie")
                        Else
                            Maestra.Serie = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("UUID")) Then
                            Maestra.uuid = RowFromView("UUID")
                        Else
                            Maestra.uuid = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("Origen")) Then
                            Maestra.Origen = RowFromView("Origen")
                        Else
                            Maestra.Origen = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("FechaTimbrado")) Then
                            Maestra.FechaTimbrado = Convert.ToDateTime(RowFromView("FechaTimbrado"))
                        Else
                            Maestra.FechaTimbrado = Nothing
                        End If
                        If Not IsDBNull(RowFromView("RazonSocialEmisor")) Then
                            Maestra.RazonSocialEmisor = RowFromView("RazonSocialEmisor")
                        Else
                            Maestra.RazonSocialEmisor = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("RazonSocialReceptor")) Then
                            Maestra.RazonSocialReceptor = RowFromView("RazonSocialReceptor")
                        Else
                            Maestra.RazonSocialReceptor = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("RFCEmisor")) Then
                            Maestra.RFCEmisor = RowFromView("RFCEmisor")
                        Else
                            Maestra.RFCEmisor = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("RFCReceptor")) Then
                            Maestra.RFCReceptor = RowFromView("RFCReceptor")
                        Else
                            Maestra.RFCReceptor = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("FechaFacturacion")) Then
                            Maestra.FechaFacturacion = Convert.ToDateTime(RowFromView("FechaFacturacion"))
                        Else
                            Maestra.FechaFacturacion = Nothing
                        End If
                        If Not IsDBNull(RowFromView("FormaDePago")) Then
                            Maestra.FormaDePago = RowFromView("FormaDePago")
                        Else
                            Maestra.FormaDePago = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("MetodoDePago")) Then
                            Maestra.MetodoDePago = RowFromView("MetodoDePago")
                        Else
                            Maestra.MetodoDePago = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("Moneda")) Then
                            Maestra.Moneda = RowFromView("Moneda")
                        Else
                            Maestra.Moneda = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("TipoDeCambio")) Then
                            Maestra.TipoDeCambio = RowFromView("TipoDeCambio")
                        Else
                            Maestra.TipoDeCambio = 0
                        End If
                        If Not IsDBNull(RowFromView("Subtotal")) Then
                            Maestra.Subtotal = RowFromView("Subtotal")
                        Else
                            Maestra.Subtotal = 0
                        End If
                        If Not IsDBNull(RowFromView("Iva")) Then
                            Maestra.Iva = RowFromView("Iva")
                        Else
                            Maestra.Iva = 0
                        End If
                        If Not IsDBNull(RowFromView("Total")) Then
                            Maestra.Total = RowFromView("Total")
                        Else
                            Maestra.Total = 0
                        End If
                        If Not IsDBNull(RowFromView("Cancelado")) Then
                            Maestra.Cancelado = RowFromView("Cancelado")
                        Else
                            Maestra.Cancelado = False
                        End If
                        If Not IsDBNull(RowFromView("ClaveNomina")) Then
                            Maestra.ClaveNomina = RowFromView("ClaveNomina")
                        Else
                            Maestra.ClaveNomina = String.Empty
                        End If
                        If Not IsDBNull(RowFromView("TipoNomina")) Then
                            Maestra.TipoNomina = RowFromView("TipoNomina")
                        Else
                            Maestra.TipoNomina = String.Empty
                        End If
                        ' Same per-view column choice as the first branch: Recibidos reads the
                        ' unstamped XML column, and Emitidos and every other value read "XML".
                        Select Case TypeView
                            Case CLS_ImportTHFromView_Info.Vistas.Emitidos
                                If Not IsDBNull(RowFromView("PeriodicidadPago")) Then
                                    Maestra.PeriodicidadPago = RowFromView("PeriodicidadPago")
                                Else
                                    Maestra.PeriodicidadPago = String.Empty
                                End If
                                If Not IsDBNull(RowFromView("XML")) Then
                                    Maestra.XML = RowFromView("XML")
                                Else
                                    Maestra.XML = String.Empty
                                End If
                            Case CLS_ImportTHFromView_Info.Vistas.Recibidos
                                If Not IsDBNull(RowFromView("PeriodicidadPago")) Then
                                    Maestra.PeriodicidadPago = RowFromView("PeriodicidadPago")
                                Else
                                    Maestra.PeriodicidadPago = String.Empty
                                End If
                                If Not IsDBNull(RowFromView("xmlArchivoComprobanteSinTimbrar")) Then
                                    Maestra.XML = RowFromView("xmlArchivoComprobanteSinTimbrar")
                                Else
                                    Maestra.XML = String.Empty
                                End If
                            Case Else
                                If IsDBNull(RowFromView("PeriodicidadPago")) Then
                                    Maestra.PeriodicidadPago = String.Empty
                                Else
                                    Maestra.PeriodicidadPago = RowFromView("PeriodicidadPago")
                                End If
                                If Not IsDBNull(RowFromView("XML")) Then
                                    Maestra.XML = RowFromView("XML")
                                Else
                                    Maestra.XML = String.Empty
                                End If
                        End Select
                        M = Nothing
                        list_maestra.Add(Maestra)
                    End If
                Catch ex As Exception
                    ' Discards the exception, so callers get Nothing with no message and must
                    ' check for it before using the list.
                    Return Nothing
                End Try
            End If
            ' Reached both for a filled row and for a Nothing row, so the list holds one item or
            ' none.
            Return list_maestra
        End Function

        ''' <summary>
        ''' Returns the trimmed text at Position. For example, {" A1 ", "x"} with Position 0 gives
        ''' "A1", and with Position 2 it fails with the wrapped "no contiene los datos" message.
        ''' </summary>
        Public Function GetStringValue(DataArray() As String, Position As Integer) As String
            Try
                Dim value As String
                ' A Nothing or empty array is rejected before any index is used.
                If Not IsNothing(DataArray) AndAlso DataArray.Length > 0 Then
                    ' Only the upper bound is tested. A negative Position passes this test, and
                    ' the array access then throws; the catch rewraps that error like the others.
                    If DataArray.Length > Position Then
                        ' A Nothing element fails at ToString, and that error is rewrapped by the
                        ' catch.
                        value = DataArray(Position).ToString().Trim
                    Else
                        Throw New Exception("El arreglo de datos no contiene los datos de la posición del archivo.")
                    End If
                    Return value
                Else
                    Throw New Exception("No se enviaron suficientes datos del archivo para determinar el contenido de los datos.")
                End If
            Catch ex As Exception
                ' Wraps every failure, including the two exceptions thrown above, in the same
                ' prefix. Only the message text carries over to the new exception, so "X" becomes
                ' "--- Fila de Datos Excel, X.---" after it is written to the console.
                Dim msg As String = String.Format("--- Fila de Datos Excel, {0}.---", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Parses the cell at Position into a Decimal after removing commas, with the same bounds
        ''' checks and error wrapping as GetStringValue.
        ''' </summary>
        Public Function GetDecimalValue(DataArray() As String, Position As Integer) As Decimal
            Try
                Dim value As String
                If Not IsNothing(DataArray) AndAlso DataArray.Length > 0 Then
                    If DataArray.Length > Position Then
                        ' The text is not trimmed here; surrounding spaces are removed only just
                        ' before Val.
                        value = DataArray(Position)
                    Else
                        Throw New Exception("El arreglo de datos no contiene los datos de la posición del archivo.")
                    End If
                    ' Removing every comma treats it as a thousands separator: "1,234.50" becomes
                    ' "1234.50" and yields 1234.5, and "1,5" becomes "15" and yields 15.
                    If Not String.IsNullOrEmpty(value) Then
                        Dim newvalue As String = value.Replace(",", String.Empty)
                        value = newvalue
                    End If
                    ' Whitespace-only text also passes this test and, once trimmed, yields 0, just
                    ' as an empty string does.
                    If String.IsNullOrWhiteSpace(value) OrElse IsNumeric(value) Then
                        ' Val always reads a period as the decimal point, whatever the current
                        ' culture. Text that is not numeric is rejected above, and "" gives 0. A
                        ' Nothing element passes the check but fails at ToString, and that error
                        ' is rewrapped.
                        ' The value passes through Double before it becomes Decimal, so digits
                        ' beyond Double precision are lost.
                        Return Val(value.ToString().Trim())
                    Else
                        ' This message is caught by the catch below and rewrapped, so callers see
                        ' it inside the "Fila de Datos Excel" prefix with the zero-based position
                        ' as the cell number.
                        Throw New Exception(String.Format("El valor contenido en la celda {0} hoja Addenda no es de tipo decimal.", Position))
                    End If
                Else
                    Throw New Exception("No se enviaron suficientes datos del archivo para determinar el contenido de los datos.")
                End If
            Catch ex As Exception
                ' Logs and rethrows the same way as GetStringValue, so both readers fail with
                ' messages in one format.
                Dim msg As String = String.Format("--- Fila de Datos Excel, {0}.---", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

    End Class
End Namespace
