' Builds the HTML bodies of the import-result mails, one table row per result row, from the row's
' CFD data and its check flags. CreateHTMLResultBody fills placeholder marks in a row template
' produced by DataRowCells or the adjust layout, and returns only the rows, with no table or
' header. CreateHTMLResultBodyAdmin writes a whole document: envelope, header row, one detail or
' comments row per result, and the closing tags. Both methods read the same column constants and
' switch to the carta porte layout when CONFIG.LicenseSerial equals Const_CartaPorteVersion, which
' sets Me.d. Both report a failure by writing it to the console and throwing a new exception whose
' text comes from Const_StandardError.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CFDv33
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CFDv33
Imports LORVAVEX.EVRERA.GLOBAL
Imports UTILS = LORVAVEX.EVRERA.UTILS

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL
        ' Constants this class reads whose declarations the first commit lacks. The mail's markup and formats are
        ' written from their uses below (cells in the order of the detail rows), and two error codes carry their
        ' number in their name; the ones still holding their own name stand nowhere in the repository (README,
        ' eFacturasCore).
        Private Const CUSTOMER_NOT_VALIDATED As String = "CUSTOMER_NOT_VALIDATED"
        Private Const ComprobanteExterno As String = "ComprobanteExterno"
        Private Const Const_Campo_CFD_ReceptorAliasName As String = "Const_Campo_CFD_ReceptorAliasName"
        Private Const Const_Campo_Comentarios As String = "Const_Campo_Comentarios"
        Private Const Const_Campo_Emisor_Domicilio_Fiscal As String = "Const_Campo_Emisor_Domicilio_Fiscal"
        Private Const Const_Campo_Emisor_Nom_Comercial As String = "Const_Campo_Emisor_Nom_Comercial"
        Private Const Const_Campo_Emisor_Razon_Social As String = "Const_Campo_Emisor_Razon_Social"
        Private Const Const_Campo_Emisor_Rfc As String = "Const_Campo_Emisor_Rfc"
        Private Const Const_Campo_Folio As String = "Const_Campo_Folio"
        Private Const Const_Campo_FolioDetalles As String = "Const_Campo_FolioDetalles"
        Private Const Const_Campo_Folio_ID As String = "Const_Campo_Folio_ID"
        Private Const Const_Campo_Mensaje As String = "Const_Campo_Mensaje"
        Private Const Const_Campo_RFCProveedor As String = "Const_Campo_RFCProveedor"
        Private Const Const_Campo_RFCReceptor As String = "Const_Campo_RFCReceptor"
        Private Const Const_Campo_Receptor_Domicilio_Calle As String = "Const_Campo_Receptor_Domicilio_Calle"
        Private Const Const_Campo_Receptor_SAT_Nombre As String = "Const_Campo_Receptor_SAT_Nombre"
        Private Const Const_Campo_SATComprobanteTotal As String = "Const_Campo_SATComprobanteTotal"
        Private Const Const_Campo_SATEmisorClave As String = "Const_Campo_SATEmisorClave"
        Private Const Const_Campo_SATEmisorNombre As String = "Const_Campo_SATEmisorNombre"
        Private Const Const_Campo_SATReceptorClave As String = "Const_Campo_SATReceptorClave"
        Private Const Const_Campo_Status As String = "Const_Campo_Status"
        ' The stamp file path column and its UUID pattern, as the suppliers' mail (CLS_ImportCFDBAL.AcuseProveedores) reads them.
        Private Shared ReadOnly Const_Campo_TFD_RuledPathFile As String = Na(765743433)
        Private Const Const_Campo_isEdit As String = "Const_Campo_isEdit"
        Private Const Const_Campo_isNew As String = "Const_Campo_isNew"
        Private Const Const_CartaPorteVersion As String = "Const_CartaPorteVersion"
        ''' <summary>
        ''' A flag that is null or False gives this colour to the check's cell and dot, and a set
        ''' flag gives the LatestVersion pair. The letter constant below holds the same value, so
        ''' for a cleared flag the cell and the dot share one colour.
        ''' </summary>
        Private Const Const_Color_HEX_DarkBlue As String = "#00008B"
        Private Const Const_Color_HEX_LatestVersion As String = "Const_Color_HEX_LatestVersion"
        Private Const Const_Color_HEX_Letter_DarkBlue As String = "#00008B"
        Private Const Const_Color_HEX_Letter_LatestVersion As String = "Const_Color_HEX_Letter_LatestVersion"
        ''' <summary>
        ''' Spans 18 columns, the width of the admin header in both layouts: 7 + 9 + street + fiscal
        ''' address without carta porte, or 7 + folio + 9 + fiscal address with it.
        ''' </summary>
        Private Const Const_DIV_BLANKLINE_WIDTHCOMMENTS As String = "<td colspan=""18"">{0}</td>"
        Private Const Const_DIV_DataRow_Bold As String = "<td><b>{0}</b></td>"
        ''' <summary>
        ''' Group separators and two decimals, so a total of 1234.5 becomes "1,234.50". Separators
        ''' follow the current culture.
        ''' </summary>
        Private Const Const_Decimal_Format_Default As String = "#,##0.00"
        Private Const Const_HTML_Body_End As String = "</tr>"
        Private Const Const_HTML_Body_Final As String = "</table></body></html>"
        Private Const Const_HTML_Body_Start As String = "<tr>"
        ''' <summary>
        ''' Only the admin body opens this table, and Const_HTML_Body_Final closes it.
        ''' CreateHTMLResultBody returns bare rows.
        ''' </summary>
        Private Const Const_HTML_Envelope As String = "<html><body><table border=""1"" cellspacing=""0"" cellpadding=""2"">"
        ''' <summary>
        ''' Both bodies take group 1 of this pattern's match on the stamp file path. When nothing
        ''' matches, group 1's value is an empty string, so the cell is blank and no error is
        ''' raised.
        ''' </summary>
        Private Shared ReadOnly Const_Regex_FileUUIDFromPath As String = Na(765734814)
        Private Const Const_Serie_SolicitudFolio As String = "Const_Serie_SolicitudFolio"
        Private Const Const_StandardError As String = "No se pudo armar el cuerpo del correo de resultados de la importación: {0}"
        Private Const Const_radNuMatrac As String = "<td><b>Total</b></td><td><b>Serie</b></td><td><b>Proveedor nuevo</b></td><td><b>Proveedor modificado</b></td><td><b>RFC proveedor</b></td><td><b>Folio</b></td><td><b>Clave receptor</b></td><td><b>RFC receptor</b></td><td><b>Alias receptor</b></td>"
        Private Const Const_td_Fol_Serie As String = "<td><b>Domicilio fiscal</b></td>"
        Private Const Const_td_bold As String = "<td><b>Nombre comercial</b></td><td><b>Razón social</b></td><td><b>Proveedor</b></td><td><b>RFC emisor</b></td><td><b>Receptor</b></td><td><b>Estatus</b></td><td><b>Mensaje</b></td>"
        Private Const Const_td_gray As String = "<td bgcolor=""#D3D3D3""><b>Folio</b></td>"
        Private Const Const_tipoSerie As String = "<td><b>Calle receptor</b></td>"
        Private Const ERROR_CODE_NUMBER_CUSTOMER_NOT_VALIDATED As String = "ERROR_CODE_NUMBER_CUSTOMER_NOT_VALIDATED"
        Private Const ERROR_CODE_NUMBER_FICHERO_NO_ENCONTRADO As String = "ERROR_CODE_NUMBER_FICHERO_NO_ENCONTRADO"
        Private Const ERROR_CODE_NUMBER_NH_65 As String = "65"
        Private Const ERROR_CODE_NUMBER_OC_64 As String = "64"
        Private Const ERROR_CODE_NUMBER_RFC_RECEPTOR_NF As String = "ERROR_CODE_NUMBER_RFC_RECEPTOR_NF"
        Private Const ERROR_CODE_NUMBER_VALIDATED As String = "ERROR_CODE_NUMBER_VALIDATED"
        Private Const ErrorCodeNumber As String = "ErrorCodeNumber"
        ' The queue row's columns as ImportCFDs (CLS_ImportCFDBAL.ImportCFDs) names them for the same uses: the XML's text and
        ' version (LoadComprobante2's arguments), the row's key (ValInterna's) and the receiver's RFC.
        Private Const Folio As String = "XML_CONTENT_COLUMN"
        Private Const Id As String = "strcodigo"
        Private Const NH_ERROR_IMG_FILE As String = "NH_ERROR_IMG_FILE"
        Private Const PENDING_APPROVAL_ERROR As String = "PENDING_APPROVAL_ERROR"
        Private Const ReceptorRFC As String = "importrfcrec"
        Private Const SUPPLIER_VAL_INT_COMPANY As String = "SUPPLIER_VAL_INT_COMPANY"
        Private Const SUPPLIER_VAL_INT_CUSTOMER As String = "SUPPLIER_VAL_INT_CUSTOMER"
        Private Const Serie As String = "importfaproteo"

        ''' <summary>
        ''' Update and UpdateOnly forward to this object and return its integer result unchanged.
        ''' </summary>
        Private m_ImportCFDXMLDAO As LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ImportCFDXMLDAO

        ''' <summary>
        ''' The cells of one supplier's row (CreateHTMLResultBody opens the row and fills the [&amp;STR_...] marks): the
        ''' CFD's data, then one cell per check, coloured by the check's flag.
        ''' </summary>
        Private Shared Function Const_Div_DataRow_BodyTemplate() As String
            ' Default layout with the street check and no folio: 4 + 5 + 8 checks + fiscal address
            ' = 18 cells.
            Return DataRowCells(True, False) & "</tr>"
        End Function

        ''' <summary>The carta porte layout: the folio's cell, and no cell for the receiver's street.</summary>
        Private Shared Function Const_Div_DataRow_BodyTemplate_CartaPorte() As String
            ' 4 + folio + 5 + 7 checks + fiscal address = 18 cells, the same width as the default
            ' layout.
            Return DataRowCells(False, True) & "</tr>"
        End Function

        ''' <summary>The layout when suppliers get the adjusted answers (CLS_NHConfig_Info.AdjustMessajes): the CFD and its answer, no checks.</summary>
        Private Shared Function Const_Div_DataRow_BodyTemplate_For_Adjust_SupplierEMAIL() As String
            ' Has no payment, folio, colour or fiscal-address marks, so CreateHTMLResultBody's
            ' Replace calls for those find nothing and this row stays at 7 cells.
            Return "<td>[&STR_EMISOR]</td><td>[&STR_EMISORRFC]</td><td>[&STR_SERIE]</td><td>[&STR_UUID]</td><td align=""right"">[&STR_TOTAL]</td><td>[&STR_STATUSMSG]</td><td>[&STR_MSG]</td></tr>"
        End Function

        ''' <summary>
        ''' Builds a row template of [&amp;STR_...] marks. The order is fixed: status, message,
        ''' issuer, issuer RFC, optional folio, series, UUID, payment method and form, total, one
        ''' cell per check, fiscal address. The row's opening tag is left to the caller.
        ''' </summary>
        Private Shared Function DataRowCells(ByVal WithStreet As Boolean, ByVal WithFolio As Boolean) As String
            Dim Cells As New StringBuilder("<td>[&STR_STATUSMSG]</td><td>[&STR_MSG]</td><td>[&STR_EMISOR]</td><td>[&STR_EMISORRFC]</td>")
            If WithFolio Then Cells.Append("<td>[&STR_FOLIO]</td>")
            Cells.Append("<td>[&STR_SERIE]</td><td>[&STR_UUID]</td><td>[&STR_METODOPAGO]</td><td>[&STR_FORMAPAGO]</td><td align=""right"">[&STR_TOTAL]</td>")
            ' Each pair holds the mark for the cell's background and the mark for the dot's font
            ' colour. The list order sets the column order of the checks.
            Dim Checks As New List(Of String()) From {
                New String() {"[&STR_COLOR1]", "[&STR_COLORCLAVEP]"}, New String() {"[&STR_COLOR2]", "[&STR_COLORCLAVEU]"},
                New String() {"[&STR_COLOR3]", "[&STR_COLORNOIDENTIF]"}, New String() {"[&STR_COLOR4]", "[&STR_COLORCANTIDAD]"},
                New String() {"[&STR_COLOR5]", "[&STR_COLORUNIDAD]"}, New String() {"[&STR_COLOR_RFCR]", "[&STR_COLORDESCRIPCION]"},
                New String() {"[&STR_COLOR6]", "[&STR_COLORVALORU]"}}
            ' The street check is always appended last, after the seven checks above.
            If WithStreet Then Checks.Add(New String() {"[&STR_COLOR_RE_CALLE]", "[&STR_COLORDESCUENTOS]"})
            For Each Check In Checks
                ' Each check is shown as a filled circle (&#9679;). CreateHTMLResultBody fills
                ' both marks of a pair from the same flag column.
                Cells.AppendFormat("<td bgcolor=""{0}""><font color=""{1}"">&#9679;</font></td>", Check(0), Check(1))
            Next
            ' Closes with the fiscal-address cell. The "</tr>" is added by the template functions.
            Return Cells.Append("<td>[&STR_DOMICILIO_FISCAL]</td>").ToString()
        End Function

