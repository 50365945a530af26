' Holds the settings one template field carries: a document key, a section type character, a name,
' a default value, an environment variable number, a uniqueness flag, a display format, function
' input and output parameter strings and an update flag. Each explicit property reads and writes
' its protected field directly with no checks, so derived classes can use either the field or the
' property. The class is MustInherit, so it is only used through subclasses.
Namespace eBOOK.DataLayer
    Public MustInherit Class CLS_BaseTemplateField

        Protected m_Cve_Doc As Integer
        ''' <summary>
        ''' Assigning Nothing to a Char stores the null character Chr(0), so Tipo_Sec reads as
        ''' Chr(0) until it is set.
        ''' </summary>
        Protected m_Tipo_Sec As Char = Nothing
        Protected m_Nombre As String = String.Empty
        ''' <summary>
        ''' Has no initializer, so DefValue returns Nothing until a value is assigned.
        ''' </summary>
        Protected m_DefValue As Object
        Protected m_EnvironmentVariable As Integer
        ''' <summary>
        ''' Starts as the character "0"c, not Chr(0), which sets it apart from m_Tipo_Sec.
        ''' </summary>
        Protected m_Unico As Char = "0"c
        Protected m_DisplayFormat As String = String.Empty

        Public Property Cve_Doc As Integer
            Get
                Return m_Cve_Doc
            End Get
            Set(ByVal value As Integer)
                m_Cve_Doc = value
            End Set
        End Property

        Public Property Tipo_Sec As Char
            Get
                Return m_Tipo_Sec
            End Get
            Set(ByVal value As Char)
                m_Tipo_Sec = value
            End Set
        End Property

        Public Property Nombre As String
            Get
                Return m_Nombre
            End Get
            Set(ByVal value As String)
                m_Nombre = value
            End Set
        End Property

        Public Property DefValue As Object
            Get
                Return m_DefValue
            End Get
            Set(ByVal value As Object)
                m_DefValue = value
            End Set
        End Property

        Public Property EnvironmentVariable As Integer
            Get
                Return m_EnvironmentVariable
            End Get
            Set(ByVal value As Integer)
                m_EnvironmentVariable = value
            End Set
        End Property

        Public Property Unico As Char
            Get
                Return m_Unico
            End Get
            Set(ByVal value As Char)
                m_Unico = value
            End Set
        End Property

        Public Property DisplayFormat As String
            Get
                Return m_DisplayFormat
            End Get
            Set(ByVal value As String)
                m_DisplayFormat = value
            End Set
        End Property

        ''' <summary>
        ''' These auto-implemented properties have private backing fields, so derived classes must
        ''' go through the properties themselves, unlike the m_ fields above.
        ''' </summary>
        Public Property FunctionInParameters As String = String.Empty
        Public Property FunctionOutParameters As String = String.Empty
        Public Property ActualizaChecka As Boolean = False
    End Class
End Namespace
