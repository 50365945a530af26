' Carries one record made of an id, a name, a description, a field, a value and a grouping id, as
' plain properties with no logic. DataBaseFieldName lists the column name each property maps to.
Namespace Entity
    Public Class CLS_Export2GuardataRulersInfo
        ''' <summary>
        ''' No field has an initializer, so both integers start at 0 and the four strings at
        ''' Nothing. Code reading an unfilled record must therefore handle Nothing, unlike the
        ''' address classes, whose parts start at String.Empty.
        ''' </summary>
        Private m_Id As Integer
        Private m_Nombre As String
        Private m_Descripcion As String
        Private m_Campo As String
        Private m_Valor As String
        Private m_AgrupacionID As Integer

        Public Property Id() As Integer
            Get
                Return Me.m_Id
            End Get
            Set(ByVal Value As Integer)
                Me.m_Id = Value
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

        Public Property Campo() As String
            Get
                Return Me.m_Campo
            End Get
            Set(ByVal Value As String)
                Me.m_Campo = Value
            End Set
        End Property

        Public Property Valor() As String
            Get
                Return Me.m_Valor
            End Get
            Set(ByVal Value As String)
                Me.m_Valor = Value
            End Set
        End Property

        Public Property AgrupacionID() As Integer
            Get
                Return Me.m_AgrupacionID
            End Get
            Set(ByVal Value As Integer)
                Me.m_AgrupacionID = Value
            End Set
        End Property

        ''' <summary>
        ''' Id maps to the column "NUM_DOC" rather than "Id", while the other constants repeat their
        ''' property names. CLS_FilesAttechedInfo and CLS_GeneralConfigInfo spell this column
        ''' "Num_Doc", so a case-sensitive comparison of these names will treat them as different.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const Campo As String = "Campo"
            Public Const Valor As String = "Valor"
            Public Const AgrupacionID As String = "AgrupacionID"
        End Class
    End Class
End Namespace
