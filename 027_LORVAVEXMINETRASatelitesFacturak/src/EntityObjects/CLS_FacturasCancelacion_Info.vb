' Holds one invoice cancellation record as plain properties, with an optional list of detail rows
' and a matching set of string constants, one per field. No member has logic: other code sets and
' reads the values. The nested FieldNames class follows the same layout as the properties,
' including a Details subclass that matches DetailsInfo, so each field has a fixed string key.
Imports LORVAVEX.MINETRA.Facturak

Namespace EntityObjects
Public Class CLS_FacturasCancelacion_Info
    ''' <summary>
    ''' The values are set explicitly, with Cancelacion at -1, so the zero default of an unassigned
    ''' field of this type is RespuestaPendienteDeCliente, not Cancelacion.
    ''' </summary>
    Public Enum eTipoCancelacion
        Cancelacion = -1
        RespuestaPendienteDeCliente = 0
        RespuestaPendienteAProveedor = 1
    End Enum
    Public Property Id As Integer
    ''' <summary>
    ''' A new instance reports RespuestaPendienteDeCliente here until Tipo is assigned, because zero
    ''' is the default value of an enum field.
    ''' </summary>
    Public Property Tipo As eTipoCancelacion
    Public Property RFCEmisor As String
    Public Property RFCReceptor As String
    Public Property EmailEmisor As String
    Public Property EmailReceptor As String
    Public Property UUID As String
    Public Property FolioSerie As String
    Public Property FolioNumber As String
    Public Property TipoComprobante As String
    ''' <summary>
    ''' Each Date property holds Date.MinValue until it is assigned.
    ''' </summary>
    Public Property FechaEmision As Date
    Public Property Total As Double
    ''' <summary>
    ''' This uses the enum declared on CLS_ComprobanteInfo, so its possible values come from that
    ''' type.
    ''' </summary>
    Public Property EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion
    Public Property FechaCancelacion As Date
    Public Property FechaSolicitud As Date
    Public Property ComprobanteBookId As Integer
    Public Property ComprobanteId As Integer
    Public Property OperacionBookId As Integer
    Public Property OperacionId As Integer
    Public Property EmisorRazonSocial As String
    Public Property ReceptorRazonSocial As String
    Public Property MotivoCancelacion As String
    ''' <summary>
    ''' This is Nothing on a new instance, so a list must be assigned before any rows are added.
    ''' </summary>
    Public Property Details As List(Of DetailsInfo)
    Public Property UsuarioEstatus As String
    Public Property Estatus As String
    Class DetailsInfo
        Public Property Id As Integer
        Public Property FechaConsulta_ As Date
        Public Property Usuario_ As String
        Public Property FolioNumber_ As String
        Public Property FolioSerie_ As String
        Public Property UUID_ As String
        Public Property PSECFDI_ As Integer

    End Class
    Class FieldNames
        ''' <summary>
        ''' Every key in this class equals its property's name except this one, which is NUM_DOC.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Tipo As String = "Tipo"
        Public Const RFCEmisor As String = "RFCEmisor"
        Public Const RFCReceptor As String = "RFCReceptor"
        Public Const EmailEmisor As String = "EmailEmisor"
        Public Const EmailReceptor As String = "EmailReceptor"
        Public Const UUID As String = "UUID"
        Public Const FolioSerie As String = "FolioSerie"
        Public Const FolioNumber As String = "FolioNumber"
        Public Const TipoComprobante As String = "TipoComprobante"
        Public Const FechaEmision As String = "FechaEmision"
        Public Const Total As String = "Total"
        Public Const EstatusCancelacion As String = "EstatusCancelacion"
        Public Const FechaCancelacion As String = "FechaCancelacion"
        Public Const FechaSolicitud As String = "FechaSolicitud"
        Public Const ComprobanteBookId As String = "ComprobanteBookId"
        Public Const ComprobanteId As String = "ComprobanteId"
        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionId As String = "OperacionId"
        Public Const EmisorRazonSocial As String = "EmisorRazonSocial"
        Public Const ReceptorRazonSocial As String = "ReceptorRazonSocial"
        Public Const MotivoCancelacion As String = "MotivoCancelacion"
        Public Const Estatus As String = "Estatus"
        Public Const UsuarioEstatus As String = "UsuarioEstatus"
        Class Details
            ''' <summary>
            ''' Unlike the other detail keys, this key is not the property's name.
            ''' </summary>
            Public Const Id As String = "idDet"
            Public Const FechaConsulta_ As String = "FechaConsulta_"
            Public Const Usuario_ As String = "Usuario_"
            Public Const FolioNumber_ As String = "FolioNumber_"
            Public Const FolioSerie_ As String = "FolioSerie_"
            Public Const UUID_ As String = "UUID_"
            Public Const PSECFDI_ As String = "PSECFDI_"
        End Class
    End Class
End Class
End Namespace
