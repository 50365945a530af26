' Holds an uploaded file's bytes together with its name, size, content type and upload date, next
' to the values that place it: BookId, SectionType, RowId, FieldName and UserInitials. Each
' property reads and writes its own field with no checks or conversion. The fields are Protected,
' so a derived class can change them directly without going through the properties.
Option Strict On
Namespace eBook.EntityObjects
    Public Class CLS_FileFieldAttachInfo
        Protected m_Id As Integer
        Protected m_FileName As String = String.Empty
        ''' <summary>
        ''' FileSize is a Double here, while CLS_FileAttachInfo keeps an Integer; under Option
        ''' Strict On an Integer such as FileData.Length widens into it implicitly, but copying this
        ''' value back into an Integer needs an explicit conversion.
        ''' </summary>
        Protected m_FileSize As Double
        Protected m_FileData As Byte()
        ''' <summary>
        ''' With no initializer, UploadDate starts as Date.MinValue, not the day of construction as
        ''' AttachDate does in CLS_FileAttachInfo, and it stays at that value until a caller sets
        ''' it.
        ''' </summary>
        Protected m_UploadDate As Date
        Protected m_ContentType As String = String.Empty
        Protected m_BookId As Integer
        Protected m_SectionType As String = String.Empty
        Protected m_RowId As Integer
        Protected m_UserInitials As String = String.Empty
        Protected m_FieldName As String = String.Empty

        Public Property Id As Integer
            Get
                Return Me.m_Id
            End Get
            Set(ByVal value As Integer)
                Me.m_Id = value
            End Set
        End Property
        Public Property FileName As String
            Get
                Return Me.m_FileName
            End Get
            Set(ByVal value As String)
                Me.m_FileName = value
            End Set
        End Property
        Public Property FileSize As Double
            Get
                Return Me.m_FileSize
            End Get
            Set(ByVal value As Double)
                Me.m_FileSize = value
            End Set
        End Property
        Public Property FileData As Byte()
            Get
                Return Me.m_FileData
            End Get
            Set(ByVal value As Byte())
                Me.m_FileData = value
            End Set
        End Property
        Public Property UploadDate As Date
            Get
                Return Me.m_UploadDate
            End Get
            Set(ByVal value As Date)
                Me.m_UploadDate = value
            End Set
        End Property
        Public Property ContentType As String
            Get
                Return Me.m_ContentType
            End Get
            Set(ByVal value As String)
                Me.m_ContentType = value
            End Set
        End Property
        Public Property BookId As Integer
            Get
                Return Me.m_BookId
            End Get
            Set(ByVal value As Integer)
                Me.m_BookId = value
            End Set
        End Property
        Public Property SectionType As String
            Get
                Return Me.m_SectionType
            End Get
            Set(ByVal value As String)
                Me.m_SectionType = value
            End Set
        End Property
        Public Property RowId As Integer
            Get
                Return Me.m_RowId
            End Get
            Set(ByVal value As Integer)
                Me.m_RowId = value
            End Set
        End Property
        Public Property UserInitials As String
            Get
                Return Me.m_UserInitials
            End Get
            Set(ByVal value As String)
                Me.m_UserInitials = value
            End Set
        End Property
        Public Property FieldName As String
            Get
                Return Me.m_FieldName
            End Get
            Set(ByVal value As String)
                Me.m_FieldName = value
            End Set
        End Property

    End Class
End Namespace
