' Holds one attached file as a plain data object: each property reads and writes its own private
' field with no checks or conversion. The file's bytes, name, size, content type and attach date
' are kept side by side. FileSize is stored, not computed from FileData, so the two agree only if
' the caller sets them together.
Option Strict On
Namespace eBook.EntityObjects
    Public Class CLS_FileAttachInfo
        Private m_Id As Integer
        Private m_FileName As String = String.Empty
        ''' <summary>
        ''' With no initializer, FileData is Nothing until assigned; the property returns and stores
        ''' the array reference itself, so changes a caller makes to the array show through every
        ''' holder of it.
        ''' </summary>
        Private m_FileData As Byte()
        Private m_FileSize As Integer
        ''' <summary>
        ''' Today is read at construction, which gives the day the instance was built, at midnight.
        ''' </summary>
        Private m_AttachDate As Date = Today
        Private m_ContentType As String = String.Empty
        Private m_ProgramSec As String = String.Empty
        Private m_IdSec As Integer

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
        Public Property FileData As Byte()
            Get
                Return Me.m_FileData
            End Get
            Set(ByVal value As Byte())
                Me.m_FileData = value
            End Set
        End Property
        Public Property FileSize As Integer
            Get
                Return Me.m_FileSize
            End Get
            Set(ByVal value As Integer)
                Me.m_FileSize = value
            End Set
        End Property
        Public Property AttachDate As Date
            Get
                Return Me.m_AttachDate
            End Get
            Set(ByVal value As Date)
                Me.m_AttachDate = value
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
        Public Property ProgramSec As String
            Get
                Return Me.m_ProgramSec
            End Get
            Set(ByVal value As String)
                Me.m_ProgramSec = value
            End Set
        End Property
        Public Property IdSec As Integer
            Get
                Return Me.m_IdSec
            End Get
            Set(ByVal value As Integer)
                Me.m_IdSec = value
            End Set
        End Property

    End Class
End Namespace
