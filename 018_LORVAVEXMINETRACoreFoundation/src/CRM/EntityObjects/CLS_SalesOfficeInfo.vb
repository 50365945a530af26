' Holds a sales office's Long id, name and description as read-write properties. The nested
' FieldName class pairs each property with a name string, mapping Id to "num_doc".
Namespace CRM.EntityObjects
    Public Class CLS_SalesOfficeInfo


        Private _LngId As Long
        ''' <summary>
        ''' Name and description have no initializer, so they read Nothing until set, unlike the
        ''' String.Empty defaults in CLS_StatusInfo.
        ''' </summary>
        Private _StrName As String
        Private _StrDescription As String

        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
        End Class

        Public Property Id() As Long
            Get
                Return _LngId
            End Get
            Set(ByVal value As Long)
                _LngId = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return _StrName
            End Get
            Set(ByVal value As String)
                _StrName = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return _StrDescription
            End Get
            Set(ByVal value As String)
                _StrDescription = value
            End Set
        End Property
    End Class
End Namespace
