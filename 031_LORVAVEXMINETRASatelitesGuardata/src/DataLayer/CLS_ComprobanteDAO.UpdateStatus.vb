' Writes status changes of a comprobante back to its book record, and builds text used to report
' or query comprobantes. Each public Update method copies selected properties of a
' CLS_ComprobanteInfo into a list of named, typed field values. It adds some fields only when they
' hold a meaningful value, then passes the list with the record's ComprobanteBookId, its Id and
' the ConnectionString member to UpdateinBook, returning that integer result unchanged.
' UpdateStatusIni reads FechaActualizacionSAT and EstatusSAT from the object instead of setting
' them, so a caller must fill those properties first. UpdateMonthlyReportRow formats one
' comprobante as a pipe-delimited line, and GetComprobanteFieldList returns the column list for a
' query over the same record.
Namespace DataLayer

    Partial Public Class CLS_ComprobanteDAO
        Inherits CLS_BaseDataObject


        ''' <summary>
        ''' Sends the full cancellation and SAT status of one comprobante in a single UpdateinBook
        ''' call. It sends flags, PDF file, SAT status text and cancellation data, and adds the
        ''' optional fields only when they carry a value.
        ''' </summary>
        Public Function UpdateStatusComprobante(ByVal ComprobanteInfo As Facturak.CLS_ComprobanteInfo) As Integer

            Try
                Dim methodReturnValue As Integer = 0

                Dim lstValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With ComprobanteInfo
                    ' IIf turns each Boolean into the integer 1 or 0, stored as a numeric field.
                    ' IIf evaluates both branches and returns Object, which is harmless here
                    ' because both branches are constants.
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelled",
                                                                                      IIf(.IsCancelled, 1, 0),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))
                    ' CancelledOn goes into the list only when IsCancelled is True. When the flag
                    ' is False, no CancelledOn value is sent at all, so this call never writes a
                    ' cancel date for an uncancelled record.
                    If .IsCancelled Then lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOn",
                                                                                                           .CancelledOn,
                                                                                                           CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeDate))
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledSAT",
                                                                                      IIf(.isCancelledSAT, 1, 0),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))
                    ' Same rule as for CancelledOn: CancelledOnSAT is sent only when
                    ' isCancelledSAT is True, and otherwise no SAT cancel date is part of this
                    ' update.
                    If .isCancelledSAT Then lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOnSAT",
                                                                                                           .CancelledOnSAT,
                                                                                                           CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeDate))
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledInGuardata",
                                                                                      IIf(.IsCancelledInGuardata, 1, 0),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))

                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendToHub",
                                                                                      IIf(.SendToHub, 1, 0),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))

                    ' PDFFile is sent on every call, whatever it holds, including Nothing or an
                    ' empty string.
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile",
                                                                                      .PDFFile, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))


                    ' FechaActualizacionSAT is stamped with Now, the local clock at the moment the
                    ' list is built, not taken from the object. Every call to this method
                    ' therefore refreshes it.
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaActualizacionSAT",
                                                                                      Now, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeDate))
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusSAT",
                                                                                      .EstatusSAT,
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeLargeText))
                    ' EstatusCancelacion is passed as its CStr text but tagged FieldTypeNumeric.
                    ' For example, a status of 2 is handed over as "2".
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion",
                                                                                      CStr(.EstatusCancelacion),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))

                    ' PSECFDICAN is added only when it is greater than zero. A value of 0, or any
                    ' negative value, leaves the field out of the update.
                    If .PSECFDICAN > 0 Then lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDICAN",
                                                                                   CStr(.PSECFDICAN),
                                                                                   CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))
                    ' FolioCancelacion is skipped when it is Nothing, empty or only whitespace.
                    ' For example, "   " is not written, while "A1" is.
                    If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioCancelacion",
                                                                                                 .FolioCancelacion,
                                                                                                 CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))

                End With

                ' UpdateinBook receives the book id, the field list, Nothing as its third
                ' argument, and the record Id. Its integer result is the value this method
                ' returns.
                methodReturnValue = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId,
                                                                                          lstValues, Nothing,
                                                                                          ComprobanteInfo.Id, ConnectionString)
                Return methodReturnValue
            Catch exp As Exception
                Throw exp
            End Try
        End Function

        ''' <summary>
        ''' Records the SAT status held on the object as the record's initial status. It copies the
        ''' date into FhaInicialXML and the status text into EstatusIniSAT, both unconditionally.
        ''' </summary>
        Public Function UpdateStatusIni(ByVal ComprobanteInfo As Facturak.CLS_ComprobanteInfo) As Integer

            Try
                Dim methodReturnValue As Integer = 0

                Dim lstValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With ComprobanteInfo

                    ' Unlike UpdateStatusComprobante, the date comes from the object's
                    ' FechaActualizacionSAT, not from Now. If the caller has not set it, whatever
                    ' default the property holds is written.
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FhaInicialXML",
                                                                                      .FechaActualizacionSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeDate))
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusIniSAT",
                                                                                      .EstatusSAT,
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeLargeText))
                End With

                methodReturnValue = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId,
                                                                                          lstValues, Nothing,
                                                                                          ComprobanteInfo.Id, ConnectionString)
                Return methodReturnValue
            Catch ex As Exception
                ' A bare Throw rethrows the caught exception with its original stack trace intact.
                Throw

            End Try
        End Function

        ''' <summary>
        ''' Writes only the SAT cancellation outcome: the SAT and Guardata cancel flags, the cancel
        ''' date when set, the acknowledgement, and the cancellation status, folio and PSECFDICAN.
        ''' It leaves IsCancelled and FechaActualizacionSAT out of the update.
        ''' </summary>
        Public Function UpdateStatusCanceladoOnSATCFDI(ByVal ComprobanteInfo As Facturak.CLS_ComprobanteInfo) As Integer

            ' Threshold used to decide whether CancelledOnSAT holds a real date. Any DateTime
            ' earlier than this value is treated as unset.
            Dim emptyDate As New DateTime(1753, 1, 1)

            Try
                Dim methodReturnValue As Integer = 0

                Dim lstValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With ComprobanteInfo
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledSAT",
                                                                                      IIf(.isCancelledSAT, 1, 0),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))

                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelledInGuardata",
                                                                                      IIf(.IsCancelledInGuardata, 1, 0),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))
                    ' DateTime.Compare returns a negative number when CancelledOnSAT is earlier
                    ' than emptyDate. A default DateTime (year 1) therefore gives a negative
                    ' result and the field is skipped, while any date on or after the threshold is
                    ' sent.
                    If DateTime.Compare(.CancelledOnSAT, emptyDate) >= 0 Then lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CancelledOnSAT",
                                                                                                           .CancelledOnSAT,
                                                                                                           CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeDate))
                    ' AcuseCancelado is written on every call, even when it is Nothing or empty.
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("AcuseCancelado",
                                                                                      .AcuseCancelado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))

                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion",
                                                                                      CStr(.EstatusCancelacion),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))
                    ' Same rules as in UpdateStatusComprobante: PSECFDICAN only when above zero,
                    ' FolioCancelacion only when not blank.
                    If .PSECFDICAN > 0 Then lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PSECFDICAN",
                                                                                   CStr(.PSECFDICAN),
                                                                                   CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))
                    If Not String.IsNullOrWhiteSpace(.FolioCancelacion) Then lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioCancelacion",
                                                                                                 .FolioCancelacion,
                                                                                                 CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeText))

                End With

                methodReturnValue = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId,
                                                                                          lstValues, Nothing,
                                                                                          ComprobanteInfo.Id, ConnectionString)
                Return methodReturnValue
            Catch exp As Exception
                Throw exp
            End Try
        End Function

        ''' <summary>
        ''' Writes the payment state: the scheduled flag and the paid flag as 1/0 integers, plus the
        ''' payment date.
        ''' </summary>
        Public Function UpdateStatusPagado(ByVal ComprobanteInfo As Facturak.CLS_ComprobanteInfo) As Integer

            Try
                Dim methodReturnValue As Integer = 0

                Dim lstValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With ComprobanteInfo
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsProgramado",
                                                                                      IIf(.IsProgramado, 1, 0),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsPaid",
                                                                                      IIf(.IsPaid, 1, 0),
                                                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeNumeric))
                    ' PaidOn is sent unconditionally, so whatever date the object holds is written
                    ' even when IsPaid is False.
                    lstValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PaidOn",
                                                                                      .PaidOn, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FieldTypeDate))
                End With

                methodReturnValue = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(ComprobanteInfo.ComprobanteBookId,
                                                                                          lstValues, Nothing,
                                                                                          ComprobanteInfo.Id, ConnectionString)
                Return methodReturnValue

            Catch exp As Exception
                Throw exp
            End Try
        End Function


        ''' <summary>
        ''' Builds one report line of the form |RFC|serie|folio|approval|date|total|iva|cancelled|.
        ''' The function has no As clause, so it returns Object, and the value it holds is a String.
        ''' </summary>
        Private Function UpdateMonthlyReportRow(ByVal ComprobanteInfo As Facturak.CLS_ComprobanteInfo)

            ' Starts the result as Nothing. If formatting throws, the exception propagates and no
            ' partial row is returned.
            UpdateMonthlyReportRow = Nothing
            Dim Comprobanterow As New System.Text.StringBuilder

            Try
                With ComprobanteInfo
                    '1. RFC RECEPTOR
                    Comprobanterow.Append("|")
                    Comprobanterow.Append(.ReceptorRfc)
                    '2 SERIE
                    Comprobanterow.Append("|")
                    Comprobanterow.Append(.FolioSeries)
                    '3 FOLIO
                    Comprobanterow.Append("|")
                    Comprobanterow.Append(.FolioNumber.ToString())
                    '4 NUMERO DE APROBACION
                    Comprobanterow.Append("|")
                    ' Approval year and approval number are appended back to back with no
                    ' separator. For example, year 5 and number 12 produce "512".
                    Comprobanterow.Append(.FolioApprovalYear.ToString)
                    Comprobanterow.Append(.FolioApprovalNumber.ToString)
                    '5. FECHA EMISION
                    Comprobanterow.Append("|")
                    ' The date is built field by field as dd/MM/yyyy HH:mm:ss with zero padding,
                    ' so the layout does not depend on the current culture. For example, day 3
                    ' becomes "03" and hour 9 becomes "09".
                    Comprobanterow.Append(.InvoiceDate.Day.ToString.PadLeft(2, "0"c))
                    Comprobanterow.Append("/")
                    Comprobanterow.Append(.InvoiceDate.Month.ToString.PadLeft(2, "0"c))
                    Comprobanterow.Append("/")
                    Comprobanterow.Append(.InvoiceDate.Year.ToString.PadLeft(4, "0"c))
                    Comprobanterow.Append(" ")
                    Comprobanterow.Append(.InvoiceDate.Hour.ToString.PadLeft(2, "0"c))
                    Comprobanterow.Append(":")
                    Comprobanterow.Append(.InvoiceDate.Minute.ToString.PadLeft(2, "0"c))
                    Comprobanterow.Append(":")
                    Comprobanterow.Append(.InvoiceDate.Second.ToString.PadLeft(2, "0"c))
                    '6. IMPORTE TOTAL
                    Comprobanterow.Append("|")
                    ' "N2" rounds to two decimals with group separators, and the commas are then
                    ' removed. For example, 1234.5 becomes "1,234.50" and then "1234.50".
                    Comprobanterow.Append(.Total.ToString("N2").Replace(",", ""))
                    '7. IMPORTE IVA 
                    Comprobanterow.Append("|")
                    Comprobanterow.Append(.Iva.ToString("N2").Replace(",", ""))
                    '8. ESTATUS X
                    Comprobanterow.Append("|")
                    ' Boolean.ToString writes "True" or "False" in this column, not 1 or 0.
                    Comprobanterow.Append(.IsCancelled.ToString)
                    ' The closing pipe makes each row both start and end with a delimiter, so a
                    ' row with eight fields contains nine pipes.
                    Comprobanterow.Append("|")
                End With

                UpdateMonthlyReportRow = Comprobanterow.ToString()


            Catch ex As Exception
                Throw ex
            End Try

        End Function


        ''' <summary>
        ''' Returns a comma-separated column list for a query on comprobante records, one group of
        ''' names per line. When recibidas is True, three more columns are included.
        ''' </summary>
        Public Function GetComprobanteFieldList(Optional recibidas As Boolean = False) As String
            Dim strSql As New Text.StringBuilder
            ' Only this first line lacks a leading comma. Every later line starts with ",", so the
            ' list stays valid whichever optional lines are added.
            strSql.AppendLine(String.Format("cve_bloq, {0}, {1}, {2} ",
                                            "num_doc", "version",
                                            "FolioApprovalNumber"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "FolioApprovalYear", "FolioSeries", "FolioNumber"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "CertificateSerialNumber", "OriginalString", "DigitalSeal"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "CFDXML", "InvoiceDate", "fha_alta"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "OperationType", "SerieId", "OperationBookId"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "OperationId", "IsSent", "Email"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "IsCancelled", "CancelledOn", "ReceptorRFC"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "ReceptorName", "SubTotal", "IVA"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "Descuento", "IvaRetenido", "IsrRetenido"))
            strSql.AppendLine(String.Format(",{0}, {1} ",
                                            "IsCancelledSAT", "CancelledOnSAT"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "Total", "NoControl", "EmisorClave"))
            strSql.AppendLine(String.Format(",{0}, {1} ",
                                            "Moneda", "Paridad"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2} ",
                                            "IsProgramado", "IsPaid", "UUID"))
            strSql.AppendLine(String.Format(",{0} ",
                                            "PaidOn"))
            ' The fourth name on this line, [FHA_ALTA], is written literally in brackets instead
            ' of through a format placeholder.
            strSql.AppendLine(String.Format(",{0}, {1}, {2}, [FHA_ALTA] ",
                                            "FechaTimbrado", "EmisorRFC", "EmisorName"))
            strSql.AppendLine(String.Format(",{0}, {1}, {2}",
                                           "IsValid", "Departamento", "IsInGuardata"))
            strSql.AppendLine(String.Format(",{0}",
                                            "IsCancelledInGuardata"))
            strSql.AppendLine(String.Format(",{0}",
                                            "PDFFile"))
            strSql.AppendLine(String.Format(",{0}",
                                            "ClaveCliente"))
            strSql.AppendLine(String.Format(",{0}",
                                            "AcuseCancelado"))
            strSql.AppendLine(String.Format(",{0}",
                                            "PSECFDI"))
            strSql.AppendLine(String.Format(",{0}",
                                            "TotalEnLetras"))
            strSql.AppendLine(String.Format(",{0}",
                                            "CertificadoSAT"))
            strSql.AppendLine(String.Format(",{0}",
                                            "TimbreDigital"))

            ' FechaActualizacionSAT, EstatusSAT and Sucursal are inserted between TimbreDigital
            ' and EstatusRelacion. Any code that reads columns by position must allow for every
            ' later column shifting by three when recibidas is True.
            If recibidas Then
                strSql.AppendLine(String.Format(",{0}",
                                           "FechaActualizacionSAT"))
                strSql.AppendLine(String.Format(",{0}",
                                               "EstatusSAT"))
                strSql.AppendLine(String.Format(",{0}",
                                            "Sucursal"))
            End If
            strSql.AppendLine(String.Format(",{0}",
                                          "EstatusRelacion"))
            strSql.AppendLine(String.Format(",{0}",
                                         "LugarExpedicion"))
            strSql.AppendLine(String.Format(",{0}",
                                         "EstadoPagado"))
            strSql.AppendLine(String.Format(",{0}",
                                           "EstatusCancelacion"))
            strSql.AppendLine(String.Format(",{0}",
                                           "PSECFDICAN"))
            strSql.AppendLine(String.Format(",{0}",
                                           "FolioCancelacion"))
            strSql.AppendLine(String.Format(",{0}",
                                            "IDCliente"))

            strSql.AppendLine(String.Format(",{0}",
                                            "AgrupacionId"))
            ' AppendLine ends every line with a line break, so the result spans several lines.
            ' Each break acts only as whitespace between column names.
            Return strSql.ToString
        End Function


    End Class

End Namespace
