Namespace eBOOK.EntityObjects.InternalBooks
''' <summary>
''' Propiedades de la clase CLS_RisksPermits
''' </summary>
''' <remarks>Fecha de creacion 24/02/2024.</remarks>
Public Class CLS_RisksPermits_Info
#Region "Campos"
    Public Property Id As Integer
    ''' <summary>
    ''' Campo para enlazar el permiso con el riesgo
    ''' </summary>
    Public Property RiskKey As String
    Public Property EntityCode As String

#Disable Warning IDE1006 ' Estilos de nombres
    ''' <summary>
    ''' NINGUNO is 0, so a permit whose PermitType was never set reads as NINGUNO rather than
    ''' USUARIO, PUESTO or GRUPO.
    ''' </summary>
    Public Enum ePermitType As Integer
        NINGUNO = 0
        USUARIO = 1
        PUESTO = 2
        GRUPO = 3

    End Enum
#Enable Warning IDE1006 ' Estilos de nombres

    Public Property PermitType As ePermitType
    Public Property EntityName As String
#End Region

#Region "Relaciones"
#End Region

    Public Class FieldName
        ''' <summary>
        ''' Id is stored in column NUM_DOC.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const RiskKey As String = "RiskKey"
        Public Const EntityCode As String = "EntityCode"
        Public Const PermitType As String = "PermitType"
        Public Const EntityName As String = "EntityName"

    End Class
End Class
End Namespace
