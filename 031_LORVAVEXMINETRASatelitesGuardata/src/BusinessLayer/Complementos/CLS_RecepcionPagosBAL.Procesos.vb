' Holds the process and button setup for the payment-receipt complement, along with thin
' pass-throughs to its data-access object. Two private builders return lists of process
' descriptors that launch eFacturas.exe with a command keyword and document tokens: one list for
' issued payments and one for received payments. AddBotonesVisualesToSubsetPagosRecibidos handles
' each button of the SubLibro section in the same way. It looks the button up by configuration,
' program, section and prompt, reuses the Id it finds, fills the record, saves it and uploads an
' icon. The data methods and ConnectionString all work through the single _RecepcionPagosDAO
' instance. GetBookStructure builds a book description and a template from class fields and wraps
' them in a CLS_BookStructure.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

Imports LORVAVEX.MINETRA.Connection.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Estuder.MinetraFields
Imports LORVAVEX.MINETRA.Logic
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.XMLUtils
Imports System.IO
Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

#Region "Declaraciones"

#End Region

#Region "Procesos"

    ''' <summary>
    ''' Builds the nine process descriptors for issued payments. Each entry launches eFacturas.exe
    ''' with a command keyword placed between the &amp;USR &amp;PASS tokens and the &amp;NUM_DOC
    ''' &amp;FECHAALTA tokens. The &amp; tokens are left exactly as written, because nothing in this
    ''' method expands them. If any step throws, the catch returns Nothing instead of the partly
    ''' filled list, so a caller gets either all nine entries or Nothing.
    ''' </summary>
    Private Function Conf_ProcesosPagos() As List(Of CLS_SubsetProcessInfo)
        Dim ListadoProcesos As List(Of CLS_SubsetProcessInfo) = New List(Of CLS_SubsetProcessInfo)

        Try

            ' One variable serves every entry, but each block creates a fresh instance before
            ' setting properties, so the list never holds the same object twice. Setting the
            ' variable to Nothing after Add only drops the local reference; the list keeps the
            ' object.
            Dim newProc As CLS_SubsetProcessInfo
            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_VisualizarPago
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS VERPAGO &NUM_DOC &FECHAALTA"
                ' UpdateAfterExecution stays False for view, XML view, XML download, PDF download
                ' and send. Only Proc_SuprimirPago, Proc_Cancelar, Proc_TimbrarPago and
                ' Proc_EnviarAGuardata below set it True.
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_VerXML
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS VERXMLPAGOS &NUM_DOC &FECHAALTA"
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing

            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_DescargarXML
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS EXPORTARXMLPAGOS &NUM_DOC &FECHAALTA"
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing

            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_DescargarPDF
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS EXPORTARPDFPAGOS &NUM_DOC &FECHAALTA"
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_Enviar
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS ENVIARPAGOS &NUM_DOC &FECHAALTA"
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_SuprimirPago
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS SUPRIMIRPAGO &NUM_DOC &FECHAALTA"
                .UpdateAfterExecution = True
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_Cancelar
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS CANCELARPAGO &NUM_DOC &FECHAALTA"
                .UpdateAfterExecution = True
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_TimbrarPago
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS TIMBRARPAGOS &NUM_DOC &FECHAALTA"
                .UpdateAfterExecution = True
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_EnviarAGuardata
                .FullPath = "eFacturas.exe"
                ' The issued-payment keyword here is IMPORT2GUARDATA, while the received list uses
                ' IMP2GDTRECPAG under the same process name. Each list therefore carries its own
                ' keyword set for the same constants.
                .Parameters = "&USR &PASS IMPORT2GUARDATA &NUM_DOC &FECHAALTA"
                .UpdateAfterExecution = True
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing

        Catch ex As Exception
            Return Nothing
        End Try

        Return ListadoProcesos
    End Function

    ''' <summary>
    ''' Builds the five process descriptors for received payments. These entries differ from the
    ''' issued list in two ways: they pass only &amp;NUM_DOC after the keyword, with no
    ''' &amp;FECHAALTA, and they use the shorter RECPAG keywords. They reuse the same process-name
    ''' constants as the issued list, so a name alone does not tell which list an entry came from.
    ''' As in the issued builder, any exception returns Nothing rather than a partial list.
    ''' </summary>
    Private Function Conf_ProcesosPagosRecibidos() As List(Of CLS_SubsetProcessInfo)
        Dim ListadoProcesos As List(Of CLS_SubsetProcessInfo) = New List(Of CLS_SubsetProcessInfo)

        Try

            Dim newProc As CLS_SubsetProcessInfo
            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_VisualizarPago
                .FullPath = "eFacturas.exe"
                ' AddBotonesVisualesToSubsetPagosRecibidos repeats these parameter strings word
                ' for word in the ExeParameters of the matching buttons. If one copy is edited
                ' without the other, a process entry and its button launch different commands.
                .Parameters = "&USR &PASS VRECPAG &NUM_DOC"
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_VerXML
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS VXMLRECPAG &NUM_DOC"
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_DescargarXML
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS EXPXMLRECPAG &NUM_DOC"
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_DescargarPDF
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS EXPPDFRECPAG &NUM_DOC"
                .UpdateAfterExecution = False
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


            newProc = New CLS_SubsetProcessInfo
            With newProc
                .ProcessName = Proc_EnviarAGuardata
                .FullPath = "eFacturas.exe"
                .Parameters = "&USR &PASS IMP2GDTRECPAG &NUM_DOC"
                ' Proc_EnviarAGuardata is the only entry in this list with UpdateAfterExecution
                ' True; the four view and export entries above keep it False.
                .UpdateAfterExecution = True
                .Visible = False
            End With
            ListadoProcesos.Add(newProc)
            newProc = Nothing


        Catch ex As Exception
            Return Nothing
        End Try

        Return ListadoProcesos
    End Function
