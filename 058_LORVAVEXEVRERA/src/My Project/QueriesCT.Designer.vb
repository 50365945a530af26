Namespace My.Resources
    ''' <summary>
    ''' The SQL texts kept in QueriesCT.resx.
    ''' </summary>
    Friend Module QueriesCT
        Private m_ResourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If m_ResourceManager Is Nothing Then
                    m_ResourceManager = New Global.System.Resources.ResourceManager("LORVAVEX.EVRERA.QueriesCT", GetType(QueriesCT).Assembly)
                End If
                Return m_ResourceManager
            End Get
        End Property

        ''' <summary>
        ''' Subsystems (SISTEMAID) that have rights defined.
        ''' </summary>
        Friend ReadOnly Property QUERY_GET_ALL_SISTEMAS As String
            Get
                Return ResourceManager.GetString("QUERY_GET_ALL_SISTEMAS")
            End Get
        End Property

        ''' <summary>
        ''' Subjects for the questions lookup: idproblema and its description.
        ''' </summary>
        Friend ReadOnly Property QUERY_GET_ALL_SUBJECTS As String
            Get
                Return ResourceManager.GetString("QUERY_GET_ALL_SUBJECTS")
            End Get
        End Property
    End Module
End Namespace
