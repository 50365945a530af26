Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak

Namespace eBook.DataLayer.Facturak
    ''' <summary>
    ''' Facturak's general configuration: the one document of the book eFact_GralConfig. This class
    ''' names its columns (those of CLS_GeneralConfigInfo.FieldName) and reads it; Facturak's own
    ''' data class derives from it to write it.
    ''' </summary>
    Public Class CLS_GeneralConfigDAL
        Public Const m_BookName As String = "eFact_GralConfig"

        Protected Const CNT_ID As String = CLS_GeneralConfigInfo.FieldName.Id
        Protected Const CNT_CFDVERSION As String = CLS_GeneralConfigInfo.FieldName.CFDVersion
        Protected Const CNT_MOSTRAR_FHR_CFD As String = CLS_GeneralConfigInfo.FieldName.MostrarFhaGenerarCFD
        Protected Const CNT_AGENCIAS_MODOAUTO As String = CLS_GeneralConfigInfo.FieldName.ModoAgenciasAuto
        Protected Const CNT_PSECFDI As String = CLS_GeneralConfigInfo.FieldName.PSECFDI
        Protected Const CNT_CFDIENPRODUCCION As String = CLS_GeneralConfigInfo.FieldName.CFDIEnProduccion
        Protected Const CNT_USERNAME As String = CLS_GeneralConfigInfo.FieldName.UserName
        Protected Const CNT_PASSWORD As String = CLS_GeneralConfigInfo.FieldName.Password
        Protected Const CNT_IMPORTEDDIRECTORY As String = CLS_GeneralConfigInfo.FieldName.ImportedDirectory
        Protected Const CNT_IMPORTINPUTDIRECTORY As String = CLS_GeneralConfigInfo.FieldName.ImportInputDirectory
        Protected Const CNT_OLDDAYSALLOWEDFORIMPORT As String = CLS_GeneralConfigInfo.FieldName.OldDaysAllowedForImport
        Protected Const CNT_ALLOWIMPORTUNAUTHORIZED As String = CLS_GeneralConfigInfo.FieldName.AllowImportUnauthorized
        Protected Const CNT_IMPORTCFDIDENTITY As String = CLS_GeneralConfigInfo.FieldName.ImportCFDIdentity
        Protected Const CNT_SENDCFDI2MINETRA As String = CLS_GeneralConfigInfo.FieldName.SendCFDIToMinetra
        Protected Const CNT_IMPORTPROCESSPREFACTURAS As String = CLS_GeneralConfigInfo.FieldName.ImportProcessPrefacturas
        Protected Const CNT_VALIDATEFORWEBSERVICE As String = CLS_GeneralConfigInfo.FieldName.ValidateforWebService
        Protected Const CNT_NODECIMALESCFD As String = CLS_GeneralConfigInfo.FieldName.NoDecimalesCFD
        Protected Const CNT_REGIMENFISCAL As String = CLS_GeneralConfigInfo.FieldName.RegimenFiscal
        Protected Const CNT_VALIDATEXMLFORWEBSERVICE As String = CLS_GeneralConfigInfo.FieldName.ValidateXMLforWebService
        Protected Const CNT_CXCCONTABILIZAAUTOMATICA As String = CLS_GeneralConfigInfo.FieldName.CxCContabilizaAutomatica
        Protected Const CNT_HIDEEXCHANGERATEXML As String = CLS_GeneralConfigInfo.FieldName.HideExchangeRateXML
        Protected Const CNT_IDINTEGRADOR As String = CLS_GeneralConfigInfo.FieldName.IdIntegrador
        Protected Const CNT_KONESH_TOKEN As String = CLS_GeneralConfigInfo.FieldName.Konesh_token
        Protected Const CNT_KONESH_CUENTA As String = CLS_GeneralConfigInfo.FieldName.Konesh_cuenta
        Protected Const CNT_KONESH_USUARIO As String = CLS_GeneralConfigInfo.FieldName.Konesh_usuario
        Protected Const CNT_KONESH_PASSWORD As String = CLS_GeneralConfigInfo.FieldName.Konesh_password
        Protected Const CNT_IDVISTAFACTURASFIJAS As String = CLS_GeneralConfigInfo.FieldName.IdVistaFacturasFijas
        Protected Const CNT_IDGUARDATAPROJECT As String = CLS_GeneralConfigInfo.FieldName.IdZalrevikProject
        Protected Const CNT_IS_AUTOMATICSENDING2GUARDATA As String = CLS_GeneralConfigInfo.FieldName.IsAutomaticSending2Zalrevik
        Protected Const CNT_IS_DIGITALIZADOR_FACTURAK As String = CLS_GeneralConfigInfo.FieldName.IsDigitalizadorFacturak
        Protected Const CNT_IS_DIGITALIZADOR_VALIDANET As String = CLS_GeneralConfigInfo.FieldName.IsDigitalizadorValidaNET
        Protected Const CNT_IMPORTPROCESSSORTBY As String = CLS_GeneralConfigInfo.FieldName.ImportProcessSortBy
        Protected Const CNT_SavePDFInDB As String = CLS_GeneralConfigInfo.FieldName.SavePDFInDB
        Protected Const CNT_FieldsOperation As String = CLS_GeneralConfigInfo.FieldName.FieldsOperation
        Protected Const CNT_IsPDFRequired As String = CLS_GeneralConfigInfo.FieldName.IsPDFRequired
        Protected Const CNT_FormatOutputName As String = CLS_GeneralConfigInfo.FieldName.FormatOutputName
        Protected Const CNT_IsAutoSendAcuse As String = CLS_GeneralConfigInfo.FieldName.IsAutoSendAcuse
        Protected Const CNT_IsSend2ClientGeneration As String = CLS_GeneralConfigInfo.FieldName.SeEnviaAlGenerar
        Protected Const CNT_PrintGeneration As String = CLS_GeneralConfigInfo.FieldName.SeImprimeAlGenerar
        Protected Const CNT_CIERREDIARIOACTIVO As String = CLS_GeneralConfigInfo.FieldName.CierreDiarioActivo
        Protected Const CNT_PROJECTHISTORY As String = CLS_GeneralConfigInfo.FieldName.IdProjectHistorial
        Protected Const CNT_KeepNameAfterImport As String = CLS_GeneralConfigInfo.FieldName.ConservaNombreOriginal
        Protected Const CNT_SendMail2CC As String = CLS_GeneralConfigInfo.FieldName.SeEnviaCC
        Protected Const CNT_VSInternaXML As String = CLS_GeneralConfigInfo.FieldName.ValInterna
        Protected Const CNT_VALIDARSOLOENSAT As String = CLS_GeneralConfigInfo.FieldName.ValidarSoloEnSAT
        Protected Const CNT_IDSINFPROJECT As String = CLS_GeneralConfigInfo.FieldName.IdSINFProject
        Protected Const CNT_CUENTA_PAGO_DEFAULT As String = CLS_GeneralConfigInfo.FieldName.CuentaPagoDefault
        Protected Const CNT_VSLISTAS As String = CLS_GeneralConfigInfo.FieldName.ValListas
        Protected Const CNT_FeedBackProcess As String = CLS_GeneralConfigInfo.FieldName.feedBackprocess
        Protected Const CNT_SERIE_NC_DE_ANTICIPOS As String = CLS_GeneralConfigInfo.FieldName.SerieNCAnticipo
        Protected Const CNT_APPENDTAXALWAYS As String = CLS_GeneralConfigInfo.FieldName.AppendTaxAlways
        Protected Const CNT_SAVEGENERICPDF As String = CLS_GeneralConfigInfo.FieldName.GenericPDF
        Protected Const CNT_SERIEPAGDEFAULT As String = CLS_GeneralConfigInfo.FieldName.SeriePAGDefault
        Protected Const CNT_TIPO_PAGO_CLIENTES As String = CLS_GeneralConfigInfo.FieldName.TipoPagoClientes
        Protected Const CNT_CORREOS_PAGO As String = CLS_GeneralConfigInfo.FieldName.CorreosPago
        Protected Const CNT_PSECFDI_CONSULTAS As String = CLS_GeneralConfigInfo.FieldName.PSECFDIconsultas
        Protected Const CNT_ExInsert As String = "No se pudo guardar la configuración general: {0}"
        Protected Const CNT_ExUpdate As String = "No se pudo actualizar la configuración general: {0}"

        Public Property ConnectionString As String = LORVAVEX.EVRERA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>
        ''' The configuration stored in the book, Nothing when the book or its document is missing.
        ''' </summary>
        Public Function GetEntityObject() As CLS_GeneralConfigInfo
            Dim TableName As String = Functions.GetHeaderTableName(m_BookName, ConnectionString)
            If String.IsNullOrEmpty(TableName) Then Return Nothing
            Dim Table As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}] ORDER BY [{1}]", TableName, CNT_ID), ConnectionString)
            If Table Is Nothing OrElse Table.Rows.Count = 0 Then Return Nothing
            Dim Info As New CLS_GeneralConfigInfo
            RowMapping.FillSettings(Info, GetType(CLS_GeneralConfigInfo.FieldName), Table.Rows(0))
            Return Info
        End Function
    End Class
End Namespace
