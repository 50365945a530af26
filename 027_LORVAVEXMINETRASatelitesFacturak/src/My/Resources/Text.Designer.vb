Namespace My.Resources
    ''' <summary>
    ''' The Text resources the code reads; texts the first commit lacks are their own key names.
    ''' </summary>
    Friend NotInheritable Class Text
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Text", GetType(Text).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property ANIO_NO_MATCH() As String
            Get
                Return ResourceManager.GetString("ANIO_NO_MATCH", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property APPLICATION_FOLDER() As String
            Get
                Return ResourceManager.GetString("APPLICATION_FOLDER", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property BOOK_NOT_EXISTS() As String
            Get
                Return ResourceManager.GetString("BOOK_NOT_EXISTS", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property COMPLEMEMENTARY_FOLDER() As String
            Get
                Return ResourceManager.GetString("COMPLEMEMENTARY_FOLDER", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property CONFIRM() As String
            Get
                Return ResourceManager.GetString("CONFIRM", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property CREATED_BOOK_MESSAGE() As String
            Get
                Return ResourceManager.GetString("CREATED_BOOK_MESSAGE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property CSS_STYLE() As String
            Get
                Return ResourceManager.GetString("CSS_STYLE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DEFAULT_USER_EMAIL() As String
            Get
                Return ResourceManager.GetString("DEFAULT_USER_EMAIL", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_ANIO() As String
            Get
                Return ResourceManager.GetString("DETAIL_ANIO", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_FECHA() As String
            Get
                Return ResourceManager.GetString("DETAIL_FECHA", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_FIRST_FOLIO() As String
            Get
                Return ResourceManager.GetString("DETAIL_FIRST_FOLIO", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_FOLIO_INICIAL() As String
            Get
                Return ResourceManager.GetString("DETAIL_FOLIO_INICIAL", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_FOLIO_SIGUIENTE() As String
            Get
                Return ResourceManager.GetString("DETAIL_FOLIO_SIGUIENTE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_NUMERO_APROBACION() As String
            Get
                Return ResourceManager.GetString("DETAIL_NUMERO_APROBACION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_NUMERO_APROBACION_LONG() As String
            Get
                Return ResourceManager.GetString("DETAIL_NUMERO_APROBACION_LONG", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_SERIE() As String
            Get
                Return ResourceManager.GetString("DETAIL_SERIE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DETAIL_SERIE_RETENCION() As String
            Get
                Return ResourceManager.GetString("DETAIL_SERIE_RETENCION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DOT_POINT() As String
            Get
                Return ResourceManager.GetString("DOT_POINT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property EBOOK_BOOK_TABLE_CODE() As String
            Get
                Return ResourceManager.GetString("EBOOK_BOOK_TABLE_CODE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property EBOOK_DATE_TYPE() As String
            Get
                Return ResourceManager.GetString("EBOOK_DATE_TYPE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property EBOOK_FOLIOS_NOTIFICATION_DATE() As String
            Get
                Return ResourceManager.GetString("EBOOK_FOLIOS_NOTIFICATION_DATE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property EBOOK_GENERAL_SECTION() As String
            Get
                Return ResourceManager.GetString("EBOOK_GENERAL_SECTION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property EBOOK_INTERNAL_BOOK_NAME() As String
            Get
                Return ResourceManager.GetString("EBOOK_INTERNAL_BOOK_NAME", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property EM_SUPPORT() As String
            Get
                Return ResourceManager.GetString("EM_SUPPORT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ERROR_DATABASE_SAT_CREATION() As String
            Get
                Return ResourceManager.GetString("ERROR_DATABASE_SAT_CREATION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ERROR_DATABASE_SAT_CREATION_DOWNLOAD() As String
            Get
                Return ResourceManager.GetString("ERROR_DATABASE_SAT_CREATION_DOWNLOAD", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ERROR_EMAIL_NOTIFICATION() As String
            Get
                Return ResourceManager.GetString("ERROR_EMAIL_NOTIFICATION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ERROR_LICENCIA() As String
            Get
                Return ResourceManager.GetString("ERROR_LICENCIA", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ERROR_LICENCIA_MESSAGE() As String
            Get
                Return ResourceManager.GetString("ERROR_LICENCIA_MESSAGE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ERROR_SERIE_APPROVAL_STRU() As String
            Get
                Return ResourceManager.GetString("ERROR_SERIE_APPROVAL_STRU", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property FOLIOS_BY_SERIE_SELECT_STRING() As String
            Get
                Return ResourceManager.GetString("FOLIOS_BY_SERIE_SELECT_STRING", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property FOLIOS_DATA_NO_FOUND() As String
            Get
                Return ResourceManager.GetString("FOLIOS_DATA_NO_FOUND", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property FOLIOS_DB_DESTINATION_FILE() As String
            Get
                Return ResourceManager.GetString("FOLIOS_DB_DESTINATION_FILE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property FOLIOS_DB_ORIGIN_FILE() As String
            Get
                Return ResourceManager.GetString("FOLIOS_DB_ORIGIN_FILE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property FOLIOS_MISMATCH() As String
            Get
                Return ResourceManager.GetString("FOLIOS_MISMATCH", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property FOLIOS_NO_EXISTS() As String
            Get
                Return ResourceManager.GetString("FOLIOS_NO_EXISTS", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property HELP_NAME_FOLIOS_SERIES() As String
            Get
                Return ResourceManager.GetString("HELP_NAME_FOLIOS_SERIES", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property HELP_NAME_SERIES_RETENCIONES() As String
            Get
                Return ResourceManager.GetString("HELP_NAME_SERIES_RETENCIONES", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property HTML_FOLIOS_CONSUMIDOS() As String
            Get
                Return ResourceManager.GetString("HTML_FOLIOS_CONSUMIDOS", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property HTML_REQUEST_FOLIOS_BEGIN() As String
            Get
                Return ResourceManager.GetString("HTML_REQUEST_FOLIOS_BEGIN", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property HTML_REQUEST_FOLIOS_COMPANY() As String
            Get
                Return ResourceManager.GetString("HTML_REQUEST_FOLIOS_COMPANY", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property HTML_REQUEST_FOLIOS_DATA() As String
            Get
                Return ResourceManager.GetString("HTML_REQUEST_FOLIOS_DATA", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property MAIL_NOTIFICACION_FOLIOS() As String
            Get
                Return ResourceManager.GetString("MAIL_NOTIFICACION_FOLIOS", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property MDL_RETENCION() As String
            Get
                Return ResourceManager.GetString("MDL_RETENCION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PROJECT_ERROR_MESSAGE_FORMAT() As String
            Get
                Return ResourceManager.GetString("PROJECT_ERROR_MESSAGE_FORMAT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SERIE_APPROVATION_ALREADY_EXISTS() As String
            Get
                Return ResourceManager.GetString("SERIE_APPROVATION_ALREADY_EXISTS", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SERIE_APPROVATION_ERROR() As String
            Get
                Return ResourceManager.GetString("SERIE_APPROVATION_ERROR", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SERIE_NO_EXISTS() As String
            Get
                Return ResourceManager.GetString("SERIE_NO_EXISTS", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property STRING_EMPTY() As String
            Get
                Return ResourceManager.GetString("STRING_EMPTY", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SUBJECT_FOLIOS_CONSUMIDOS() As String
            Get
                Return ResourceManager.GetString("SUBJECT_FOLIOS_CONSUMIDOS", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SUBJECT_FOLIOS_REQUEST() As String
            Get
                Return ResourceManager.GetString("SUBJECT_FOLIOS_REQUEST", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SUBJECT_LISTA_EMPRESAS_NOTIFICACION() As String
            Get
                Return ResourceManager.GetString("SUBJECT_LISTA_EMPRESAS_NOTIFICACION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_APROBACION_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_APROBACION_DESCRIPTION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_DEFAULT_RETENCION() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_DEFAULT_RETENCION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_DOC_DATE() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_DOC_DATE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_DOC_KEY() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_DOC_KEY", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_DOC_RETENCION() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_DOC_RETENCION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_FACTOR() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_FACTOR", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_FOLIO_INITIAL() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_FOLIO_INITIAL", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_GENERA_ISH() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_GENERA_ISH", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_NEXT_FOLIO() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_NEXT_FOLIO", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_NOTAS_CREDITO() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_NOTAS_CREDITO", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_NOTAS_CREDITO_DOC() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_NOTAS_CREDITO_DOC", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_NOTAS_CREDITO_SHORT() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_NOTAS_CREDITO_SHORT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_PAGOS_CREDITO() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_PAGOS_CREDITO", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_PAGOS_CREDITO_DOC() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_PAGOS_CREDITO_DOC", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_PAGOS_CREDITO_SHORT() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_PAGOS_CREDITO_SHORT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_SERIAL_KEY() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_SERIAL_KEY", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_SERIE_RETENCION() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_SERIE_RETENCION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_TIPO_COMPROBANTE() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_TIPO_COMPROBANTE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_TIPO_COMPROBANTE_DOC() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_TIPO_COMPROBANTE_DOC", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TABLE_SERIE_TIPO_COMPROBANTE_SMALL() As String
            Get
                Return ResourceManager.GetString("TABLE_SERIE_TIPO_COMPROBANTE_SMALL", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TEMP_FILE_PATH() As String
            Get
                Return ResourceManager.GetString("TEMP_FILE_PATH", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TEMPLATE_FILTER_CONCAT() As String
            Get
                Return ResourceManager.GetString("TEMPLATE_FILTER_CONCAT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TEMPLATE_FILTER_RETENCIONES() As String
            Get
                Return ResourceManager.GetString("TEMPLATE_FILTER_RETENCIONES", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TEMPLATE_FILTER_SELECTION() As String
            Get
                Return ResourceManager.GetString("TEMPLATE_FILTER_SELECTION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TEMPLATE_FILTER_SERIES_CFDI() As String
            Get
                Return ResourceManager.GetString("TEMPLATE_FILTER_SERIES_CFDI", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TEMPLATE_FILTER_VARIABLE_NAME() As String
            Get
                Return ResourceManager.GetString("TEMPLATE_FILTER_VARIABLE_NAME", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_ANIOAPROBACION() As String
            Get
                Return ResourceManager.GetString("XML_ANIOAPROBACION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_EMISORRFC() As String
            Get
                Return ResourceManager.GetString("XML_EMISORRFC", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_ENDHEADER() As String
            Get
                Return ResourceManager.GetString("XML_ENDHEADER", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_HEADER() As String
            Get
                Return ResourceManager.GetString("XML_HEADER", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_LICENCIA() As String
            Get
                Return ResourceManager.GetString("XML_LICENCIA", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_MESSAGEKEYFORMAT() As String
            Get
                Return ResourceManager.GetString("XML_MESSAGEKEYFORMAT", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_NUMAPROBACION() As String
            Get
                Return ResourceManager.GetString("XML_NUMAPROBACION", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_NUMFOLIOFINAL() As String
            Get
                Return ResourceManager.GetString("XML_NUMFOLIOFINAL", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_NUMFOLIOINICIAL() As String
            Get
                Return ResourceManager.GetString("XML_NUMFOLIOINICIAL", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_PROYECTO() As String
            Get
                Return ResourceManager.GetString("XML_PROYECTO", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_SERIE() As String
            Get
                Return ResourceManager.GetString("XML_SERIE", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XML_VERSION() As String
            Get
                Return ResourceManager.GetString("XML_VERSION", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
