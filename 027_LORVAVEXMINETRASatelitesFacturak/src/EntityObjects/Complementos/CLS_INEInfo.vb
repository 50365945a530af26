' Holds one header record with a version string, two type codes, an IdContabilidad number and a
' list of CLS_Entidad children, each of which holds its own CLS_Contabilidad list. The children
' list starts empty and belongs to the instance unless a setter swaps in another list. Building a
' record therefore means filling the header properties and then adding CLS_Entidad items. Fields
' gives name strings for the scalar values, and ID maps to "NUM_DOC".
Namespace EntityObjects.Complementos

    Public Class CLS_INEInfo
        Public Class Fields
            Public Const ID As String = "NUM_DOC"
            Public Const Version As String = "Version"
            Public Const TipoProceso As String = "TipoProceso"
            Public Const TipoComite As String = "TipoComite"
            Public Const IdContabilidad As String = "IdContabilidad"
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
        ''' Starts as "1.1" instead of empty, so a record that never sets Version still reports that
        ''' value.
        ''' </summary>
        Private _Version As String = "1.1"
        Public Property Version As String
            Get
                Return _Version
            End Get
            Set(ByVal value As String)
                _Version = value
            End Set
        End Property
        Private _TipoProceso As String = String.Empty
        Public Property TipoProceso As String
            Get
                Return _TipoProceso
            End Get
            Set(ByVal value As String)
                _TipoProceso = value
            End Set
        End Property
        Private _TipoComite As String = String.Empty
        Public Property TipoComite As String
            Get
                Return _TipoComite
            End Get
            Set(ByVal value As String)
                _TipoComite = value
            End Set
        End Property
        ''' <summary>
        ''' Integer that defaults to 0, so zero is both the unset value and a value a caller could
        ''' store.
        ''' </summary>
        Private _IdContabilidad As Integer = 0
        Public Property IdContabilidad As Integer
            Get
                Return _IdContabilidad
            End Get
            Set(ByVal value As Integer)
                _IdContabilidad = value
            End Set
        End Property
        ''' <summary>
        ''' The setter keeps the given list reference, so a list shared with another object is
        ''' changed for both.
        ''' </summary>
        Private _Entidad As New List(Of CLS_Entidad)
        Public Property Entidad As List(Of CLS_Entidad)
            Get
                Return _Entidad
            End Get
            Set(ByVal value As List(Of CLS_Entidad))
                _Entidad = value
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
