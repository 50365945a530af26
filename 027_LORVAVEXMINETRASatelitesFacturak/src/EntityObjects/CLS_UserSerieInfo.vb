' Holds an integer Id and two text values, Usuario and Serie, behind plain get/set properties,
' with a nested FieldName class giving a text name for each.
Namespace EntityObjects
    Public Class CLS_UserSerieInfo
        Private _Id As Integer
        ''' <summary>
        ''' Usuario and Serie start as String.Empty, so they read as empty strings rather than
        ''' Nothing before any set; Id starts at 0.
        ''' </summary>
        Private _Usuario As String = String.Empty
        Private _Serie As String = String.Empty


        Public Class FieldName
            ''' <summary>
            ''' Only Serie matches its property name: Id maps to num_doc and Usuario to
            ''' AsignadoAUsuario.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const Usuario As String = "AsignadoAUsuario"
            Public Const Serie As String = "Serie"
        End Class

        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property
        Public Property Usuario As String
            Get
                Return _Usuario
            End Get
            Set(value As String)
                _Usuario = value
            End Set
        End Property
        Public Property Serie As String
            Get
                Return _Serie
            End Get
            Set(value As String)
                _Serie = value
            End Set
        End Property

    End Class
End Namespace
