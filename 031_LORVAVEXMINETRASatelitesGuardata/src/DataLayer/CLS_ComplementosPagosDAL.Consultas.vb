' Reads and writes payment-complement records, mapping database rows to Facturak entity types and
' entity fields to book field lists. Each reader asks CLS_MAESTRA, on this object's connection
' string, for the physical table behind a book name. It then runs a select against that table and
' turns each row into an entity through a matching private mapper. The tax-summary mapper chains
' two readers to load the withholdings and transfers for its row's NUM_DOC. Writers build a
' CLS_FieldValues list and pass it to the inherited InsertinBook or UpdateinBook, using either the
' instance connection string or one the caller supplies.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity


Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer

    Partial Public Class CLS_ComplementosPagosDAL
        Inherits Facturak.CLS_BaseDataObject

        ''' <summary>
        ''' Alternate book that Insert2 writes to when its received-CFD flag is True. The value is a
        ''' book name, not a table name; InsertinBook resolves it.
        ''' </summary>
        Private Const m_BookNameR2 As String = "RecepcionPagosPago"


        ''' <summary>
        ''' Builds a tax summary from one row. A Nothing row yields Nothing. The totals are kept as
        ''' strings. The child lists are not read from this row: they come from two further queries
        ''' keyed on the row's NUM_DOC.
        ''' </summary>
        Private Function GetEntityObject4(ByVal row As System.Data.DataRow) As CLS_Impuestos

            Dim Impuesto As CLS_Impuestos = Nothing

            If row Is Nothing = False Then

                Impuesto = New CLS_Impuestos()

                Impuesto.Id = CType(row("NUM_DOC"), Integer)
                Impuesto.TotalImpuestosRetenidos = CStr(row("TotalImpuestosRetenidos"))
                Impuesto.TotalImpuestosTrasladados = CStr(row("TotalImpuestosTrasladados"))
                Impuesto.Retenciones = New System.Collections.Generic.List(Of Facturak.Entity.CLS_Retencion)
                ' The row's NUM_DOC is passed as the OperacionId filter of the withholding query.
                ' An empty list, not Nothing, comes back when nothing matches. The list created on
                ' the line above is replaced here.
                Impuesto.Retenciones = GetComplementoByOperationId5(Impuesto.Id)
                Impuesto.Traslados = New System.Collections.Generic.List(Of Facturak.Entity.CLS_Traslado)
                ' Same pattern for transfers. Each call opens its own query, so one summary costs
                ' three round trips in all.
                Impuesto.Traslados = GetComplementoByOperationId6(Impuesto.Id)

            End If

            Return Impuesto

        End Function

        ''' <summary>
        ''' Returns every withholding row whose OperacionId equals the argument and whose num_doc is
        ''' positive. The result is an empty list when the book has no table name or no row matches.
        ''' </summary>
        Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As System.Collections.Generic.List(Of CLS_Retencion)

            Dim sql As String
            Dim tb As New System.Data.DataTable
            Dim Header As String
            Dim CatalogHeadersList As Generic.List(Of CLS_Retencion) = New Generic.List(Of CLS_Retencion)

            Try

                Dim oMaster As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                oMaster.ConnectionString = Me.ConnectionString
                ' Maps the logical book name to the physical table. The query runs only when this
                ' returns a non-empty name; otherwise the empty list is returned.
                Header = oMaster.GetHeaderTableName(m_BookName5)

                If (Header <> String.Empty) Then

                    ' The table name and the Integer id are placed into the text directly. For
                    ' OperationId 42 the filter reads "(num_doc > 0) and (OperacionId=42)". Rows
                    ' with num_doc of zero or below are left out.
                    sql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", Header, OperationId)

                    tb = ExecuteDatatable(sql)

                    If Not tb Is Nothing Then

                        If tb.Rows.Count > 0 Then
                            For Each row As DataRow In tb.Rows
                                ' Each row becomes one entry in table order, so the list has as
                                ' many items as the query returned rows.
                                CatalogHeadersList.Add(GetEntityObject5(row))
                            Next
                        End If

                    End If

                End If

                Return CatalogHeadersList

            Catch ex As Exception
                ' Any failure, in table lookup, query or mapping, reaches the caller as an
                ' exception rather than a partial list.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps one withholding row. Every string column read with CStr must hold a value, since
        ''' CStr raises InvalidCastException on DBNull. Base is the only decimal field here; the
        ''' amount and rate fields are kept as strings.
        ''' </summary>
        Private Function GetEntityObject5(ByVal row As System.Data.DataRow) As CLS_Retencion

            Dim Impuesto As CLS_Retencion = Nothing

            If row Is Nothing = False Then

                Impuesto = New CLS_Retencion()

                Impuesto.Id = CType(row("NUM_DOC"), Integer)

                Impuesto.Impuesto = CStr(row("Impuesto"))
                Impuesto.Importe = CStr(row("Importe"))
                Impuesto.OperacionId = CType(row("OperacionId"), Integer)
                Impuesto.Retencion = CStr(row("Retencion"))
                Impuesto.TasaOCuota = CStr(row("TasaOCuota"))
                Impuesto.TipoFactor = CStr(row("TipoFactor"))
                Impuesto.Base = CType(row("Base"), Decimal)

            End If

            Return Impuesto

        End Function

        ''' <summary>
        ''' Returns the transfer rows for one OperacionId, using the same lookup, filter and
        ''' empty-list rules as the withholding reader but a different book.
        ''' </summary>
        Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As System.Collections.Generic.List(Of CLS_Traslado)

            Dim sql As String
            Dim tb As New System.Data.DataTable
            Dim Header As String
            Dim CatalogHeadersList As Generic.List(Of CLS_Traslado) = New Generic.List(Of CLS_Traslado)

            Try

                Dim oMaster As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                oMaster.ConnectionString = Me.ConnectionString
                Header = oMaster.GetHeaderTableName(m_BookName6)

                If (Header <> String.Empty) Then

                    sql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", Header, OperationId)

                    tb = ExecuteDatatable(sql)

                    If Not tb Is Nothing Then

                        If tb.Rows.Count > 0 Then
                            For Each row As DataRow In tb.Rows
                                CatalogHeadersList.Add(GetEntityObject6(row))
                            Next
                        End If

                    End If

                End If

                Return CatalogHeadersList

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps one transfer row. It has the same non-null requirement as the withholding mapper,
        ''' with Base read as Decimal and Traslado as a string.
        ''' </summary>
        Private Function GetEntityObject6(ByVal row As System.Data.DataRow) As CLS_Traslado

            Dim Impuesto As CLS_Traslado = Nothing

            If row Is Nothing = False Then

                Impuesto = New CLS_Traslado()

                Impuesto.Id = CType(row("NUM_DOC"), Integer)

                Impuesto.Impuesto = CStr(row("Impuesto"))
                Impuesto.TipoFactor = CStr(row("TipoFactor"))
                Impuesto.TasaOCuota = CStr(row("TasaOCuota"))
                Impuesto.Importe = CStr(row("Importe"))
                Impuesto.Base = CType(row("Base"), Decimal)
                Impuesto.Traslado = CStr(row("Traslado"))
                Impuesto.OperacionId = CType(row("OperacionId"), Integer)

            End If

            Return Impuesto

        End Function

        ''' <summary>
        ''' Returns the payment-totals rows for one OperacionId. A list is returned even though each
        ''' field of the entity is a total.
        ''' </summary>
        Public Function GetComplementoByOperationId7(ByVal OperationId As Integer) As System.Collections.Generic.List(Of CLS_PagosTotales)

            Dim sql As String
            Dim tb As New System.Data.DataTable
            Dim Header As String
            Dim CatalogHeadersList As Generic.List(Of CLS_PagosTotales) = New Generic.List(Of CLS_PagosTotales)

            Try

                Dim oMaster As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                oMaster.ConnectionString = Me.ConnectionString
                Header = oMaster.GetHeaderTableName(m_BookName7)

                If (Header <> String.Empty) Then

                    sql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", Header, OperationId)

                    tb = ExecuteDatatable(sql)

                    If Not tb Is Nothing Then

                        If tb.Rows.Count > 0 Then
                            For Each row As DataRow In tb.Rows
                                CatalogHeadersList.Add(GetEntityObject7(row))
                            Next
                        End If

                    End If

                End If

                Return CatalogHeadersList

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps one totals row. Every amount goes through CDec, so each column must hold a value
        ''' convertible to Decimal, or the whole read fails.
        ''' </summary>
        Private Function GetEntityObject7(ByVal row As System.Data.DataRow) As CLS_PagosTotales

            Dim Pago As CLS_PagosTotales = Nothing

            If row Is Nothing = False Then

                Pago = New CLS_PagosTotales()

                Pago.Id = CType(row("NUM_DOC"), Integer)

                Pago.TotalRetencionesIVA = CDec(row("TotalRetencionesIVA"))
                Pago.TotalRetencionesISR = CDec(row("TotalRetencionesISR"))
                Pago.TotalRetencionesIEPS = CDec(row("TotalRetencionesIEPS"))
                Pago.TotalTrasladosBaseIVA0 = CDec(row("TotalTrasladosBaseIVA0"))
                Pago.TotalTrasladosBaseIVA8 = CDec(row("TotalTrasladosBaseIVA8"))
                Pago.TotalTrasladosBaseIVA16 = CDec(row("TotalTrasladosBaseIVA16"))
                Pago.TotalTrasladosBaseIVAExento = CDec(row("TotalTrasladosBaseIVAExento"))
                Pago.TotalTrasladosImpuestoIVA0 = CDec(row("TotalTrasladosImpuestoIVA0"))
                Pago.TotalTrasladosImpuestoIVA8 = CDec(row("TotalTrasladosImpuestoIVA8"))
                Pago.TotalTrasladosImpuestoIVA16 = CDec(row("TotalTrasladosImpuestoIVA16"))
                Pago.MontoTotalPagos = CDec(row("MontoTotalPagos"))
                Pago.OperacionId = CType(row("OperacionId"), Integer)

            End If

            Return Pago

        End Function

        ''' <summary>
        ''' Reads a payment by its NUM_DOC from the same book that Insert2 writes to by default.
        ''' When the table name is empty or no row matches, a new empty CLS_Pago is returned rather
        ''' than Nothing.
        ''' </summary>
        Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As CLS_Pago

            Dim sql As String
            Dim tb As New System.Data.DataTable
            Dim Header As String
            Dim RecepcionPagosObject As CLS_Pago = New CLS_Pago()

            Try

                Dim oMaster As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()

                oMaster.ConnectionString = Me.ConnectionString

                Header = oMaster.GetHeaderTableName(m_BookName2)

                If (Header <> String.Empty) Then

                    ' Unlike the list readers, this query has no num_doc > 0 guard; the filter is
                    ' an exact match on NUM_DOC.
                    sql = String.Format("select * from {0} where (NUM_DOC={1});", Header, NumDoc)

                    tb = ExecuteDatatable(sql)

                    If Not tb Is Nothing Then

                        If tb.Rows.Count > 0 Then
                            ' Only the first row is mapped; any further rows with the same NUM_DOC
                            ' are ignored.
                            RecepcionPagosObject = GetEntityObject2(tb.Rows(0))
                        End If

                    End If

                End If

                Return RecepcionPagosObject

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Writes the complement header with Version, OperacionId and OperacionBookId on this
        ''' object's connection string. The Integer ids are converted to strings before being
        ''' passed. The return value is whatever InsertinBook reports.
        ''' </summary>
        Public Function Insert(ByVal RecepcionPagos As Facturak.Entity.CLS_ComplementosPagosInfo) As Integer

            Try

                Dim MyValues As New System.Collections.Generic.List(Of CLS_FieldValues)

                With RecepcionPagos

                    MyValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), ModEnums.FieldType.String))
                    MyValues.Add(New CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), ModEnums.FieldType.String))

                End With

                Return InsertinBook(m_BookName, MyValues, Nothing, ConnectionString)

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Same field list as the other overload. The only difference is that the connection string
        ''' comes from the caller, so the row can be written to a database other than the
        ''' instance's.
        ''' </summary>
        Public Function Insert(ByVal RecepcionPagos As Facturak.Entity.CLS_ComplementosPagosInfo, ByVal ConexionDataBase As String) As Integer

            Try

                Dim MyValues As New System.Collections.Generic.List(Of CLS_FieldValues)

                With RecepcionPagos

                    MyValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), ModEnums.FieldType.String))
                    MyValues.Add(New CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), ModEnums.FieldType.String))

                End With

                Return InsertinBook(m_BookName, MyValues, Nothing, ConexionDataBase)

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Rewrites Version for the record whose Id is given. NUM_DOC is also sent in the field
        ''' list, and the Id is passed separately as the key.
        ''' </summary>
        Public Function Update(ByVal RecepcionPagos As Facturak.Entity.CLS_ComplementosPagosInfo) As Integer

            Try

                Dim MyValues As New System.Collections.Generic.List(Of CLS_FieldValues)

                With RecepcionPagos

                    MyValues.Add(New CLS_FieldValues("NUM_DOC", CStr(.Id), ModEnums.FieldType.String))
                    MyValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.TextType))

                End With

                Dim res As Integer = UpdateinBook(m_BookName, MyValues, Nothing, RecepcionPagos.Id, ConnectionString)

                ' Turns the affected-row result into the record's Id. For Id 15, a result of 1
                ' returns 15, and a result of 0 returns 0. Callers can therefore test for zero to
                ' detect that nothing was updated.
                Return CType(IIf(res > 0, RecepcionPagos.Id, 0), Integer)

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Update against a caller-supplied connection string, with the same field list and the
        ''' same Id-or-zero result.
        ''' </summary>
        Public Function Update(ByVal RecepcionPagos As Facturak.Entity.CLS_ComplementosPagosInfo, ByVal ConexionDataBase As String) As Integer

            Try

                Dim MyValues As New System.Collections.Generic.List(Of CLS_FieldValues)

                With RecepcionPagos

                    MyValues.Add(New CLS_FieldValues("NUM_DOC", CStr(.Id), ModEnums.FieldType.String))
                    MyValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.TextType))

                End With

                Dim res As Integer = UpdateinBook(m_BookName, MyValues, Nothing, RecepcionPagos.Id, ConexionDataBase)

                Return CType(IIf(res > 0, RecepcionPagos.Id, 0), Integer)

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Writes one payment row. The same nineteen fields are written whichever book is chosen,
        ''' so both books need matching columns.
        ''' </summary>
        Public Function Insert2(ByVal Pago As CLS_Pago, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
            Try

                Dim MyValues As New System.Collections.Generic.List(Of CLS_FieldValues)

                With Pago

                    ' FechaPago is typed as a date, while the amounts, currency and exchange rate
                    ' are sent as text, matching the string properties of CLS_Pago.
                    MyValues.Add(New CLS_FieldValues("FechaPago", .FechaPago, ModEnums.FieldType.DateTimeType))
                    MyValues.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("MonedaP", .MonedaP, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("Monto", .Monto, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("NumOperacion", .NumOperacion, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("CertPago", .CertPago, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("CadPago", .CadPago, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("SelloPago", .SelloPago, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), ModEnums.FieldType.String))
                    MyValues.Add(New CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.TextType))

                    MyValues.Add(New CLS_FieldValues("ComprobanteBookId", .ComprobanteBookId, ModEnums.FieldType.TextType))
                    MyValues.Add(New CLS_FieldValues("ComprobanteId", .ComprobanteId, ModEnums.FieldType.TextType))

                    MyValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.TextType))

                End With
                ' The flag only picks the target book. False writes to the book
                ' GetComplementoByNumDoc reads; True writes to the RecepcionPagosPago book. The
                ' result is returned through the function name.
                If Is_eFact_ReceivedCFD = False Then
                    Insert2 = InsertinBook(m_BookName2, MyValues, Nothing, ConnectionString)
                Else
                    Insert2 = InsertinBook(m_BookNameR2, MyValues, Nothing, ConnectionString)
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
