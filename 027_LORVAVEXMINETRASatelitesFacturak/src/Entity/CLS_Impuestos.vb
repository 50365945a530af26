' Groups the tax data of one operation: the retained and transferred totals, the lists of
' CLS_Retencion and CLS_Traslado entries, and the OperacionId that links them to it. FieldNames
' gives the property names through overridable instance properties, and Fields gives the stored
' column names as constants. Neither class lists the two collections, so only the four scalar
' members have names.
Namespace Entity
Public Class CLS_Impuestos

    Private mId As Integer = 0
    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal value As Integer)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Both totals are kept as text and start as String.Empty, so an unset total reads as "" rather
    ''' than Nothing and must be parsed before any arithmetic; nothing here checks it against the
    ''' list entries.
    ''' </summary>
    Private mTotalImpuestosRetenidos As String = String.Empty
    Public Property TotalImpuestosRetenidos() As String
        Get
            Return mTotalImpuestosRetenidos
        End Get
        Set(ByVal value As String)
            mTotalImpuestosRetenidos = value
        End Set
    End Property

    Private mTotalImpuestosTrasladados As String = String.Empty
    Public Property TotalImpuestosTrasladados() As String
        Get
            Return mTotalImpuestosTrasladados
        End Get
        Set(ByVal value As String)
            mTotalImpuestosTrasladados = value
        End Set
    End Property

    ''' <summary>
    ''' Each list starts empty, so items can be added at once. The setter replaces the list
    ''' reference, and assigning Nothing makes the getter return Nothing.
    ''' </summary>
    Private mRetenciones As New List(Of CLS_Retencion)
    Public Property Retenciones() As List(Of CLS_Retencion)
        Get
            Return mRetenciones
        End Get
        Set(ByVal value As List(Of CLS_Retencion))
            mRetenciones = value
        End Set
    End Property

    Private mTraslados As New List(Of CLS_Traslado)
    Public Property Traslados() As List(Of CLS_Traslado)
        Get
            Return mTraslados
        End Get
        Set(ByVal value As List(Of CLS_Traslado))
            mTraslados = value
        End Set
    End Property

    Private mOperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return mOperacionId
        End Get
        Set(ByVal value As Integer)
            mOperacionId = value
        End Set
    End Property

    Public Class FieldNames

        Public Overridable ReadOnly Property ID() As String
            Get
                Return "ID"
            End Get
        End Property

        Public Overridable ReadOnly Property TotalImpuestosRetenidos() As String
            Get
                Return "TotalImpuestosRetenidos"
            End Get
        End Property

        Public Overridable ReadOnly Property TotalImpuestosTrasladados() As String
            Get
                Return "TotalImpuestosTrasladados"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return "OperacionId"
            End Get
        End Property

    End Class

    Public Class Fields
        ''' <summary>
        ''' The key column is "NUM_DOC", while FieldNames.ID returns "ID".
        ''' </summary>
        Public Const ID As String = "NUM_DOC"
        Public Const TotalImpuestosRetenidos As String = "TotalImpuestosRetenidos"
        Public Const TotalImpuestosTrasladados As String = "TotalImpuestosTrasladados"
        Public Const OperacionId As String = "OperacionId"
    End Class

End Class
End Namespace
