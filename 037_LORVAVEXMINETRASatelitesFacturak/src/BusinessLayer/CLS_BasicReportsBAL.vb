' Registers the invoicing module's standard reports and OLAP cubes in the shared report catalog,
' and builds the signature-cycle reports on demand. CreateFacturakReports runs the private Save*
' routines in a fixed order. Each routine looks up its report by name and reuses or replaces the
' record, assigns the SQL and the prompt list, and saves it. Most of them persist and attach an
' embedded .rpt layout only when the record's ActualizarPorChk flag is set. The id of the
' active-invoices report becomes the data source of five cubes. The instance functions fill
' table-name placeholders in resource SQL with the values from CLS_MAESTRA, and they create each
' signature report only if no report with that name exists yet.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer
  ''' <summary>
  ''' Holds shared setup routines, instance functions for the signature-cycle reports, and two
  ''' nested constant classes that repeat the cube names and layout file names used during setup.
  ''' </summary>
  Public Class CLS_BasicReportsBAL
    ''' <summary>
    ''' These four names are both the lookup keys passed to GetReport and the Name stored on new
    ''' records, so renaming one makes the next call treat the report as missing and create another
    ''' one.
    ''' </summary>
    Public Const ReporteCicloFirmasRecibidas As String = "FirmasFacturasRecibidas"
    Public Const ReporteCicloFirmasGenerales As String = "FirmasFacturasGenerales"
    Public Const ReporteCicloFirmasFirmadas As String = "FirmasFacturasFirmadas"
    Public Const ReporteCicloFirmasPorFirmar As String = "FirmasFacturasPorFirmar"

    ''' <summary>
    ''' Used both as the report Description and as the menu ShortDescription that finds the menu
    ''' option pointing at this report, so changing it breaks that lookup.
    ''' </summary>
    Public Shared ReadOnly REPORTNAME_INVOICE_CONSECUTIVE As String = "Consecutivo de facturas"

    ''' <summary>
    ''' The call order matters: the active-invoices report must be saved before the cubes, because
    ''' its returned id becomes their ReportSourceId. If any step throws, the remaining steps are
    ''' skipped. Nothing here rolls back the steps that already ran.
    ''' </summary>
    Public Shared Sub CreateFacturakReports()
      Try
        SaveInvoiceConsecutiveReport()

        SaveBasicReport()

        SaveBasicReportByClient()

        SaveBasicReportByClienteMayor()

        SaveBasicReportProdByClient()

        SaveBasicReportGetResultFile()

        SaveBasicReportGetImportResult()

        Dim nCubeSource As Integer = 0
        ' Whatever SaveBasicReportCFDsActvs returns is used unchanged as the source for all five
        ' cubes, including 0 when no id was obtained.
        nCubeSource = SaveBasicReportCFDsActvs()

        ' The Integer source id is passed into SaveCube's String parameter, which converts it back
        ' with CInt. These literals match the CubeName and CubeLayoutXmlFileName constants, so
        ' keep both places in step.
        SaveCube("FACTURAS X CLIENTE", nCubeSource, "OlapCube_Fctrk_CFDxByClient_1.xml")
        SaveCube("FACTURAS X CLIENTE DETALLADO", nCubeSource, "OlapCube_Fctrk_CFDxByClientDet_2.xml")
        SaveCube("FACTURAS X SERIE - CLIENTE", nCubeSource, "OlapCube_Fctrk_CFDxBySerieClient_3.xml")
        SaveCube("FACTURAS X CLIENTE - MES", nCubeSource, "OlapCube_Fctrk_CFDxByClientMonth_4.xml")
        SaveCube("FACTURAS X ANIO-MES", nCubeSource, "OlapCube_Fctrk_CFDxByYearMonth_5.xml")


      Catch ex As Exception
        ' The method name is prefixed to the message, which is printed to the console and
        ' rethrown. The new exception carries only this text, not the original exception as an
        ' inner exception.
        Dim oMessage As String = $"CLS_BasicReportsBAL.CreateFacturakReports: {ex.Message}"
        Console.WriteLine(oMessage)
        Throw New Exception(oMessage)
      End Try
    End Sub

    ''' <summary>
    ''' Unlike the other Save* routines, this one rebuilds the report when the stored text differs
    ''' from the current DAO script. For example, if the existing id is 12 and its text is outdated,
    ''' bCreateReport is True, record 12 is deleted, a fresh record is filled in, and the matching
    ''' menu option's Parameters is set to the id held afterwards.
    ''' </summary>
    Private Shared Function SaveInvoiceConsecutiveReport() As Integer
      Dim oReportId As Integer = 0

      Dim iReportBAL As New CLS_ReportBAL()
      Dim iRepInfo As CLS_ReportInfo = iReportBAL.GetReport("ConsecutivodeFacturas")
      Dim oReportSQL As String = CLS_BasicReportsDAO.GetBasicReportInvoicesConsecutiveScript()

      Dim bCreateReport As Boolean

      ' String.Compare is case-sensitive here, so even a change of letter case in the script
      ' counts as a difference and triggers recreation.
      If iRepInfo Is Nothing Then
        bCreateReport = True
      Else
        bCreateReport = String.Compare(iRepInfo.StoredProcedure, oReportSQL) <> 0
        ' The existing id is kept even when recreation is chosen, because it is needed later to
        ' delete the old record.
        oReportId = iRepInfo.Id
      End If

      ' A fresh object is used when no valid id was found or the text changed, so no field of the
      ' old record carries over into the new one.
      If oReportId <= 0 OrElse bCreateReport Then
        iRepInfo = New CLS_ReportInfo()
      End If

      With iRepInfo
        .Name = "ConsecutivodeFacturas"
        .Description = REPORTNAME_INVOICE_CONSECUTIVE
        .ReportType = CLS_ReportInfo.eReportType.SqlQuery
        .SQLStatement = oReportSQL

        ' Two date prompts bound the range from both sides: @FECHAINICIAL with >= and
        ' @FECHAINICIAL with <=. Their FilterName values are the parameter names the prompts feed.
        Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim iReportQuestion As CLS_ReportQuestionInfo

        iReportQuestion = New CLS_ReportQuestionInfo()
        With iReportQuestion
          .FilterName = "@FECHAINICIAL"
          .FilterPrompt = "Fecha Inicial"
          .FieldType = "FECHA"
          .CompareOperator = ">="
        End With
        lQuestionList.Add(iReportQuestion)

        iReportQuestion = New CLS_ReportQuestionInfo()
        With iReportQuestion
          .FilterName = "@FECHAFINAL"
          .FilterPrompt = "Fecha Final"
          .FieldType = "FECHA"
          .CompareOperator = "<="
        End With
        lQuestionList.Add(iReportQuestion)


        If bCreateReport Then
          ' Delete is called with oReportId, which is 0 when no report existed before.
          iReportBAL.Delete(oReportId)

          Dim menuBal As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE()
          Dim menuInfo As New CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo()
          ' The menu option is located by ItemType 3 together with the report description, not by
          ' the report id.
          menuInfo.ItemType = 3
          menuInfo.ShortDescription = REPORTNAME_INVOICE_CONSECUTIVE

          Dim listaMenu As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo) = menuBal.FindBy(menuInfo, False)
          ' On the recreate path, saving also depends on the flag of the freshly created info
          ' object.
          If iRepInfo.ActualizarPorChk Then
            oReportId = iReportBAL.Save(iRepInfo, lQuestionList)
          End If

          If Not listaMenu Is Nothing AndAlso listaMenu.Count > 0 Then
            menuInfo = listaMenu.First
            ' The first matching menu option is repointed to the report id held at this point,
            ' stored as text in Parameters.
            menuInfo.Parameters = oReportId.ToString()
            menuBal.Save(menuInfo)
          End If
        Else
          ' When the script is unchanged, the existing record is saved every run, regardless of
          ' ActualizarPorChk.
          oReportId = iReportBAL.Save(iRepInfo, lQuestionList)
        End If

        ' A positive Id on the info object takes precedence over the value returned by Save or
        ' Delete handling above.
        If .Id > 0 Then
          oReportId = .Id
        End If
      End With

      ' The layout attachment is keyed by ProgramSec "dbCONF_REPORTES" plus the report id in
      ' IdSec. This is the same pairing that the other report routines use.
      If iRepInfo.ActualizarPorChk Then
        Dim reportLayoutBytes As Byte() = My.Resources.Rpt_Fctrk_ConsecutivoFacturas05
        Dim reportLayoutBAL As CLS_FileAttach = New CLS_FileAttach()
        Dim iExpediente As CLS_FileAttachInfo = New CLS_FileAttachInfo With {
                    .ProgramSec = "dbCONF_REPORTES",
                    .IdSec = oReportId,
                    .AttachDate = Now(),
                    .FileName = "Rpt_Fctrk_ConsecutivoFacturas05.rpt",
                    .FileData = reportLayoutBytes}
        reportLayoutBAL.Save(iExpediente)
      End If


      Return oReportId
    End Function

    ''' <summary>
    ''' Reuses the stored record when one with a positive id exists, otherwise starts a new one.
    ''' Name, SQL and prompts are overwritten in memory on every run but persisted only when
    ''' ActualizarPorChk is set. Returns the existing Id if positive, otherwise Save's result,
    ''' otherwise 0.
    ''' </summary>
    Private Shared Function SaveBasicReport() As Integer
      Dim nReportId As Integer = 0

      Dim oReportSQL As String = CLS_BasicReportsDAO.GetBasicReportScript()

      Dim iReportBAL As New CLS_ReportBAL()
      Dim iRepInfo As CLS_ReportInfo = iReportBAL.GetReport("GeneraTablaFactura")

      ' A record returned with Id <= 0 is treated the same as no record at all.
      If iRepInfo Is Nothing OrElse iRepInfo.Id <= 0 Then
        iRepInfo = New CLS_ReportInfo()
      End If

      With iRepInfo
        .Name = "GeneraTablaFactura"
        .Description = "Reporte principal de facturas generadas."
        .ReportType = CLS_ReportInfo.eReportType.SqlQuery
        .SQLStatement = oReportSQL

        Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim InitialDate As CLS_ReportQuestionInfo
        Dim FinalDate As CLS_ReportQuestionInfo

        ' The start and end prompts use >= and <= so that the two dates form an inclusive range on
        ' @PINITIALDATE and @PFINALDATE.
        InitialDate = New CLS_ReportQuestionInfo()
        With InitialDate
          .FilterName = "@PINITIALDATE"
          .FilterPrompt = "Fecha Inicial"
          .FieldType = "FECHA"
          .CompareOperator = ">="
        End With
        lQuestionList.Add(InitialDate)

        FinalDate = New CLS_ReportQuestionInfo()
        With FinalDate
          .FilterName = "@PFINALDATE"
          .FilterPrompt = "Fecha Final"
          .FieldType = "FECHA"
          .CompareOperator = "<="
        End With
        lQuestionList.Add(FinalDate)

        '***ACTUALIZA EL REPORTE A PETICION DEL USUARIO
        If .ActualizarPorChk Then
          nReportId = iReportBAL.Save(iRepInfo, lQuestionList)
        End If
        ' Trace for a new record: Save returns 40 and .Id stays 0, so 40 is returned. For an
        ' existing record with Id 15, 15 wins whatever Save returned. The Else branch leaves the
        ' value unchanged.
        If .Id > 0 Then
          nReportId = .Id
        Else
          nReportId = nReportId
        End If
      End With

      ' OPTIONALLY SAVE REPORT LAYOUT IF INFO WAS UPDATED
      If iRepInfo.ActualizarPorChk Then
        ' The layout comes from the assembly's resources and is attached under the report id
        ' computed above. If that id is 0, the attachment is keyed to 0.
        Dim reportLayoutBytes As Byte() = My.Resources.Rpt_Fctrk_CFDsListado
        Dim reportLayoutBAL As CLS_FileAttach = New CLS_FileAttach()
        Dim iExpediente As CLS_FileAttachInfo = New CLS_FileAttachInfo With {
                    .ProgramSec = "dbCONF_REPORTES",
                    .IdSec = nReportId,
                    .AttachDate = Now(),
                    .FileName = "Rpt_Fctrk_CFDsListado.rpt",
                    .FileData = reportLayoutBytes}
        reportLayoutBAL.Save(iExpediente)
      End If

      Return nReportId
    End Function

    ''' <summary>
    ''' Follows the same reuse, flag-gated save and layout pattern as SaveBasicReport, and adds a
    ''' client RFC text prompt to the two date prompts.
    ''' </summary>
    Private Shared Function SaveBasicReportByClient() As Integer
      Dim nReportId As Integer = 0

      Dim oReportSQL As String = CLS_BasicReportsDAO.GetBasicReportByClientScript()

      Dim iReportBAL As New CLS_ReportBAL()
      Dim iRepInfo As CLS_ReportInfo = iReportBAL.GetReport("GeneraTablaFacturaClientes")

      If iRepInfo Is Nothing OrElse iRepInfo.Id <= 0 Then
        iRepInfo = New CLS_ReportInfo()
      End If

      With iRepInfo
        .Name = "GeneraTablaFacturaClientes"
        .Description = "Reporte de facturas por cliente"
        .ReportType = CLS_ReportInfo.eReportType.SqlQuery
        .SQLStatement = oReportSQL

        Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim InitialDate As CLS_ReportQuestionInfo
        Dim FinalDate As CLS_ReportQuestionInfo
        Dim RFCClient As CLS_ReportQuestionInfo


        InitialDate = New CLS_ReportQuestionInfo()
        With InitialDate
          .FilterName = "@PINITIALDATE"
          .FilterPrompt = "Fecha Inicial"
          .FieldType = "FECHA"
          .CompareOperator = ">="
        End With
        lQuestionList.Add(InitialDate)

        FinalDate = New CLS_ReportQuestionInfo()
        With FinalDate
          .FilterName = "@PFINALDATE"
          .FilterPrompt = "Fecha Final"
          .FieldType = "FECHA"
          .CompareOperator = "<="
        End With
        lQuestionList.Add(FinalDate)

        RFCClient = New CLS_ReportQuestionInfo()
        With RFCClient
          .FilterName = "@PRFCCLIENTE"
          .FilterPrompt = "RFC del Cliente"
          .FieldType = "TEXTO"
          .CompareOperator = "Igual a"
          ' The help id is fetched on every run, even when ActualizarPorChk is false and nothing
          ' is saved.
          .HelpId = DefaultBooks.Client.GetOrCreateRFCHelp()
        End With
        lQuestionList.Add(RFCClient)

        '***ACTUALIZA EL REPORTE A PETICION DEL USUARIO
        If .ActualizarPorChk Then
          nReportId = iReportBAL.Save(iRepInfo, lQuestionList)
        End If
        If .Id > 0 Then
          nReportId = .Id
        Else
          nReportId = nReportId
        End If
      End With

      ' OPTIONALLY SAVE REPORT LAYOUT IF INFO WAS UPDATED
      If iRepInfo.ActualizarPorChk Then
        Dim reportLayoutBytes As Byte() = My.Resources.Rpt_Fctrk_CFDsByClient
        Dim reportLayoutBAL As CLS_FileAttach = New CLS_FileAttach()
        Dim iExpediente As CLS_FileAttachInfo = New CLS_FileAttachInfo With {
                    .ProgramSec = "dbCONF_REPORTES",
                    .IdSec = nReportId,
                    .AttachDate = Now(),
                    .FileName = "Rpt_Fctrk_CFDsByClient.rpt",
                    .FileData = reportLayoutBytes}
        reportLayoutBAL.Save(iExpediente)
      End If

      Return nReportId
    End Function
    Private Shared Function SaveBasicReportProdByClient() As Integer
      Dim nReportId As Integer = 0

      Dim oReportSQL As String = CLS_BasicReportsDAO.GetBasicReportProdByClientScript()

      Dim iReportBAL As New CLS_ReportBAL()
      Dim iRepInfo As CLS_ReportInfo = iReportBAL.GetReport("GENERATABLAPRODUCTOXCLIENTES")

      If iRepInfo Is Nothing OrElse iRepInfo.Id <= 0 Then
        iRepInfo = New CLS_ReportInfo()
      End If

      With iRepInfo
        .Name = "GENERATABLAPRODUCTOXCLIENTES"
        .Description = "Reporte de productos por cliente"
        .ReportType = CLS_ReportInfo.eReportType.SqlQuery
        .SQLStatement = oReportSQL

        Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim InitialDate As CLS_ReportQuestionInfo
        Dim FinalDate As CLS_ReportQuestionInfo
        Dim RFCClient As CLS_ReportQuestionInfo


        InitialDate = New CLS_ReportQuestionInfo()
        With InitialDate
          .FilterName = "@FECHA_I"
          .FilterPrompt = "Fecha Inicial"
          .FieldType = "FECHA"
          .CompareOperator = ">="
        End With
        lQuestionList.Add(InitialDate)

        FinalDate = New CLS_ReportQuestionInfo()
        With FinalDate
          .FilterName = "@FECHA_F"
          .FilterPrompt = "Fecha Final"
          .FieldType = "FECHA"
          .CompareOperator = "<="
        End With
        lQuestionList.Add(FinalDate)

        RFCClient = New CLS_ReportQuestionInfo()
        With RFCClient
          .FilterName = "@RFC"
          .FilterPrompt = "RFC del Cliente"
          .FieldType = "TEXTO"
          .CompareOperator = "Igual a"
          .HelpId = DefaultBooks.Client.GetOrCreateRFCHelp()
        End With
        lQuestionList.Add(RFCClient)

        '***ACTUALIZA EL REPORTE A PETICION DEL USUARIO
        If .ActualizarPorChk Then
          nReportId = iReportBAL.Save(iRepInfo, lQuestionList)
        End If
        If .Id > 0 Then
          nReportId = .Id
        Else
          nReportId = nReportId
        End If
      End With

      ' OPTIONALLY SAVE REPORT LAYOUT IF INFO WAS UPDATED
      If iRepInfo.ActualizarPorChk Then
        ' The stored FileName and the resource property name differ, so look up both when
        ' replacing this layout.
        Dim reportLayoutBytes As Byte() = My.Resources.Rpt_Fctrk_ProdByClient
        Dim reportLayoutBAL As CLS_FileAttach = New CLS_FileAttach()
        Dim iExpediente As CLS_FileAttachInfo = New CLS_FileAttachInfo With {
                    .ProgramSec = "dbCONF_REPORTES",
                    .IdSec = nReportId,
                    .AttachDate = Now(),
                    .FileName = "Rpt_Fctrk_ProdByClient_01.rpt",
                    .FileData = reportLayoutBytes}
        reportLayoutBAL.Save(iExpediente)
      End If

      Return nReportId
    End Function

    ''' <summary>
    ''' Same reuse, flag-gated save and layout pattern, with only the two date prompts.
    ''' </summary>
    Private Shared Function SaveBasicReportByClienteMayor() As Integer

      Dim nReportId As Integer = 0

      Dim oReportSQL As String = CLS_BasicReportsDAO.GetBasicReportByClienteMayorScript()

      Dim iReportBAL As New CLS_ReportBAL()
      Dim iRepInfo As CLS_ReportInfo = iReportBAL.GetReport("GeneraTablaFacturaClientesMayor")

      If iRepInfo Is Nothing OrElse iRepInfo.Id <= 0 Then
        iRepInfo = New CLS_ReportInfo()
      End If

      With iRepInfo
        .Name = "GeneraTablaFacturaClientesMayor"
        .Description = "Reporte de facturación de los clientes que más facturarón."
        .ReportType = CLS_ReportInfo.eReportType.SqlQuery
        .SQLStatement = oReportSQL

        Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim InitialDate As CLS_ReportQuestionInfo
        Dim FinalDate As CLS_ReportQuestionInfo

        InitialDate = New CLS_ReportQuestionInfo()
        With InitialDate
          .FilterName = "@PINITIALDATE"
          .FilterPrompt = "Fecha Inicial"
          .FieldType = "FECHA"
          .CompareOperator = ">="
        End With
        lQuestionList.Add(InitialDate)

        FinalDate = New CLS_ReportQuestionInfo()
        With FinalDate
          .FilterName = "@PFINALDATE"
          .FilterPrompt = "Fecha Final"
          .FieldType = "FECHA"
          .CompareOperator = "<="
        End With
        lQuestionList.Add(FinalDate)

        '***ACTUALIZA EL REPORTE A PETICION DEL USUARIO
        If .ActualizarPorChk Then
          nReportId = iReportBAL.Save(iRepInfo, lQuestionList)
        End If
        If .Id > 0 Then
          nReportId = .Id
        Else
          nReportId = nReportId
        End If
      End With

      ' OPTIONALLY SAVE REPORT LAYOUT IF INFO WAS UPDATED
      If iRepInfo.ActualizarPorChk Then
        Dim reportLayoutBytes As Byte() = My.Resources.Rpt_Fctrk_CFDsByClientMayor
        Dim reportLayoutBAL As CLS_FileAttach = New CLS_FileAttach()
        Dim iExpediente As CLS_FileAttachInfo = New CLS_FileAttachInfo With {
                    .ProgramSec = "dbCONF_REPORTES",
                    .IdSec = nReportId,
                    .AttachDate = Now(),
                    .FileName = "Rpt_Fctrk_CFDsByClientMayor.rpt",
                    .FileData = reportLayoutBytes}
        reportLayoutBAL.Save(iExpediente)
      End If

      Return nReportId
    End Function

    ''' <summary>
    ''' This report gets no layout attachment. Its only consumer here is the set of cubes, which
    ''' take the returned id as their source.
    ''' </summary>
    Private Shared Function SaveBasicReportCFDsActvs() As Integer
      Dim nReportId As Integer = 0

      Dim oReportSQL As String = CLS_BasicReportsDAO.GetBasicReportCFDsActvs()

      Dim iReportBAL As New CLS_ReportBAL()
      Dim iRepInfo As CLS_ReportInfo = iReportBAL.GetReport("GetTodasFacturasStatusActivas")

      If iRepInfo Is Nothing OrElse iRepInfo.Id <= 0 Then
        iRepInfo = New CLS_ReportInfo()
      End If

      With iRepInfo
        .Name = "GetTodasFacturasStatusActivas"
        .Description = "Reporte de las facturas activas."
        .ReportType = CLS_ReportInfo.eReportType.SqlQuery
        .SQLStatement = oReportSQL

        Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim InitialDate As CLS_ReportQuestionInfo
        Dim FinalDate As CLS_ReportQuestionInfo

        InitialDate = New CLS_ReportQuestionInfo()
        With InitialDate
          .FilterName = "@PINITIALDATE"
          .FilterPrompt = "Fecha Inicial"
          .FieldType = "FECHA"
          .CompareOperator = ">="
        End With
        lQuestionList.Add(InitialDate)

        FinalDate = New CLS_ReportQuestionInfo()
        With FinalDate
          .FilterName = "@PFINALDATE"
          .FilterPrompt = "Fecha Final"
          .FieldType = "FECHA"
          .CompareOperator = "<="
        End With
        lQuestionList.Add(FinalDate)

        '***ACTUALIZA EL REPORTE A PETICION DEL USUARIO
        If .ActualizarPorChk Then
          nReportId = iReportBAL.Save(iRepInfo, lQuestionList)
        End If
        ' A valid existing Id is returned even when the flag blocked saving, so the cubes can
        ' still bind to an already registered report.
        If .Id > 0 Then
          nReportId = .Id
        Else
          nReportId = nReportId
        End If
      End With

      Return nReportId
    End Function

    ''' <summary>
    ''' Creates a cube only when FindBy returns no cube with the given name. An existing cube,
    ''' including its source and layout, is left untouched. SourceId must hold an integer string,
    ''' otherwise CInt throws and the error is rewrapped below.
    ''' </summary>
    Private Shared Function SaveCube(ByVal CubeName As String, ByVal SourceId As String, ByVal XMLLayoutName As String) As Integer
      Try

        ' (New) CREATE NEW CUBE
        Dim iCube As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo()
        iCube.Name = CubeName
        Dim oCubeBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube()
        ' The search template carries only the Name, so matching is by cube name.
        Dim iCubeList As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo) = oCubeBAL.FindBy(iCube)

        ' A Nothing result and an empty list are both treated as "no cube yet".
        If iCubeList Is Nothing OrElse iCubeList.Count <= 0 Then
          Dim oCubeId As Integer = 0
          iCube = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo()

          With iCube
            .Name = CubeName
            .Description = CubeName
            .ReportSourceId = CInt(SourceId)
            .AllowExportExcel = True
            .AllowPrintPreview = True
            oCubeId = oCubeBAL.Save(iCube)
            ' The id from Save is written back to the object and reused as IdSec for the layout
            ' attachment.
            .Id = oCubeId
          End With

          ' SAVE LAYOUT FILE
          Dim layoutBytes As Byte() = CLS_ReflectionDAO.LoadEmbeddedFileResource(XMLLayoutName)
          Dim fAttachBAL As New CLS_FileAttach()
          Dim fAttach As CLS_FileAttachInfo = New CLS_FileAttachInfo With {
          .ProgramSec = "OlapCubeLayout",
          .IdSec = oCubeId,
          .AttachDate = Now(),
          .FileName = XMLLayoutName,
          .FileData = layoutBytes}
          fAttachBAL.Save(fAttach)

        End If

        ' Returns 0 on every successful path, so callers get no cube id from this function.
        Return 0
      Catch ex As Exception
        ' Same rewrap as CreateFacturakReports: the message is prefixed, printed and rethrown as a
        ' new Exception.
        Dim oMessage As String = $"CLS_BasicReportsBAL.SaveCube: {ex.Message}"
        Console.WriteLine(oMessage)
        Throw New Exception(oMessage)
      End Try
    End Function

    ''' <summary>
    ''' Fills the placeholders in the resource SQL with the actual table names and embeds IdCiclo in
    ''' the text. The report is created only when none exists under ReporteCicloFirmasRecibidas. An
    ''' existing record is returned as is, so its SQL keeps the cycle id and tables from whichever
    ''' call created it.
    ''' </summary>
    Function ReporteBaseFirmasDeFacturasRecibidas(ByVal IdCiclo As Integer) As Integer
      Dim nReportId As Integer = 0
      Dim mTablaMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
      ' GetHeaderTableName maps each logical table key to the physical table name that replaces
      ' the matching # placeholder in the SQL.
      Dim mComprobantesRecibidosTable As String = mTablaMaestra.GetHeaderTableName("eFact_ReceivedCFD")
      Dim mFirmasDelDocumentoTable As String = mTablaMaestra.GetHeaderTableName("iFirmaDelDocumento")
      Dim mTiposDeOperacionTable As String = mTablaMaestra.GetHeaderTableName("eFact_OperType")
      Dim mGruposFirmantesTable As String = mTablaMaestra.GetHeaderTableName("iGruposFirmantes")
      Dim mSQLCliente As String = My.Resources.FirmasDeFacturasRecibidas

      ' Replace is ordinal and case-sensitive, so each placeholder must appear in the resource
      ' exactly as written here.
      mSQLCliente = mSQLCliente.Replace("#ComprobantesRecibidos", mComprobantesRecibidosTable)
      mSQLCliente = mSQLCliente.Replace("#FirmasDelDocumento", mFirmasDelDocumentoTable)
      mSQLCliente = mSQLCliente.Replace("#TiposDeOperacion", mTiposDeOperacionTable)
      mSQLCliente = mSQLCliente.Replace("#GruposFirmantes", mGruposFirmantesTable)
      ' The cycle id is inlined as literal text: IdCiclo 7 turns "@IdCiclo" into "7". It is
      ' therefore not a runtime prompt like @ANIO and @MES.
      mSQLCliente = mSQLCliente.Replace("@IdCiclo", CStr(IdCiclo))

      Dim eReportBAL As New CLS_ReportBAL
      Dim eReportInfo As CLS_ReportInfo = eReportBAL.GetReport(ReporteCicloFirmasRecibidas)

      If eReportInfo Is Nothing OrElse eReportInfo.Id <= 0 Then

        eReportInfo = New CLS_ReportInfo()

        With eReportInfo
          .Name = ReporteCicloFirmasRecibidas
          .Description = "Reporte básico de firmas de las facturas recibidas."
          .ReportType = CLS_ReportInfo.eReportType.SqlQuery
          .SQLStatement = mSQLCliente
          Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
          ' Despite their names, mESTABLECIMIENTOAUXILIAR holds the year prompt and
          ' mDomicilioFiscalFederal holds the month prompt. Both are numeric equality filters.
          Dim mESTABLECIMIENTOAUXILIAR As CLS_ReportQuestionInfo
          Dim mDomicilioFiscalFederal As CLS_ReportQuestionInfo

          mESTABLECIMIENTOAUXILIAR = New CLS_ReportQuestionInfo()
          With mESTABLECIMIENTOAUXILIAR
            .FilterName = "@ANIO"
            .FilterPrompt = "Año"
            .FieldType = "NUMERO"
            .CompareOperator = "="
          End With
          lQuestionList.Add(mESTABLECIMIENTOAUXILIAR)

          mDomicilioFiscalFederal = New CLS_ReportQuestionInfo()
          With mDomicilioFiscalFederal
            .FilterName = "@MES"
            .FilterPrompt = "Numero Mes"
            .FieldType = "NUMERO"
            .CompareOperator = "="
          End With
          lQuestionList.Add(mDomicilioFiscalFederal)

          ' Save is reached only on the creation path and does not depend on ActualizarPorChk.
          nReportId = eReportBAL.Save(eReportInfo, lQuestionList)

          If .Id > 0 Then
            nReportId = .Id
          Else
            nReportId = nReportId
          End If
        End With
      Else
        ' On the existing-report path, the SQL built above is discarded.
        nReportId = eReportInfo.Id
      End If

      Return nReportId

    End Function

    Function ReporteBaseFirmasDeFacturasRecibidasGenerales(ByVal IdCiclo As Integer) As Integer
      Dim nReportId As Integer = 0
      Dim mTablaMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
      Dim mComprobantesRecibidosTable As String = mTablaMaestra.GetHeaderTableName("eFact_ReceivedCFD")
      Dim mFirmasDelDocumentoTable As String = mTablaMaestra.GetHeaderTableName("iFirmaDelDocumento")
      Dim mGruposFirmantesTable As String = mTablaMaestra.GetHeaderTableName("iGruposFirmantes")
      Dim mSQLCliente As String = My.Resources.FirmasDeFacturasGenerales

      mSQLCliente = mSQLCliente.Replace("#ComprobantesRecibidos", mComprobantesRecibidosTable)
      mSQLCliente = mSQLCliente.Replace("#FirmasDelDocumento", mFirmasDelDocumentoTable)
      mSQLCliente = mSQLCliente.Replace("#GruposFirmantes", mGruposFirmantesTable)
      ' The cycle id is inlined as text, and the stored SQL keeps the value from the call that
      ' first created the report.
      mSQLCliente = mSQLCliente.Replace("@CICLO", CStr(IdCiclo))

      Dim eReportBAL As New CLS_ReportBAL
      Dim eReportInfo As CLS_ReportInfo = eReportBAL.GetReport(ReporteCicloFirmasGenerales)

      If eReportInfo Is Nothing OrElse eReportInfo.Id <= 0 Then

        eReportInfo = New CLS_ReportInfo()

        With eReportInfo
          .Name = ReporteCicloFirmasGenerales
          .Description = "Reporte básico CFD general de firmas."
          .ReportType = CLS_ReportInfo.eReportType.SqlQuery
          .SQLStatement = mSQLCliente
          Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
          Dim mESTABLECIMIENTOAUXILIAR As CLS_ReportQuestionInfo
          Dim mDomicilioFiscalFederal As CLS_ReportQuestionInfo

          mESTABLECIMIENTOAUXILIAR = New CLS_ReportQuestionInfo()
          With mESTABLECIMIENTOAUXILIAR
            .FilterName = "@ANIO"
            .FilterPrompt = "Año"
            .FieldType = "NUMERO"
            .CompareOperator = "="
          End With
          lQuestionList.Add(mESTABLECIMIENTOAUXILIAR)

          mDomicilioFiscalFederal = New CLS_ReportQuestionInfo()
          With mDomicilioFiscalFederal
            .FilterName = "@MES"
            .FilterPrompt = "Numero Mes"
            .FieldType = "NUMERO"
            .CompareOperator = "="
          End With
          lQuestionList.Add(mDomicilioFiscalFederal)

          nReportId = eReportBAL.Save(eReportInfo, lQuestionList)

          If .Id > 0 Then
            nReportId = .Id
          Else
            nReportId = nReportId
          End If
        End With
      Else
        nReportId = eReportInfo.Id
      End If


      Return nReportId

    End Function

    Function ReporteBaseFirmasDeFacturasRecibidasFirmadas(ByVal IdCiclo As Integer) As Integer
      Dim nReportId As Integer = 0
      Dim mTablaMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
      Dim mComprobantesRecibidosTable As String = mTablaMaestra.GetHeaderTableName("eFact_ReceivedCFD")
      Dim mFirmasDelDocumentoTable As String = mTablaMaestra.GetHeaderTableName("iFirmaDelDocumento")
      Dim mGruposFirmantesTable As String = mTablaMaestra.GetHeaderTableName("iGruposFirmantes")
      Dim mUsuariosFirmantesTable As String = mTablaMaestra.GetHeaderTableName("iUsuariosFirmantes")
      Dim mSQLCliente As String = My.Resources.FirmasDeFacturasFirmadas

      ' Only the placeholders listed here are filled. Any other placeholder in the resource stays
      ' as written.
      mSQLCliente = mSQLCliente.Replace("#ComprobantesRecibidos", mComprobantesRecibidosTable)
      mSQLCliente = mSQLCliente.Replace("#FirmasDelDocumento", mFirmasDelDocumentoTable)
      mSQLCliente = mSQLCliente.Replace("#UsuariosFirmantes", mUsuariosFirmantesTable)
      mSQLCliente = mSQLCliente.Replace("@CICLO", CStr(IdCiclo))

      Dim eReportBAL As New CLS_ReportBAL
      Dim eReportInfo As CLS_ReportInfo = eReportBAL.GetReport(ReporteCicloFirmasFirmadas)

      If eReportInfo Is Nothing OrElse eReportInfo.Id <= 0 Then

        eReportInfo = New CLS_ReportInfo()

        With eReportInfo
          .Name = ReporteCicloFirmasFirmadas
          .Description = "Reporte básico CFD de firmas realizadas."
          .ReportType = CLS_ReportInfo.eReportType.SqlQuery
          .SQLStatement = mSQLCliente
          Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
          Dim mESTABLECIMIENTOAUXILIAR As CLS_ReportQuestionInfo
          Dim mDomicilioFiscalFederal As CLS_ReportQuestionInfo
          Dim mIniciales As CLS_ReportQuestionInfo

          mESTABLECIMIENTOAUXILIAR = New CLS_ReportQuestionInfo()
          With mESTABLECIMIENTOAUXILIAR
            .FilterName = "@ANIO"
            .FilterPrompt = "Año"
            .FieldType = "NUMERO"
            .CompareOperator = "="
          End With
          lQuestionList.Add(mESTABLECIMIENTOAUXILIAR)

          mDomicilioFiscalFederal = New CLS_ReportQuestionInfo()
          With mDomicilioFiscalFederal
            .FilterName = "@MES"
            .FilterPrompt = "Numero Mes"
            .FieldType = "NUMERO"
            .CompareOperator = "="
          End With
          lQuestionList.Add(mDomicilioFiscalFederal)

          ' The initials prompt is a text equality filter marked SoloLectura, with its value
          ' source set through EnvironmentVariable rather than typed by the user.
          mIniciales = New CLS_ReportQuestionInfo()
          With mIniciales
            .FilterName = "@INICIALES"
            .FilterPrompt = "Iniciales"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .EnvironmentVariable = 5
            .SoloLectura = True
          End With
          lQuestionList.Add(mIniciales)

          nReportId = eReportBAL.Save(eReportInfo, lQuestionList)

          If .Id > 0 Then
            nReportId = .Id
          Else
            nReportId = nReportId
          End If
        End With
      Else
        nReportId = eReportInfo.Id
      End If

      Return nReportId

    End Function

    ''' <summary>
    ''' Same create-once pattern as the signed report, with a cycles table added to the
    ''' substitutions.
    ''' </summary>
    Function ReporteBaseFirmasDeFacturasRecibidasPorRealizar(ByVal IdCiclo As Integer) As Integer
      Dim nReportId As Integer = 0
      Dim mTablaMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
      Dim mComprobantesRecibidosTable As String = mTablaMaestra.GetHeaderTableName("eFact_ReceivedCFD")
      Dim mFirmasDelDocumentoTable As String = mTablaMaestra.GetHeaderTableName("iFirmaDelDocumento")
      Dim mGruposFirmantesTable As String = mTablaMaestra.GetHeaderTableName("iGruposFirmantes")
      Dim mUsuariosFirmantesTable As String = mTablaMaestra.GetHeaderTableName("iUsuariosFirmantes")
      Dim mCiclosTable As String = mTablaMaestra.GetHeaderTableName("iCicloDeFirmas")
      Dim mSQLCliente As String = My.Resources.FirmasDeFacturasPorFirmar

      mSQLCliente = mSQLCliente.Replace("#ComprobantesRecibidos", mComprobantesRecibidosTable)
      mSQLCliente = mSQLCliente.Replace("#FirmasDelDocumento", mFirmasDelDocumentoTable)
      mSQLCliente = mSQLCliente.Replace("#GruposFirmantes", mGruposFirmantesTable)
      mSQLCliente = mSQLCliente.Replace("#UsuariosFirmantes", mUsuariosFirmantesTable)
      ' The cycles placeholder is replaced after the others, so it runs against text where the
      ' longer # placeholders are already filled.
      mSQLCliente = mSQLCliente.Replace("#Ciclos", mCiclosTable)
      ' The whole SQL is uppercased before the cycle id is substituted. This makes the @CICLO
      ' match insensitive to case, but it also uppercases every literal and table name stored in
      ' the report.
      mSQLCliente = mSQLCliente.ToUpper.Replace("@CICLO", CStr(IdCiclo))

      Dim eReportBAL As New CLS_ReportBAL
      Dim eReportInfo As CLS_ReportInfo = eReportBAL.GetReport(ReporteCicloFirmasPorFirmar)

      If eReportInfo Is Nothing OrElse eReportInfo.Id <= 0 Then

        eReportInfo = New CLS_ReportInfo()

        With eReportInfo
          .Name = ReporteCicloFirmasPorFirmar
          .Description = "Reporte básico CFD de firmas por realizar."
          .ReportType = CLS_ReportInfo.eReportType.SqlQuery
          .SQLStatement = mSQLCliente
          Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
          Dim mESTABLECIMIENTOAUXILIAR As CLS_ReportQuestionInfo
          Dim mDomicilioFiscalFederal As CLS_ReportQuestionInfo
          Dim mIniciales As CLS_ReportQuestionInfo

          mESTABLECIMIENTOAUXILIAR = New CLS_ReportQuestionInfo()
          With mESTABLECIMIENTOAUXILIAR
            .FilterName = "@ANIO"
            .FilterPrompt = "Año"
            .FieldType = "NUMERO"
            .CompareOperator = "="
          End With
          lQuestionList.Add(mESTABLECIMIENTOAUXILIAR)

          mDomicilioFiscalFederal = New CLS_ReportQuestionInfo()
          With mDomicilioFiscalFederal
            .FilterName = "@MES"
            .FilterPrompt = "Numero Mes"
            .FieldType = "NUMERO"
            .CompareOperator = "="
          End With
          lQuestionList.Add(mDomicilioFiscalFederal)

          mIniciales = New CLS_ReportQuestionInfo()
          With mIniciales
            .FilterName = "@INICIALES"
            .FilterPrompt = "Iniciales"
            .FieldType = "TEXTO"
            .CompareOperator = "="
            .EnvironmentVariable = 5
            .SoloLectura = True
          End With
          lQuestionList.Add(mIniciales)

          nReportId = eReportBAL.Save(eReportInfo, lQuestionList)

          If .Id > 0 Then
            nReportId = .Id
          Else
            nReportId = nReportId
          End If
        End With
      Else
        nReportId = eReportInfo.Id
      End If

      Return nReportId

    End Function
    ''' <summary>
    ''' Delegates to a CLS_BasicReportsDAO instance and returns its Boolean result directly.
    ''' </summary>
    Function VerifyGetCFDIProcedure() As Boolean
      Dim mReportDAO As New CLS_BasicReportsDAO
      Return mReportDAO.VerifyGetCFDIProcedure
    End Function
    ''' <summary>
    ''' Delegates the received-invoice procedure check to a new DAO instance in the same way.
    ''' </summary>
    Function VerifyGetCFDIRecibidoProcedure() As Boolean
      Dim mReportDAO As New CLS_BasicReportsDAO
      Return mReportDAO.VerifyGetCFDIRecibidoProcedure
    End Function
    ''' <summary>
    ''' Registers a report whose SQL is an EXEC call with five parameters. When the flag is set, the
    ''' DAO's procedure check runs first and then the save. The layout is attached under the
    ''' resulting id.
    ''' </summary>
    Private Shared Function SaveBasicReportGetResultFile() As Integer
      Dim nReportId As Integer = 0
      Dim SPName As String = "GetResultFileValidation"

      ' The format yields "EXEC SP_Fctrk_GetResultFile @RFCEMISOR, @UUID,
      ' @CERTIFICADO,@SUBTOTAL,@IVA". The prompts below use the same five names.
      Dim oReportSQL As String = String.Format("EXEC {0} @RFCEMISOR, @UUID, @CERTIFICADO,@SUBTOTAL,@IVA", "SP_Fctrk_GetResultFile")

      Dim iReportBAL As New CLS_ReportBAL()
      Dim iRepInfo As CLS_ReportInfo = iReportBAL.GetReport(SPName)

      If iRepInfo Is Nothing OrElse iRepInfo.Id <= 0 Then
        iRepInfo = New CLS_ReportInfo()
      End If

      With iRepInfo
        .Name = SPName
        .Description = "Reporte de Acuse de Validación"
        .ReportType = CLS_ReportInfo.eReportType.SqlQuery
        .SQLStatement = oReportSQL

        ' The prompts are added in the same order as the EXEC arguments: three text values
        ' followed by two numeric ones.
        Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim RfcEmsior As CLS_ReportQuestionInfo
        Dim uuid As CLS_ReportQuestionInfo
        Dim certificado As CLS_ReportQuestionInfo
        Dim subtotal As CLS_ReportQuestionInfo
        Dim iva As CLS_ReportQuestionInfo

        RfcEmsior = New CLS_ReportQuestionInfo()
        With RfcEmsior
          .FilterName = "@RFCEMISOR"
          .FilterPrompt = "EMISOR RFC"
          .FieldType = "TEXTO"
          .CompareOperator = "="
        End With
        lQuestionList.Add(RfcEmsior)

        uuid = New CLS_ReportQuestionInfo()
        With uuid
          .FilterName = "@UUID"
          .FilterPrompt = "UUID"
          .FieldType = "TEXTO"
          .CompareOperator = "="
        End With
        lQuestionList.Add(uuid)

        certificado = New CLS_ReportQuestionInfo()
        With certificado
          .FilterName = "@CERTIFICADO"
          .FilterPrompt = "CERTIFICADO"
          .FieldType = "TEXTO"
          .CompareOperator = "="
        End With
        lQuestionList.Add(certificado)

        subtotal = New CLS_ReportQuestionInfo()
        With subtotal
          .FilterName = "@SUBTOTAL"
          .FilterPrompt = "SUBTOTAL"
          .FieldType = "NUMERO"
          .CompareOperator = "="
        End With
        lQuestionList.Add(subtotal)

        iva = New CLS_ReportQuestionInfo()
        With iva
          .FilterName = "@IVA"
          .FilterPrompt = "IVA"
          .FieldType = "NUMERO"
          .CompareOperator = "="
        End With
        lQuestionList.Add(iva)

        '***ACTUALIZA EL REPORTE A PETICION DEL USUARIO
        If .ActualizarPorChk Then
          ' The procedure check runs only on the flag-gated path, immediately before the report is
          ' saved.
          CLS_BasicReportsDAO.VerifiySPGetResultFile()
          nReportId = iReportBAL.Save(iRepInfo, lQuestionList)
        End If
        If .Id > 0 Then
          nReportId = .Id
        Else
          nReportId = nReportId
        End If
      End With

      ' OPTIONALLY SAVE REPORT LAYOUT IF INFO WAS UPDATED
      If iRepInfo.ActualizarPorChk Then
        ' The stored FileName matches this resource name exactly. Change both together when
        ' switching layout revisions.
        Dim reportLayoutBytes As Byte() = My.Resources.Rpt_Fctrk_GetResultFile_v1_4
        Dim reportLayoutBAL As CLS_FileAttach = New CLS_FileAttach()
        Dim iExpediente As CLS_FileAttachInfo = New CLS_FileAttachInfo With {
                    .ProgramSec = "dbCONF_REPORTES",
                    .IdSec = nReportId,
                    .AttachDate = Now(),
                    .FileName = "Rpt_Fctrk_GetResultFile_v1_4.rpt",
                    .FileData = reportLayoutBytes}
        reportLayoutBAL.Save(iExpediente)
      End If

      Return nReportId
    End Function
    ''' <summary>
    ''' Same flag-gated EXEC report pattern as SaveBasicReportGetResultFile, but with only the
    ''' issuer RFC and UUID parameters.
    ''' </summary>
    Private Shared Function SaveBasicReportGetImportResult() As Integer
      Dim nReportId As Integer = 0
      Dim SPName As String = "GetImportResultCFD"

      Dim oReportSQL As String = String.Format("EXEC {0} @RFCEMISOR, @UUID", "SP_Fctrk_GetImportResult")

      Dim iReportBAL As New CLS_ReportBAL()
      Dim iRepInfo As CLS_ReportInfo = iReportBAL.GetReport(SPName)

      If iRepInfo Is Nothing OrElse iRepInfo.Id <= 0 Then
        iRepInfo = New CLS_ReportInfo()
      End If

      With iRepInfo
        .Name = SPName
        .Description = "Reporte de Acuse de CFD Importados"
        .ReportType = CLS_ReportInfo.eReportType.SqlQuery
        .SQLStatement = oReportSQL

        Dim lQuestionList As List(Of CLS_ReportQuestionInfo) = New List(Of CLS_ReportQuestionInfo)
        Dim RfcEmsior As CLS_ReportQuestionInfo
        Dim uuid As CLS_ReportQuestionInfo


        RfcEmsior = New CLS_ReportQuestionInfo()
        With RfcEmsior
          .FilterName = "@RFCEMISOR"
          .FilterPrompt = "EMISOR RFC"
          .FieldType = "TEXTO"
          .CompareOperator = "="
        End With
        lQuestionList.Add(RfcEmsior)

        uuid = New CLS_ReportQuestionInfo()
        With uuid
          .FilterName = "@UUID"
          .FilterPrompt = "UUID"
          .FieldType = "TEXTO"
          .CompareOperator = "="
        End With
        lQuestionList.Add(uuid)

        '***ACTUALIZA EL REPORTE A PETICION DEL USUARIO
        If .ActualizarPorChk Then
          ' As with the result-file report, the procedure check runs only when the record is about
          ' to be saved.
          CLS_BasicReportsDAO.VerifiySPGetImportResult()
          nReportId = iReportBAL.Save(iRepInfo, lQuestionList)
        End If
        If .Id > 0 Then
          nReportId = .Id
        Else
          nReportId = nReportId
        End If
      End With

      ' OPTIONALLY SAVE REPORT LAYOUT IF INFO WAS UPDATED
      If iRepInfo.ActualizarPorChk Then
        Dim reportLayoutBytes As Byte() = My.Resources.Rpt_Fctrk_GetImportResult_v1_0
        Dim reportLayoutBAL As CLS_FileAttach = New CLS_FileAttach()
        Dim iExpediente As CLS_FileAttachInfo = New CLS_FileAttachInfo With {
                    .ProgramSec = "dbCONF_REPORTES",
                    .IdSec = nReportId,
                    .AttachDate = Now(),
                    .FileName = "Rpt_Fctrk_GetImportResult_v1_0.rpt",
                    .FileData = reportLayoutBytes}
        ' The attachment is keyed to nReportId. That value is 0 only when the record has no id and
        ' no save took place, and in that case this block is skipped.
        reportLayoutBAL.Save(iExpediente)
      End If

      Return nReportId
    End Function

    ''' <summary>
    ''' These values duplicate the literals passed to SaveCube. Because SaveCube matches cubes by
    ''' name, a mismatch would cause a second cube to be created.
    ''' </summary>
    Public Class CubeName
      Public Const InvoicesByClient As String = "FACTURAS X CLIENTE"
      Public Const InvoicesByClientDetail As String = "FACTURAS X CLIENTE DETALLADO"
      Public Const InvoicesBySeriesClient As String = "FACTURAS X SERIE - CLIENTE"
      Public Const InvoicesByClientMonth As String = "FACTURAS X CLIENTE - MES"
      Public Const InvoicesByYearMonth As String = "FACTURAS X ANIO-MES"
    End Class

    ''' <summary>
    ''' These values duplicate the layout names used at setup. Each one must also exist as an
    ''' embedded resource for LoadEmbeddedFileResource to find.
    ''' </summary>
    Public Class CubeLayoutXmlFileName
      Public Const InvoicesByClient As String = "OlapCube_Fctrk_CFDxByClient_1.xml"
      Public Const InvoicesByClientDetail As String = "OlapCube_Fctrk_CFDxByClientDet_2.xml"
      Public Const InvoicesBySeriesClient As String = "OlapCube_Fctrk_CFDxBySerieClient_3.xml"
      Public Const InvoicesByClientMonth As String = "OlapCube_Fctrk_CFDxByClientMonth_4.xml"
      Public Const InvoicesByYearMonth As String = "OlapCube_Fctrk_CFDxByYearMonth_5.xml"
    End Class


  End Class


End Namespace
