' Describes one named group with a description and the month and year it belongs to, each kept in
' a private field behind an unchecked property. FieldNames reports the property names through
' overridable instance properties, and DataBaseFieldName gives the stored column names as
' constants. Every pair matches except Id, whose column is "NUM_DOC".
Namespace Entity
Public Class CLS_GruposNombresInfo

#Region "Class Attributes"

    Private mId As Integer
    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    ''' <summary>
    ''' Nombre and Descripcion start as Nothing, not String.Empty, until they are assigned.
    ''' </summary>
    Private mNombre As String
    Public Property Nombre() As String
        Get
            Return mNombre
        End Get
        Set(ByVal Value As String)
            mNombre = Value
        End Set
    End Property

    Private mDescripcion As String
    Public Property Descripcion() As String
        Get
            Return mDescripcion
        End Get
        Set(ByVal Value As String)
            mDescripcion = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the text month in CLS_GruposComprobantesInfo, MesGrupo is an Integer, so it compares
    ''' numerically and defaults to 0; no range such as 1 to 12 is enforced, and AnioGrupo likewise
    ''' starts at 0.
    ''' </summary>
    Private mMesGrupo As Integer
    Public Property MesGrupo() As Integer
        Get
            Return mMesGrupo
        End Get
        Set(ByVal Value As Integer)
            mMesGrupo = Value
        End Set
    End Property

    Private mAnioGrupo As Integer
    Public Property AnioGrupo() As Integer
        Get
            Return mAnioGrupo
        End Get
        Set(ByVal Value As Integer)
            mAnioGrupo = Value
        End Set
    End Property

#End Region

#Region "Fields Properties"
    ''' <summary>
    ''' Class which encapsulates the GruposNombres fields names
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FieldNames

        ''' <summary>
        ''' Each getter returns a fixed literal, and because these are instance members a FieldNames
        ''' object must be created before they can be read.
        ''' </summary>
        Public Overridable ReadOnly Property Id() As String
            Get
                Return "Id"
            End Get
        End Property

        Public Overridable ReadOnly Property Nombre() As String
            Get
                Return "Nombre"
            End Get
        End Property

        Public Overridable ReadOnly Property Descripcion() As String
            Get
                Return "Descripcion"
            End Get
        End Property

        Public Overridable ReadOnly Property MesGrupo() As String
            Get
                Return "MesGrupo"
            End Get
        End Property

        Public Overridable ReadOnly Property AnioGrupo() As String
            Get
                Return "AnioGrupo"
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Class wich encaplustaes all database field names
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DataBaseFieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const MesGrupo As String = "MesGrupo"
        Public Const AnioGrupo As String = "AnioGrupo"
    End Class
#End Region

End Class
End Namespace