#Region "Methods: Implementation"

        ''' <summary>
        ''' Delegates to the DAO field. This class adds no logic around the update.
        ''' </summary>
        Public Function Update() As Integer
            Return Me.m_ImportCFDXMLDAO.Update()
        End Function

        ''' <summary>
        ''' Delegates to the DAO field like Update, calling the DAO's UpdateOnly instead.
        ''' </summary>
        Public Function UpdateOnly() As Integer
            Return Me.m_ImportCFDXMLDAO.UpdateOnly()
        End Function

#End Region

#Region "Methods: Emails"

        ''' <summary>
        '''  Construye el Body del correo a enviar
        ''' </summary>
        Public Function CreateHTMLResultBody(
            ByVal Rows() As DataRow) As String

            Dim HTMLBody As String = Nothing
            Try


                ' Both business objects share this instance's connection string, so the series and
                ' operation lookups go to the same database.
                Dim cAdmin As New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}


                Dim serieInfo As New CLS_SerieInfo()
                Dim operacionBAL As New CLS_OperacionBAL With {.ConnectionString = Me.ConnectionString}


                ' Looked up once per call and reused for every row's lookup by UUID.
                serieInfo = cAdmin.GetSeriesBySerie(Const_Serie_SolicitudFolio)
                Dim operacionInfo As CLS_OperacionInfo = Nothing
                Dim sBody As String = String.Empty

                'custom template for carta porte
                If CONFIG.LicenseSerial = Const_CartaPorteVersion Then Me.d = True

                ' An empty Rows array leaves sBody empty, so the method returns an empty string.
                For Each itmRow As DataRow In Rows

                    ' This column feeds both the payment lookup below and the [&STR_UUID] cell.
                    Dim _QueryFolio As String = itmRow.Item(Const_Campo_FolioDetalles).ToString().Trim()
                    operacionInfo = Nothing

                    ' A blank UUID skips the lookup, and operacionInfo stays Nothing, so the
                    ' payment cells come out empty.
                    If Not String.IsNullOrEmpty(_QueryFolio) Then

                        operacionInfo = New CLS_OperacionInfo

                        operacionInfo = operacionBAL.GetOperacionPolizaCXCByUUID(serieInfo, _QueryFolio)

                    End If


                    '' obteniendo el template de email
                    Dim sTemplate As String
                    ' Me.d, once set above, keeps the carta porte layout for every row of the
                    ' call, and nothing in this method sets it back.
                    If Me.d Then
                        sTemplate = Const_Div_DataRow_BodyTemplate_CartaPorte()
                    Else
                        sTemplate = Const_Div_DataRow_BodyTemplate()
                    End If

                    ' The adjust layout replaces whichever layout was chosen just above.
                    If Me.IsEnabledAdjustSupplierResponse() Then sTemplate = Const_Div_DataRow_BodyTemplate_For_Adjust_SupplierEMAIL()

                    '2017-08-08 se toma clave y nombre de proveedor
                    Dim sNombre = CStr(itmRow.Item(Const_Campo_SATEmisorClave).ToString().Trim() + IIf((Not String.IsNullOrEmpty(itmRow.Item(Const_Campo_SATEmisorClave).ToString().Trim())) AndAlso (Not String.IsNullOrEmpty(itmRow.Item(Const_Campo_SATEmisorNombre).ToString().Trim())), " - ", String.Empty) + itmRow.Item(Const_Campo_SATEmisorNombre).ToString().Trim())
                    ' HtmlEncode turns '&' into "&amp;", so a value that contains mark text can no
                    ' longer match a later Replace, and markup in a value cannot break the row.
                    sTemplate = sTemplate.Replace("[&STR_STATUSMSG]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Status).ToString().Trim()))
                    sTemplate = sTemplate.Replace("[&STR_MSG]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Mensaje).ToString().Trim()))
                    sTemplate = sTemplate.Replace("[&STR_EMISOR]", WebUtility.HtmlEncode(sNombre))
                    ' A null or zero total yields "0". Otherwise the text is parsed as Double and
                    ' formatted, so 1234.5 gives "1,234.50". Text that CBool or Double.Parse
                    ' cannot read throws, and the Catch below reports it.
                    sTemplate = sTemplate.Replace("[&STR_TOTAL]", CStr(If(Not IsDBNull(itmRow.Item(Const_Campo_SATComprobanteTotal)) AndAlso CBool(itmRow.Item(Const_Campo_SATComprobanteTotal)), CObj(Double.Parse(itmRow.Item(Const_Campo_SATComprobanteTotal).ToString()).ToString(Const_Decimal_Format_Default)), CObj(0))))
                    sTemplate = sTemplate.Replace("[&STR_EMISORRFC]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Emisor_Rfc).ToString().Trim()))
                    sTemplate = sTemplate.Replace("[&STR_UUID]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_FolioDetalles).ToString().Trim()))

                    ' The series cell comes from group 1 of the stamp file path's match, and is
                    ' empty when the pattern does not match.
                    Dim sNoCertSAT = Regex.Match(itmRow.Item(Const_Campo_TFD_RuledPathFile).ToString().Trim(), Const_Regex_FileUUIDFromPath).Groups(1).Value


                    ' Only the carta porte template contains [&STR_FOLIO]. In the other layouts
                    ' this Replace changes nothing.
                    sTemplate = sTemplate.Replace("[&STR_FOLIO]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Folio).ToString().Trim()))
                    sTemplate = sTemplate.Replace("[&STR_SERIE]", WebUtility.HtmlEncode(sNoCertSAT))

                    'obtenemos método y forma de pago de la factura
                    If Not IsNothing(operacionInfo) Then
                        sTemplate = sTemplate.Replace("[&STR_METODOPAGO]", WebUtility.HtmlEncode(operacionInfo.MetodoPago.ToString().Trim()))
                        sTemplate = sTemplate.Replace("[&STR_FORMAPAGO]", WebUtility.HtmlEncode(operacionInfo.FormaPago.ToString().Trim()))
                    Else
                        sTemplate = sTemplate.Replace("[&STR_METODOPAGO]", String.Empty)
                        sTemplate = sTemplate.Replace("[&STR_FORMAPAGO]", String.Empty)
                    End If

                    sTemplate = sTemplate.Replace("[&STR_UUID]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Emisor_Rfc).ToString().Trim()))
                    sTemplate = sTemplate.Replace("[&STR_METODOPAGO]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Emisor_Rfc).ToString().Trim()))
                    sTemplate = sTemplate.Replace("[&STR_FORMAPAGO]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Emisor_Rfc).ToString().Trim()))

                    'dirección del emisor
                    sTemplate = sTemplate.Replace("[&STR_DOMICILIO_FISCAL]", WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Emisor_Domicilio_Fiscal).ToString().Trim()))

                    ' Background colour per check: LatestVersion when the flag is set, DarkBlue
                    ' when it is False or DBNull. For example, isNew = True colours the first
                    ' check's cell with Const_Color_HEX_LatestVersion.
                    sTemplate = sTemplate.Replace("[&STR_COLOR1]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_isNew)) AndAlso CBool(itmRow.Item(Const_Campo_isNew))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLOR2]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_isEdit)) AndAlso CBool(itmRow.Item(Const_Campo_isEdit))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLOR3]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_RFCProveedor)) AndAlso CBool(itmRow.Item(Const_Campo_RFCProveedor))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLOR4]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_Folio_ID)) AndAlso CBool(itmRow.Item(Const_Campo_Folio_ID))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLOR5]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_SATReceptorClave)) AndAlso CBool(itmRow.Item(Const_Campo_SATReceptorClave))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLOR_RFCR]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_RFCReceptor)) AndAlso CBool(itmRow.Item(Const_Campo_RFCReceptor))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLOR6]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_CFD_ReceptorAliasName)) AndAlso CBool(itmRow.Item(Const_Campo_CFD_ReceptorAliasName))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))

                    ' The carta porte template has no street check, so its mark is filled only in
                    ' the default layout.
                    If Not Me.d Then
                        sTemplate = sTemplate.Replace("[&STR_COLOR_RE_CALLE]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_Receptor_Domicilio_Calle)) AndAlso CBool(itmRow.Item(Const_Campo_Receptor_Domicilio_Calle))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                    End If

                    ' Dot colours use the Letter pair with the same flag as the matching
                    ' background, so the cell and the dot of a check always follow one flag.
                    sTemplate = sTemplate.Replace("[&STR_COLORCLAVEP]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_isNew)) AndAlso CBool(itmRow.Item(Const_Campo_isNew))), Const_Color_HEX_Letter_LatestVersion, Const_Color_HEX_Letter_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLORCLAVEU]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_isEdit)) AndAlso CBool(itmRow.Item(Const_Campo_isEdit))), Const_Color_HEX_Letter_LatestVersion, Const_Color_HEX_Letter_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLORNOIDENTIF]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_RFCProveedor)) AndAlso CBool(itmRow.Item(Const_Campo_RFCProveedor))), Const_Color_HEX_Letter_LatestVersion, Const_Color_HEX_Letter_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLORCANTIDAD]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_Folio_ID)) AndAlso CBool(itmRow.Item(Const_Campo_Folio_ID))), Const_Color_HEX_Letter_LatestVersion, Const_Color_HEX_Letter_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLORUNIDAD]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_SATReceptorClave)) AndAlso CBool(itmRow.Item(Const_Campo_SATReceptorClave))), Const_Color_HEX_Letter_LatestVersion, Const_Color_HEX_Letter_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLORDESCRIPCION]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_RFCReceptor)) AndAlso CBool(itmRow.Item(Const_Campo_RFCReceptor))), Const_Color_HEX_Letter_LatestVersion, Const_Color_HEX_Letter_DarkBlue)))
                    sTemplate = sTemplate.Replace("[&STR_COLORVALORU]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_CFD_ReceptorAliasName)) AndAlso CBool(itmRow.Item(Const_Campo_CFD_ReceptorAliasName))), Const_Color_HEX_Letter_LatestVersion, Const_Color_HEX_Letter_DarkBlue)))

                    If (Not Me.d) Then
                        sTemplate = sTemplate.Replace("[&STR_COLORDESCUENTOS]", CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_Receptor_Domicilio_Calle)) AndAlso CBool(itmRow.Item(Const_Campo_Receptor_Domicilio_Calle))), Const_Color_HEX_Letter_LatestVersion, Const_Color_HEX_Letter_DarkBlue)))
                    End If

                    ' The templates end with "</tr>" and lack the opening tag, so it is added here
                    ' with a white background.
                    sBody = sBody + "<tr bgcolor=""FFFFFF"">" + sTemplate

                Next

                HTMLBody = sBody

            Catch ex As Exception
                ' Only the message text reaches the new exception. The original exception is
                ' neither wrapped nor rethrown.
                Dim sError As String = String.Format(Const_StandardError, ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try

            Return HTMLBody
        End Function


        ''' <summary>
        ''' Writes a complete HTML document for administrators: a header row, then per result either
        ''' 18 bold data cells or one comments cell spanning the table.
        ''' </summary>
        Public Function CreateHTMLResultBodyAdmin(ByVal Rows As DataRow()) As String
            ' Same switch as the supplier body. The layout choice must be made before the header
            ' is written, so that the header and the detail rows agree.
            If CONFIG.LicenseSerial = Const_CartaPorteVersion Then
                Me.d = True
            End If

            Dim HTMLBody As String = Nothing
            Try

                'Carga el templeato

                Dim HTMLTemplate As New StringBuilder(Const_HTML_Envelope)

                'Actualiza la informaciòn

                HTMLTemplate.AppendLine()
                ' Header row with the column titles, opened and closed like the detail rows.
                HTMLTemplate.AppendLine(Const_HTML_Body_Start)

                'header de titulos de columnas
                HTMLTemplate.AppendLine(CStr(Const_td_bold & IIf(Me.d, Const_td_gray, String.Empty) & Const_radNuMatrac & IIf(Me.d, String.Empty, Const_tipoSerie) & Const_td_Fol_Serie))

                HTMLTemplate.AppendLine(Const_HTML_Body_End)

                'Estructura el detalle del documento
                For Each itmRow As DataRow In Rows

                    ' A non-empty status selects a detail row. An empty status selects a single
                    ' comments row.
                    Dim _Status As String = itmRow.Item(Const_Campo_Status).ToString().Trim()

                    Dim filename As String = Regex.Match(itmRow.Item(Const_Campo_TFD_RuledPathFile).ToString().Trim(), Const_Regex_FileUUIDFromPath).Groups(1).Value

                    ' Each branch writes only cells, and the shared Const_HTML_Body_End after the
                    ' If closes the row.
                    If Not String.IsNullOrEmpty(_Status) Then

                        'se actualiza el detalle
                        HTMLTemplate.AppendLine(Const_HTML_Body_Start)


                        'obteniendo datos del contribuyente

                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_Emisor_Nom_Comercial))) AndAlso (Not String.IsNullOrEmpty(CStr(itmRow.Item(Const_Campo_Emisor_Nom_Comercial)))), itmRow.Item(Const_Campo_Emisor_Nom_Comercial).ToString().Trim(), String.Empty)))))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(CStr(IIf((Not IsDBNull(itmRow.Item(Const_Campo_Emisor_Razon_Social))) AndAlso (Not String.IsNullOrEmpty(CStr(itmRow.Item(Const_Campo_Emisor_Razon_Social)))), itmRow.Item(Const_Campo_Emisor_Razon_Social).ToString().Trim(), String.Empty)))))

                        'obteniendo datos de la factura
                        Dim sNombre = CStr(itmRow.Item(Const_Campo_SATEmisorClave).ToString().Trim() + IIf((Not String.IsNullOrEmpty(itmRow.Item(Const_Campo_SATEmisorClave).ToString().Trim())) AndAlso (Not String.IsNullOrEmpty(itmRow.Item(Const_Campo_SATEmisorNombre).ToString().Trim())), " - ", String.Empty) + itmRow.Item(Const_Campo_SATEmisorNombre).ToString().Trim())
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(sNombre)))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Emisor_Rfc).ToString().Trim())))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Receptor_SAT_Nombre).ToString().Trim())))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Status).ToString().Trim())))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Mensaje).ToString().Trim())))

                        ' The folio cell appears only in carta porte, lining up with the gray
                        ' folio title in the header.
                        If Me.d Then
                            HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Folio).ToString().Trim())))
                        End If

                        ' The total follows the same rule as in the supplier body: "0" for null or
                        ' zero, otherwise the formatted value, written without encoding.
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, If(Not IsDBNull(itmRow.Item(Const_Campo_SATComprobanteTotal)) AndAlso CBool(itmRow.Item(Const_Campo_SATComprobanteTotal)), CObj(Double.Parse(itmRow.Item(Const_Campo_SATComprobanteTotal).ToString()).ToString(Const_Decimal_Format_Default)), CObj(0))))

                        '28/07/2015 se actualiza template para mostrar el serie documento
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(filename.ToString().Trim())))

                        ' The check columns print the chosen colour value as bold text, not as a
                        ' coloured cell. Their order matches the flag titles in Const_radNuMatrac.
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, IIf((Not IsDBNull(itmRow.Item(Const_Campo_isNew)) AndAlso CBool(itmRow.Item(Const_Campo_isNew))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, IIf((Not IsDBNull(itmRow.Item(Const_Campo_isEdit)) AndAlso CBool(itmRow.Item(Const_Campo_isEdit))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, IIf((Not IsDBNull(itmRow.Item(Const_Campo_RFCProveedor)) AndAlso CBool(itmRow.Item(Const_Campo_RFCProveedor))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, IIf((Not IsDBNull(itmRow.Item(Const_Campo_Folio_ID)) AndAlso CBool(itmRow.Item(Const_Campo_Folio_ID))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, IIf((Not IsDBNull(itmRow.Item(Const_Campo_SATReceptorClave)) AndAlso CBool(itmRow.Item(Const_Campo_SATReceptorClave))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, IIf((Not IsDBNull(itmRow.Item(Const_Campo_RFCReceptor)) AndAlso CBool(itmRow.Item(Const_Campo_RFCReceptor))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, IIf((Not IsDBNull(itmRow.Item(Const_Campo_CFD_ReceptorAliasName)) AndAlso CBool(itmRow.Item(Const_Campo_CFD_ReceptorAliasName))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))

                        ' The street check column is written only in the default layout, matching
                        ' the header's street title.
                        If Not Me.d Then
                            HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, IIf((Not IsDBNull(itmRow.Item(Const_Campo_Receptor_Domicilio_Calle)) AndAlso CBool(itmRow.Item(Const_Campo_Receptor_Domicilio_Calle))), Const_Color_HEX_LatestVersion, Const_Color_HEX_DarkBlue)))
                        End If

                        ' The fiscal address is always the last column of a detail row.
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_DataRow_Bold, WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Emisor_Domicilio_Fiscal).ToString().Trim())))

                    Else

                        ' Comments are written without trimming, and the single cell spans all 18
                        ' columns.
                        HTMLTemplate.AppendLine(String.Format(Const_DIV_BLANKLINE_WIDTHCOMMENTS, WebUtility.HtmlEncode(itmRow.Item(Const_Campo_Comentarios).ToString())))

                    End If

                    '' termina la tabla agregado
                    HTMLTemplate.AppendLine(Const_HTML_Body_End)

                Next

                'estructuración final del documento
                HTMLTemplate.AppendLine(Const_HTML_Body_Final)

                'Retorna el dcumento
                HTMLBody = HTMLTemplate.ToString

            Catch ex As Exception
                Dim sError As String = String.Format(Const_StandardError, ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try

            ' Reached only when no exception was raised, so HTMLBody then always holds the full
            ' document.
            Return HTMLBody

        End Function

#End Region

    End Class
End Namespace
