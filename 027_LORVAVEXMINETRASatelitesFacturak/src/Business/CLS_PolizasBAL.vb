' Registers three report options for the Facturak satellite: invoice policies, supplier invoice
' policies and credit-note policies. Each public Process method looks up an unclassified grouping
' by two keys and, only when one exists, builds a ReportesIB option whose OptionTypeId comes from
' a matching private method. That private method returns the Id of a report already stored under
' its name, or creates the report with its SQL and three mandatory filter questions and attaches
' an icon to it. The report SQL is read through the CLS_PolizasDAL instance that the constructor
' creates, and the ConnectionString property sets and reads that same instance.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
Partial Public Class CLS_PolizasBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const cDateFrom As String = "cDateFrom"
    Private Const cDateto As String = "cDateto"
    Private Const cFacturad As String = "cFacturad"
    Private Const cFacturas As String = "cFacturas"
    Private Const cFacturasPolizasfacturas As String = "cFacturasPolizasfacturas"
    Private Const cFacturasPolizasfacturasproveedores As String = "cFacturasPolizasfacturasproveedores"
    Private Const cFacturasPolizasnotasdecredito As String = "cFacturasPolizasnotasdecredito"
    Private Const cNotasCredito As String = "cNotasCredito"
    Private Const cOperatorMayorOIgualQue As String = "cOperatorMayorOIgualQue"
    Private Const cOperatorMenorOIgualQue As String = "Menor Igual a"
    Private Const cProveedores As String = "cProveedores"
    Private Const cProvider As String = "cProvider"
    Private Const cProvisiones As String = "cProvisiones"
    Private Const cReportePolizasfacturas As String = "cReportePolizasfacturas"
    Private Const cReportePolizasfacturasproveedores As String = "cReportePolizasfacturasproveedores"
    Private Const cReportePolizasnotasdecredito As String = "cReportePolizasnotasdecredito"
    Private Const cReportesIBEliminable As String = "cReportesIBEliminable"
    Private Const cSatelitesProgramName As String = "cSatelitesProgramName"
    Private Const cTypeDate As String = "cTypeDate"

    ''' <summary>
    ''' Data-access object shared by every method here. It is created in the constructor, and the
    ''' ConnectionString property reads and writes through it.
    ''' </summary>
    Dim wPolizas As CLS_PolizasDAL

    ''' <summary>
    ''' Keeps no value of its own and passes straight through to wPolizas, so a value set here is
    ''' the one the DAL uses when it builds the report SQL.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return wPolizas.ConnectionString
        End Get
        Set(value As String)
            wPolizas.ConnectionString = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        ' Creating the DAL here means ConnectionString and the Create methods can use wPolizas as
        ' soon as construction finishes.
        wPolizas = New CLS_PolizasDAL
    End Sub


    ''' <summary>
    ''' Crea el reporte de Poliza de Facturas 
    ''' </summary>
    ''' <returns></returns>
    Public Function CreatepolizaFacturaProcess() As Integer
        ' Any exception from the lookup, report creation or option save is rethrown as a plain
        ' Exception that carries only the original message, so callers cannot catch it by its
        ' original type.
        Try
            Dim wBAL As New CLS_AgrupacionesBAL
            ' The grouping is keyed by cFacturas and cProvisiones. When the lookup returns
            ' Nothing, neither the option nor the report is created.
            Dim wAgrupacion As CLS_AgrupacionesInfo = wBAL.GetAgrupacionSinClasificar(cFacturas, cProvisiones)

            If wAgrupacion IsNot Nothing Then
                Dim wOptionBusiness As New CLS_Button
                Dim wOption As New CLS_ButtonInfo

                wOption.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.ReportesIB
                wOption.Description = cFacturasPolizasfacturas
                wOption.ProgramName = cSatelitesProgramName
                wOption.ProgramSectionName = cFacturad
                wOption.Prompt = cFacturasPolizasfacturas

                wOption.IdConfiguracion = wAgrupacion.Id
                wOption.ProcessType = CLS_ButtonInfo.eType.Reporte

                ' The report is looked up or created here, before the option is saved, so the
                ' option always points at a report Id that exists at that moment, either old or
                ' new.
                wOption.OptionTypeId = Me.CreateReportePolizaFactura

                wOptionBusiness.Save(wOption)
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Finds the invoice-policy report by its name, cReportePolizasfacturas, and returns its Id.
    ''' Only when none is stored does it create the report with its filter questions and attach an
    ''' icon, so repeated calls do not make duplicates.
    ''' </summary>
    Private Function CreateReportePolizaFactura() As Integer

        ' The SQL is read from the DAL on every call, even when the report already exists and the
        ' text is not used.
        Dim wStr As String = wPolizas.GatPolizaFacturaString
        Dim wReturn As Integer
        Dim wReportBAL As CLS_ReportBAL
        Dim wReportInfo As CLS_ReportInfo

        wReportBAL = New CLS_ReportBAL
        wReportInfo = wReportBAL.GetReport(cReportePolizasfacturas)

        ' A report that comes back with an Id of zero or below is treated as missing. For example,
        ' GetReport returning an object with Id 0 leads to a new report being created under the
        ' same name.
        If wReportInfo Is Nothing OrElse wReportInfo.Id <= 0 Then
            wReportInfo = New CLS_ReportInfo
            With wReportInfo
                .Name = cReportePolizasfacturas
                .Description = "Facturas - Pólizas de factura"
                .ReportType = CLS_ReportInfo.eReportType.Standard
                .SQLStatement = wStr

                ' Three questions are saved with the report in this order: start date compared
                ' with cOperatorMayorOIgualQue, end date compared with cOperatorMenorOIgualQue,
                ' then the cProvider search option. All three are marked Obligatorio, so each must
                ' be answered before the report runs.
                Dim wLstReportQuestionObjects As New List(Of CLS_ReportQuestionInfo)
                Dim wFacturas As New CLS_ReportQuestionInfo
                wFacturas.FilterName = cDateFrom
                wFacturas.FilterPrompt = "Fecha inicial"
                wFacturas.FieldType = cTypeDate
                wFacturas.CompareOperator = cOperatorMayorOIgualQue
                wFacturas.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturas)

                wFacturas = New CLS_ReportQuestionInfo
                wFacturas.FilterName = cDateto
                wFacturas.FilterPrompt = "Fecha final"
                wFacturas.FieldType = cTypeDate
                wFacturas.CompareOperator = cOperatorMenorOIgualQue
                wFacturas.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturas)

                wFacturas = New CLS_ReportQuestionInfo
                wFacturas.FilterName = cProvider
                wFacturas.FilterPrompt = "Opción de buscar"
                wFacturas.FieldType = cTypeDate
                wFacturas.CompareOperator = cOperatorMayorOIgualQue
                wFacturas.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturas)

                ' The Id that Save puts on wReportInfo is preferred. Save's own return value is
                ' kept only when that Id is not positive. For example, an Id of 57 after saving
                ' returns 57, while Id 0 with Save returning 12 returns 12.
                wReturn = wReportBAL.Save(wReportInfo, wLstReportQuestionObjects)
                If wReportInfo.Id > 0 Then
                    wReturn = wReportInfo.Id
                Else
                    wReturn = wReturn
                End If

            End With
            ' The icon is attached only on this creation branch. It is linked to the report
            ' through ProgramSec cReportesIBEliminable and IdSec set to the new report Id, so a
            ' later call that finds the report adds no second icon.
            Dim wPolizaFacturaIcon() As Byte = Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.PolizaFacturaIcon
            Dim wFileAttachBal As New CLS_FileAttach
            Dim wFileAttachInfo As New CLS_FileAttachInfo
            wFileAttachInfo.ProgramSec = cReportesIBEliminable
            wFileAttachInfo.IdSec = wReturn
            ' The attachment is stamped with the local time at creation.
            wFileAttachInfo.AttachDate = Now
            wFileAttachInfo.FileName = "PolizaFacturaIcon.png"
            wFileAttachInfo.FileData = wPolizaFacturaIcon
            wFileAttachBal.Save(wFileAttachInfo)
        Else
            ' For an existing report its stored Id is returned unchanged. Its SQL, questions and
            ' icon are left as they were, so changes to the SQL or question setup above do not
            ' reach reports that are already saved.
            wReturn = wReportInfo.Id

        End If

        Return wReturn

    End Function

    ''' <summary>
    ''' Crea el reporte de Poliza de Facturas Proveedores
    ''' </summary>
    ''' <returns></returns>
    Public Function CreatepolizaFacturaProveedoresProcess() As Integer
        Try
            Dim wBAL As New CLS_AgrupacionesBAL
            ' For supplier invoices the grouping is keyed by cProveedores and cProvisiones. When
            ' no grouping is found, no option and no report are created.
            Dim wAgrupacion As CLS_AgrupacionesInfo = wBAL.GetAgrupacionSinClasificar(cProveedores, cProvisiones)

            If wAgrupacion IsNot Nothing Then
                Dim wOptionBusiness As New CLS_Button
                Dim wOption As New CLS_ButtonInfo

                wOption.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.ReportesIB
                wOption.Description = cFacturasPolizasfacturasproveedores
                wOption.ProgramName = cSatelitesProgramName
                wOption.ProgramSectionName = cFacturad
                wOption.Prompt = cFacturasPolizasfacturasproveedores

                wOption.IdConfiguracion = wAgrupacion.Id
                wOption.ProcessType = CLS_ButtonInfo.eType.Reporte

                ' The supplier report is resolved or created before the option is saved, so the
                ' option's OptionTypeId holds that report's Id.
                wOption.OptionTypeId = Me.CreateReportePolizaFacturaProveedores

                wOptionBusiness.Save(wOption)
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same find-or-create flow as CreateReportePolizaFactura, but under the name
    ''' cReportePolizasfacturasproveedores and with the PolizaFacturaProveedoresIcon resource as the
    ''' icon.
    ''' </summary>
    Private Function CreateReportePolizaFacturaProveedores() As Integer

        Dim wStr As String = wPolizas.GatPolizaFacturaString
        Dim wReturn As Integer
        Dim wReportBAL As CLS_ReportBAL
        Dim wReportInfo As CLS_ReportInfo

        wReportBAL = New CLS_ReportBAL
        wReportInfo = wReportBAL.GetReport(cReportePolizasfacturasproveedores)

        ' A missing report, or one whose Id is not positive, sends the code down the creation
        ' path.
        If wReportInfo Is Nothing OrElse wReportInfo.Id <= 0 Then
            wReportInfo = New CLS_ReportInfo
            With wReportInfo
                .Name = cReportePolizasfacturasproveedores
                .Description = "Facturas proveedores"
                .ReportType = CLS_ReportInfo.eReportType.Standard
                .SQLStatement = wStr

                Dim wLstReportQuestionObjects As New List(Of CLS_ReportQuestionInfo)
                ' The same three mandatory questions are defined here in the same order: start
                ' date, end date, then search option.
                Dim wFacturasproveedores As New CLS_ReportQuestionInfo
                wFacturasproveedores.FilterName = cDateFrom
                wFacturasproveedores.FilterPrompt = "Fecha inicial"
                wFacturasproveedores.FieldType = cTypeDate
                wFacturasproveedores.CompareOperator = cOperatorMayorOIgualQue
                wFacturasproveedores.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturasproveedores)

                wFacturasproveedores = New CLS_ReportQuestionInfo
                wFacturasproveedores.FilterName = cDateto
                wFacturasproveedores.FilterPrompt = "Fecha final"
                wFacturasproveedores.FieldType = cTypeDate
                wFacturasproveedores.CompareOperator = cOperatorMenorOIgualQue
                wFacturasproveedores.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturasproveedores)

                wFacturasproveedores = New CLS_ReportQuestionInfo
                wFacturasproveedores.FilterName = cProvider
                wFacturasproveedores.FilterPrompt = "Opción de buscar"
                wFacturasproveedores.FieldType = cTypeDate
                wFacturasproveedores.CompareOperator = cOperatorMayorOIgualQue
                wFacturasproveedores.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturasproveedores)

                ' As in the invoice report, the Id set on wReportInfo wins over Save's return
                ' value whenever that Id is positive.
                wReturn = wReportBAL.Save(wReportInfo, wLstReportQuestionObjects)
                If wReportInfo.Id > 0 Then
                    wReturn = wReportInfo.Id
                Else
                    wReturn = wReturn
                End If

            End With
            ' The attachment's IdSec is the Id just resolved, which ties this icon to the supplier
            ' report.
            Dim wPolizaFacturaproveedoresIcon() As Byte = Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.PolizaFacturaProveedoresIcon
            Dim wFileAttachBal As New CLS_FileAttach
            Dim wFileAttachInfo As New CLS_FileAttachInfo
            wFileAttachInfo.ProgramSec = cReportesIBEliminable
            wFileAttachInfo.IdSec = wReturn
            wFileAttachInfo.AttachDate = Now
            wFileAttachInfo.FileName = "PolizaFacturaIcon.png"
            wFileAttachInfo.FileData = wPolizaFacturaproveedoresIcon
            wFileAttachBal.Save(wFileAttachInfo)
        Else
            ' An existing supplier report is returned as it is, without recreating its questions
            ' or attaching another icon.
            wReturn = wReportInfo.Id

        End If

        Return wReturn

    End Function

    ''' <summary>
    ''' Crea el reporte de Poliza de Notas de Crédito
    ''' </summary>
    ''' <returns></returns>
    Public Function CreatepolizaNotaCreditoProcess() As Integer
        Try
            Dim wBAL As New CLS_AgrupacionesBAL
            ' For credit notes the grouping is keyed by cFacturas and cNotasCredito. It shares its
            ' first key with the invoice option, so the two options differ only by the second key.
            Dim wAgrupacion As CLS_AgrupacionesInfo = wBAL.GetAgrupacionSinClasificar(cFacturas, cNotasCredito)

            If wAgrupacion IsNot Nothing Then
                Dim wOptionBusiness As New CLS_Button
                Dim wOption As New CLS_ButtonInfo

                wOption.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.ReportesIB
                wOption.Description = cFacturasPolizasnotasdecredito
                wOption.ProgramName = cSatelitesProgramName
                wOption.ProgramSectionName = cFacturad
                wOption.Prompt = cFacturasPolizasnotasdecredito

                wOption.IdConfiguracion = wAgrupacion.Id
                wOption.ProcessType = CLS_ButtonInfo.eType.Reporte

                ' The credit-note report Id is resolved before the option is stored, so the saved
                ' option refers to it.
                wOption.OptionTypeId = Me.CreateReportePolizaNotadeCredito

                wOptionBusiness.Save(wOption)
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up cReportePolizasnotasdecredito and returns its Id. When it is not found, the method
    ''' creates the report with the three mandatory questions and attaches the PolizaNotaCreditoIcon
    ''' resource.
    ''' </summary>
    Private Function CreateReportePolizaNotadeCredito() As Integer

        Dim wStr As String = wPolizas.GatPolizaFacturaString
        Dim wReturn As Integer
        Dim wReportBAL As CLS_ReportBAL
        Dim wReportInfo As CLS_ReportInfo

        wReportBAL = New CLS_ReportBAL
        ' Lookup is by report name only, so any stored report with this name is reused whatever
        ' SQL or questions it holds.
        wReportInfo = wReportBAL.GetReport(cReportePolizasnotasdecredito)

        If wReportInfo Is Nothing OrElse wReportInfo.Id <= 0 Then
            wReportInfo = New CLS_ReportInfo
            With wReportInfo
                .Name = cReportePolizasnotasdecredito
                .Description = "Facturas Pólizas Notas de credito"
                .ReportType = CLS_ReportInfo.eReportType.Standard
                .SQLStatement = wStr

                Dim wLstReportQuestionObjects As New List(Of CLS_ReportQuestionInfo)
                Dim wFacturas As New CLS_ReportQuestionInfo
                wFacturas.FilterName = cDateFrom
                wFacturas.FilterPrompt = "Fecha inicial"
                wFacturas.FieldType = cTypeDate
                wFacturas.CompareOperator = cOperatorMayorOIgualQue
                wFacturas.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturas)

                wFacturas = New CLS_ReportQuestionInfo
                wFacturas.FilterName = cDateto
                wFacturas.FilterPrompt = "Fecha final"
                wFacturas.FieldType = cTypeDate
                wFacturas.CompareOperator = cOperatorMenorOIgualQue
                wFacturas.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturas)

                wFacturas = New CLS_ReportQuestionInfo
                wFacturas.FilterName = cProvider
                wFacturas.FilterPrompt = "Opción de buscar"
                wFacturas.FieldType = cTypeDate
                wFacturas.CompareOperator = cOperatorMayorOIgualQue
                wFacturas.Obligatorio = True
                wLstReportQuestionObjects.Add(wFacturas)

                ' When the saved object reports a positive Id, that Id is returned. Otherwise the
                ' value returned by Save is used.
                wReturn = wReportBAL.Save(wReportInfo, wLstReportQuestionObjects)
                If wReportInfo.Id > 0 Then
                    wReturn = wReportInfo.Id
                Else
                    wReturn = wReturn
                End If

            End With
            ' The icon bytes come from the project's compiled resources and are stored as the
            ' attachment's FileData for the newly created credit-note report.
            Dim wPolizaFacturaIcon() As Byte = Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.PolizaNotaCreditoIcon
            Dim wFileAttachBal As New CLS_FileAttach
            Dim wFileAttachInfo As New CLS_FileAttachInfo
            wFileAttachInfo.ProgramSec = cReportesIBEliminable
            wFileAttachInfo.IdSec = wReturn
            wFileAttachInfo.AttachDate = Now
            wFileAttachInfo.FileName = "PolizaFacturaIcon.png"
            wFileAttachInfo.FileData = wPolizaFacturaIcon
            wFileAttachBal.Save(wFileAttachInfo)
        Else
            ' When the credit-note report already exists, only its Id is returned and nothing is
            ' written.
            wReturn = wReportInfo.Id

        End If

        Return wReturn

    End Function

End Class
End Namespace
