Namespace eBOOK.EntityObjects.InternalBooks
''' <summary>
''' Propiedades de la clase CLS_Risks
''' </summary>
''' <remarks>Fecha de creacion 07/12/2023.</remarks>
Public Class CLS_Risks_Info
#Region "Campos"
    Public Property Id As Integer
    ''' <summary>
    ''' Campo que identifica al riesgo
    ''' </summary>
    Public Property Key As String
    Public Property Name As String
    Public Property Description As String

#Disable Warning IDE1006 ' Estilos de nombres
    ''' <summary>
    ''' NONE is -1, so an unset RiskLevel holds 0, which is LOW and not NONE. Set NONE
    ''' explicitly when no level applies. The Description attributes carry the text shown for
    ''' each level.
    ''' </summary>
    Public Enum eRiskLevel As Integer

        <ComponentModel.Description("Ninguno")>
        NONE = -1
        <ComponentModel.Description("Bajo")>
        LOW = 0
        <ComponentModel.Description("Medio")>
        MEDIUM = 1
        <ComponentModel.Description("Alto")>
        HIGH = 2
        <ComponentModel.Description("Crítico")>
        CRITICAL = 3
        Low_Risk = LOW
        Medium_Risk = MEDIUM
        High_Risk = HIGH
        Critical_Risk = CRITICAL
    End Enum
#Enable Warning IDE1006 ' Estilos de nombres

    Public Property RiskLevel As eRiskLevel
    Public Property ModuleName As String
    Public Property Category As Integer
    Public Property IdProcess As Integer
    ''' <summary>
    ''' Codificación de la regla de alerta del sistema con la que se identifica el proceso que lo ejecuta
    ''' </summary>
    Public Property AlertRule As Integer
    ''' <summary>
    ''' Identifica el path al que se debe ir si se quiere mostrar la solicitud
    ''' </summary>
    Public Property Url As String
    ''' <summary>
    ''' Identifica si este riesgo ya fue notificado
    ''' </summary>
    Public Property Notify As Boolean
#End Region

#Region "Relaciones"
    ''' <summary>
    ''' Permits has no initializer and no entry in FieldName, so it stays Nothing until it is
    ''' filled by code outside this class.
    ''' </summary>
    Public Property Permits As List(Of CLS_RisksPermits_Info)
#End Region

    Public Class FieldName
        ''' <summary>
        ''' Id is stored in column NUM_DOC, not in a column named Id.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Key As String = "Key"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
        Public Const RiskLevel As String = "RiskLevel"
        Public Const ModuleName As String = "ModuleName"
        Public Const Category As String = "Category"
        Public Const IdProcess As String = "IdProcess"
        Public Const AlertRule As String = "AlertRule"
        Public Const Url As String = "Url"
        Public Const Notify As String = "Notify"

    End Class
End Class
End Namespace
