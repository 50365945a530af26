' Saves the general Facturak configuration record. Insert and Update turn a CLS_GeneralConfigInfo
' into a list of CLS_FieldValues entries, each a column name from a CNT_ constant, a string value
' and sometimes a field type. They pass that list to the eBook InsertinBook or UpdateinBook
' routine. Both methods build the same entries in the same order; Update also adds CNT_ID and
' passes the Id to say which row to change. Every failure, including a missing argument, is
' printed to the console and rethrown as a new Exception with a formatted message.
' ResetSerialFacturak works on its own: it rewrites one encrypted column through SqlHelper on a
' separate connection string.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL

Namespace DataLayer
    ''' <summary>
    ''' Derived from CoreFoundation.eBook.DataLayer.Facturak.CLS_GeneralConfigDAL to add Methods
    ''' </summary>
    Public Class CLS_GeneralConfigDAO
        Inherits CoreFoundation.eBook.DataLayer.Facturak.CLS_GeneralConfigDAL

#Region "Variables"
        Public Const m_BookNamePrefix As String = "eFact_GralConfig"
#End Region

#Region "CONFIGURACION GENERAL"
        ''' <summary>
        ''' Builds one field entry per configuration property and inserts them as a new row of
        ''' m_BookName on ConnectionString, returning whatever InsertinBook returns. Boolean
        ''' properties go through IIf and CType, so MostrarFhaGenerarCFD = True becomes the string
        ''' "1" tagged Entero. Tri-state properties are converted with CType and tagged
        ''' Tres_Estados. Most text properties use the two-argument constructor with no explicit
        ''' type. A Nothing argument raises an exception inside the Try, so the caller sees it
        ''' reformatted with CNT_ExInsert.
        ''' </summary>
        Public Function Insert(ByVal GeneralConfiguracionInfo As CLS_GeneralConfigInfo) As Integer
            ' Only the InsertinBook result is ever assigned here; on any exception the method
            ' throws instead of returning, so a returned 0 comes from InsertinBook itself.
            Dim res As Integer
            Try
                If Not GeneralConfiguracionInfo Is Nothing Then
                    ' Update builds its own copy of this list in the same column order. A new
                    ' column has to be added to both lists, or the two methods will write
                    ' different sets of fields.
                    Dim fieldsvalues As New List(Of CLS_FieldValues)
                    With GeneralConfiguracionInfo
                        ' CFDVersion, like the other numeric properties, is turned into its string
                        ' form and marked Entero so the value is treated as a number rather than
                        ' text.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CFDVERSION, CType(.CFDVersion, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_MOSTRAR_FHR_CFD, CType(IIf(.MostrarFhaGenerarCFD, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_AGENCIAS_MODOAUTO, CType(IIf(.ModoAgenciasAuto, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PSECFDI, CType(.PSECFDI, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CFDIENPRODUCCION, CType(IIf(.CFDIEnProduccion, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        ' UserName and the other plain text properties are passed as they are,
                        ' without a field type, so CLS_FieldValues applies its own default for
                        ' them.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_USERNAME, .UserName))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PASSWORD, .Password))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTEDDIRECTORY, .ImportedDirectory))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTINPUTDIRECTORY, .ImportInputDirectory))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_OLDDAYSALLOWEDFORIMPORT, CType(.OldDaysAllowedForImport, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_ALLOWIMPORTUNAUTHORIZED, CType(IIf(.AllowImportUnauthorized, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTCFDIDENTITY, CType(IIf(.ImportCFDIdentity, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SENDCFDI2MINETRA, CType(IIf(.SendCFDIToMinetra, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        ' ImportProcessPrefacturas is compared with zero, so any nonzero value is
                        ' stored as "1". For example 2 is written as "1", whereas Update writes
                        ' the number unchanged.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTPROCESSPREFACTURAS, CType(IIf(.ImportProcessPrefacturas <> 0, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VALIDATEFORWEBSERVICE, CType(IIf(.ValidateforWebService, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_NODECIMALESCFD, CType(.NoDecimalesCFD, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        ' The regime entry is added only when the machine clock's year passes this
                        ' check. When it fails, the column is missing from the list and
                        ' InsertinBook gets no value for it.
                        If Now.Year >= 2012 Then
                            fieldsvalues.Add(New CLS_FieldValues(CNT_REGIMENFISCAL, .RegimenFiscal))
                        End If
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VALIDATEXMLFORWEBSERVICE, CType(IIf(.ValidateXMLforWebService, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CXCCONTABILIZAAUTOMATICA, CType(IIf(.CxCContabilizaAutomatica, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_HIDEEXCHANGERATEXML, CType(IIf(.HideExchangeRateXML, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IDINTEGRADOR, .IdIntegrador))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KONESH_TOKEN, .Konesh_token))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KONESH_CUENTA, .Konesh_cuenta))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KONESH_USUARIO, .Konesh_usuario))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KONESH_PASSWORD, .Konesh_password))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IDVISTAFACTURASFIJAS, CType(.IdVistaFacturasFijas, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IDGUARDATAPROJECT, CType(.IdGuardataProject, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IS_AUTOMATICSENDING2GUARDATA, CType(IIf(.IsAutomaticSending2Guardata, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IS_DIGITALIZADOR_FACTURAK, CType(IIf(.IsDigitalizadorFacturak, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IS_DIGITALIZADOR_VALIDANET, CType(IIf(.IsDigitalizadorValidaNET, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTPROCESSSORTBY, CType(.ImportProcessSortBy, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SavePDFInDB, CType(IIf(.SavePDFInDB, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_FieldsOperation, .FieldsOperation))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IsPDFRequired, CType(IIf(.IsPDFRequired, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_FormatOutputName, .FormatOutputName))
                        ' Tres_Estados entries carry the property's own string form from CType
                        ' rather than a 0/1 mapping, so that conversion decides the stored text.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IsAutoSendAcuse, CType(.IsAutoSendAcuse, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IsSend2ClientGeneration, CType(.SeEnviaAlGenerar, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PrintGeneration, CType(.SeImprimeAlGenerar, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CIERREDIARIOACTIVO, CType(.CierreDiarioActivo, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PROJECTHISTORY, CType(.IdProjectHistorial, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KeepNameAfterImport, CType(.ConservaNombreOriginal, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SendMail2CC, CType(.SeEnviaCC, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VSInternaXML, .ValInterna))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VALIDARSOLOENSAT, CType(.ValidarSoloEnSAT, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        ' IdSINFProject is turned into a string but passed without a field type,
                        ' unlike the other id properties, which are tagged Entero.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IDSINFPROJECT, CType(.IdSINFProject, String)))
                        ' CuentaPagoDefault is the only text value here with Cadena given
                        ' explicitly.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CUENTA_PAGO_DEFAULT, .CuentaPagoDefault, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VSLISTAS, .ValListas))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_FeedBackProcess, CType(.FeedBackProcess, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SERIE_NC_DE_ANTICIPOS, .SerieNCAnticipo))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_APPENDTAXALWAYS, CType(.AppendTaxAlways, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SAVEGENERICPDF, CType(IIf(.GenericPDF, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        ' SeriePAGDefault is passed without CType but tagged Entero; Update sends
                        ' the same property with no field type.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SERIEPAGDEFAULT, .SeriePAGDefault, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_TIPO_PAGO_CLIENTES, CType(.TipoPagoClientes, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CORREOS_PAGO, .CorreosPago))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PSECFDI_CONSULTAS, CType(.PSECFDIconsultas, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                    End With
                    ' Nothing fills the third argument and ConnectionString names the target
                    ' connection; the returned value is handed back to the caller unchanged.
                    Dim mResult = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookName, fieldsvalues, Nothing, ConnectionString)
                    res = mResult
                Else
                    ' Because this is thrown inside the Try, the Catch below wraps it, and the
                    ' caller gets the CNT_ExInsert text around this message.
                    Throw New Exception("Falta mandar el objeto a insertar")
                End If
            Catch ex As Exception
                ' The new exception keeps only the formatted message. The original type, stack
                ' trace and inner exception are not attached, so a missing argument and a database
                ' error can be told apart only by their text.
                Dim msg As String = String.Format(CNT_ExInsert, ex.Message)
                ' Printed before rethrowing, so the message reaches the console even if the caller
                ' swallows the exception.
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            ' Reached only when the Try finishes without an exception.
            Return res
        End Function

        ''' <summary>
        ''' Builds the same entries as Insert, with CNT_ID first, and asks UpdateinBook to change
        ''' the row keyed by .Id. The caller must set Id on the object, because it is the only key
        ''' passed. Errors are printed and rewrapped the same way as in Insert, using CNT_ExUpdate.
        ''' </summary>
        Public Function Update(ByVal GeneralConfiguracionInfo As CLS_GeneralConfigInfo) As Integer
            Dim res As Integer
            Try
                If Not GeneralConfiguracionInfo Is Nothing Then
                    With GeneralConfiguracionInfo
                        ' The list is created inside the With block, so each call starts with an
                        ' empty list.
                        Dim fieldsvalues As New List(Of CLS_FieldValues)
                        ' Id is sent both as a field entry and as the last argument of
                        ' UpdateinBook.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_ID, CType(.Id, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CFDVERSION, CType(.CFDVersion, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_MOSTRAR_FHR_CFD, CType(IIf(.MostrarFhaGenerarCFD, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_AGENCIAS_MODOAUTO, CType(IIf(.ModoAgenciasAuto, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PSECFDI, CType(.PSECFDI, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CFDIENPRODUCCION, CType(IIf(.CFDIEnProduccion, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_USERNAME, .UserName))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PASSWORD, .Password))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTEDDIRECTORY, .ImportedDirectory))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTINPUTDIRECTORY, .ImportInputDirectory))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_OLDDAYSALLOWEDFORIMPORT, CType(.OldDaysAllowedForImport, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_ALLOWIMPORTUNAUTHORIZED, CType(IIf(.AllowImportUnauthorized, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTCFDIDENTITY, CType(IIf(.ImportCFDIdentity, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SENDCFDI2MINETRA, CType(IIf(.SendCFDIToMinetra, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        ' Here the raw number is written, so a value of 2 is stored as "2" instead
                        ' of being reduced to 1 as Insert does.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTPROCESSPREFACTURAS, CType(.ImportProcessPrefacturas, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VALIDATEFORWEBSERVICE, CType(IIf(.ValidateforWebService, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_NODECIMALESCFD, CType(.NoDecimalesCFD, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        ' The same clock-year gate as Insert; when it fails, no regime value is
                        ' sent in the update.
                        If Now.Year >= 2012 Then
                            fieldsvalues.Add(New CLS_FieldValues(CNT_REGIMENFISCAL, .RegimenFiscal))
                        End If
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VALIDATEXMLFORWEBSERVICE, CType(IIf(.ValidateXMLforWebService, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CXCCONTABILIZAAUTOMATICA, CType(IIf(.CxCContabilizaAutomatica, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_HIDEEXCHANGERATEXML, CType(IIf(.HideExchangeRateXML, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IDINTEGRADOR, .IdIntegrador))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KONESH_TOKEN, .Konesh_token))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KONESH_CUENTA, .Konesh_cuenta))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KONESH_USUARIO, .Konesh_usuario))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KONESH_PASSWORD, .Konesh_password))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IDVISTAFACTURASFIJAS, CType(.IdVistaFacturasFijas, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IDGUARDATAPROJECT, CType(.IdGuardataProject, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IS_AUTOMATICSENDING2GUARDATA, CType(IIf(.IsAutomaticSending2Guardata, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IS_DIGITALIZADOR_FACTURAK, CType(IIf(.IsDigitalizadorFacturak, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IS_DIGITALIZADOR_VALIDANET, CType(IIf(.IsDigitalizadorValidaNET, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IMPORTPROCESSSORTBY, CType(.ImportProcessSortBy, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SavePDFInDB, CType(IIf(.SavePDFInDB, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_FieldsOperation, .FieldsOperation))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IsPDFRequired, CType(IIf(.IsPDFRequired, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_FormatOutputName, .FormatOutputName))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IsAutoSendAcuse, CType(.IsAutoSendAcuse, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IsSend2ClientGeneration, CType(.SeEnviaAlGenerar, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PrintGeneration, CType(.SeImprimeAlGenerar, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CIERREDIARIOACTIVO, CType(.CierreDiarioActivo, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PROJECTHISTORY, CType(.IdProjectHistorial, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_KeepNameAfterImport, CType(.ConservaNombreOriginal, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SendMail2CC, CType(.SeEnviaCC, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VSInternaXML, .ValInterna))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VALIDARSOLOENSAT, CType(.ValidarSoloEnSAT, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_IDSINFPROJECT, CType(.IdSINFProject, String)))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CUENTA_PAGO_DEFAULT, .CuentaPagoDefault, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_VSLISTAS, .ValListas))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_FeedBackProcess, CType(.FeedBackProcess, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SERIE_NC_DE_ANTICIPOS, .SerieNCAnticipo))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_APPENDTAXALWAYS, CType(.AppendTaxAlways, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Tres_Estados))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SAVEGENERICPDF, CType(IIf(.GenericPDF, 1, 0), String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        ' Passed without a field type here, while Insert tags the same property
                        ' Entero.
                        fieldsvalues.Add(New CLS_FieldValues(CNT_SERIEPAGDEFAULT, .SeriePAGDefault))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_TIPO_PAGO_CLIENTES, CType(.TipoPagoClientes, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_CORREOS_PAGO, .CorreosPago))
                        fieldsvalues.Add(New CLS_FieldValues(CNT_PSECFDI_CONSULTAS, CType(.PSECFDIconsultas, String), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero))
                        ' Unlike Insert, no connection string is passed: Nothing fills the third
                        ' argument and the Id is the fourth.
                        Dim result = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookName, fieldsvalues, Nothing, GeneralConfiguracionInfo.Id)
                        res = result
                    End With
                Else
                    Throw New Exception("Falta mandar el objeto a actualizar")
                End If
            Catch ex As Exception
                ' Same wrapping as Insert: only the formatted CNT_ExUpdate message survives, after
                ' it is written to the console.
                Dim msg As String = String.Format(CNT_ExUpdate, ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            ' Returns the UpdateinBook result; the exception path never gets here.
            Return res
        End Function

        ''' <summary>
        ''' Overwrites the column named by Consts.GetRootName in the table
        ''' Libro.CLS_CONFIG.m_BookName with an encrypted date thirty days ahead. The statement has
        ''' no WHERE clause, so every row of that table gets the same value. It reads no instance
        ''' state and runs on CONFIG.CONN_STRING_BOOK rather than ConnectionString. It catches no
        ''' exceptions and returns nothing.
        ''' </summary>
        Public Sub ResetSerialFacturak()
            Dim ssql As String

            ' Fill-in order: {0} is the table and {1} the column, both in square brackets, and {2}
            ' is the value inside single quotes as a string literal. Traced: on day D,
            ' Now.AddDays(30) gives D plus 30 days, Format renders that with Consts.fmedmy, and
            ' CLS_Encryption.Encrypt turns the text into the string that gets stored.
            ssql = "UPDATE [{0}] SET [{1}] = '{2}'"
            'Reseteo de Claves 
            DataAccess.SqlHelper.ExecuteNonQuery(String.Format(ssql, Libro.CLS_CONFIG.m_BookName, Consts.GetRootName, EVRERA.BusinessLayer.CLS_Encryption.Encrypt(Format(Now.AddDays(30), Consts.fmedmy))), CONFIG.CONN_STRING_BOOK)
        End Sub

#End Region


    End Class
End Namespace
