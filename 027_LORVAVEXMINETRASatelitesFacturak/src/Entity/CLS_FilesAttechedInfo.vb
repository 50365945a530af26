' Describes one attached file: its own Id, the gMaestraId and FileUploadedId it is tied to, a
' name, a description and a path in Ruta_Archivo. Every property only stores and returns its
' value, and DataBaseFieldName gives the column name for each one.
Namespace Entity
    Public Class CLS_FilesAttechedInfo
        ''' <summary>
        ''' Without initializers, the three integers start at 0 and the three strings at Nothing. A
        ''' zero id on a fresh object can therefore mean either an unset value or a real 0.
        ''' </summary>
        Private m_Id As Integer
        Private m_gMaestraId As Integer
        Private m_FileUploadedId As Integer
        Private m_Nombre As String
        Private m_Descripcion As String
        Private m_Ruta_Archivo As String


        Public Property Id() As Integer
            Get
                Return Me.m_Id
            End Get
            Set(ByVal Value As Integer)
                Me.m_Id = Value
            End Set
        End Property

        Public Property gMaestraId() As Integer
            Get
                Return Me.m_gMaestraId
            End Get
            Set(ByVal Value As Integer)
                Me.m_gMaestraId = Value
            End Set
        End Property

        Public Property FileUploadedId() As Integer
            Get
                Return Me.m_FileUploadedId
            End Get
            Set(ByVal Value As Integer)
                Me.m_FileUploadedId = Value
            End Set
        End Property

        Public Property Nombre() As String
            Get
                Return Me.m_Nombre
            End Get
            Set(ByVal Value As String)
                Me.m_Nombre = Value
            End Set
        End Property


        Public Property Descripcion() As String
            Get
                Return Me.m_Descripcion
            End Get
            Set(ByVal Value As String)
                Me.m_Descripcion = Value
            End Set
        End Property

        ''' <summary>
        ''' The path is kept exactly as given; nothing here checks that it exists or normalises its
        ''' separators.
        ''' </summary>
        Public Property Ruta_Archivo() As String
            Get
                Return Me.m_Ruta_Archivo
            End Get
            Set(ByVal Value As String)
                Me.m_Ruta_Archivo = Value
            End Set
        End Property

        ''' <summary>
        ''' Id maps to "Num_Doc", and every other constant equals its property name, including the
        ''' mixed-case gMaestraId. This gives six constants for six properties.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const Ruta_Archivo As String = "Ruta_Archivo"
            Public Const gMaestraId As String = "gMaestraId"
            Public Const FileUploadedId As String = "FileUploadedId"
        End Class


    End Class
End Namespace
