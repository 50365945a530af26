' Writes status changes for one voucher record and builds text forms of it. Most update methods
' copy chosen properties of a CLS_ComprobanteInfo into a list of CLS_FieldValues. They hand that
' list to UpdateinBook together with the record's ComprobanteBookId, its Id and the instance's
' ConnectionString, and return UpdateinBook's result. UpdateReferencia works differently: it
' resolves the header table for BookName and runs a SQL UPDATE keyed by UUID through SqlHelper.
' Construir renders a voucher as a pipe-delimited line, and GetComprobanteFieldList returns the
' comma-separated field list, with three extra fields when asked for received vouchers.
#Region "Imports"

Imports System.Text
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEXKeywords = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Keywords
Imports ModuleEnums = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataTypes
Imports LORVAVEX.EVRERA.DataAccess
Imports SDM = LORVAVEX.MINETRA.Satelites.Security.DataLayer
Imports ELC = LORVAVEX.MINETRA.CoreFoundation.Common.Cryptography

#End Region

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Methods"

    ''' <summary>
    ''' Writes the cancellation state. Boolean flags are stored as numeric 1 or 0 through IIf, and
    ''' the status enum is stored through CInt.
    ''' </summary>
    Public Function UpdateStatusCancelado(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Try
            Dim _result As Integer

            Dim _ListaCampos As New List(Of CLS_FieldValues)

            With ComprobanteInfo
                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_CANCELLED, IIf(ComprobanteInfo.IsCancelled, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                ' CancelledOn is written whatever IsCancelled holds, unlike
                ' UpdateStatusComprobante, which writes it only for cancelled vouchers.
                _ListaCampos.Add(New CLS_FieldValues(Keywords.CANCELLED_ON, ComprobanteInfo.CancelledOn, ModuleEnums.FieldType.kType_Date))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.SEND_TO_HUB, IIf(ComprobanteInfo.SendToHub, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_CANCELLED_GUARDATA, IIf(ComprobanteInfo.IsCancelledInGuardata, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                ' No field type is given here, so the two-argument CLS_FieldValues constructor is
                ' used for the PDF value.
                _ListaCampos.Add(New CLS_FieldValues(Keywords.PDF, ComprobanteInfo.PDFFile))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_STATUSCANCELACION, CInt(ComprobanteInfo.EstatusCancelacion), ModuleEnums.FieldType.kType_Numeric))

                ' PSECFDICAN is left out of the list when it is zero or negative, so only positive
                ' values are sent to the book.
                If ComprobanteInfo.PSECFDICAN > 0 Then
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.PSECFDICAN, ComprobanteInfo.PSECFDICAN, ModuleEnums.FieldType.kType_Numeric))
                End If

                ' A folio that is null, empty or only spaces is not added, so such a value never
                ' reaches UpdateinBook.
                If Not String.IsNullOrWhiteSpace(ComprobanteInfo.FolioCancelacion) Then
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_FOLIOCANCELACION, ComprobanteInfo.FolioCancelacion))
                End If

            End With
            ' UpdateinBook finds the record by its book id and Id; whatever it returns becomes
            ' this method's result.
            _result = UpdateinBook(ComprobanteInfo.ComprobanteBookId, _ListaCampos, Nothing, ComprobanteInfo.Id, Me.ConnectionString)

            Return _result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Covers both local and SAT cancellation. Each date is sent only when its matching flag is
    ''' set, and the SAT refresh time is stamped on every call.
    ''' </summary>
    Public Function UpdateStatusComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim _result As Integer
        Try
            Dim _ListaCampos As New List(Of CLS_FieldValues)

            With ComprobanteInfo
                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_CANCELLED, IIf(ComprobanteInfo.IsCancelled, 1, 0), ModuleEnums.FieldType.kType_Numeric))

                ' With IsCancelled False, CANCELLED_ON is not in the list, so this call sends no
                ' cancellation date.
                If ComprobanteInfo.IsCancelled Then
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.CANCELLED_ON, ComprobanteInfo.CancelledOn, ModuleEnums.FieldType.kType_Date))
                End If

                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_CANCELLED_SAT, IIf(ComprobanteInfo.isCancelledSAT, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                ' Same rule for the SAT date: it is sent only when isCancelledSAT is True.
                If ComprobanteInfo.isCancelledSAT Then _
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_FECHACANCELACIONSAT, ComprobanteInfo.CancelledOnSAT, ModuleEnums.FieldType.kType_Date))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_CANCELLED_GUARDATA, IIf(ComprobanteInfo.IsCancelledInGuardata, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.SEND_TO_HUB, IIf(ComprobanteInfo.SendToHub, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.PDF, ComprobanteInfo.PDFFile))

                ' The refresh time comes from the local clock (Now), not from the info object.
                ' Each call therefore records when this write took place.
                _ListaCampos.Add(New CLS_FieldValues(Keywords.FechaActualizacionSAT, Now, ModuleEnums.FieldType.kType_Date))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.EstatusSAT, ComprobanteInfo.EstatusSAT, ModuleEnums.FieldType.kType_String))
                ' CInt stores the enum's underlying number, not its name.
                _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_STATUSCANCELACION, CInt(ComprobanteInfo.EstatusCancelacion), ModuleEnums.FieldType.kType_Numeric))

                If ComprobanteInfo.PSECFDICAN > 0 Then
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.PSECFDICAN, ComprobanteInfo.PSECFDICAN, ModuleEnums.FieldType.kType_Numeric))
                End If

                If Not String.IsNullOrWhiteSpace(ComprobanteInfo.FolioCancelacion) Then
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_FOLIOCANCELACION, ComprobanteInfo.FolioCancelacion))
                End If

            End With
            _result = UpdateinBook(ComprobanteInfo.ComprobanteBookId, _ListaCampos, Nothing, ComprobanteInfo.Id, Me.ConnectionString)

        Catch ex As Exception
            Throw
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Sends only the SAT refresh date and SAT status. Both are taken from the info object, unlike
    ''' UpdateStatusComprobante, which stamps Now, and they go under different keywords.
    ''' </summary>
    Public Function UpdateStatusIni(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim _result As Integer

        Try
            Dim _ListaCampos As New List(Of CLS_FieldValues)

            With ComprobanteInfo

                ' The With block lets .FechaActualizacionSAT read from ComprobanteInfo.
                _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_FECHA_ACTUALIZACION_SAT, .FechaActualizacionSAT, ModuleEnums.FieldType.kType_Date))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_ESTATUS_SAT, .EstatusSAT, ModuleEnums.FieldType.kType_String))

            End With
            _result = UpdateinBook(ComprobanteInfo.ComprobanteBookId, _ListaCampos, Nothing, ComprobanteInfo.Id, Me.ConnectionString)

        Catch ex As Exception
            Throw
        End Try
        ' If UpdateinBook throws, the exception is passed on to the caller.
        Return _result
    End Function

    ''' <summary>
    ''' Sets the SAP document and fiscal reference on every header row whose UUID equals uuid, and
    ''' returns SqlHelper.ExecuteNonQuery's result.
    ''' </summary>
    Public Function UpdateReferencia(ByVal uuid As String, ByVal docsap As String, ByVal referencia As String) As Integer
        Try
            Dim _maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' The table name depends on BookName, so this instance's BookName must be set before
            ' the call.
            Dim _tahorTableName As String = _maestra.GetHeaderTableName(BookName)

            ' Placeholders {1} to {3} sit inside single quotes. {0}, the table name, is inserted
            ' as it stands.
            Dim _query = "update {0} set " & Keywords.FAC_DocSap & "='{1}', " & Keywords.FAC_ReferenciaFiscal & "='{2}' where UUID='{3}'"
            ' A null argument becomes an empty string, and every single quote is doubled so it
            ' stays inside its SQL literal: O'Neil becomes O''Neil. A null uuid therefore matches
            ' only rows whose UUID is the empty string.
            Dim str = String.Format(_query, _tahorTableName, If(docsap, String.Empty).Replace("'", "''"), If(referencia, String.Empty).Replace("'", "''"), If(uuid, String.Empty).Replace("'", "''"))
            Dim _result = SqlHelper.ExecuteNonQuery(str, Me.ConnectionString)
            Return _result
        Catch ex As Exception
            Throw
        End Try
        ' Not reached: the update either returns its result or throws.
        Return Nothing
    End Function

    ''' <summary>
    ''' Records the SAT cancellation result and its acknowledgement. The SAT date is written only
    ''' when it is not earlier than the 1753 bound.
    ''' </summary>
    Public Function UpdateStatusCanceladoOnSATCFDI(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim _result As Integer
        ' Lower bound for a usable cancellation date. An unset Date (01/01/0001) falls below it.
        Dim fecha1753 = New DateTime(1753, 1, 1)
        Try
            Dim _ListaCampos As New List(Of CLS_FieldValues)

            With ComprobanteInfo
                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_Cancelled_SAT, IIf(ComprobanteInfo.isCancelledSAT, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_CANCELLED_GUARDATA, IIf(ComprobanteInfo.IsCancelledInGuardata, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                ' Not (x < bound) means x >= bound, so a date exactly equal to the bound is still
                ' written, while 01/01/0001 is skipped.
                If Not ComprobanteInfo.CancelledOnSAT < fecha1753 Then _
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_FECHACANCELACIONSAT, ComprobanteInfo.CancelledOnSAT, ModuleEnums.FieldType.kType_Date))

                ' The acknowledgement is sent without a field type, like the PDF value above.
                _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_ACUSE_CANCELADO, ComprobanteInfo.AcuseCancelado))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_STATUSCANCELACION, CInt(ComprobanteInfo.EstatusCancelacion), ModuleEnums.FieldType.kType_Numeric))

                If ComprobanteInfo.PSECFDICAN > 0 Then
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.PSECFDICAN, ComprobanteInfo.PSECFDICAN, ModuleEnums.FieldType.kType_Numeric))
                End If

                If Not String.IsNullOrWhiteSpace(ComprobanteInfo.FolioCancelacion) Then
                    _ListaCampos.Add(New CLS_FieldValues(Keywords.FAC_FOLIOCANCELACION, ComprobanteInfo.FolioCancelacion))
                End If

            End With
            _result = UpdateinBook(ComprobanteInfo.ComprobanteBookId, _ListaCampos, Nothing, ComprobanteInfo.Id, Me.ConnectionString)

        Catch ex As Exception
            Throw
        End Try
        Return _result
    End Function

    ''' <summary>
    ''' Writes the scheduled and paid flags as 1 or 0, plus PaidOn, which is sent whether IsPaid is
    ''' set or not.
    ''' </summary>
    Public Function UpdateStatusPagado(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim _result As Integer

        Try
            Dim _ListaCampos As New List(Of CLS_FieldValues)

            With ComprobanteInfo
                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_PROGRAMADO, IIf(ComprobanteInfo.IsProgramado, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.IS_PAID, IIf(ComprobanteInfo.IsPaid, 1, 0), ModuleEnums.FieldType.kType_Numeric))
                _ListaCampos.Add(New CLS_FieldValues(Keywords.PAIDON, ComprobanteInfo.PaidOn, ModuleEnums.FieldType.kType_Date))
            End With
            _result = UpdateinBook(ComprobanteInfo.ComprobanteBookId, _ListaCampos, Nothing, ComprobanteInfo.Id, Me.ConnectionString)

        Catch ex As Exception
            Throw
        End Try

        Return _result
    End Function

    ''' <summary>
    ''' Builds "|rfc|series|number|yearapproval|date time|total|iva|cancelled|", a line that starts
    ''' and ends with a pipe. The result is typed Object but is always a String.
    ''' </summary>
    Private Function Construir(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Object
        Dim _builder As New StringBuilder
        Try
            With ComprobanteInfo

                _builder.Append("|")
                _builder.Append(.ReceptorRfc)

                _builder.Append("|")
                _builder.Append(.FolioSeries)

                _builder.Append("|")
                _builder.Append(.FolioNumber.ToString)

                _builder.Append("|")
                ' Year and approval number are joined with no separator: year 2010 and number 45
                ' give "201045".
                _builder.Append(.FolioApprovalYear.ToString)
                _builder.Append(.FolioApprovalNumber.ToString)

                _builder.Append("|")
                ' The date is written as dd/MM/yyyy. Each part is zero-padded, so day 5 becomes
                ' "05".
                _builder.Append(.InvoiceDate.Day.ToString.PadLeft(2, "0"))
                _builder.Append("/")
                _builder.Append(.InvoiceDate.Month.ToString.PadLeft(2, "0"))
                _builder.Append("/")
                _builder.Append(.InvoiceDate.Year.ToString.PadLeft(4, "0"))

                _builder.Append(" ")
                ' DateTime.Hour runs from 0 to 23, so the time is in 24-hour HH:mm:ss form.
                _builder.Append(.InvoiceDate.Hour.ToString.PadLeft(2, "0"))
                _builder.Append(":")
                _builder.Append(.InvoiceDate.Minute.ToString.PadLeft(2, "0"))
                _builder.Append(":")
                _builder.Append(.InvoiceDate.Second.ToString.PadLeft(2, "0"))

                _builder.Append("|")
                ' The custom format keeps at most four decimals. Then the point is removed: 1234.5
                ' gives "12345", and so does 12345, because no point is shown without fraction
                ' digits. Zero formats as an empty string. ToString uses the current culture, so
                ' in a comma-decimal culture the comma stays in the text.
                _builder.Append(.Total.ToString("###########.####").Replace(".", String.Empty))

                _builder.Append("|")
                ' Iva follows the same rule, so 16.25 gives "1625".
                _builder.Append(.Iva.ToString("###########.####").Replace(".", String.Empty))

                _builder.Append("|")
                ' Boolean.ToString writes "True" or "False".
                _builder.Append(.IsCancelled.ToString())

                _builder.Append("|")

            End With

            Return _builder.ToString()

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns one or more field names per line, each followed by a comma. The last field also ends
    ''' with a comma, and every line ends with Environment.NewLine.
    ''' </summary>
    Public Function GetComprobanteFieldList(Optional ByVal recibidas As Boolean = False) As String
        Dim _result As String
        Dim _builder As New StringBuilder
        With _builder
            ' SupplierID is written as field:book.field, pointing at ClientBookNro in the clients'
            ' book.
            .AppendLine(String.Format("{0}:{1}.{2},", Keywords.SupplierID, CLS_ClienteDAO.m_BookNamePrefix, Keywords.ClientBookNro))
            ' The rest of the list is made of plain field names, with no book qualifier.
            .AppendLine(String.Format("{0},{1},{2},", Keywords.APPROBATIONNUMBER, Keywords.FolioNumero, Keywords.Folio))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.CostCenterId, Keywords.FullName, Keywords.FAC_ReceptorRFC))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.Clave, Keywords.FAC_FECHA_ENTREGA, Keywords.Deleted))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.FechaHoraProcesoSAT, Keywords.FAC_USO_CFDI, Keywords.CFDILegacyid))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.KeywordClientName, Keywords.Nombre, Keywords.Multidomain))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.IS_CANCELLED, Keywords.CANCELLED_ON, Keywords.FAC_FECHANOMINA))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.FAC_CC_REFERENCE, Keywords.FAC_BC_REFERENCE, Keywords.XML))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.XML_CANCEL, Keywords.IS_VERIFICADOSAT, Keywords.EstatusSAT_CFI))
            .AppendLine(String.Format("{0},{1},", Keywords.IS_CANCELLED_SAT, Keywords.FAC_FECHACANCELACIONSAT))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.FAC_FOLIO_ESTATUS_SAT, Keywords.EST_OP, Keywords.FAC_SDRNO))
            .AppendLine(String.Format("{0},{1},", Keywords.FAC_PAYMENT_METHOD, Keywords.FAC_PAYMENT_TERM))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.IS_PROGRAMADO, Keywords.IS_PAID, Keywords.CfdiTypeId))
            .AppendLine(String.Format("{0},", Keywords.PAIDON))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.AmmountCurrency, Keywords.TotalAmmount, Keywords.Total))
            .AppendLine(String.Format("{0},{1},{2},", Keywords.Iva, Keywords.INC, Keywords.IEPS))

            .AppendLine(String.Format("{0},", Keywords.IS_CANCELLED_GUARDATA))
            .AppendLine(String.Format("{0},", Keywords.PDF))
            .AppendLine(String.Format("{0},", Keywords.TaxBase))
            .AppendLine(String.Format("{0},", Keywords.FAC_ACUSE_CANCELADO))
            .AppendLine(String.Format("{0},", Keywords.DocumentStatus))
            .AppendLine(String.Format("{0},", Keywords.DoctoId))
            .AppendLine(String.Format("{0},", Keywords.FAC_ACCOUNT))
            .AppendLine(String.Format("{0},", Keywords.FAC_CFDI))

            ' Received vouchers get three extra fields, placed between FAC_CFDI and FAC_SUBTOTAL.
            ' The fields that follow appear in both forms.
            If recibidas Then
                .AppendLine(String.Format("{0},", Keywords.FechaActualizacionSAT))
                .AppendLine(String.Format("{0},", Keywords.EstatusSAT))
                .AppendLine(String.Format("{0},", Keywords.FAC_NOMBRE_RECEPTOR))
            End If
            .AppendLine(String.Format("{0},", Keywords.FAC_SUBTOTAL))
            .AppendLine(String.Format("{0},", Keywords.FAC_DESCUENTO))
            .AppendLine(String.Format("{0},", Keywords.FAC_MONEDA))
            .AppendLine(String.Format("{0},", Keywords.FAC_STATUSCANCELACION))
            .AppendLine(String.Format("{0},", Keywords.PSECFDICAN))
            .AppendLine(String.Format("{0},", Keywords.FAC_FOLIOCANCELACION))
            .AppendLine(String.Format("{0},", Keywords.FAC_TIPO_CAMBIO))
            .AppendLine(String.Format("{0},", Keywords.FAC_FECHA_TIMBRADO))

            ' The whole list is read out of the builder here, after the optional fields have been
            ' appended.
            _result = .ToString()

        End With

        Return _result

    End Function

#End Region

End Class
