' Describes a status by Long id, code, name and description, exposed as read-write properties. The
' nested FieldName class pairs each property with a name string, mapping Id to "num_doc" as the
' other CRM entity classes do.
Namespace CRM.EntityObjects
    Public Class CLS_StatusInfo

        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const Code As String = "Code"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"

        End Class

        Private _LngId As Long
        ''' <summary>
        ''' The three string fields start as String.Empty, so Code, Name and Description read
        ''' Nothing only if Nothing is assigned explicitly; _StrNombre and _StrDescripcion back Name
        ''' and Description.
        ''' </summary>
        Private _StrCode As String = String.Empty
        Private _StrNombre As String = String.Empty
        Private _StrDescripcion As String = String.Empty


        Public Property Id() As Long
            Get
                Return _LngId
            End Get
            Set(ByVal value As Long)
                _LngId = value
            End Set
        End Property
        Public Property Code() As String
            Get
                Return _StrCode
            End Get
            Set(ByVal value As String)
                _StrCode = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return _StrNombre
            End Get
            Set(ByVal value As String)
                _StrNombre = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return _StrDescripcion
            End Get
            Set(ByVal value As String)
                _StrDescripcion = value
            End Set
        End Property


    End Class
End Namespace
