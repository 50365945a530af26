' Registers the payments program's configuration records: it seeds four to five action buttons for
' the payments section, a payments-received report with a mandatory UUID filter, and a
' header/detail subset that links payments to their invoices. It also passes date and UUID lookups
' through to _RecepcionPagosDAO. Each setup routine reads the stored configuration first and
' writes only when something is missing, disabled or incomplete, so calling it again does not
' create duplicates. The button routine needs a positive integrator Id. The subset routine can
' only create a new subset once its header report exists.
Imports System.IO
Imports System.Xml
Imports System.Linq
Imports LORVAVEX.EVRERA

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

    ''' <summary>
    ''' Creates or re-enables the five payment buttons (view payment, view XML, download XML,
    ''' download PDF, view invoice), ordered 1 to 5, for the given integrator. Each button is looked
    ''' up by integrator, program, section and prompt text, so the prompt string is part of the key
    ''' and renaming it would seed a new record. A satellite value of 0 targets Guardata.exe and any
    ''' other value targets AuditaNET.exe. Returns True once all five checks have run, and False
    ''' without touching storage when IntegradorId is zero or negative.
    ''' </summary>
    Function AddBotonesVisualesToSubsetPagosProveedoresClientes(IntegradorId As Integer, satellite As Integer) As Boolean
        Dim Result As Boolean
        Dim IconPath As String = ""
        Dim rcsId = 0
        If IntegradorId > 0 Then
            Dim certifierBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim conf As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            Dim data As List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo)

            conf = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            data = certifierBal.FindBy(conf)
            conf = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With conf
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                .Prompt = "Visualizar Pago"
            End With

            data = certifierBal.FindBy(conf)
            ' A button is written when the lookup returns nothing or an empty list, or when its
            ' first match is disabled; an enabled first match is left untouched.
            If data Is Nothing OrElse (data IsNot Nothing AndAlso data.Count <= 0) OrElse (data IsNot Nothing AndAlso data.Count > 0 AndAlso Not data(0).Enabled) Then
                With conf
                    ' Carrying the first match's Id into the record ties the save to that existing
                    ' row, so a disabled button is turned back on instead of being added again.
                    If data IsNot Nothing AndAlso data.Count > 0 Then .Id = data.Item(0).Id
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                    .Prompt = "Visualizar Pago"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ComprobantesFiscales
                    .Description = "Mediante esta opción usted podrá visualizar el Pago."
                    ' For example, satellite = 0 gives Guardata.exe, while satellite = 1 or 7 both
                    ' give AuditaNET.exe.
                    .ExeFullPath = If(satellite = 0, "Guardata.exe", "AuditaNET.exe")
                    ' The ampersand tokens are placeholders in the launch arguments; the payment
                    ' view is keyed by &UUID, while the XML view below uses &NUM_DOC.
                    .ExeParameters = "&USR &PASS VERPAGO &UUID"
                    .OptionTypeId = gMinetraOptionType.ComprobantesFiscales
                    .Order = 1
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Interno
                    .Enabled = True
                End With

                ' The icon path is stored on the record only when the resource file really exists,
                ' but the upload call after the save always receives the path and the Id returned
                ' by Save.
                IconPath = GetResourceIcon_Path("BtnTimbRet")
                If Not String.IsNullOrEmpty(IconPath) AndAlso File.Exists(IconPath) Then
                    conf.IconPath = IconPath
                End If
                rcsId = certifierBal.Save(conf)
                certifierBal.UploadIconImageFile(rcsId, IconPath, gUsuario.Iniciales)
            End If

            conf = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With conf
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                .Prompt = "Ver XML"
            End With
            data = certifierBal.FindBy(conf)
            ' Same create-or-re-enable rule as the first button, now keyed by the "Ver XML"
            ' prompt.
            If data Is Nothing OrElse (data IsNot Nothing AndAlso data.Count <= 0) OrElse (data IsNot Nothing AndAlso data.Count > 0 AndAlso Not data(0).Enabled) Then
                With conf
                    If data IsNot Nothing AndAlso data.Count > 0 Then .Id = data.Item(0).Id
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                    .Prompt = "Ver XML"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ComprobantesFiscales
                    .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                    .ExeFullPath = If(satellite = 0, "Guardata.exe", "AuditaNET.exe")
                    .ExeParameters = "&USR &PASS VERXMLPAGOS &NUM_DOC"
                    .OptionTypeId = gMinetraOptionType.ComprobantesFiscales
                    .Order = 2
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Interno
                    .Enabled = True
                End With
                IconPath = GetResourceIcon_Path("BtnVerXML")
                If Not String.IsNullOrEmpty(IconPath) AndAlso File.Exists(IconPath) Then
                    conf.IconPath = IconPath
                End If
                rcsId = certifierBal.Save(conf)
                certifierBal.UploadIconImageFile(rcsId, IconPath, gUsuario.Iniciales)
            End If

            conf = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With conf
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                .Prompt = "Descargar XML"
            End With
            data = certifierBal.FindBy(conf)
            ' Same rule again, keyed by "Descargar XML"; the export command takes the payment's
            ' &UUID.
            If data Is Nothing OrElse (data IsNot Nothing AndAlso data.Count <= 0) OrElse (data IsNot Nothing AndAlso data.Count > 0 AndAlso Not data(0).Enabled) Then
                With conf
                    If data IsNot Nothing AndAlso data.Count > 0 Then .Id = data.Item(0).Id
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                    .Prompt = "Descargar XML"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ComprobantesFiscales
                    .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                    .ExeFullPath = If(satellite = 0, "Guardata.exe", "AuditaNET.exe")
                    .ExeParameters = "&USR &PASS EXPORTARXMLPAGOS &UUID"
                    .OptionTypeId = gMinetraOptionType.ComprobantesFiscales
                    .Order = 3
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Interno
                    .Enabled = True
                End With
                IconPath = GetResourceIcon_Path("BtnExpXML")
                If Not String.IsNullOrEmpty(IconPath) AndAlso File.Exists(IconPath) Then
                    conf.IconPath = IconPath
                End If
                rcsId = certifierBal.Save(conf)
                certifierBal.UploadIconImageFile(rcsId, IconPath, gUsuario.Iniciales)
            End If

            conf = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With conf
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                .Prompt = "Descargar PDF"
            End With
            data = certifierBal.FindBy(conf)
            ' Same rule again, keyed by "Descargar PDF", with order 4.
            If data Is Nothing OrElse (data IsNot Nothing AndAlso data.Count <= 0) OrElse (data IsNot Nothing AndAlso data.Count > 0 AndAlso Not data(0).Enabled) Then
                With conf
                    If data IsNot Nothing AndAlso data.Count > 0 Then .Id = data.Item(0).Id
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                    .Prompt = "Descargar PDF"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ComprobantesFiscales
                    .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                    .ExeFullPath = If(satellite = 0, "Guardata.exe", "AuditaNET.exe")
                    .ExeParameters = "&USR &PASS EXPORTARPDFPAGOS &UUID"
                    .OptionTypeId = gMinetraOptionType.ComprobantesFiscales
                    .Order = 4
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Interno
                    .Enabled = True
                End With
                IconPath = GetResourceIcon_Path("BtnExpPDF")
                If Not String.IsNullOrEmpty(IconPath) AndAlso File.Exists(IconPath) Then
                    conf.IconPath = IconPath
                End If
                rcsId = certifierBal.Save(conf)
                certifierBal.UploadIconImageFile(rcsId, IconPath, gUsuario.Iniciales)
            End If

            conf = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With conf
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                .Prompt = "Visualizar Factura"
            End With

            data = certifierBal.FindBy(conf)
            ' The invoice button is the only one whose arguments depend on satellite, so it also
            ' has an else branch that keeps existing records in step with the current satellite
            ' value.
            If data Is Nothing OrElse (data IsNot Nothing AndAlso data.Count <= 0) OrElse (data IsNot Nothing AndAlso data.Count > 0 AndAlso Not data(0).Enabled) Then
                With conf
                    If data IsNot Nothing AndAlso data.Count > 0 Then .Id = data.Item(0).Id
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.CONSPAGOS.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Pagos.ToString
                    .Prompt = "Visualizar Factura"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.ComprobantesFiscales
                    .Description = "Mediante esta opción usted podrá visualizar el Pago."
                    .ExeFullPath = If(satellite = 0, "Guardata.exe", "AuditaNET.exe")
                    ' A trailing flag repeats the satellite choice for the invoked program:
                    ' satellite = 0 gives "&USR &PASS VERFACTURA &UUID 0", and satellite = 3 gives
                    ' the same string ending in "1".
                    .ExeParameters = "&USR &PASS VERFACTURA &UUID " & If(satellite = 0, "0", "1")
                    .OptionTypeId = gMinetraOptionType.ComprobantesFiscales
                    .Order = 5
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Interno
                    .Enabled = True
                End With
                IconPath = GetResourceIcon_Path("RPT")
                If Not String.IsNullOrEmpty(IconPath) AndAlso File.Exists(IconPath) Then
                    conf.IconPath = IconPath
                End If
                rcsId = certifierBal.Save(conf)
                certifierBal.UploadIconImageFile(rcsId, IconPath, gUsuario.Iniciales)
            Else
                ' When enabled records already exist, every returned match, not just the first,
                ' has its arguments rewritten and saved. Calling again with a different satellite
                ' value therefore updates buttons that were seeded earlier.
                For Each item In data
                    item.ExeParameters = "&USR &PASS VERFACTURA &UUID " & If(satellite = 0, "0", "1")
                    rcsId = certifierBal.Save(item)
                Next
            End If

            ' Result is set only on this path, so it stays at the Boolean default of False
            ' whenever the integrator Id check fails.
            Result = True
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Thin pass-through; the layout of the UUIDs string and the columns of the returned table are
    ''' whatever _RecepcionPagosDAO.GetComprobantesByUUIDs defines.
    ''' </summary>
    Function GetComprobantesByUUIDs(UUIDs As String) As DataTable
        Return _RecepcionPagosDAO.GetComprobantesByUUIDs(UUIDs)
    End Function

    ''' <summary>
    ''' Ensures the report named by the constant below exists with the current SQL from the DAO and
    ''' one mandatory UUID filter, then returns its Id. Any exception is caught and the function
    ''' falls through without a Return, so callers receive 0.
    ''' </summary>
    Public Function GetReportePAGRec() As Integer
        Try
            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Const Name = "ValidaNET_PagosRecibidas"
            Dim reportCnf = reportBal.GetReport(Name)

            ' A report that is missing or has a non-positive Id is replaced by a fresh instance,
            ' which is then filled in and possibly saved as a new report.
            If reportCnf Is Nothing OrElse (reportCnf IsNot Nothing AndAlso reportCnf.Id <= 0) Then
                reportCnf = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            End If

            ' Name, description, type and SQL are overwritten on every call, so a stored report
            ' picks up changes to QueryRepPagosRecibidos the next time it is saved.
            With reportCnf
                .Name = Name
                .Description = Name
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Interno
                .SQLStatement = _RecepcionPagosDAO.QueryRepPagosRecibidos()
            End With
            Dim result As Integer
            Dim f As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim q As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Dim q1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Dim q2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo


            ' The single filter binds the @UUID parameter as a required text field compared with
            ' "Igual a"; it is the only question in the list passed to Save.
            With q
                .FilterName = "@UUID"
                .FilterPrompt = "UUID"
                .FieldType = "TEXTO"
                .CompareOperator = "Igual a"
                .Obligatorio = True
            End With
            f.Add(q)

            ' Saving happens only when the report's ActualizarPorChk flag is True; otherwise
            ' nothing is written.
            If reportCnf.ActualizarPorChk Then
                result = reportBal.Save(reportCnf, f)
            End If

            ' An existing positive Id takes precedence over Save's return value. For a new report
            ' that was not saved, the result stays 0, and for a new report that was saved, it is
            ' whatever Save returned.
            If reportCnf.Id > 0 Then
                result = reportCnf.Id
            Else
                result = result
            End If

            Return result
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns the subset stored under m_DefaultSubsetCode3, completing it if needed, or creates it
    ''' from the two "AlmacenDrogas" reports. Returns Nothing when the subset does not exist and the
    ''' header report cannot be found.
    ''' </summary>
    Public Function GetOrCreateSubsetAlmacenDrogas() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim Result As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
        Dim subsetBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim subsetCnf As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subsetBal.GetSubSetConfiguration(m_DefaultSubsetCode3)
        Dim reportBal As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

        If subsetCnf IsNot Nothing Then
            ' An existing subset is rewritten only if it has no processes or no header
            ' relationship field; a subset with both set is returned unchanged.
            If subsetCnf.Processes.Count = 0 Or String.IsNullOrEmpty(subsetCnf.RelationShipFieldEnc) Then
                reportBal = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim reportId = reportBal.GetId("Fact_Pagos-Subconjunto_AlmacenDrogas")
                Dim Procesos As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)

                ' Conf_ProcesosPagos supplies the process list shared by both the repair path and
                ' the create path.
                Procesos = Conf_ProcesosPagos()

                ' Processes are appended only to an empty list, so a subset that already has
                ' processes is not given duplicates when only the relationship field was missing.
                If subsetCnf.Processes.Count = 0 Then
                    For Each item In Procesos
                        subsetCnf.Processes.Add(item)
                    Next
                End If

                ' Filling the detail source together with the relationship fields links header
                ' rows to detail rows by matching header column UUID with detail column UUIDP.
                If String.IsNullOrEmpty(subsetCnf.RelationShipFieldEnc) Then
                    With subsetCnf
                        .SourceDetail = True
                        .SourceIdDetail = reportId
                        .SourceTypeDetail = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Interno
                        .RelationShipFieldEnc = "UUID"
                        .RelationShipFieldDet = "UUIDP"
                    End With
                End If
                ' The Id returned by Save is written back so the returned object reflects the
                ' stored record.
                subsetCnf.Id = subsetBal.Save(subsetCnf)
            End If

            Result = subsetCnf
        Else
            Dim Report As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            ' Both report Ids are resolved by name. Only the header Id is checked before creating
            ' the subset; the detail Id is used as returned.
            Dim EncabezadoReportId As Integer = Report.GetId("Pagos-Subconjunto_AlmacenDrogas")
            Dim detalleReportID As Integer = Report.GetId("Fact_Pagos-Subconjunto_AlmacenDrogas")

            If EncabezadoReportId > 0 Then
                'Crear subconjunto
                subsetCnf = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                ' Processes is initialised explicitly because the loop below appends to it on a
                ' newly constructed subset.
                subsetCnf.Processes = New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)
                With subsetCnf
                    ' The subset is configured read-only (no edit, no new rows) with multi-select,
                    ' Excel and preview enabled and e-mail disabled.
                    .AllowEdit = False
                    .AllowNew = False
                    .Code = m_DefaultSubsetCode3
                    .DisplayEmailButton = False
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .MultiSelect = True
                    .SourceId = EncabezadoReportId
                    .SourceType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Interno
                    .Title = "Pagos Emitidos Almacen de Drogas"
                    .SourceDetail = True
                    .SourceIdDetail = detalleReportID
                    .SourceTypeDetail = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Interno
                    .RelationShipFieldEnc = "UUID"
                    .RelationShipFieldDet = "UUIDP"
                End With

                Dim Procesos As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)
                Procesos = Conf_ProcesosPagos()
                For Each item In Procesos
                    subsetCnf.Processes.Add(item)
                Next

                'Guardar subconjunto
                subsetCnf.Id = subsetBal.Save(subsetCnf)
                ' Result is assigned only here and on the existing-subset path, so the
                ' missing-header-report branch leaves it as Nothing.
                Result = subsetCnf
            Else
                'No Contiene el reporte encabezado
            End If
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Thin pass-through; how the start and end dates bound the range is defined by
    ''' _RecepcionPagosDAO.GetComprobantesPagoByFechas.
    ''' </summary>
    Public Function GetComprobantesPagoByFechas(FHAINI As Date, FHAFIN As Date) As DataTable
        Return _RecepcionPagosDAO.GetComprobantesPagoByFechas(FHAINI, FHAFIN)
    End Function

End Class
End Namespace
