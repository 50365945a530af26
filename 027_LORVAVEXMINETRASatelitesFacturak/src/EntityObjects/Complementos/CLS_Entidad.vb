' Groups the ClaveEntidad and Ambito strings with a list of CLS_Contabilidad entries and an
' OperacionId link. The list starts empty for each instance, so callers can add to it without
' creating it first.
Namespace EntityObjects.Complementos

    Public Class CLS_Entidad
        Public Class Fields
            Public Const ClaveEntidad As String = "ClaveEntidad"
            Public Const Ambito As String = "Ambito"
            Public Const OperacionId As String = "OperacionId"
        End Class
        Private _ClaveEntidad As String = String.Empty
        Public Property ClaveEntidad As String
            Get
                Return _ClaveEntidad
            End Get
            Set(ByVal value As String)
                _ClaveEntidad = value
            End Set
        End Property
        Private _Ambito As String = String.Empty
        Public Property Ambito As String
            Get
                Return _Ambito
            End Get
            Set(ByVal value As String)
                _Ambito = value
            End Set
        End Property
        ''' <summary>
        ''' The setter stores the caller's list object itself, not a copy, so later changes made
        ''' through either reference are seen by both. Assigning Nothing makes Contabilidad return
        ''' Nothing.
        ''' </summary>
        Private _Contabilidad As New List(Of CLS_Contabilidad)
        Public Property Contabilidad As List(Of CLS_Contabilidad)
            Get
                Return _Contabilidad
            End Get
            Set(ByVal value As List(Of CLS_Contabilidad))
                _Contabilidad = value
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
