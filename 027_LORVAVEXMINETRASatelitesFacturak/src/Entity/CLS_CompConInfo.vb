' Holds two strings, RFC and Conn, which start as empty strings rather than Nothing. Two nested
' classes carry the matching column names: FieldNames as overridable instance properties and
' Fields as constants.
Namespace Entity
Public Class CLS_CompConInfo
    Private _RFC As String = String.Empty
    Private _Conn As String = String.Empty


    Public Property RFC() As String
        Get
            Return _RFC
        End Get
        Set(ByVal value As String)
            _RFC = value
        End Set
    End Property

    Public Property Conn() As String
        Get
            Return _Conn
        End Get
        Set(ByVal value As String)
            _Conn = value
        End Set
    End Property

    ''' <summary>
    ''' A FieldNames instance is needed to read a name, and a subclass may override a property to
    ''' point at another column. The constants in Fields are fixed when compiled and must be kept
    ''' equal to these strings by hand.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property RFC() As String
            Get
                Return "RFC"
            End Get
        End Property
        Public Overridable ReadOnly Property Conn() As String
            Get
                Return "Conn"
            End Get
        End Property

    End Class

    Public Class Fields
        Public Const RFC As String = "RFC"
        Public Const Conn As String = "Conn"
    End Class

End Class
End Namespace
