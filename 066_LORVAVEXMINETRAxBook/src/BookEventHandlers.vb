' Maps a handler name configured on a data-capture book to a shared routine, runs that routine
' against the open book form, and lists which handler names a license type may use. ExecuteHandler
' is the single entry point: it normalises the name, dispatches through one Select Case, and
' passes the form (plus the input and output parameter strings where a routine takes them). The
' routines receive the form as Object, so members such as GetBookSheetControls, objBook and
' MainGrid are bound at run time. The routines defined here wrap their work in Try/Catch and
' report failures in a message box instead of propagating them.
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Partial Public Class BookEventHandlers

    ''' <summary>
    ''' Ejecuta un handler dentro de un eBook
    ''' </summary>
    ''' <param name="eBookEditForm">Book de captura de datos o edición, en donde se ejecutara la función.</param>
    ''' <param name="DelegateName">Nombre del delegado (función de handling) a ejecutar.</param>
    ''' <returns>True/False, dependiendo del resultado de la función atrapadora de eventos.</returns>
    ''' <remarks>NUNCA DEBERIA FALLAR alguna de las funciones de handling ya que puede CORROMPER DATOS, poner mucha atención en esto.</remarks>
    Public Shared Function ExecuteHandler(ByVal eBookEditForm As Form, ByVal DelegateName As String, ByVal InParameters As String, ByVal OutParameters As String) As Boolean
        ' Select Case on a Boolean acts as an If/Else: a null or empty name falls into the empty
        ' Case True branch, and the function reaches Return True without running anything.
        Select Case String.IsNullOrEmpty(DelegateName) = True
            Case True
                '-- No ejecutar si no hay nombre valido del delegado.
            Case Else
                ' The name is trimmed and lower-cased before matching, so " DisableEditControls "
                ' and "disableeditcontrols" reach the same branch. Every Case label must therefore
                ' be written in lower case, and a name that matches no label falls through to
                ' Return True.
                Select Case DelegateName.Trim().ToLower()
                    Case "disableeditcontrols"
                        ' Branches that use Call run a Sub and do not change the result; only
                        ' branches with Return let the handler's own Boolean decide what the
                        ' caller gets back.
                        Call DisableEditControls(eBookEditForm)

                    Case "aldeviadisableservicecontrols"
                        Call AldeviaDisableServiceControls(eBookEditForm)

                    Case "validarimportecontrapagosalarma"
                        Return ValidarImporteContraPagos(eBookEditForm)

                    Case "sendprojectfinishedemail"
                        Return SendProjectFinishedEmail(eBookEditForm)

                    Case "sendticketsemail"
                        Return SendTicketsEmail(eBookEditForm)

                    Case "inventdisableditcontrols"
                        Call InventDisableEditControls(eBookEditForm)

                    Case "updatematriculafol"
                        Return UpdateMatriculaFol(eBookEditForm, InParameters, OutParameters)

                    Case "updatechildrenevent"
                        Return UpdateChildrenEvent(eBookEditForm)

                    Case "puedeconfirmarocancelarevento"
                        Return PuedeConfirmarOCancelarEvento(eBookEditForm)

                    Case "inventvaliddocument"
                        Return InventValidDocument(eBookEditForm)

                    Case "inventvalidinventariofisico"
                        Return InventValidInventarioFisico(eBookEditForm)

                    Case "cdeshabilitacontroles"
                        Call comprasDeshabilitaControles(eBookEditForm)

                    Case "inventariosdeshabilitarclaveart"
                        Call InventariosDeshabilitarClaveArticulo(eBookEditForm)

                    Case "comprasdisableeditcontrols"
                        Call ComprasDisableEditControls(eBookEditForm)

                    Case "comprasvaliddocument"
                        Return ComprasValidDocument(eBookEditForm)

                    Case "comprasdeshabilitaoc"
                        Call comprasdeshabilitaoc(eBookEditForm)

                    Case "inventariosafectaordencompra"
                        Call inventariosafectaordencompra(eBookEditForm)

                    Case "hiltonvalidanotacredito"
                        ' The hilton labels dispatch to the Garberex routines, so the label, not
                        ' the routine name, is what a caller must pass.
                        Return GarberexValidaNotaCredito(eBookEditForm)
                    Case "hiltonvalidafoliofactura"
                        Return GarberexValidaFolioFactura(eBookEditForm)
                    Case "comprasenabledforreqcompra"
                        Call ComprasEnabledForReqCompra(eBookEditForm)

                    Case "monyordisablecontrolsrecibos"
                        Call BrararaDisableControlsRecibos(eBookEditForm)

                    Case "memberdisablecontrolsrecibos"
                        Call MemberDisableControlsRecibos(eBookEditForm)

                    Case "deshabilitagrabarintegrador"
                        Call deshabilitaGrabarIntegrador(eBookEditForm)

                    Case "integradordeshabilitarguardar"
                        Call IntegradorDeshabilitarGuardar(eBookEditForm, InParameters)

                    Case "integradorocultarmostrarcamposconcondicion"
                        ' The two condition variants call the same routine and differ only in the
                        ' third argument: False here and True for the noreq label.
                        Call IntegradorOcultarMostrarCamposConCondicion(eBookEditForm, InParameters, False)
                    Case "integradorocultarmostrarcamposconcondicionnoreq"
                        Call IntegradorOcultarMostrarCamposConCondicion(eBookEditForm, InParameters, True)
                    Case "integradordeshabilitaocultareq"
                        ' When no parameter string is supplied, a fixed comma-separated default is
                        ' substituted. The same string then feeds both calls below, first
                        ' disabling save and then hiding or showing fields, in that order.
                        If InParameters Is Nothing OrElse String.IsNullOrEmpty(InParameters.Trim()) Then InParameters = "125,139,126,123,122,1"
                        Call IntegradorDeshabilitarGuardar(eBookEditForm, InParameters)
                        Call IntegradorOcultarMostrarCamposConCondicion(eBookEditForm, InParameters, True)

                    Case "eventosnet_cancelarevento"
                        Return EventosNetCancelarEvento(eBookEditForm)

                    Case "eventosnet_notificarcancelacion"
                        Call EventosNetNotificarCancelacion(eBookEditForm)

                    Case "eventosnet_llenarcamposdefault"
                        Call EventosNetLlenarCamposDefault(eBookEditForm)

                    Case "desactivarsipedidoestafacturado"
                        Call DesactivarSiPedidoEstaFacturado(eBookEditForm)
                    Case "combinadatosfront"
                        ' These two handlers also receive the book connection string from CONFIG,
                        ' unlike the others, which work only through the form and parameter
                        ' strings.
                        Call combinadatosfront(eBookEditForm, InParameters, OutParameters, CONFIG.CONN_STRING_BOOK)
                    Case "insertinfdes82"
                        Call insertinfdes82(eBookEditForm, InParameters, CONFIG.CONN_STRING_BOOK)

                End Select
        End Select
        ' Reached by Sub branches, unknown names and empty names alike, so True means no handler
        ' reported failure, not that a handler ran.
        Return True
    End Function

    ''' <summary>
    ''' Obtiene los handlers (delegados) disponibles para un tipo de licencia dada.
    ''' </summary>
    ''' <param name="LicenseCode">Código de licencia del tipo de instalación</param>
    ''' <returns>DataTable con las funciones disponibles y el campo diálogo (nombre que verán los usuarios de la función)</returns>
    Public Shared Function GetAvailableHandlers(ByVal LicenseCode As Integer) As DataTable
        ' oTable stays Nothing if anything in the Try fails, and that Nothing is what the caller
        ' receives after the error message.
        Dim i As Integer, oTable As DataTable = Nothing
        Try
            Dim dsHandlers As DataSet = New DataSet()
            ' The handler catalogue is XML text returned by HandlerDefinitions.GetNames, parsed
            ' into a DataSet; only its first table is used below.
            Call dsHandlers.ReadXml(New XmlTextReader(New StringReader(HandlerDefinitions.GetNames())))

            '-- Crea una nueva tabla sin registros
            Dim dtHandlers As DataTable = dsHandlers.Tables(0).Clone()

            '-- Obtener los handlers disponibles para el tipo de licencia
            Dim dwHandlerCollection As DataRow() = dsHandlers.Tables(0).Select(String.Format("LICENSETYPECODE={0}", LicenseCode), String.Empty, DataViewRowState.CurrentRows)

            '-- Insertar en la tabla con la plantilla del DataSet todos los handlers disponibles.
            For i = 0 To dwHandlerCollection.Length - 1
                Dim dwSourceHandler As DataRow = dwHandlerCollection(i)
                ' ImportRow copies each matched row, with its values, into the empty clone. The
                ' returned table therefore has the catalogue's columns and only the rows whose
                ' LICENSETYPECODE equals the given code; with no match it has columns but no rows.
                dtHandlers.ImportRow(dwSourceHandler)
            Next

            '-- Se regresa la tabla con los delegados encontrados
            oTable = dtHandlers
        Catch ex As Exception
            ' Any failure, such as malformed XML or a filter naming a column the table lacks, is
            ' shown to the user rather than thrown, and the method then returns Nothing.
            MessageBox.Show(String.Format("Error al obtener los 'handlers' disponibles: {0}", ex.Message))
        End Try
        Return oTable
    End Function

    ''' <summary>
    ''' Deshabilita los controles de captura de un eBook
    ''' </summary>
    ''' <param name="eBookForm">eBook donde se aplicará el handler</param>
    Public Shared Sub DisableEditControls(ByVal eBookForm As Object)
        Try
            If eBookForm IsNot Nothing Then
                ' The form is late bound, so a form lacking GetBookSheetControls raises a run-time
                ' member error that the Catch reports instead of crashing the caller.
                eBookForm.GetBookSheetControls.Locked()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error en la función de handling 'DisableEditControls': {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Locks the book when the first row of the current sheet has a positive numeric value in
    ''' column "51" and the lookups chain through to a stored document. Both early Returns leave the
    ''' form editable with no message.
    ''' </summary>
    Public Shared Sub DesactivarSiPedidoEstaFacturado(ByVal eBookForm As Object)
        Try
            If eBookForm IsNot Nothing Then
                If eBookForm.objBook IsNot Nothing Then
                    If eBookForm.objBook.dsSheet IsNot Nothing AndAlso eBookForm.objBook.dsSheet.Rows.Count > 0 Then
                        With eBookForm
                            ' An empty or whitespace value in column "51" ends the routine
                            ' silently; the empty If branch exists only to route that case to the
                            ' Else.
                            If Not String.IsNullOrEmpty(.objBook.dsSheet.Rows(0)("51").ToString().Trim()) Then
                            Else
                                Return ' no paso validacion
                            End If

                            ' The value must also be numeric and greater than zero. For example,
                            ' "0" or "abc" return here, while "7" continues to the database
                            ' lookups. AndAlso keeps CInt from running on a non-numeric value.
                            If IsNumeric(.objBook.dsSheet.Rows(0)("51")) AndAlso CInt(.objBook.dsSheet.Rows(0)("51")) > 0 Then
                            Else
                                Return ' no paso validacion
                            End If

                            Dim iddevo As String
                            Dim ip = CStr(SqlHelper.ExecuteScalar(String.Format("select IDPEDI="), CONFIG.SystemConnectionString))
                            ' An empty result stops the chain by throwing, and the Catch below
                            ' turns that into a message box rather than an error for the caller.
                            If String.IsNullOrEmpty(ip) Then
                                Throw New Exception("No se encontro el campo idpedi de este evento")
                            End If

                            ' Single quotes in the looked-up id are doubled so the value stays
                            ' inside the SQL string literal. top(1) means only the first matching
                            ' IDDEOR is used when several rows exist.
                            iddevo = CStr(SqlHelper.ExecuteScalar(String.Format("select IDDEOR=(select top(1) IDDEOR from DEORUNEG where IDPEDI='{0}' )", ip.Replace("'", "''")), CONFIG.SystemConnectionString))
                            If String.IsNullOrEmpty(iddevo) Then
                                Throw New Exception("No se encontro devolucion de material en unidad de negocios")
                            End If

                            Dim strDocumentos As Object = SqlHelper.ExecuteScalar(String.Format("SELECT top (1) IDDOAL FROM [NASACORE].[DBO].[VTDOCALM] WHERE IDDEOR='{0}' AND IDDOTR = 20", iddevo.Replace("'", "''"),
                                                                                                eBookForm.CurrentSheet.Header.IdRecord), CONFIG.SystemConnectionString)

                            ' The scalar is tested for Nothing and DBNull before CBool, so a query
                            ' with no row leaves the form editable. A numeric result other than
                            ' zero converts to True, which locks the controls before the message
                            ' is shown.
                            If strDocumentos IsNot Nothing AndAlso Not DBNull.Value.Equals(strDocumentos) AndAlso CBool(strDocumentos) Then
                                .GetBookSheetControls.Locked()
                                MessageBox.Show("El contra recibo ya fue facturado, por lo tanto no puede modificarse", "Evento atrapa captura de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error en la función de handling 'desactivarSiPedidoEstaFacturado': {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Operación de deshabilitar controles de Edición de inventarios.
    ''' </summary>
    ''' <param name="eBookForm">Book a deshabilitar.</param>
    Public Shared Sub InventDisableEditControls(ByVal eBookForm As Object)
        Try
            ' The control captioned "ID Tip.Tras" is read as text and trimmed, so the comparisons
            ' below are exact string matches against "4", "5" and "11"; a value such as "05" would
            ' not match.
            Dim strIDCTTP As String = eBookForm.GetBookSheetControls.GetControlByCaption("ID Tip.Tras").ToString().Trim()
            If eBookForm IsNot Nothing AndAlso (strIDCTTP = "4" Or strIDCTTP = "5" Or strIDCTTP = "11") Then
                With eBookForm
                    .GetBookSheetControls.Locked()
                    ' Besides locking the sheet controls, the Observaciones control is switched to
                    ' single-line text.
                    .Observaciones.MultiLineText = False
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error en la función de handling 'DisableEditControls': {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Habilita algunos controles de captura de un eBook compras por un evento de req cn proveedor. 
    ''' </summary>
    ''' <param name="eBookForm">eBook donde se aplicará el handler</param>
    ''' <remarks>Limpia la busqueda de proveedor</remarks>
    Public Shared Sub ComprasEnabledForReqCompra(ByVal eBookForm As Object)
        Try
            If eBookForm IsNot Nothing Then
                '-- Obtener el ID CTLG TP OC
                Dim strIDCTTP As String = eBookForm.GetBookSheetControls.GetControlByCaption(Constants.CAPTION_CUSTOMER_ID).ToString().Trim()
                ' Book 13 is loaded and its document number is set to 1 before dtEnc is read. The
                ' header table is only inspected when it exists and has at least one row.
                Dim OBL As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(13))
                OBL.SetNumDocto(1)
                If OBL.dtEnc IsNot Nothing Then
                    If OBL.dtEnc.Rows.Count > 0 Then
                        ' Only when the first header row's AERE value equals the customer-ID text
                        ' are the provider column hidden and the provider fields cleared;
                        ' otherwise the form is left unchanged.
                        If OBL.dtEnc.Rows(0)("AERE") = strIDCTTP Then
                            Dim stridtp As String = eBookForm.GetBookSheetControls.GetControlByCaption("ID TP REQ").ToString().Trim()

                            Dim dtg As New System.Windows.Forms.DataGridView
                            dtg = eBookForm.MainGrid

                            dtg.Columns(Constants.CAPTION_PROVEEDORES).Visible = False
                            ' The column headers are set to a fixed height of 33 pixels after the
                            ' provider column is hidden.
                            dtg.ColumnHeadersHeight = 33

                            ' The provider search control is looked up on the form itself, while
                            ' the provider control comes from the sheet controls. Both are set to
                            ' an empty string, with different second arguments to SetValue.
                            eBookForm.GetControlByCaption(Constants.CAPTION_SEARCH_CTLG_PROVEEDOR).SetValue("", False)
                            eBookForm.GetBookSheetControls.GetControlByCaption(Constants.CAPTION_PROVEEDOR).SetValue("", True)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error en la función de handling 'ComprasEnabledForReqCompra': {0}", ex.Message))
        End Try
    End Sub


End Class