#End Region

#Region "Procesos de Cancelación"

#End Region

#Region "Procesos Generales"


#End Region

#Region "Procedimientos Facturas de Venta"

    ''' <summary>
    ''' Creates or refreshes six buttons for the SubLibro section of the Polizas program under the
    ''' given configuration id. Every button follows the same steps: search by four key fields, copy
    ''' the first match's Id, fill the record, save it and, for all but the last, upload an icon.
    ''' The function returns True after the sixth button. For an IntegradorId of zero or less
    ''' nothing is touched, and the function ends without a Return, which yields the Boolean default
    ''' False.
    ''' </summary>
    Public Function AddBotonesVisualesToSubsetPagosRecibidos(ByVal IntegradorId As Integer) As Boolean
        Dim ImagePath = ""
        Dim ButtonNewID As Integer = 0
        If IntegradorId > 0 Then
            '================================================================================================================
            'Botones
            '================================================================================================================
            Dim eBusinessLayer As CLS_Button = New CLS_Button

            '--------------------------------------------------------------------------------------
            'Botón : btn_VerComplemento_C
            '--------------------------------------------------------------------------------------
            Dim eButtonFold As eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo = New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            '----------------------------------------------------
            eButtonFold = New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            Dim eButtonsFold As List(Of eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo) = eBusinessLayer.FindBy(eButtonFold)
            '----------------------------------------------------
            eButtonFold = New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            ' Only these four fields are set before the lookup, so configuration, program, section
            ' and prompt together form the key a button is matched on.
            With eButtonFold
                .IdConfiguracion = IntegradorId
                .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                .Prompt = Proc_VisualizarPago
            End With
            '----------------------------------------------------
            eButtonsFold = eBusinessLayer.FindBy(eButtonFold)
            If Not eButtonsFold Is Nothing AndAlso eButtonsFold.Count > 0 Then
                ' When several buttons match, the first one's Id is taken and the others are left
                ' alone. With no match, Id keeps its default, so Save gets a record without an
                ' existing Id.
                eButtonFold.Id = eButtonsFold(0).Id
            End If
            '----------------------------------------------------
            If eButtonsFold Is Nothing OrElse eButtonsFold.Count >= 0 Then
                With eButtonFold
                    .IdConfiguracion = IntegradorId
                    .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                    .Prompt = Proc_VisualizarPago
                    .MinetraOptionType = 0 'Facturaelectrónica
                    .Description = "Mediante esta opción usted podrá visualizar el Pago."
                    '------------------------------------------------------
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS VRECPAG &NUM_DOC"
                    .OptionTypeId = 0 'Facturaelectrónica
                    ' Across the six buttons the Order values are 1, 2, 3, 4, 7 and 8, which
                    ' leaves 5 and 6 unused in this section.
                    .Order = 1
                    .ProcessType = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Execute_Package
                End With
                '------------------------------------------------------
                ImagePath = GetResourceIcon_Path("BtnTimbRet")

                ' IconPath is set only when the path is non-empty and the file exists. A missing
                ' icon therefore leaves the button's IconPath at its default instead of pointing
                ' at an absent file.
                If Not String.IsNullOrEmpty(ImagePath) Then
                    If File.Exists(ImagePath) Then
                        eButtonFold.IconPath = ImagePath
                    End If
                End If

                ButtonNewID = eBusinessLayer.Save(eButtonFold)
                ' The upload runs after every Save with the id Save returned and the same
                ' ImagePath, even when the checks above left IconPath unset. The current user's
                ' initials from gUsuario are passed along with it.
                eBusinessLayer.UploadIconImageFile(ButtonNewID, ImagePath, gUsuario.Iniciales)
            End If

            '--------------------------------------------------------------------------------------
            'Botón : btn_VerComplemento_C
            '--------------------------------------------------------------------------------------
            eButtonFold = New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With eButtonFold
                .IdConfiguracion = IntegradorId
                .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                .Prompt = Proc_VerXML
            End With
            '----------------------------------------------------
            eButtonsFold = eBusinessLayer.FindBy(eButtonFold)
            If Not eButtonsFold Is Nothing AndAlso eButtonsFold.Count > 0 Then
                eButtonFold.Id = eButtonsFold(0).Id
            End If
            '----------------------------------------------------
            If eButtonsFold Is Nothing OrElse eButtonsFold.Count >= 0 Then
                With eButtonFold
                    .IdConfiguracion = IntegradorId
                    .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                    .Prompt = Proc_VerXML
                    .MinetraOptionType = 0 'Facturaelectrónica
                    .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                    '----------------------------------------------------------------------
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS VXMLRECPAG &NUM_DOC"
                    .OptionTypeId = 0 'Facturaelectrónica
                    .Order = 2
                    .ProcessType = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Execute_Package
                End With
                '------------------------------------------------------
                ImagePath = GetResourceIcon_Path("BtnVerXML")

                If Not String.IsNullOrEmpty(ImagePath) Then
                    If File.Exists(ImagePath) Then
                        eButtonFold.IconPath = ImagePath
                    End If
                End If

                ButtonNewID = eBusinessLayer.Save(eButtonFold)
                eBusinessLayer.UploadIconImageFile(ButtonNewID, ImagePath, gUsuario.Iniciales)
            End If

            '--------------------------------------------------------------------------------------
            'Botón : btn_ExpComprobante
            '--------------------------------------------------------------------------------------
            eButtonFold = New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With eButtonFold
                .IdConfiguracion = IntegradorId
                .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                .Prompt = Proc_DescargarXML
            End With
            '----------------------------------------------------
            eButtonsFold = eBusinessLayer.FindBy(eButtonFold)
            If Not eButtonsFold Is Nothing AndAlso eButtonsFold.Count > 0 Then
                eButtonFold.Id = eButtonsFold(0).Id
            End If
            '----------------------------------------------------
            If eButtonsFold Is Nothing OrElse eButtonsFold.Count >= 0 Then
                With eButtonFold
                    .IdConfiguracion = IntegradorId
                    .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                    .Prompt = Proc_DescargarXML
                    .MinetraOptionType = 0 'Facturaelectrónica
                    .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                    '----------------------------------------------------------------------------------------
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS EXPXMLRECPAG &NUM_DOC"
                    .OptionTypeId = 0 'Facturaelectrónica
                    .Order = 3
                    .ProcessType = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Execute_Package
                End With
                '------------------------------------------------------
                ImagePath = GetResourceIcon_Path("BtnExpXML")

                If Not String.IsNullOrEmpty(ImagePath) Then
                    If File.Exists(ImagePath) Then
                        eButtonFold.IconPath = ImagePath
                    End If
                End If

                ButtonNewID = eBusinessLayer.Save(eButtonFold)
                eBusinessLayer.UploadIconImageFile(ButtonNewID, ImagePath, gUsuario.Iniciales)
            End If

            '--------------------------------------------------------------------------------------
            'Botón : btn_ExpPDF
            '--------------------------------------------------------------------------------------
            eButtonFold = New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With eButtonFold
                .IdConfiguracion = IntegradorId
                .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                .Prompt = Proc_DescargarPDF
            End With
            '----------------------------------------------------
            eButtonsFold = eBusinessLayer.FindBy(eButtonFold)
            If Not eButtonsFold Is Nothing AndAlso eButtonsFold.Count > 0 Then
                eButtonFold.Id = eButtonsFold(0).Id
            End If
            '----------------------------------------------------
            If eButtonsFold Is Nothing OrElse eButtonsFold.Count >= 0 Then
                With eButtonFold
                    .IdConfiguracion = IntegradorId
                    .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                    .Prompt = Proc_DescargarPDF
                    .MinetraOptionType = 0 'Facturaelectrónica
                    ' The Prompt, the parameters EXPPDFRECPAG &NUM_DOC and Order 4 tie this record
                    ' to the Proc_DescargarPDF entry of the received-process list.
                    .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                    '-----------------------------------------------------------------------------------------------------------
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS EXPPDFRECPAG &NUM_DOC"
                    .OptionTypeId = 0 'Facturaelectrónica
                    .Order = 4
                    .ProcessType = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Execute_Package
                End With
                '------------------------------------------------------
                ImagePath = GetResourceIcon_Path("BtnExpPDF")

                If Not String.IsNullOrEmpty(ImagePath) Then
                    If File.Exists(ImagePath) Then
                        eButtonFold.IconPath = ImagePath
                    End If
                End If

                ButtonNewID = eBusinessLayer.Save(eButtonFold)
                eBusinessLayer.UploadIconImageFile(ButtonNewID, ImagePath, gUsuario.Iniciales)
            End If

            '--------------------------------------------------------------------------------------
            'Botón : ImportarGuarData
            '--------------------------------------------------------------------------------------
            eButtonFold = New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With eButtonFold
                .IdConfiguracion = IntegradorId
                .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                .Prompt = Proc_EnviarAGuardata
            End With
            '----------------------------------------------------
            eButtonsFold = eBusinessLayer.FindBy(eButtonFold)
            If Not eButtonsFold Is Nothing AndAlso eButtonsFold.Count > 0 Then
                eButtonFold.Id = eButtonsFold(0).Id
            End If
            '----------------------------------------------------
            If eButtonsFold Is Nothing OrElse eButtonsFold.Count >= 0 Then
                With eButtonFold
                    .IdConfiguracion = IntegradorId
                    .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                    .Prompt = "Enviar a Guardata"
                    .MinetraOptionType = 0 'Facturaelectrónica
                    .Description = "Mediante esta opción usted podrá importar pagos a Guardata."
                    '-----------------------------------------------------------------------------------------------------------
                    .ExeFullPath = "eFacturas.exe"
                    ' This uses IMP2GDTRECPAG, the received-payments keyword, which matches
                    ' Conf_ProcesosPagosRecibidos rather than the IMPORT2GUARDATA keyword of the
                    ' issued list.
                    .ExeParameters = "&USR &PASS IMP2GDTRECPAG &NUM_DOC"
                    .OptionTypeId = 0 'Facturaelectrónica
                    .Order = 7
                    .ProcessType = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Execute_Package
                End With
                '------------------------------------------------------
                ImagePath = GetResourceIcon_Path("BtnImport2Guardata")

                If Not String.IsNullOrEmpty(ImagePath) Then
                    If File.Exists(ImagePath) Then
                        eButtonFold.IconPath = ImagePath
                    End If
                End If

                ButtonNewID = eBusinessLayer.Save(eButtonFold)
                eBusinessLayer.UploadIconImageFile(ButtonNewID, ImagePath, gUsuario.Iniciales)
            End If

            '--------------------------------------------------------------------------------------
            'Botón : ExportarLineal
            '--------------------------------------------------------------------------------------
            eButtonFold = New eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With eButtonFold
                .IdConfiguracion = IntegradorId
                .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                .Prompt = Proc_ExportLineal
            End With
            '----------------------------------------------------
            eButtonsFold = eBusinessLayer.FindBy(eButtonFold)
            If Not eButtonsFold Is Nothing AndAlso eButtonsFold.Count > 0 Then
                eButtonFold.Id = eButtonsFold(0).Id
            End If
            '----------------------------------------------------
            If eButtonsFold Is Nothing OrElse eButtonsFold.Count >= 0 Then
                With eButtonFold
                    .IdConfiguracion = IntegradorId
                    .ProgramName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Polizas.ToString
                    .ProgramSectionName = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.SubLibro.ToString
                    .Prompt = Proc_ExportLineal
                    .MinetraOptionType = 0 'Facturaelectrónica
                    .Description = "Mediante esta opción usted podrá exportar linealmente a EXCEL"
                    '--------------------------------------------------------------------------------------------
                    .ExeFullPath = "eFacturas.exe"
                    ' This is the only button whose parameters carry &FECHAALTA instead of
                    ' &NUM_DOC. Proc_ExportLineal also has no entry in either process list above,
                    ' and no icon is fetched or uploaded for it.
                    .ExeParameters = "&USR &PASS EXPORTLINEALRECPAG &FECHAALTA"
                    .OptionTypeId = 0 'Facturaelectrónica
                    .Order = 8
                    .ProcessType = eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Execute_Package
                End With
                '------------------------------------------------------
                ButtonNewID = eBusinessLayer.Save(eButtonFold)
            End If
            '-------------------------------------------------------------------------------
            Return True
        End If
    End Function

    ''' <summary>
    ''' This and the data calls below hand straight to _RecepcionPagosDAO with no checks or Try
    ''' block. Any exception from the data layer reaches the caller unchanged, and results are
    ''' returned as the DAO produces them.
    ''' </summary>
    Public Function GetPrepagosXEmitir() As DataTable
        Return _RecepcionPagosDAO.GetPrepagosXEmitir()
    End Function
    ''' <summary>
    ''' The BookId and OperacionId pair identifies the prepayment. GetComplementoByPrepago takes the
    ''' same pair, so a caller can read a prepayment's complements before deleting them with the
    ''' same arguments.
    ''' </summary>
    Public Function DeletePagosPagoPrepago(ByVal BookId As Integer, ByVal OperacionId As Integer) As Integer
        Return _RecepcionPagosDAO.DeletePagosPagoPrepago(BookId, OperacionId)
    End Function
    Public Function GetComplementoByPrepago(ByVal BookId As Integer, ByVal OperacionId As Integer) As List(Of CLS_Pago)
        Return _RecepcionPagosDAO.GetComplementoByPrepago(BookId, OperacionId)
    End Function
    ''' <summary>
    ''' ID selects the record, and BookId and ComprobanteId are the values handed to the DAO for it.
    ''' The Boolean result is whatever the DAO reports.
    ''' </summary>
    Public Function UpdateComprobanteBookIdAndComprobanteId(ByVal ID As Integer, ByVal BookId As Integer, ByVal ComprobanteId As Integer) As Boolean
        Return _RecepcionPagosDAO.UpdateComprobanteBookIdAndComprobanteId(ID, BookId, ComprobanteId)
    End Function

    ''' <summary>
    ''' The six BookName properties are Shared and read Shared members of CLS_RecepcionPagosDAO.
    ''' They can therefore be read without creating this class or its DAO instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName
        End Get
    End Property

    Public Shared ReadOnly Property BookName2() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName2
        End Get
    End Property

    Public Shared ReadOnly Property BookName3() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName3
        End Get
    End Property

    Public Shared ReadOnly Property BookName4() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName4
        End Get
    End Property

    Public Shared ReadOnly Property BookName5() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName5
        End Get
    End Property

    Public Shared ReadOnly Property BookName6() As String
        Get
            Return CLS_RecepcionPagosDAO.BookName6
        End Get
    End Property

    ''' <summary>
    ''' This reads and writes the connection string on the same _RecepcionPagosDAO instance that the
    ''' data methods above use, so a value set here is the one those calls run with.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return _RecepcionPagosDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            _RecepcionPagosDAO.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' The caller's AssemblyName is passed to CLS_BookStructure, while BookInfo.ModuleName comes
    ''' from Facturak.My.Resources.AssemblyName. The two values are independent of each other.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        ' The variable stays Nothing until the constructor succeeds. Any failure is rethrown by
        ' the catch, so a normal exit never returns Nothing.
        Dim BookStructure As CLS_BookStructure = Nothing
        Try
            Dim BookInfo As CLS_BookInfo = New CLS_BookInfo
            Dim Template As CLS_Template
            With BookInfo
                .Description = "Complemento RecepcionPagos"
                .IsForModule = True
                ' _BookName serves as both the book's Name and the template's Description, while
                ' the book's own Description is fixed text.
                .Name = _BookName
                .ModuleName = Facturak.My.Resources.AssemblyName
            End With
            Template = New CLS_Template
            With Template
                .Description = _BookName
                ' GetTemplateFieldCollection and _Version belong to other parts of this class, and
                ' the template takes whatever they hold at the moment of the call.
                .Fields = GetTemplateFieldCollection()
                .Version = _Version
            End With
            BookStructure = New CLS_BookStructure(AssemblyName, BookInfo, "Complemento RecepcionPagos", Template)
        Catch ex As Exception
            ' The catch wraps any failure with a method prefix and keeps the original as
            ' InnerException. For example, a message of "Invalid field" becomes "GetBookStructure:
            ' Invalid field".
            Dim Message As String = String.Format("GetBookStructure: {0}", ex.Message)
            Throw New Exception(Message, ex)
        End Try
        Return BookStructure
    End Function
#End Region
End Class
End Namespace
