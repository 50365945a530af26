' Registers a fixed set of executable menu buttons for one integrator configuration, all under the
' CONSTANCIAS program and its Documentos section. Both methods repeat the same steps for each
' button: fill a CLS_ButtonInfo with the lookup key (configuration id, program name, section name,
' prompt), pass it to CLS_Button.FindBy, copy the Id of the first match onto the record, then fill
' in the full definition and hand it to Save. Every button launches eFacturas.exe, and each one
' has its own command word in the parameter string. AddBotonesVisualesToSubset registers view, XML
' view, delete, XML download, PDF download and send-to-Guardata buttons.
' AddBotonesVisualesToSubset2 registers cancel, stamping, mail resend, email update and linear
' export buttons.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DataBase
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.eFacturasBS
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Extensions
Imports LORVAVEX.EVRERA

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
    Partial Public Class CLS_RecepcionPagosBAL



#Region "MENU"
        ''' <summary>
        ''' Adds or refreshes the second group of five payment buttons for the given configuration.
        ''' It returns True once all five blocks have run. For an IntegradorId of zero or less,
        ''' nothing is looked up or saved and the function reaches End Function without a Return, so
        ''' Visual Basic returns the default False.
        ''' </summary>
        Public Function AddBotonesVisualesToSubset2(ByVal IntegradorId As Integer) As Boolean
            'Procesando los botones
            Dim ImageIconpath As String = ""
            ' Receives the id returned by each Save in turn. Every button overwrites it, so at the
            ' end it holds only the id of the last button saved, and the method does not return
            ' it.
            Dim ProcessId As Integer = 0

            ' Only a positive id is treated as a configuration to register buttons for. Any other
            ' value skips the whole body.
            If IntegradorId > 0 Then

                Dim dbButtons As New CLS_Button
                Dim current As New CLS_ButtonInfo
                Dim HasOldButtons As List(Of CLS_ButtonInfo)
                current = New CLS_ButtonInfo
                HasOldButtons = dbButtons.FindBy(current)

                'Boton de Cancelar
                current = New CLS_ButtonInfo
                ' Before the lookup, the record passed to FindBy carries only these four key
                ' fields, so existing rows are sought by configuration, program, section and
                ' prompt together.
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    .Prompt = Proc_Cancelar
                End With
                HasOldButtons = dbButtons.FindBy(current)
                ' When FindBy returns at least one row, the Id of the first row is copied onto the
                ' new record, so Save receives the id of that stored button instead of a blank
                ' one. If several rows match, the others are ignored.
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                ' Count can never be negative, so this test is true for every outcome of FindBy,
                ' whether Nothing, empty or populated. Each button definition is therefore rebuilt
                ' and saved on every call.
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    ' The key fields are assigned again with the same values used for the lookup.
                    ' The saved record then carries the key that FindBy matches on the next run;
                    ' changing one of these without the other would stop a later call from finding
                    ' this row.
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_Cancelar
                        ' Every button in this file uses the same three classification values:
                        ' hidden option, executable option type and executable process type.
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción se cancelará el Pago."
                        .ExeFullPath = "eFacturas.exe"
                        ' The buttons here all point at eFacturas.exe and differ only in the word
                        ' after &USR &PASS, here CANCELARPAGO, followed by the &NUM_DOC and
                        ' &FECHAALTA tokens, which are assigned as literal text.
                        .ExeParameters = "&USR &PASS CANCELARPAGO &NUM_DOC &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Order values repeat within this method: cancel, stamping and email
                        ' update use 6, mail resend uses 5 and linear export uses 7. Nothing here
                        ' breaks ties between equal values.
                        .Order = 6
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With

                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    ' The upload receives the id just returned by Save together with
                    ' gUsuario.Iniciales. ImageIconpath is never reassigned in this method, so the
                    ' IconPath step above is skipped and the upload gets the same initial value
                    ' for every button.
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                'TIMBRAR EL PAGO
                Dim ProgNam As String = Facturak.My.Application.Info.Title
                ' A fresh record is built for each button so that fields from the previous one,
                ' above all the copied Id, cannot carry over into this lookup and save.
                current = New CLS_ButtonInfo
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    ' The stamping button is looked up by the Proc_TimbrarPago prompt, with the
                    ' same configuration, program and section as the cancel button.
                    .Prompt = Proc_TimbrarPago
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_TimbrarPago
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción se envia al Correo Electronico."
                        .ExeFullPath = "eFacturas.exe"
                        ' TIMBRARPAGOS uses the same token layout as the cancel command: document
                        ' number and date after the user and password tokens.
                        .ExeParameters = "&USR &PASS TIMBRARPAGOS &NUM_DOC &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' This shares Order 6 with the cancel and email update buttons.
                        .Order = 6
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With

                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    ' The stamping button follows the same save-then-upload order as the cancel
                    ' button, so the upload always gets the id of the row just saved.
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                'Boton de Reenviar Correo
                current = New CLS_ButtonInfo
                ' The mail resend button is keyed by Proc_Enviar.
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    .Prompt = Proc_Enviar
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_Enviar
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción se envia al Correo Electronico."
                        .ExeFullPath = "eFacturas.exe"
                        ' ENVIARPAGOS takes the same document number and date tokens as cancel and
                        ' stamping.
                        .ExeParameters = "&USR &PASS ENVIARPAGOS &NUM_DOC &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Order 5 is the lowest value in this method, one below the three buttons
                        ' that use 6.
                        .Order = 5
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With

                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                'Actualizar Correo
                current = New CLS_ButtonInfo
                ' Unlike the three buttons above, the email update and linear export blocks never
                ' set IconPath or call UploadIconImageFile; they only call Save.
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    ' Keyed by Proc_UpdateEmail under the same configuration, program and section
                    ' as the other buttons.
                    .Prompt = Proc_UpdateEmail
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_UpdateEmail
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción se actualiza al Correo Electronico."
                        .ExeFullPath = "eFacturas.exe"
                        ' This command takes the &RFC token instead of &NUM_DOC and &FECHAALTA, so
                        ' it is the only button in the file whose parameters carry neither a
                        ' document number nor a date.
                        .ExeParameters = "&USR &PASS UPDATEEMAIL &RFC"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        .Order = 6
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                        ' UpdateAfterExecution is set on this button only. Every other button in
                        ' the file leaves it at the CLS_ButtonInfo default.
                        .UpdateAfterExecution = True
                    End With
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                End If

                'BOTON DE EXPORTAR LINEAL 
                current = New CLS_ButtonInfo
                ' The linear export button is keyed by Proc_ExportLineal.
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    .Prompt = Proc_ExportLineal
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_ExportLineal
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción se exporta a excel de forma lineal."
                        .ExeFullPath = "eFacturas.exe"
                        ' EXPORTLINEAL receives only the &FECHAALTA token after user and password,
                        ' with no document number.
                        .ExeParameters = "&USR &PASS EXPORTLINEAL &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Order 7, the highest value in this method.
                        .Order = 7
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With
                    ' This save is not followed by an icon upload; it is the last Save of the
                    ' method.
                    ProcessId = dbButtons.Save(current)
                End If

                ' Reached only inside the positive-id branch, after all five Save calls. No result
                ' from FindBy, Save or UploadIconImageFile is inspected, so True means only that
                ' every block ran, not that each save succeeded.
                Return True
            End If

        End Function
        ''' <summary>
        ''' Adds or refreshes the first group of six payment buttons for the given configuration. It
        ''' uses the same look-up-then-save steps and the same return behaviour as
        ''' AddBotonesVisualesToSubset2: True after all six blocks, the default False when
        ''' IntegradorId is not positive.
        ''' </summary>
        Public Function AddBotonesVisualesToSubset(ByVal IntegradorId As Integer) As Boolean
            'Procesando los botones
            Dim ImageIconpath As String = ""
            Dim ProcessId As Integer = 0

            ' A non-positive id skips every lookup and save, leaving the stored buttons untouched.
            If IntegradorId > 0 Then

                Dim dbButtons As New CLS_Button
                Dim current As New CLS_ButtonInfo
                Dim HasOldButtons As List(Of CLS_ButtonInfo)
                current = New CLS_ButtonInfo
                HasOldButtons = dbButtons.FindBy(current)

                'VISUALIZAR EL COMPROBANTE
                current = New CLS_ButtonInfo
                ' A new record with only the key fields is built for the view button before
                ' querying FindBy.
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    ' Keyed by Proc_VisualizarPago.
                    .Prompt = Proc_VisualizarPago
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_VisualizarPago
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción usted podrá visualizar el Pago."
                        .ExeFullPath = "eFacturas.exe"
                        ' VERPAGO, followed by the same document number and date tokens used by
                        ' most buttons in the file.
                        .ExeParameters = "&USR &PASS VERPAGO &NUM_DOC &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Orders in this method are 1 view, 2 XML view, 3 XML download, 4 PDF
                        ' download, 5 delete and 7 send to Guardata. The blocks are written in a
                        ' different sequence, so block position here does not match Order.
                        .Order = 1
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With

                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    ' The upload gets the id returned by the Save just above; reordering these two
                    ' calls would pass the id left over from the previous button.
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                'VER EL XML GUARDADO
                current = New CLS_ButtonInfo
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    ' The XML view button is keyed by Proc_VerXML.
                    .Prompt = Proc_VerXML
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_VerXML
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                        .ExeFullPath = "eFacturas.exe"
                        ' VERXMLPAGOS takes the document number and date tokens.
                        .ExeParameters = "&USR &PASS VERXMLPAGOS &NUM_DOC &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Order 2 places it directly after the view button's 1.
                        .Order = 2
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With

                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                'SUPRIMIR EL COMPROBANTE
                current = New CLS_ButtonInfo
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    ' The delete button is keyed by Proc_SuprimirPago.
                    .Prompt = Proc_SuprimirPago
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_SuprimirPago
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        ' The description limits deletion to payments that are not yet stamped.
                        ' This method only stores the text and performs no such check.
                        .Description = "Mediante esta opción usted podrá suprimir un PAGO que no esté timbrado."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS SUPRIMIRPAGO &NUM_DOC &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Order 5 is also used by the mail resend button in
                        ' AddBotonesVisualesToSubset2, which is registered under the same
                        ' configuration, program and section.
                        .Order = 5
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With
                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                'BOTON DE EXPORTAR XML'S
                current = New CLS_ButtonInfo
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    ' The XML download button is keyed by Proc_DescargarXML.
                    .Prompt = Proc_DescargarXML
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_DescargarXML
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                        .ExeFullPath = "eFacturas.exe"
                        ' EXPORTARXMLPAGOS takes the document number and date tokens.
                        .ExeParameters = "&USR &PASS EXPORTARXMLPAGOS &NUM_DOC &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Order 3, between the XML view and the PDF download.
                        .Order = 3
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With

                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                'BOTON DE EXPORTAR PDF
                current = New CLS_ButtonInfo
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    ' The PDF download button is keyed by Proc_DescargarPDF.
                    .Prompt = Proc_DescargarPDF
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        .Prompt = Proc_DescargarPDF
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        ' EXPORTARPDFPAGOS takes the document number and date tokens.
                        .ExeParameters = "&USR &PASS EXPORTARPDFPAGOS &NUM_DOC &FECHAALTA"
                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Order 4, between the XML download and the delete button.
                        .Order = 4
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With

                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                'ENVIAR A GUARDATA
                current = New CLS_ButtonInfo
                With current
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                    ' The lookup uses Proc_EnviarAGuardata, while the definition below saves the
                    ' literal text "Enviar a Guardata" as the prompt.
                    .Prompt = Proc_EnviarAGuardata
                End With
                HasOldButtons = dbButtons.FindBy(current)
                If Not HasOldButtons Is Nothing AndAlso HasOldButtons.Count > 0 Then
                    current.Id = HasOldButtons(0).Id
                End If
                If HasOldButtons Is Nothing OrElse Not HasOldButtons.Count < 0 Then
                    With current
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CLS_ButtonInfo.eProgramName.CONSTANCIAS.ToString
                        .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Documentos.ToString
                        ' This is the only prompt in the file assigned from a literal instead of a
                        ' Proc_ value. On later calls FindBy finds the stored row only if
                        ' Proc_EnviarAGuardata equals this literal; otherwise the Id stays unset
                        ' and Save receives a record without an id each time.
                        .Prompt = "Enviar a Guardata"
                        .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.HidenOption
                        .Description = "Mediante esta opción usted podrá importar pagos a Guardata."
                        .ExeFullPath = "eFacturas.exe"
                        ' IMPORT2GUARDATA takes the document number and date tokens like the other
                        ' document commands.
                        .ExeParameters = "&USR &PASS IMPORT2GUARDATA &NUM_DOC &FECHAALTA"

                        .OptionTypeId = CLS_ButtonInfo.eOptionType.Executable
                        ' Order 7 is also used by the linear export button in
                        ' AddBotonesVisualesToSubset2.
                        .Order = 7
                        .ProcessType = CLS_ButtonInfo.eType.Executable
                    End With

                    'Guardamos
                    If Not String.IsNullOrEmpty(ImageIconpath) AndAlso IO.File.Exists(ImageIconpath) Then
                        current.IconPath = ImageIconpath
                    End If
                    'Almacena la informacion
                    ProcessId = dbButtons.Save(current)
                    ' The last save-then-upload pair of the method; the upload again receives the
                    ' id returned by the Save just above.
                    dbButtons.UploadIconImageFile(ProcessId, ImageIconpath, gUsuario.Iniciales)
                End If

                ' Reached only after all six blocks have run for a positive id. No save or upload
                ' result is checked before returning True.
                Return True
            End If

        End Function

#End Region

    End Class


End Namespace
