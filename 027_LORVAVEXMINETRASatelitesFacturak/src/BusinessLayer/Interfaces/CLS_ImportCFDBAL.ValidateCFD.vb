' Copies the header fields of a parsed CFD invoice object into a DataRow, builds a small summary
' table from raw invoice XML, and emails import results to administrators. ValidateCFD reads the
' object's Version late-bound and casts it to the matching typed Comprobante class. It then writes
' fecha, RFCs, names, serie, folio, total and (from 2.2 on) Moneda into whichever of those columns
' the row's table actually has. For the 3.x versions it also parses the digital stamp from the
' row's XML column to fill the UUID. SendResultsToAdmin reads the class's ImportCFDXMLTable, sorts
' it by issuer RFC, fills an email template and sends it with SMTP settings from the client
' configuration.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.EVRERA.BusinessLayer
Imports CFDLib.Entities
Imports CFDLib.Bussines

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL

#Region "Metodos Privados"

        ''' <summary>
        ''' Método que valida la información de una factura
        ''' </summary>
        Private Function ValidateCFD(ByVal CFD As DataRow, ByVal Comprobante As Object) As Boolean
            ' The function never returns False. Success is True, and every failure, including the
            ' exceptions thrown inside this block, is logged and rethrown as a plain Exception
            ' carrying only the original message, so the original exception type and stack trace
            ' do not reach the caller.
            Try

                ' A Nothing comprobante skips every branch and ends in the exception at the final
                ' Else.
                If Comprobante IsNot Nothing Then

                    ' Verificamos la version del objeto
                    Dim Version = Comprobante.Version

                    ' Verificamos que tipo de comprobante se envio
                    If Version = FacturakConstantes.CFD_VERSION_2_0 Then

                        ' The 2.0 branch reuses the name Comprobante_22. CType throws
                        ' InvalidCastException if the object's Version says 2.0 but its runtime
                        ' type is not cfdv2.Comprobante, and that exception is caught and rethrown
                        ' below.
                        Dim Comprobante_22 = CType(Comprobante, cfdv2.Comprobante)

                        ' Each copy is guarded by both a row check and a column check, so a table
                        ' that lacks a column simply leaves that field unset instead of failing.
                        ' The 2.0 branch has no Moneda copy.
                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FECHA) Then
                            CFD.Item(FieldNamesToImportCFD.FECHA) = Comprobante_22.fecha
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_EMISOR) = Comprobante_22.Emisor.rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_EMISOR) = Comprobante_22.Emisor.nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_RECEPTOR) = Comprobante_22.Receptor.rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_RECEPTOR) = Comprobante_22.Receptor.nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.SERIE) Then
                            CFD.Item(FieldNamesToImportCFD.SERIE) = Comprobante_22.serie
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FOLIO) Then
                            CFD.Item(FieldNamesToImportCFD.FOLIO) = Comprobante_22.folio
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.TOTAL) Then
                            CFD.Item(FieldNamesToImportCFD.TOTAL) = Comprobante_22.total
                        End If

                        Comprobante_22 = Nothing

                    ElseIf Version = FacturakConstantes.CFD_VERSION_2_2 Then

                        ' Same mapping as the 2.0 branch but against the cfdv2_2 types, with one
                        ' extra step for Moneda.
                        Dim Comprobante_22 = CType(Comprobante, cfdv2_2.Comprobante)

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FECHA) Then
                            CFD.Item(FieldNamesToImportCFD.FECHA) = Comprobante_22.fecha
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_EMISOR) = Comprobante_22.Emisor.rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_EMISOR) = Comprobante_22.Emisor.nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_RECEPTOR) = Comprobante_22.Receptor.rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_RECEPTOR) = Comprobante_22.Receptor.nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.SERIE) Then
                            CFD.Item(FieldNamesToImportCFD.SERIE) = Comprobante_22.serie
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FOLIO) Then
                            CFD.Item(FieldNamesToImportCFD.FOLIO) = Comprobante_22.folio
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.TOTAL) Then
                            CFD.Item(FieldNamesToImportCFD.TOTAL) = Comprobante_22.total
                        End If

                        ' Moneda is copied only from version 2.2 onward; for 2.0 rows this column
                        ' keeps whatever value it already had.
                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.MONEDA) Then
                            CFD.Item(FieldNamesToImportCFD.MONEDA) = Comprobante_22.Moneda
                        End If

                        Comprobante_22 = Nothing

                    ElseIf Version = FacturakConstantes.CFD_VERSION_3_0 Then

                        ' Version 3.0 maps the same header fields as 2.2 and additionally extracts
                        ' the stamp UUID from the row's XML text.
                        Dim Comprobante_30 = CType(Comprobante, cfdv3.Comprobante)

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FECHA) Then
                            CFD.Item(FieldNamesToImportCFD.FECHA) = Comprobante_30.fecha
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_EMISOR) = Comprobante_30.Emisor.rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_EMISOR) = Comprobante_30.Emisor.nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_RECEPTOR) = Comprobante_30.Receptor.rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_RECEPTOR) = Comprobante_30.Receptor.nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.SERIE) Then
                            CFD.Item(FieldNamesToImportCFD.SERIE) = Comprobante_30.serie
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FOLIO) Then
                            CFD.Item(FieldNamesToImportCFD.FOLIO) = Comprobante_30.folio
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.TOTAL) Then
                            CFD.Item(FieldNamesToImportCFD.TOTAL) = Comprobante_30.total
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.MONEDA) Then
                            CFD.Item(FieldNamesToImportCFD.MONEDA) = Comprobante_30.Moneda
                        End If

                        ' The stamp is not read from the typed object but re-parsed by
                        ' FacturaHandler from the trimmed text in the row's XML column. The UUID
                        ' is written only when a stamp was found and the UUID_TIMBRE column
                        ' exists; otherwise the column is left untouched.
                        Dim _timbre As TimbreFiscalDigitalEntity = New FacturaHandler().GetTimbreFiscalDigital(CFD(FieldNamesToImportCFD.XML).ToString.Trim())
                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.UUID_TIMBRE) AndAlso _timbre IsNot Nothing Then
                            CFD(FieldNamesToImportCFD.UUID_TIMBRE) = _timbre.UUID
                        End If

                        Comprobante_30 = Nothing

                    ElseIf Version = FacturakConstantes.CFD_VERSION_3_2 Then

                        ' Version 3.2 follows exactly the same steps as 3.0, including the UUID
                        ' lookup, with the cfdv3_2 types.
                        Dim Comprobante_32 = CType(Comprobante, cfdv3_2.Comprobante)

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FECHA) Then
                            CFD.Item(FieldNamesToImportCFD.FECHA) = Comprobante_32.fecha
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_EMISOR) = Comprobante_32.Emisor.rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_EMISOR) = Comprobante_32.Emisor.nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_RECEPTOR) = Comprobante_32.Receptor.rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_RECEPTOR) = Comprobante_32.Receptor.nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.SERIE) Then
                            CFD.Item(FieldNamesToImportCFD.SERIE) = Comprobante_32.serie
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FOLIO) Then
                            CFD.Item(FieldNamesToImportCFD.FOLIO) = Comprobante_32.folio
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.TOTAL) Then
                            CFD.Item(FieldNamesToImportCFD.TOTAL) = Comprobante_32.total
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.MONEDA) Then
                            CFD.Item(FieldNamesToImportCFD.MONEDA) = Comprobante_32.Moneda
                        End If

                        Dim _timbre As TimbreFiscalDigitalEntity = New FacturaHandler().GetTimbreFiscalDigital(CFD(FieldNamesToImportCFD.XML).ToString.Trim())
                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.UUID_TIMBRE) AndAlso _timbre IsNot Nothing Then
                            CFD(FieldNamesToImportCFD.UUID_TIMBRE) = _timbre.UUID
                        End If

                        Comprobante_32 = Nothing

                    ElseIf Version = FacturakConstantes.CFD_VERSION_3_3 Then
                        ' The cfdv3_3 class exposes PascalCase members (Fecha, Rfc, Nombre, Serie,
                        ' Folio, Total), so this branch cannot share code with the lower-case
                        ' members of the older versions.
                        Dim Comprobante_33 = CType(Comprobante, cfdv3_3.Comprobante)

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FECHA) Then
                            CFD.Item(FieldNamesToImportCFD.FECHA) = Comprobante_33.Fecha
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_EMISOR) = Comprobante_33.Emisor.Rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_EMISOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_EMISOR) = Comprobante_33.Emisor.Nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.RFC_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.RFC_RECEPTOR) = Comprobante_33.Receptor.Rfc
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.NOMBRE_RECEPTOR) Then
                            CFD.Item(FieldNamesToImportCFD.NOMBRE_RECEPTOR) = Comprobante_33.Receptor.Nombre
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.SERIE) Then
                            CFD.Item(FieldNamesToImportCFD.SERIE) = Comprobante_33.Serie
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.FOLIO) Then
                            CFD.Item(FieldNamesToImportCFD.FOLIO) = Comprobante_33.Folio
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.TOTAL) Then
                            CFD.Item(FieldNamesToImportCFD.TOTAL) = Comprobante_33.Total
                        End If

                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.MONEDA) Then
                            CFD.Item(FieldNamesToImportCFD.MONEDA) = Comprobante_33.Moneda
                        End If

                        ' Same stamp lookup as the 3.0 and 3.2 branches: parsed from the row's XML
                        ' column, and written only if found and the column exists.
                        Dim _timbre As TimbreFiscalDigitalEntity = New FacturaHandler().GetTimbreFiscalDigital(CFD(FieldNamesToImportCFD.XML).ToString.Trim())
                        If CFD IsNot Nothing AndAlso CFD.Table.Columns.Contains(FieldNamesToImportCFD.UUID_TIMBRE) AndAlso _timbre IsNot Nothing Then
                            CFD(FieldNamesToImportCFD.UUID_TIMBRE) = _timbre.UUID
                        End If

                        Comprobante_33 = Nothing

                    Else
                        ' Any Version value that matches none of the five constants is rejected
                        ' here; the message is surfaced to the caller through the Catch below.
                        Throw New Exception("No es posible interpretar dicha versión de archivo comprobante.")
                    End If
                Else
                    Throw New Exception("El documento proporcionado es nulo.")
                End If

                ' This runs after the mapping, so FECHA is the date just copied from the
                ' comprobante when that column exists. A row whose TIPO_COMPROBANTE equals the 2.0
                ' or 3.0 version constant and whose date is later than the fixed literal is
                ' rejected. The comparisons are late-bound on the row's Object values.
                If (CFD(FieldNamesToImportCFD.TIPO_COMPROBANTE) = FacturakConstantes.CFD_VERSION_2_0 OrElse CFD(FieldNamesToImportCFD.TIPO_COMPROBANTE) = FacturakConstantes.CFD_VERSION_3_0) AndAlso CFD(FieldNamesToImportCFD.FECHA) > #7/1/2012# Then
                    Throw New Exception("Documento con complemento de pago")
                End If

                Return True
            Catch ex As Exception
                ' The message is written to the console before rethrowing, so a batch run shows
                ' which comprobante failed even if the caller swallows the exception.
                Console.WriteLine(String.Format("    Error al validar el comprobante: {0}", ex.Message))
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Rewrites known malformed fragments of namespace and schema locations in XML text. The
        ''' nested Replace calls run innermost first, and order matters because the later patterns
        ''' match text produced by the earlier ones. For example, "reference related/referenced"
        ''' first becomes "reference_related/referenced" and then "reference_related/reference". A
        ''' fragment made valid by the first step can then match one of the three full-location
        ''' patterns that follow.
        ''' </summary>
        Private Function CleanUrlXsd(ByVal _xsd As String) As String
            Dim cleanXsd As String = _xsd

            'Espacio en blanco en la url
            Return Replace(Replace(Replace(Replace(Replace(cleanXsd, "reference related/reference", "reference_related/reference"), "reference_related/referenced", "reference_related/reference"), "http:reference_related/reference.com/cfd/3", "http://www.sat.gob.mx/cfd/3"), "http://www.w3reference_related/reference.org/2001/XMLSchema-instance", "http://www.w3.org/2001/XMLSchema-instance"), "http://www.sat.gob.mx/sitie/CFDv3reference_related/reference.xsd", "http://www.sat.gob.mx/sitie/CFDv3/reference_related/reference.xsd")
        End Function


        ''' <summary>
        ''' Regresa la informacion contenida de un XML
        ''' </summary>
        ''' <param name="XML">Informacion del archivo XML a formato Texto</param>
        ''' <returns>Tipo DataTable con la informacion del archivo XML</returns>
        Public Function GetXmlData(ByVal XML As String) As DataTable
            Dim _return As DataTable
            Dim _ds As New DataSet

            Dim _row As DataRow
            Dim _rowsAnticipos() As DataRow

            Dim _result As DataTable

            ' DataSet.ReadXml infers a schema from the text: each element becomes a table named
            ' after it and its attributes become columns. This call sits outside the Try, so
            ' malformed XML throws to the caller instead of producing an empty table.
            Dim _sr As New StringReader(XML)
            _ds.ReadXml(_sr)

            _return = New DataTable

            Try
                ' CONCEPTOS is an untyped (String) column that receives the comprobante version,
                ' while IMPORTE and ANTICIPO are Double columns.
                _return.Columns.Add(FieldNamesToImportCFD.CONCEPTOS)
                _return.Columns.Add(FieldNamesToImportCFD.IMPORTE, System.Type.GetType("System.Double"))
                _return.Columns.Add(FieldNamesToImportCFD.ANTICIPO, System.Type.GetType("System.Double"))

                _row = _return.NewRow()

                ' Only the first row of the inferred Comprobante table is read. Its "Version"
                ' attribute goes into CONCEPTOS, and the attribute named by the IMPORTE constant
                ' is converted with CDbl.
                _row.Item(FieldNamesToImportCFD.CONCEPTOS) = _ds.Tables.Item("Comprobante")(0).Item("Version").ToString()
                _row.Item(FieldNamesToImportCFD.IMPORTE) = CDbl(_ds.Tables.Item("Comprobante")(0).Item(FieldNamesToImportCFD.IMPORTE))

                ' Picks the concept rows whose Descripcion equals 'ANTICIPO'. If the XML has no
                ' concepto elements the table lookup yields Nothing, the call throws, and the
                ' Catch returns the table with no rows.
                _rowsAnticipos = _ds.Tables.Item("concepto").Select("Descripcion = 'ANTICIPO'")

                If Not _rowsAnticipos Is Nothing Then
                    If _rowsAnticipos.Length > 0 Then
                        ' Only the first matching advance concept is used; when there is none,
                        ' ANTICIPO stays DBNull in the returned row.
                        _row.Item(FieldNamesToImportCFD.ANTICIPO) = CDbl(_rowsAnticipos(0).Item("importe"))
                    End If
                End If

                ' The row is added only after every field has been set. A failure at any earlier
                ' step therefore leaves the table with its three columns and zero rows, never a
                ' half-filled row.
                _return.Rows.Add(_row)

                _result = _return

            Catch ex As Exception
                ' Errors are swallowed, so callers must treat a table with no rows as "could not
                ' read the XML data".
                _result = _return
            End Try

            Return _result

        End Function

        ''' <summary>
        ''' Regresa un entero informando el resultado de la operacion
        ''' </summary>
        ''' <param name="AdminEmail">Correo electronico del administrador</param>
        ''' <returns>1 = Se enviaron los correos</returns>
        Public Function SendResultsToAdmin(ByVal AdminEmail As String, Optional ByVal folios As Boolean = False) As Integer

            Dim _receiverAdmins() As String
            Dim _rows() As DataRow
            Dim _compania As CLS_CompaniaInfo
            Dim _emailTemplate As CLS_EmailTemplateInfo
            Dim _configuration As CLS_EstuderConfigurationInfo

            Try

                ' When ImportCFDXMLTable is Nothing or empty, no email is sent but the function
                ' still returns 1. The same holds for an empty AdminEmail or a template that is
                ' missing or has Id 0, so 1 only means no exception occurred.
                If Not Me.ImportCFDXMLTable Is Nothing AndAlso Me.ImportCFDXMLTable.Rows.Count > 0 Then
                    _compania = New CLS_CompaniaBAL().GetCompaniaInfo
                    ' An empty filter selects every current row (deleted rows are excluded),
                    ' sorted by issuer RFC. That order drives both the folio list in the subject
                    ' and the row order passed to the HTML body builder.
                    _rows = Me.ImportCFDXMLTable.Select(String.Empty, FieldNamesToImportCFD.RFC_EMISOR, DataViewRowState.CurrentRows)
                    _configuration = New CLS_ClientConfiguration().GetConfig()

                    If Not String.IsNullOrEmpty(AdminEmail) Then
                        ' AdminEmail is expected to hold one recipient per line separated by CR
                        ' LF. Each piece, including any empty piece from a blank line, becomes a
                        ' recipient.
                        _receiverAdmins = Split(AdminEmail, vbCrLf)
                        _emailTemplate = New CLS_EmailTemplate().GetEmailTemplate("IBENU_FinishImportDocuments")

                        If Not _emailTemplate Is Nothing Then
                            ' A template with Id 0 or less is treated as not found and nothing is
                            ' sent.
                            If _emailTemplate.Id > 0 Then

                                Dim _listTo As New List(Of String)

                                If Not _receiverAdmins Is Nothing AndAlso _receiverAdmins.Length > 0 Then

                                    For Each _toEmail In _receiverAdmins
                                        _listTo.Add(_toEmail)
                                    Next

                                    'Agregamos los folios al asunto
                                    If folios = True Then
                                        ' Appends one " Folio: " entry per row in RFC order. For
                                        ' example, two rows with SERIE_FOLIO "A1" and "B7" turn
                                        ' the subject "X" into "X Folio: A1 Folio: B7".
                                        For Each _row In _rows
                                            _emailTemplate.Subject &= " Folio: " & _row(FieldNamesToImportCFD.SERIE_FOLIO).ToString.Trim
                                        Next
                                    End If

                                    ' The template body must contain the placeholders [SB_NewCFDS]
                                    ' and [NA_Company_Name]. They are replaced with the HTML built
                                    ' by CreateHTMLResultBodyAdmin from the sorted rows and with
                                    ' the company's RazonSocial.
                                    _emailTemplate.Body = _emailTemplate.Body.Replace("[SB_NewCFDS]", Me.CreateHTMLResultBodyAdmin(_rows)).Replace("[NA_Company_Name]", _compania.RazonSocial)

                                    With _configuration
                                        ' SMTP host, port, credentials and SSL come from the
                                        ' client configuration, and the sender comes from the
                                        ' template. The display text includes the company RFC.
                                        CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, _emailTemplate.EmailSender, String.Format("Resultados de importacion de CFDs Contpaqi Facturak de {0}", _compania.Rfc), _listTo, _emailTemplate.Subject, _emailTemplate.Body, False, True, Nothing, .SmtpSSL)
                                    End With
                                End If
                            End If
                        End If
                    End If
                End If
                Return 1


            Catch ex As Exception
                ' The original error is wrapped with a fixed prefix, logged to the console and
                ' rethrown as a new Exception, so callers see only the combined message.
                Dim _exception As String = String.Format("Error al enviar el correo electrónico de resultados adjuntos del sitio Estuder. [{0}]", ex.Message)
                Console.WriteLine(_exception)
                Throw New Exception(_exception)
            End Try

        End Function

#End Region

    End Class
End Namespace
