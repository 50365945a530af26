' Groups two lists, one of CLS_TrasladoTerceros items and one of CLS_RetencionTerceros items. Each
' list is created empty per instance so callers can add items directly, and the setters replace
' the list reference with the one given. FieldNames holds a single name string,
' "RetencionTraslado", that neither property here uses.
Imports System.Data.SqlClient

Namespace EntityObjects.Complementos

    Public Class CLS_ImpuestosTerceros

        Public Class FieldNames
            Public Const RetencionTraslado As String = "RetencionTraslado"

        End Class

        Private _Traslados As New List(Of CLS_TrasladoTerceros)
        Public Property Traslados As List(Of CLS_TrasladoTerceros)
            Get
                Return Me._Traslados
            End Get
            Set(ByVal value As List(Of CLS_TrasladoTerceros))
                _Traslados = value
            End Set
        End Property

        Private _Retenciones As New List(Of CLS_RetencionTerceros)
        Public Property Retenciones As List(Of CLS_RetencionTerceros)
            Get
                Return Me._Retenciones
            End Get
            Set(ByVal value As List(Of CLS_RetencionTerceros))
                _Retenciones = value
            End Set
        End Property

    End Class

End Namespace
