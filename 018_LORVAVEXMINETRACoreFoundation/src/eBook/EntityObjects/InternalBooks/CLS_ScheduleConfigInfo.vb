' Holds one schedule configuration record as a property bag with no logic beyond field defaults
' and ToString. The nested DatabaseFieldName class pairs each property with a database field name,
' kept as string constants.
Namespace eBook.EntityObjects.InternalBooks

    ''' <summary>Representa la configuracion por defecto del id de la agenda</summary>
    Public Class CLS_ScheduleConfigInfo
#Region " Propertie Members: Block "             
        ''' <remarks>Indica el id de la configuracion de la agenda.</remarks>
        <ComponentModel.DesignOnly(False), _
         ComponentModel.Bindable(False), _
         ComponentModel.Description("Indica el id de la configuracion de la agenda."), _
         ComponentModel.DisplayName("Id"), _
         ComponentModel.Category("Datos"), _
         ComponentModel.Browsable(True), _
         ComponentModel.ReadOnly(False)> _
        Public Property Id As Integer

        ''' <summary>
        ''' Code, Name, Description and ViewName start as an empty string, so a new instance never
        ''' returns Nothing from them.
        ''' </summary>
        Public Property Code As String = String.Empty

        Public Property Name As String = String.Empty

        Public Property Description As String = String.Empty

        Public Property BookId As Integer

        ''' <summary>
        ''' The numbered Help, Report and MailTemplate ids are plain Integers, so each reads 0 until
        ''' it is assigned.
        ''' </summary>
        Public Property Help1Id As Integer

        Public Property Help2Id As Integer

        Public Property Help3Id As Integer

        Public Property IsPublic As Boolean

        Public Property ViewName As String = String.Empty

        Public Property SeguimientoAlTerminar As Boolean

        Public Property Notificar As Boolean

        ''' <summary>
        ''' The three Help2 filter strings and EsAvanzada have no initializer and stay Nothing until
        ''' set, unlike the other string properties above.
        ''' </summary>
        Public Property CampoFiltroHelp2 As String

        Public Property ValorFiltroHelp2 As String

        Public Property FiltroCadenaHelp2 As String

        Public Property ReportId1 As Integer

        Public Property ReportId2 As Integer

        Public Property ReportId3 As Integer

        Public Property MailTemplateId1 As Integer

        Public Property MailTemplateId2 As Integer

        Public Property MailTemplateId3 As Integer

        Public Property EsAvanzada As String

#End Region

        ''' <summary>
        ''' Because Name defaults to an empty string, a freshly created instance displays as ""
        ''' rather than throwing or showing Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function

#Region " DatabaseFieldName Class "
        Public Class DatabaseFieldName
#Region " Propertie Members: Block "                                
            ''' <summary>
            ''' Id is the only constant whose field name differs from its property name ("NUM_DOC"
            ''' instead of "Id"). Every other constant repeats its property name exactly, so
            ''' renaming a property does not change its field name.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"

            Public Const Code As String = "Code"

            Public Const Name As String = "Name"

            Public Const Description As String = "Description"

            Public Const BookId As String = "BookId"

            Public Const Help1Id As String = "Help1Id"

            Public Const Help2Id As String = "Help2Id"

            Public Const Help3Id As String = "Help3Id"

            Public Const IsPublic As String = "IsPublic"

            Public Const ViewName As String = "ViewName"

            Public Const SeguimientoAlTerminar As String = "SeguimientoAlTerminar"

            Public Const Notificar As String = "Notificar"

            Public Const CampoFiltroHelp2 As String = "CampoFiltroHelp2"

            Public Const ValorFiltroHelp2 As String = "ValorFiltroHelp2"

            Public Const FiltroCadenaHelp2 As String = "FiltroCadenaHelp2"

            Public Const ReportId1 As String = "ReportId1"

            Public Const ReportId2 As String = "ReportId2"

            Public Const ReportId3 As String = "ReportId3"

            Public Const MailTemplateId1 As String = "MailTemplateId1"

            Public Const MailTemplateId2 As String = "MailTemplateId2"

            Public Const MailTemplateId3 As String = "MailTemplateId3"

            Public Const EsAvanzada As String = "EsAvanzada"
#End Region

        End Class
#End Region

    End Class


End Namespace
