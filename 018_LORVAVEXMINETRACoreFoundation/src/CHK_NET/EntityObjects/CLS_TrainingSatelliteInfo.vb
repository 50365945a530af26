' Holds a program code together with a description, a creation date, a training project number and
' version, and a training video URL, each exposed as a read-write property over one private field
' with no checks.
Namespace Chk_Net.EntityObjects
    Public Class CLS_TrainingSatelliteInfo

        Private _StrProgramCode As String
        ''' <summary>
        ''' Backs Description despite its spelling, so renaming it means updating both accessors.
        ''' </summary>
        Private _StrDescritption As String
        ''' <summary>
        ''' Kept as a String, unlike the Date-typed CreationDate in CLS_SatelliteSerialKeyInfo, so
        ''' no parsing or format check happens here and an unset value is Nothing.
        ''' </summary>
        Private _StrCreationDate As String
        ''' <summary>
        ''' Integer defaults to 0 when never set, so a project number of 0 cannot be told apart from
        ''' an unassigned one.
        ''' </summary>
        Private _IntTrainingProject As Integer
        Private _StrTrainingProjectVersion As String
        Private _StrUrlTrainingVideo As String

        Public Property ProgramCode As String
            Get
                Return _StrProgramCode
            End Get
            Set(ByVal value As String)
                _StrProgramCode = value
            End Set
        End Property
        Public Property Description As String
            Get
                Return _StrDescritption
            End Get
            Set(ByVal value As String)
                _StrDescritption = value
            End Set
        End Property
        Public Property CreationDate As String
            Get
                Return _StrCreationDate
            End Get
            Set(ByVal value As String)
                _StrCreationDate = value
            End Set
        End Property
        Public Property TrainingProject As Integer
            Get
                Return _IntTrainingProject
            End Get
            Set(ByVal value As Integer)
                _IntTrainingProject = value
            End Set
        End Property
        Public Property TrainingProjectVersion As String
            Get
                Return _StrTrainingProjectVersion
            End Get
            Set(ByVal value As String)
                _StrTrainingProjectVersion = value
            End Set
        End Property
        Public Property UrlTrainingVideo As String
            Get
                Return _StrUrlTrainingVideo
            End Get
            Set(ByVal value As String)
                _StrUrlTrainingVideo = value
            End Set
        End Property
    End Class
End Namespace
