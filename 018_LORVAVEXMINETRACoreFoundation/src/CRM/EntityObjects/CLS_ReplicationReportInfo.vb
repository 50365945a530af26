' Carries one replication result: an id, a process date, a hotel id, a comment and an error flag.
' The Field_ constants pair each property with a name string, and Id pairs with "num_doc" rather
' than "Id", so Id cannot be matched by its property name.
Namespace CRM.EntityObjects
    Public Class CLS_ReplicationReportInfo
        Public Const Field_Id As String = "num_doc"
        Public Const Field_ProcessDate As String = "ProcessDate"
        Public Const Field_HotelId As String = "HotelId"
        Public Const Field_Comment As String = "Comment"
        Public Const Field_HasError As String = "HasError"

        Private _IntId As Integer
        ''' <summary>
        ''' Although the prefix says Int, this holds a Date, and it starts at 1 January 1900 instead
        ''' of Date.MinValue, so a record whose date was never set reports that day.
        ''' </summary>
        Private _IntProcessDate As Date = New Date(1900, 1, 1)
        Private _IntHotelId As Integer
        ''' <summary>
        ''' Starts as String.Empty, so Comment reads an empty string rather than Nothing until
        ''' assigned.
        ''' </summary>
        Private _StringComment As String = String.Empty
        Private _BoolHasError As Boolean

        Public Property Id() As Integer
            Get
                Return _IntId
            End Get
            Set(ByVal value As Integer)
                _IntId = value
            End Set
        End Property
        Public Property ProcessDate As Date
            Get
                Return _IntProcessDate
            End Get
            Set(ByVal value As Date)
                _IntProcessDate = value
            End Set
        End Property
        Public Property HotelId As Integer
            Get
                Return _IntHotelId
            End Get
            Set(ByVal value As Integer)
                _IntHotelId = value
            End Set
        End Property
        Public Property Comment As String
            Get
                Return _StringComment
            End Get
            Set(ByVal value As String)
                _StringComment = value
            End Set
        End Property
        Public Property HasError As Boolean
            Get
                Return _BoolHasError
            End Get
            Set(ByVal value As Boolean)
                _BoolHasError = value
            End Set
        End Property
    End Class
End Namespace
