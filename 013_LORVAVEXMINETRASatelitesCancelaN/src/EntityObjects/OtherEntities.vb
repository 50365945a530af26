' Defines two plain data holders, one for a web service configuration entry and one for an invoice
' record considered for cancellation. Each holder carries a nested FieldName class whose string
' constants give the source column name for every property. The constants match the property names
' except Id, which maps to "NUM_DOC", so code that looks up columns through FieldName.Id reads
' NUM_DOC.
Option Infer On

Imports System.Xml.Serialization

Namespace EntityObjects

    Public Class CLS_WebServiceConfig_Info

#Region "Properties"

        Public Property Id As Integer 'NUM_DOC
        Public Property Clave As String
        Public Property URL As String
        Public Property XMLNS As String

        ''' <summary>
        ''' These constants are separate literals, not derived from the property names, so renaming
        ''' a property leaves its constant unchanged and the two must be kept in step by hand.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const URL As String = "URL"
            Public Const XMLNS As String = "XMLNS"
        End Class

#End Region 'Properties

    End Class

    Public Class CLS_ComprobantesACancelar_Info

#Region "Properties"

        Public Property Id As Integer 'NUM_DOC
        Public Property FechaEmision As Date
        Public Property FechaTimbrado As Date
        Public Property Serie As String
        Public Property Folio As String
        Public Property RFCEmisor As String
        Public Property RFCReceptor As String
        Public Property UUID As String
        ''' <summary>
        ''' Total is a Double, so amounts are held as binary floating point rather than as an exact
        ''' decimal.
        ''' </summary>
        Public Property Total As Double
        Public Property Cancelado As Boolean
        Public Property Estatus As String
        ''' <summary>
        ''' EsCancelable and EstatusCancelacion are strings, unlike the Boolean Cancelado, so they
        ''' hold whatever text the source supplies, without any conversion.
        ''' </summary>
        Public Property EsCancelable As String
        Public Property EstatusCancelacion As String
        Public Property Acuse As String
        Public Property Observaciones As String

        Public Class FieldName
            ''' <summary>
            ''' Id is the one property whose column name differs from its property name.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const FechaEmision As String = "FechaEmision"
            Public Const FechaTimbrado As String = "FechaTimbrado"
            Public Const Serie As String = "Serie"
            Public Const Folio As String = "Folio"
            Public Const RFCEmisor As String = "RFCEmisor"
            Public Const RFCReceptor As String = "RFCReceptor"
            Public Const UUID As String = "UUID"
            Public Const Total As String = "Total"
            Public Const Cancelado As String = "Cancelado"
            Public Const Estatus As String = "Estatus"
            Public Const EsCancelable As String = "EsCancelable"
            Public Const EstatusCancelacion As String = "EstatusCancelacion"
            Public Const Acuse As String = "Acuse"
            Public Const Observaciones As String = "Observaciones"
        End Class

#End Region 'Properties

    End Class

End Namespace
