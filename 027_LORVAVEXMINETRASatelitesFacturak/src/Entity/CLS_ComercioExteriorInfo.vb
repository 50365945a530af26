' Carries one foreign-trade complement: scalar header values, the Emisor, Propietario, Receptor
' and Destinatario parties, the list of Mercancias, and three Operacion ids. Every property starts
' with a default, so a new instance has no Nothing party objects or list, and only
' CertificadoOrigen and Subdivision can be Nothing. FieldNames and Fields map the scalar
' properties to columns, with Id mapped to NUM_DOC. The parties and goods have no column entry and
' are handled apart from these names.
Namespace Entity

    Public Class CLS_ComercioExteriorInfo
        Public Sub New()

        End Sub

        Public Property Id As Integer = 0
        ''' <summary>
        ''' Version defaults to the text 1.1 when a caller never sets it.
        ''' </summary>
        Public Property Version As String = "1.1"
        Public Property MotivoTraslado As String = String.Empty
        Public Property TipoOperacion As String = String.Empty
        Public Property ClaveDePedimento As String = String.Empty
        ''' <summary>
        ''' This is nullable so that an unset value stays distinct from 0.
        ''' </summary>
        Public Property CertificadoOrigen As Integer? = Nothing
        Public Property NumCertificadoOrigen As String = String.Empty
        Public Property NumeroExportadorConfiable As String = String.Empty
        Public Property Incoterm As String = String.Empty
        Public Property Subdivision As Integer? = Nothing
        Public Property Observaciones As String = String.Empty
        ''' <summary>
        ''' Assigning Nothing to a Decimal gives its default, so TipoCambioUSD and TotalUSD start at
        ''' 0 rather than at a missing value, and code cannot tell an unset amount from a real zero.
        ''' </summary>
        Public Property TipoCambioUSD As Decimal = Nothing
        Public Property TotalUSD As Decimal = Nothing

        ''' <summary>
        ''' Each As New initializer builds a separate object for each instance, so two instances
        ''' never share party objects or a goods list, and callers can fill them without creating
        ''' them first.
        ''' </summary>
        Public Property Emisor As New EntityObjects.Complementos.CLS_Emisor
        Public Property Propietario As New EntityObjects.Complementos.CLS_Propietario
        Public Property Receptor As New EntityObjects.Complementos.CLS_Receptor
        Public Property Destinatario As New CLS_Destinatario
        Public Property Mercancias As New List(Of EntityObjects.Complementos.CLS_Mercancia)

        ''' <summary>
        ''' These three ids default to 0 and are listed in both name sets, unlike the party objects
        ''' above.
        ''' </summary>
        Public Property OperacionId As Integer = 0
        Public Property OperacionBookId As Integer = 0
        Public Property OperacionGenericId As Integer = 0
        Public Class FieldNames
            Public Overridable ReadOnly Property Id As String = "NUM_DOC"
            Public Overridable ReadOnly Property Version As String = "Version"
            Public Overridable ReadOnly Property MotivoTraslado As String = "MotivoTraslado"
            Public Overridable ReadOnly Property TipoOperacion As String = "TipoOperacion"
            Public Overridable ReadOnly Property ClaveDePedimento As String = "ClaveDePedimento"
            Public Overridable ReadOnly Property CertificadoOrigen As String = "CertificadoOrigen"
            Public Overridable ReadOnly Property NumCertificadoOrigen As String = "NumCertificadoOrigen"
            Public Overridable ReadOnly Property NumeroExportadorConfiable As String = "NumeroExportadorConfiable"
            Public Overridable ReadOnly Property Incoterm As String = "Incoterm"
            Public Overridable ReadOnly Property Subdivision As String = "Subdivision"
            Public Overridable ReadOnly Property Observaciones As String = "Observaciones"
            Public Overridable ReadOnly Property TipoCambioUSD As String = "TipoCambioUSD"
            Public Overridable ReadOnly Property TotalUSD As String = "TotalUSD"

            Public Overridable ReadOnly Property OperacionId As String = "OperacionId"
            Public Overridable ReadOnly Property OperacionBookId As String = "OperacionBookId"
            Public Overridable ReadOnly Property OperacionGenericId As String = "OperacionGenericId"

        End Class

        ''' <summary>
        ''' These are the same strings as FieldNames but as constants; this class spells the key ID,
        ''' not Id.
        ''' </summary>
        Public Class Fields
            Public Const ID As String = "NUM_DOC"
            Public Const Version As String = "Version"
            Public Const MotivoTraslado As String = "MotivoTraslado"
            Public Const TipoOperacion As String = "TipoOperacion"
            Public Const ClaveDePedimento As String = "ClaveDePedimento"
            Public Const CertificadoOrigen As String = "CertificadoOrigen"
            Public Const NumCertificadoOrigen As String = "NumCertificadoOrigen"
            Public Const NumeroExportadorConfiable As String = "NumeroExportadorConfiable"
            Public Const Incoterm As String = "Incoterm"
            Public Const Subdivision As String = "Subdivision"
            Public Const Observaciones As String = "Observaciones"
            Public Const TipoCambioUSD As String = "TipoCambioUSD"
            Public Const TotalUSD As String = "TotalUSD"

            Public Const OperacionId As String = "OperacionId"
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionGenericId As String = "OperacionGenericId"
        End Class

    End Class

End Namespace
