' Holds tax totals alongside lists of CLS_Retencion and CLS_Traslado entries, plus Id and
' OperacionId integers that start at zero. The two totals are plain strings set independently.
' Nothing in the class sums the lists into them, so a caller that adds or removes an entry must
' update the matching total itself.
Namespace EntityObjects.Complementos

    Public Class CLS_Impuestos
        Public Class Fields
            Public Const ID As String = "NUM_DOC"
            Public Const TotalImpuestosRetenidos As String = "TotalImpuestosRetenidos"
            Public Const TotalImpuestosTrasladados As String = "TotalImpuestosTrasladados"
            Public Const OperacionId As String = "OperacionId"
        End Class
        Private _Id As Integer = 0
        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        ''' <summary>
        ''' Totals default to an empty string, not "0", so code that parses them must treat empty as
        ''' no value rather than as zero.
        ''' </summary>
        Private _TotalImpuestosRetenidos As String = String.Empty
        Public Property TotalImpuestosRetenidos As String
            Get
                Return _TotalImpuestosRetenidos
            End Get
            Set(ByVal value As String)
                _TotalImpuestosRetenidos = value
            End Set
        End Property
        Private _TotalImpuestosTrasladados As String = String.Empty
        Public Property TotalImpuestosTrasladados As String
            Get
                Return _TotalImpuestosTrasladados
            End Get
            Set(ByVal value As String)
                _TotalImpuestosTrasladados = value
            End Set
        End Property
        ''' <summary>
        ''' Both lists are created for each instance and start empty. Their setters keep the given
        ''' list object rather than a copy.
        ''' </summary>
        Private _Retenciones As New List(Of CLS_Retencion)
        Public Property Retenciones As List(Of CLS_Retencion)
            Get
                Return _Retenciones
            End Get
            Set(ByVal value As List(Of CLS_Retencion))
                _Retenciones = value
            End Set
        End Property
        Private _Traslados As New List(Of CLS_Traslado)
        Public Property Traslados As List(Of CLS_Traslado)
            Get
                Return _Traslados
            End Get
            Set(ByVal value As List(Of CLS_Traslado))
                _Traslados = value
            End Set
        End Property
        Private _OperacionId As Integer = 0
        Public Property OperacionId As Integer
            Get
                Return _OperacionId
            End Get
            Set(ByVal value As Integer)
                _OperacionId = value
            End Set
        End Property

    End Class

End Namespace
