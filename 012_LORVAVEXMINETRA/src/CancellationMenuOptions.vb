' Runs the menu option named by the inherited OptionKeys: cancellation, invoice, satellite and
' setup actions, most of which check the inherited ParameterList by position and then open a form
' or call a business-layer class. PerformOption normalizes the key and hands control to one
' private handler, and most handlers catch their own exceptions and show them in a message box.
' The command-line cancellation path keeps a named-pipe client in cmdStream, writes ASCII progress
' and error text to the process listening on that pipe, and then ends the process. The
' invoice-cancellation option first copies a project's settings and connection strings into the
' global configuration, and only then opens its form. Several handlers call
' SatelliteModule.LoadProjectConfig when a project number parameter is greater than zero.
Imports System.IO.Pipes
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' Menu handler for the cancellation module; it inherits BaseMenuOptions and overrides
''' PerformOption as its entry point.
''' </summary>
Public NotInheritable Class CancellationMenuOptions
    Inherits BaseMenuOptions
    ''' <summary>
    ''' Pipe client used only by PB_CancelacionCFDI_CMD and the two SendCMDMessage overloads; it
    ''' stays Nothing until that handler creates it, so a SendCMDMessage call before then has no
    ''' stream to write to.
    ''' </summary>
    Private cmdStream As NamedPipeClientStream

#Region "Options"
    ''' <summary>
    ''' OptionKeys is trimmed and upper-cased before it is compared with the key constants. A key
    ''' that matches no case is shown, in that normalized form, in an informational message, and
    ''' nothing else runs.
    ''' </summary>
    Public Overrides Sub PerformOption()
        Select Case OptionKeys.Trim.ToUpper
            Case PRC_CFDI_ESTATUS
                PRC_ConsultarEstatusCFDI()
            Case PB_CANCELACION_CFDI_CMD
                PB_CancelacionCFDI_CMD()
            Case PC_CANCELACION_PRINCIPAL
                PC_CancelacionPrincipal()
            Case PC_CANCELACION_RESPUESTA
                PC_CancelacionRespuesta()
            Case PV_CANCELACION_CHK
                PV_CancelacionCHK()
            Case CancellationOptionKeys.PR_CONFIGURACION
                PR_Configuracion()
            Case PRC_CFDI_RESPUESTA
                PRC_RevisarRespuestasProveedores()
            Case PC_ACEPTAR_CANCELACION
                PC_AceptarCancelacion()
            Case PC_RECHAZAR_CANCELACION
                PC_RechazarCancelacion()
            Case PC_SATELITE_DOCUMENTO
                PC_SateliteDocumento()
            Case PC_SATELITE_XML
                PC_SateliteXML()
            Case PC_SATELITE_ACUSE
                PC_SateliteAcuse()
            Case PC_CANCELACION_SECUNDARIA
                PC_CancelacionSecundaria()
            Case PR_CFDI_ESTATUS
                ShowCfdiStatus()
            Case CancellationOptionKeys.PC_DETALLE
                PC_Detalle()
            Case PR_PAC_SETUP
                PR_PACSetup()
            Case PB_CANCELACION_CFDI
                PB_CancelacionCFDI()
            Case PR_NOTIFICACION_PRUEBA
                PC_NotificacionPrueba()
            Case PC_ULTIMO_DOCUMENTO
                PC_UltimoDocumento()
            Case PC_CANCELACION_CFD
                PC_CancelacionCFD()
            Case PC_CANCELACION_NOMINA
                ShowCfdiInvoice()
            Case PC_CANCELACION_CFDI
                ShowCfdiInvoiceAlt()
            Case PV_CANCELACION_DETALLE
                PV_CancelacionDetalle()
            Case PR_CONSULTAR_ESTATUS
                PR_ConsultarEstatus()
            Case PC_CFDI_INDICE
                PC_CFDIIndice()
            Case PR_CANCELACION_CONFIG
                PR_CancelacionConfig()
            ' LoadProjectFromParameters is outside any Try here, so if it throws, the exception
            ' leaves PerformOption and the form does not open. It searches every entry for the
            ' project marker, while PB_CancelacionFacturas still reads entries 0 and 1 by
            ' position.
            Case PB_CANCELACION_FACTURAS
                LoadProjectFromParameters(ParameterList)
                PB_CancelacionFacturas()
            Case Else
                Windows.Forms.MessageBox.Show(String.Format(My.Resources.ME_OPTION_ID, OptionKeys.Trim.ToUpper), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Select
    End Sub
#End Region

#Region "Facturak"
    ''' <summary>
    ''' Opens the document viewer on one document of the cancellation book: the folio just below the
    ''' book's ActualFolio. There is no Try here, so a failure in GetBook or in the form goes to the
    ''' caller of PerformOption.
    ''' </summary>
    Private Sub PC_UltimoDocumento()
        Dim oBook As New CLS_BookInfo

        oBook = New CLS_Book().GetBook(My.Resources.CANCELACION_BOOK_CODE)
        Using frmDocument As New xEBC110014
            frmDocument.OnlyOneDocument = True
            frmDocument.BookId = oBook.Id
            ' Worked example: if ActualFolio is 120, the viewer opens document 119.
            frmDocument.DocumentNumber = oBook.ActualFolio - 1
            frmDocument.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Opens xFEC230011 modally. Exceptions are not handled here and reach the caller.
    ''' </summary>
    Private Sub PC_CancelacionCFD()
        Dim oCanCFD As xFEC230011

        oCanCFD = New xFEC230011
        oCanCFD.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the cancellation form modelessly, so the method returns as soon as the form is shown.
    ''' formCancelacion is typed Object, so Show is bound at run time.
    ''' </summary>
    Public Sub ShowCfdiInvoice()
        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Dim formCancelacion As Object

        ' The general configuration is reloaded into the global gGeneralConfig on every call, so
        ' the version check sees current settings. CFDI 4.0 opens xFEC260010 and every other version
        ' opens xFEC240011.
        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
            formCancelacion = New xFEC260010
        Else
            formCancelacion = New xFEC240011
        End If
        formCancelacion.Show()
    End Sub

    ''' <summary>
    ''' Same as ShowCfdiInvoice except for the form used for CFDI 4.0, xFEC240012.
    ''' </summary>
    Public Sub ShowCfdiInvoiceAlt()
        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        Dim formCancelacion As Object

        If gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
            formCancelacion = New xFEC240012
        Else
            formCancelacion = New xFEC240011
        End If
        formCancelacion.Show()
    End Sub
#End Region

#Region "CancelaNET"
    ''' <summary>
    ''' Parameter 0 is the cancellation type. Only 0 and 1 open the form, and any other number
    ''' returns without a message. A non-numeric value makes CInt throw InvalidCastException, which
    ''' is caught and shown. CInt rounds, so "1.4" becomes 1 and opens the form, while "1.6" becomes
    ''' 2 and does nothing.
    ''' </summary>
    Private Sub PV_CancelacionCHK()
        Dim oCanCHK As CLS_FacturasCancelacion_Info.eTipoCancelacion
        Dim FormCancelacionCHK As CancellationForm

        Try
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count > 0 Then
                oCanCHK = CInt(ParameterList(0))

                If oCanCHK = 1 OrElse oCanCHK = 0 Then
                    FormCancelacionCHK = New CancellationForm
                    FormCancelacionCHK.SetCancelationType(oCanCHK)
                    SatelliteModule.RunSingleInstance(FormCancelacionCHK)
                End If
            Else
                Windows.Forms.MessageBox.Show(My.Resources.ME_OPTION_PARAMETERS_ID, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.UNHANDLED_ERROR_MESSAGE, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then runs the book-structure process on the calling thread. A
    ''' modeless progress form bound to the process's ProgressTable stays open while it runs. The
    ''' success message is shown only after ExecuteAssemblyBookStructure returns.
    ''' </summary>
    Private Sub PRC_ConsultarEstatusCFDI()
        Dim oCancelacionBAL As CLS_Cancelacion_CHK
        Dim frmProgress As xFrmProgress = Nothing

        Try
            If MessageBox.Show(My.Resources.CANCELA_REVISION_EST_CFDI_ASK, My.Resources.CANCELA_REVISION_EST_CFDI_CAPTION, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                oCancelacionBAL = New CLS_Cancelacion_CHK
                With oCancelacionBAL
                    ' The startup path is assigned before ExecuteAssemblyBookStructure runs.
                    .ApplicationPath = System.Windows.Forms.Application.StartupPath
                End With
                ' The progress form is created only after the user answers Yes. If the answer is
                ' No, frmProgress stays Nothing and Finally has nothing to dispose.
                frmProgress = New xFrmProgress(oCancelacionBAL.ProgressTable)
                frmProgress.Show()
                oCancelacionBAL.ExecuteAssemblyBookStructure()

                MessageBox.Show(My.Resources.CANCELACIONCHK_RevisionThreadOK, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' The exception text is shown without a caption, unlike the other handlers.
            MessageBox.Show(String.Format(My.Resources.CANCELACIONCHK_SOLICITUD_CANCELA_EXCEPTION, ex.Message))
        Finally
            If Not frmProgress Is Nothing Then
                frmProgress.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Headless variant for a calling process that listens on the pipe named GUIDPIPE on the local
    ''' machine. Each progress event is forwarded as "P_" plus the percentage, and a failure is
    ''' forwarded as formatted error text. Finally calls Environment.Exit(0) on success and on
    ''' failure, so the exit code is 0 either way and only the pipe text tells the two apart.
    ''' </summary>
    Private Sub PB_CancelacionCFDI_CMD()
        Try
            cmdStream = New NamedPipeClientStream(GUIDPIPE)

            Dim oCancelacionBAL As New CLS_Cancelacion_CHK

            ' Connect with no timeout blocks until the server side of the pipe accepts the
            ' connection.
            cmdStream.Connect()

            With oCancelacionBAL
                .ApplicationPath = System.Windows.Forms.Application.StartupPath
            End With

            ' The handler is attached before the run starts, so no progress event is missed.
            ' CShort throws OverflowException for values outside the Int16 range, for example
            ' 40000.
            AddHandler oCancelacionBAL.ProgressPercent, Sub(percentage As Integer)
                                                            SendCMDMessage(CShort(percentage))
                                                        End Sub
            oCancelacionBAL.ExecuteAssemblyBookStructure()

        Catch ex As Exception
            ' If the pipe constructor or Connect failed, this write has no connected stream and
            ' throws again from the catch block. Finally still ends the process.
            SendCMDMessage(String.Format(My.Resources.CMD_ERROR_MESSAGE, ex.Message))
        Finally
            Environment.Exit(0)
        End Try
    End Sub

    ''' <summary>
    ''' Formats a progress value as "P_" followed by the number; for example, 45 becomes "P_45". No
    ''' separator or terminator is added, so the reader gets one write per message with nothing
    ''' between messages.
    ''' </summary>
    Private Sub SendCMDMessage(ByVal Percentage As Int16)
        SendCMDMessage("P_" & Percentage.ToString)
    End Sub

    Private Sub SendCMDMessage(ByVal Message As String)
        Dim ucMessage As Byte()

        ' Encoding.ASCII replaces every character outside ASCII with "?", so accented letters in
        ' resource or exception text reach the pipe as question marks.
        ucMessage = System.Text.Encoding.ASCII.GetBytes(Message)
        cmdStream.Write(ucMessage, 0, ucMessage.Length)
    End Sub

    ''' <summary>
    ''' Works out the flag passed to SetExitRequested. With no parameters it is False. If parameter
    ''' 0 is above zero, it is the result of LoadProjectConfig. If parameter 0 is zero or negative,
    ''' it is True. The form is opened in every case that does not throw.
    ''' </summary>
    Private Sub PC_CancelacionPrincipal()
        Dim bResult As Boolean
        Dim frmCancelacion As CancelationMainForm

        Try
            bResult = False
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count > 0 Then
                ' CDbl is used for the comparison and CInt for the load, so "2.5" passes the check
                ' and loads project 2, because CInt rounds half to even.
                bResult = If(CDbl(ParameterList(0)) > 0, SatelliteModule.LoadProjectConfig(CInt(ParameterList(0))), True)
            End If

            frmCancelacion = New CancelationMainForm
            frmCancelacion.SetExitRequested(bResult)
            SatelliteModule.RunSingleInstance(frmCancelacion)
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.CANCELACION_MAIN_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same parameter rule as PV_CancelacionCHK: type 0 or 1 opens the response form, any other
    ''' number does nothing, and a missing list shows the parameters message. The type is set
    ''' through the TipoCancelacion property instead of a setter method.
    ''' </summary>
    Private Sub PC_CancelacionRespuesta()
        Dim oCanCHK As CLS_FacturasCancelacion_Info.eTipoCancelacion
        Dim FormRespuesta As CancelacionResponseForm

        Try
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count > 0 Then
                oCanCHK = CInt(ParameterList(0))

                If oCanCHK = 1 OrElse oCanCHK = 0 Then
                    FormRespuesta = New CancelacionResponseForm
                    FormRespuesta.TipoCancelacion = oCanCHK
                    SatelliteModule.RunSingleInstance(FormRespuesta)
                End If
            Else
                Windows.Forms.MessageBox.Show(My.Resources.ME_OPTION_PARAMETERS_ID, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.UNHANDLED_ERROR_MESSAGE, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Parameter 0 is the cancellation type, which must be 0 or 1. An optional parameter 1 switches
    ''' on automatic mode. Both settings are applied before the form runs.
    ''' </summary>
    Private Sub PB_CancelacionFacturas()
        Dim oCanCHK As CLS_FacturasCancelacion_Info.eTipoCancelacion
        Dim bAutomatico As Boolean
        Dim FormFacturas As InvoiceCancellationForm

        Try
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count > 0 Then
                oCanCHK = CInt(ParameterList(0))
                bAutomatico = False

                If ParameterList.Count > 1 Then
                    ' Only parameter 1 is upper-cased before the comparison, so the resource value
                    ' matches only if it is itself written in upper case. A missing or different
                    ' second entry leaves manual mode.
                    If ParameterList(1).ToUpper = My.Resources.CANCELACION_MODO_AUTOMATICO Then
                        bAutomatico = True
                    End If
                End If

                If oCanCHK = 1 OrElse oCanCHK = 0 Then
                    FormFacturas = New InvoiceCancellationForm
                    FormFacturas.SetCancelationType(oCanCHK)
                    FormFacturas.SetAutomaticMode(bAutomatico)
                    SatelliteModule.RunSingleInstance(FormFacturas)
                End If
            Else
                Windows.Forms.MessageBox.Show(My.Resources.ME_OPTION_PARAMETERS_ID, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.UNHANDLED_ERROR_MESSAGE, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the configuration dialog modally and reports any exception with the configuration
    ''' message.
    ''' </summary>
    Private Sub PR_Configuracion()
        Dim frm As ConfigurationDialog

        Try
            frm = New ConfigurationDialog
            frm.ShowDialog()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.CONFIGURACION_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the cancellation configuration form modally and uses the same exception message as
    ''' PR_Configuracion.
    ''' </summary>
    Private Sub PR_CancelacionConfig()
        Dim frm As CancellationConfigForm

        Try
            frm = New CancellationConfigForm
            frm.ShowDialog()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.CONFIGURACION_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Parameter 0, the project number, is required and must pass IsNumeric. A positive value loads
    ''' that project's configuration first, and its result is not checked here. Zero or a negative
    ''' value keeps the configuration already loaded. After that, the pending supplier responses are
    ''' queried with an empty list.
    ''' </summary>
    Private Sub PRC_RevisarRespuestasProveedores()
        Dim oCancelacion As CLS_CancelacionCFDI

        Try
            If ParameterList Is Nothing OrElse ParameterList.Count <= 0 Then
                Windows.Forms.MessageBox.Show(My.Resources.PARAMETRO_PROYECTO_REQUERIDO, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            ' IsNumeric accepts values such as "3.7", which CInt then rounds to project 4.
            If Not IsNumeric(ParameterList(0)) Then
                Windows.Forms.MessageBox.Show(My.Resources.PARAMETRO_PROYECTO_NUMERICO, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If CInt(ParameterList(0)) > 0 Then
                SatelliteModule.LoadProjectConfig(CInt(ParameterList(0)))
            End If

            oCancelacion = New CLS_CancelacionCFDI With {.InvoiceFunctions = New CLS_Invoices, .Interface2Guardata = New CLS_Interface2Guardata}
            oCancelacion.ConsultarRespuestasPendientesAProveedores(New List(Of String), True)
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.RESPUESTAS_PENDIENTES_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Parameter 0 is the cancellation key and parameter 1 is the project number, so at least two
    ''' entries are needed. The checks run in order: count, numeric project, project load, record
    ''' lookup, issuer RFC, then status. The first one that fails shows its message and returns,
    ''' before the user is asked to confirm.
    ''' </summary>
    Private Sub PC_AceptarCancelacion()
        Dim oFacCanInfo As CLS_FacturasCancelacion_Info
        Dim oCancelacion As CLS_CancelacionCFDI

        Try
            If ParameterList Is Nothing OrElse ParameterList.Count <= 1 Then
                Windows.Forms.MessageBox.Show(My.Resources.PARAMETROS_CANCELACION_REQUERIDOS, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If Not IsNumeric(ParameterList(1)) Then
                Windows.Forms.MessageBox.Show(My.Resources.PARAMETRO_PROYECTO_NUMERICO, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If CInt(ParameterList(1)) > 0 Then
                ' The project is loaded before GetCancelacionInfo, so the lookup runs after any
                ' configuration change LoadProjectConfig makes.
                SatelliteModule.LoadProjectConfig(CInt(ParameterList(1)))
            End If

            oFacCanInfo = New CLS_FacturasCancelacion_BAL().GetCancelacionInfo(ParameterList(0))

            If oFacCanInfo Is Nothing Then
                Windows.Forms.MessageBox.Show(String.Format(My.Resources.CANCELACION_NO_ENCONTRADA, ParameterList(0)), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            If String.IsNullOrWhiteSpace(oFacCanInfo.RFCEmisor) Then
                Windows.Forms.MessageBox.Show(My.Resources.CANCELACION_SIN_RFC_EMISOR, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Only a request still EnProceso can be answered. Any other status is refused before
            ' the user is asked.
            If oFacCanInfo.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                Windows.Forms.MessageBox.Show(My.Resources.CANCELACION_ESTATUS_INVALIDO, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' The prompt shows the record's FolioSerie and FolioNumber. Nothing is sent unless the
            ' user answers Yes.
            If Windows.Forms.MessageBox.Show(String.Format(My.Resources.ACEPTAR_CANCELACION_ASK, oFacCanInfo.FolioSerie, oFacCanInfo.FolioNumber), My.Resources.ACEPTAR_CANCELACION_CAPTION, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                oCancelacion = New CLS_CancelacionCFDI With {.InvoiceFunctions = New CLS_Invoices, .Interface2Guardata = New CLS_Interface2Guardata}
                ' The key from the command line, not a field of the loaded record, is passed to
                ' AceptarCancelacion, with an empty string as the second argument.
                oCancelacion.AceptarCancelacion(ParameterList(0), String.Empty)
                Windows.Forms.MessageBox.Show(My.Resources.CANCELACION_RESPUESTA_OK, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.ACEPTAR_CANCELACION_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors PC_AceptarCancelacion with the same parameters, checks and order. Only the prompt,
    ''' the business call RechazarCancelacion and the exception message differ.
    ''' </summary>
    Private Sub PC_RechazarCancelacion()
        Dim oFacCanInfo As CLS_FacturasCancelacion_Info
        Dim oCancelacion As CLS_CancelacionCFDI

        Try
            If ParameterList Is Nothing OrElse ParameterList.Count <= 1 Then
                Windows.Forms.MessageBox.Show(My.Resources.PARAMETROS_CANCELACION_REQUERIDOS, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If Not IsNumeric(ParameterList(1)) Then
                Windows.Forms.MessageBox.Show(My.Resources.PARAMETRO_PROYECTO_NUMERICO, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            If CInt(ParameterList(1)) > 0 Then
                SatelliteModule.LoadProjectConfig(CInt(ParameterList(1)))
            End If

            oFacCanInfo = New CLS_FacturasCancelacion_BAL().GetCancelacionInfo(ParameterList(0))

            If oFacCanInfo Is Nothing Then
                Windows.Forms.MessageBox.Show(String.Format(My.Resources.CANCELACION_NO_ENCONTRADA, ParameterList(0)), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            If String.IsNullOrWhiteSpace(oFacCanInfo.RFCEmisor) Then
                Windows.Forms.MessageBox.Show(My.Resources.CANCELACION_SIN_RFC_EMISOR, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            If oFacCanInfo.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                Windows.Forms.MessageBox.Show(My.Resources.CANCELACION_ESTATUS_INVALIDO, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            If Windows.Forms.MessageBox.Show(String.Format(My.Resources.RECHAZAR_CANCELACION_ASK, oFacCanInfo.FolioSerie, oFacCanInfo.FolioNumber), My.Resources.RECHAZAR_CANCELACION_CAPTION, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                oCancelacion = New CLS_CancelacionCFDI With {.InvoiceFunctions = New CLS_Invoices, .Interface2Guardata = New CLS_Interface2Guardata}
                oCancelacion.RechazarCancelacion(ParameterList(0), String.Empty)
                Windows.Forms.MessageBox.Show(My.Resources.CANCELACION_RESPUESTA_OK, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.RECHAZAR_CANCELACION_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Parameter 0 is a list of kind/number pairs: entries are split on the list separator
    ''' resource, and each entry is split on the pair separator resource. Parameters 1 to 4 are a
    ''' string, an integer, a satellite kind and a Boolean, passed to OpenSatelliteDocument. At
    ''' least five entries are required.
    ''' </summary>
    Private Sub PC_SateliteDocumento()
        Dim dicSatelites As Dictionary(Of SatelliteModule.SatelliteKind, Integer)
        Dim aSatelites() As String
        Dim aPar() As String

        Try
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count >= 5 Then
                dicSatelites = New Dictionary(Of SatelliteModule.SatelliteKind, Integer)
                aSatelites = ParameterList(0).Trim.Split(New String() {My.Resources.SATELITE_SEPARADOR_LISTA}, StringSplitOptions.RemoveEmptyEntries)

                For Each sSatelite As String In aSatelites
                    aPar = sSatelite.Split(New String() {My.Resources.SATELITE_SEPARADOR_PAR}, StringSplitOptions.RemoveEmptyEntries)
                    ' An entry with fewer than two parts is skipped, and parts after the second
                    ' are ignored. A kind that appears twice makes Dictionary.Add throw
                    ' ArgumentException, and a non-numeric part makes CInt throw; both are caught
                    ' and shown.
                    If aPar.Length >= 2 Then
                        dicSatelites.Add(CType(CInt(aPar(0)), SatelliteModule.SatelliteKind), CInt(aPar(1)))
                    End If
                Next

                SatelliteModule.OpenSatelliteDocument(dicSatelites, ParameterList(1), CInt(ParameterList(2)), CType(CInt(ParameterList(3)), SatelliteModule.SatelliteKind), CBool(ParameterList(4)))
            Else
                Windows.Forms.MessageBox.Show(My.Resources.SATELITE_PARAMETROS_REQUERIDOS, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.SATELITE_DOCUMENTO_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing and five-parameter rule as PC_SateliteDocumento, but the result goes to
    ''' ShowSatelliteXml and errors use the XML message.
    ''' </summary>
    Private Sub PC_SateliteXML()
        Dim dicSatelites As Dictionary(Of SatelliteModule.SatelliteKind, Integer)
        Dim aSatelites() As String
        Dim aPar() As String

        Try
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count >= 5 Then
                dicSatelites = New Dictionary(Of SatelliteModule.SatelliteKind, Integer)
                aSatelites = ParameterList(0).Trim.Split(New String() {My.Resources.SATELITE_SEPARADOR_LISTA}, StringSplitOptions.RemoveEmptyEntries)

                For Each sSatelite As String In aSatelites
                    aPar = sSatelite.Split(New String() {My.Resources.SATELITE_SEPARADOR_PAR}, StringSplitOptions.RemoveEmptyEntries)
                    If aPar.Length >= 2 Then
                        dicSatelites.Add(CType(CInt(aPar(0)), SatelliteModule.SatelliteKind), CInt(aPar(1)))
                    End If
                Next

                SatelliteModule.ShowSatelliteXml(dicSatelites, ParameterList(1), CInt(ParameterList(2)), CType(CInt(ParameterList(3)), SatelliteModule.SatelliteKind), CBool(ParameterList(4)))
            Else
                Windows.Forms.MessageBox.Show(My.Resources.SATELITE_PARAMETROS_REQUERIDOS, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.SATELITE_XML_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing and five-parameter rule as PC_SateliteDocumento, but the result goes to
    ''' ShowCancelledAcknowledgement and errors use the acknowledgement message.
    ''' </summary>
    Private Sub PC_SateliteAcuse()
        Dim dicSatelites As Dictionary(Of SatelliteModule.SatelliteKind, Integer)
        Dim aSatelites() As String
        Dim aPar() As String

        Try
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count >= 5 Then
                dicSatelites = New Dictionary(Of SatelliteModule.SatelliteKind, Integer)
                aSatelites = ParameterList(0).Trim.Split(New String() {My.Resources.SATELITE_SEPARADOR_LISTA}, StringSplitOptions.RemoveEmptyEntries)

                For Each sSatelite As String In aSatelites
                    aPar = sSatelite.Split(New String() {My.Resources.SATELITE_SEPARADOR_PAR}, StringSplitOptions.RemoveEmptyEntries)
                    If aPar.Length >= 2 Then
                        dicSatelites.Add(CType(CInt(aPar(0)), SatelliteModule.SatelliteKind), CInt(aPar(1)))
                    End If
                Next

                SatelliteModule.ShowCancelledAcknowledgement(dicSatelites, ParameterList(1), CInt(ParameterList(2)), CType(CInt(ParameterList(3)), SatelliteModule.SatelliteKind), CBool(ParameterList(4)))
            Else
                Windows.Forms.MessageBox.Show(My.Resources.SATELITE_PARAMETROS_REQUERIDOS, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.SATELITE_ACUSE_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the settings form modally and reports any exception with the settings message.
    ''' </summary>
    Private Sub PR_PACSetup()
        Dim frm As SettingsForm

        Try
            frm = New SettingsForm
            frm.ShowDialog()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.SETTINGS_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the detail form modally and reports any exception with the detail message.
    ''' </summary>
    Private Sub PC_Detalle()
        Dim frm As DetailForm

        Try
            frm = New DetailForm
            frm.ShowDialog()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.DETALLE_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same type rule as PV_CancelacionCHK: type 0 or 1 opens the cancellation detail form, and any
    ''' other number does nothing.
    ''' </summary>
    Private Sub PV_CancelacionDetalle()
        Dim oCanCHK As CLS_FacturasCancelacion_Info.eTipoCancelacion
        Dim FormDetalle As CancellationDetailForm

        Try
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count > 0 Then
                oCanCHK = CInt(ParameterList(0))

                If oCanCHK = 1 OrElse oCanCHK = 0 Then
                    FormDetalle = New CancellationDetailForm
                    FormDetalle.SetCancelationType(oCanCHK)
                    SatelliteModule.RunSingleInstance(FormDetalle)
                End If
            Else
                Windows.Forms.MessageBox.Show(My.Resources.ME_OPTION_PARAMETERS_ID, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.DETALLE_CANCELACION_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the status form modally and reports any exception with the status message.
    ''' </summary>
    Private Sub PR_ConsultarEstatus()
        Dim oFrm As StatusForm

        Try
            oFrm = New StatusForm
            oFrm.ShowDialog()
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.ESTATUS_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The Using block disposes the cancellation form once its modal dialog closes.
    ''' </summary>
    Private Sub PB_CancelacionCFDI()
        Try
            Using frm As New CancelationForm
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.CANCELACION_FORM_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Parameter 0 is the index passed to the form. Integer.Parse, unlike CInt, does not round, so
    ''' "3.5" or an empty value throws FormatException, which is caught and shown.
    ''' </summary>
    Private Sub PC_CFDIIndice()
        Try
            If Not (ParameterList Is Nothing) AndAlso ParameterList.Count > 0 Then
                Using frm As New IndexedForm
                    frm.SetIndex(Integer.Parse(ParameterList(0)))
                    frm.ShowDialog()
                End Using
            Else
                Windows.Forms.MessageBox.Show(My.Resources.INDICE_PARAMETRO_REQUERIDO, My.Resources.INDICE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.INDICE_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub PC_CancelacionSecundaria()
        Try
            Using frm As New SecondaryForm
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            ' An exception here is shown with the Information icon, where the other handlers use
            ' Exclamation.
            Windows.Forms.MessageBox.Show(String.Format(My.Resources.SECUNDARIO_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region

#Region "Utilería"
    ''' <summary>
    ''' Needs four parameters: three strings and a numeric total at position 2, converted with CDbl.
    ''' Only position 2 is checked with IsNumeric. While GetCfdiStatus runs, a wait form is shown.
    ''' The result is shown as a formatted message, or a no-information message if it is Nothing.
    ''' </summary>
    Public Sub ShowCfdiStatus()
        Dim oCfdiStatus As CLS_CfdiStatusInfo
        Dim oCfdiStatusPrint As CLS_CfdiStatusInfo

        Try
            If ParameterList Is Nothing OrElse ParameterList.Count < 4 Then
                MessageBox.Show(My.Resources.PV_CANCEL_CHK_PARAMETERARRAY, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If IsNumeric(ParameterList(2)) Then

                    ' If GetCfdiStatus throws, CloseWaitForm is skipped and only the disposal at
                    ' the end of Using remains before the catch block shows the error.
                    Using oManager As New DevExpress.XtraSplashScreen.SplashScreenManager(ParentForm, GetType(WaitForm1), False, False)

                        With oManager
                            .ShowWaitForm()
                            .SetWaitFormCaption(My.Resources.CFDI_ESTATUS_WAIT_CAPTION)
                            .SetWaitFormDescription(My.Resources.CFDI_ESTATUS_PROGRESS)
                            oCfdiStatus = CLS_ComprobanteBAL.GetCfdiStatus(ParameterList(0), ParameterList(1), CDbl(ParameterList(2)), ParameterList(3))
                            .CloseWaitForm()
                        End With

                        If oCfdiStatus Is Nothing Then
                            MessageBox.Show(My.Resources.CFDI_ESTATUS_NO_INFO, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            oCfdiStatusPrint = oCfdiStatus
                            MessageBox.Show(String.Format(My.Resources.CFDI_ESTATUS_SHOW, My.Resources.CFDI_ESTATUS_RESULT, oCfdiStatusPrint.RfcEmisor, oCfdiStatusPrint.RfcReceptor, oCfdiStatusPrint.Total, oCfdiStatusPrint.UUID, oCfdiStatusPrint.CodigoEstatus, oCfdiStatusPrint.Estado, oCfdiStatusPrint.EsCancelable, oCfdiStatusPrint.EstatusCancelacion), My.Resources.CFDI_ESTATUS_DESCRIPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            oCfdiStatusPrint = Nothing
                        End If
                    End Using

                Else
                    ' This message has no caption or icon, unlike the other messages in this
                    ' method.
                    MessageBox.Show(My.Resources.CFDI_ESTATUS_TOTAL_NUMERICO)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.CFDI_ESTATUS_EXCEPTION, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a sample response notification to an address the user types in. The rest of the record
    ''' is fixed: a UUID literal, an empty issuer RFC, the default client RFC, a total of 0, and
    ''' issue and cancellation dates set to the same current time. If InputBox is cancelled it
    ''' returns an empty string, so nothing is sent and no message appears.
    ''' </summary>
    Private Sub PC_NotificacionPrueba()
        Dim oEntity As CLS_FacturasCancelacion_Info

        Try
            oEntity = New CLS_FacturasCancelacion_Info
            With oEntity
                .EmailEmisor = InputBox(String.Empty, My.Resources.PC_FACTURAS_EMAIL)
                .UUID = "aa285d21-56bb-4330-be1a-fefca62d4b29"
                .RFCEmisor = String.Empty
                .RFCReceptor = My.Resources.DEFAULT_CLIENT_RFC
                .RFCReceptor = My.Resources.DEFAULT_CLIENT_RFC
                .FechaEmision = Now
                .Total = 0
                ' FechaCancelacion is copied from FechaEmision, which was assigned just above, so
                ' the two dates are identical.
                .FechaCancelacion = .FechaEmision
                If Not String.IsNullOrWhiteSpace(.EmailEmisor) Then
                    Call New CLS_CancelacionCFDI().NotificarRespuestaAProveedor(oEntity, False, My.Resources.PB_FACTURAS_1)
                    MessageBox.Show(My.Resources.PC_FACTURAS_ENVIAR_RESPUESTA_OK, My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.PC_FACTURAS_ENVIAR_RESPUESTA_NO_OK, ex.Message), My.Resources.MESSAGE_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the first parameter that contains the project marker and reads the project number from
    ''' it with the PROJECT_ID_PATTERN regular expression. The project is read from the system
    ''' database first, and the license service is used only when that returns Nothing. Its settings
    ''' then go into the shared global configuration.
    ''' </summary>
    Private Sub LoadProjectFromParameters(ByVal Parameters As List(Of String))
        Dim sProyecto As String
        Dim iProyecto As Integer
        Dim oLicenseProxy As CLS_LicenseServiceProxy
        Dim oProject As CLS_ProjectInfo

        Try
            If Parameters IsNot Nothing AndAlso Parameters.Count > 0 Then
                sProyecto = Parameters.Find(Function(p) p.Contains(My.Resources.PROJECT_PARAMETER_MARKER))

                If Not String.IsNullOrEmpty(sProyecto) Then
                    ' If the pattern does not match, Value is an empty string and CInt throws. The
                    ' catch block below turns that into the project-load exception.
                    iProyecto = CInt(Regex.Match(sProyecto, My.Resources.PROJECT_ID_PATTERN).Value)

                    ' A number of zero or less is skipped without a message, so the global
                    ' configuration keeps whatever it held before.
                    If iProyecto > 0 Then
                        oLicenseProxy = New CLS_LicenseServiceProxy
                        ' The license service is called before either project lookup.
                        oLicenseProxy.LicenseServiceActive()

                        oProject = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(iProyecto)
                        If oProject Is Nothing Then
                            oProject = oLicenseProxy.GetProject(iProyecto)
                        End If

                        If oProject Is Nothing Then
                            ' Environment.Exit ends the process at this point, so the code below
                            ' never runs with a Nothing project.
                            Windows.Forms.MessageBox.Show(String.Format(My.Resources.PROJECT_NOT_FOUND, iProyecto))
                            Environment.Exit(0)
                        End If

                        ' The connection strings are built from the project's three server, user,
                        ' password and database sets. The legacy names are then pointed at them:
                        ' CONN_STRING_SIST takes the Estuder string and CONN_STRING_BOOK takes the
                        ' system string.
                        With LORVAVEX.EVRERA.[GLOBAL].CONFIG
                            .ProjectName = oProject.ConfigurationName
                            .LicenseSerial = oProject.LicenseSerial
                            .LicenseObjectId = oProject.LicenseObjectId
                            .ProjectCode = CStr(oProject.Id)
                            .SystemConnectionString = SqlHelper.BuildSQLConnectionString(oProject.EbookServer, oProject.EbookUser, oProject.EbookPassword, oProject.EbookDatabase)
                            .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(oProject.EstuderServer, oProject.EstuderUser, oProject.EstuderPassword, oProject.EstuderDatabase)
                            .PassConnectionString = SqlHelper.BuildSQLConnectionString(oProject.PasswordServer, oProject.PasswordUser, oProject.PasswordPassword, oProject.PasswordDatabase)
                            .CONN_STRING_SIST = .EstuderConnectionString
                            .CONN_STRING_PASS = .PassConnectionString
                            .CONN_STRING_BOOK = .SystemConnectionString
                        End With

                        ' Only the system connection is tested. If it fails, the process ends
                        ' after the message, and the Estuder and password connections are never
                        ' checked.
                        If Not SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
                            Windows.Forms.MessageBox.Show(String.Format(My.Resources.PROJECT_DB_CONNECTION_FAIL, iProyecto))
                            Environment.Exit(0)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The new exception carries only the original message and does not keep the original
            ' exception or its stack trace.
            Throw New Exception(String.Format(My.Resources.PROJECT_LOAD_EXCEPTION, ex.Message))
        End Try
    End Sub
#End Region

End Class
