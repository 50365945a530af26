Namespace eBOOK.EntityObjects.InternalBooks
''' <summary>
''' Propiedades de la clase CLS_RisksNotifications
''' </summary>
''' <remarks>Fecha de creacion 24/02/2024.</remarks>
Public Class CLS_RisksNotifications_Info
#Region "Campos"
    Public Property Id As Integer
    ''' <summary>
    ''' Campo par enlazar el riesgo con las solicitudes
    ''' </summary>
    Public Property RiskKey As String
    ''' <summary>
    ''' Traido de la tabla de riesgos para mostrar el nombre como acaba de ser notificado, si cambia en la tabla de riesgos se necesita acualizar la fecha en riesgos y aca en el mismo instante para marcarlos para notificar
    ''' </summary>
    Public Property Name As String
    ''' <summary>
    ''' Traido de la tabla de riesgos para mostrar la descripcion como acaba de ser notificado, si cambia en la tabla de riesgos se necesita acualizar la fecha en riesgos y aca en el mismo instante para marcarlos para notificar
    ''' </summary>
    Public Property Description As String
    ''' <summary>
    ''' Traido de la tabla de riesgos para mostrar el nivel de riesgo como acaba de ser notificado, si cambia en la tabla de riesgos se nesecita acualizar la fecha en riesgos y aca en el mismo instante para marcarlos para notificar
    ''' </summary>
    Public Property RiskLevel As String
    Public Property ModuleName As String
    ''' <summary>
    ''' Category is a String here while CLS_Risks_Info.Category is an Integer. RiskLevel above
    ''' is also a String while the risk holds an eRiskLevel, so copying from a risk needs a
    ''' conversion to text.
    ''' </summary>
    Public Property Category As String
    ''' <summary>
    ''' ResolutionDate is not nullable and holds DateTime.MinValue until assigned, so test
    ''' Solved rather than the date to know whether a notification was resolved.
    ''' </summary>
    Public Property ResolutionDate As DateTime
    Public Property InitialsWhoSolved As String
    Public Property WhoSolved As String
    Public Property Solved As Boolean

    ''' <summary>
    ''' ViewedDate follows the same rule: it is DateTime.MinValue until set, and Viewed tells
    ''' whether the notification was seen.
    ''' </summary>
    Public Property ViewedDate As DateTime
    Public Property InitialsViewedBy As String
    Public Property ViewedBy As String
    Public Property Viewed As Boolean

    ''' <summary>
    ''' IdProcess and Url have no constant in FieldName below.
    ''' </summary>
    Public Property IdProcess As Integer
    ''' <summary>
    ''' Identifica el path al que se debe ir si se quiere mostrar la solicitud
    ''' </summary>
    Public Property Url As String
#End Region

#Region "Relaciones"

#End Region

    Public Class FieldName
        ''' <summary>
        ''' Id is stored in column NUM_DOC.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const RiskKey As String = "RiskKey"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
        Public Const RiskLevel As String = "RiskLevel"
        Public Const ModuleName As String = "ModuleName"
        Public Const Category As String = "Category"
        Public Const ResolutionDate As String = "ResolutionDate"
        Public Const WhoSolved As String = "WhoSolved"
        Public Const InitialsWhoSolved As String = "InitialsWhoSolved"
        Public Const Solved As String = "Solved"
        Public Const ViewedDate As String = "ViewedDate"
        Public Const Viewed As String = "Viewed"
        Public Const InitialsViewedBy As String = "InitialsViewedBy"
        Public Const ViewedBy As String = "ViewedBy"

    End Class
End Class
End Namespace
