' Carries one goods entry: NoIdentificacion, FraccionArancelaria, the customs quantity, unit and
' unit value, ValorDolares, a list of CLS_DescripcionEspecifica details, and the OperacionId that
' ties it to an operation. Every field has a default, so a new instance reads as 0, String.Empty
' or an empty list rather than Nothing. FieldNames returns the property names through overridable
' instance properties, and Fields holds the stored column names as constants. Only scalar members
' have entries, so the detail list has no column name, and the two sets match name for name except
' Id, stored as "NUM_DOC".
Namespace Entity
Public Class CLS_Mercancia

#Region "Class Attributes"

    ''' <summary>
    ''' Id and OperacionId default to 0, so a value of 0 cannot be told apart from one that was
    ''' never assigned.
    ''' </summary>
    Private mId As Integer = 0
    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal value As Integer)
            mId = value
        End Set
    End Property

    Private mNoIdentificacion As String = String.Empty
    Public Property NoIdentificacion() As String
        Get
            Return mNoIdentificacion
        End Get
        Set(ByVal value As String)
            mNoIdentificacion = value
        End Set
    End Property

    Private mFraccionArancelaria As String = String.Empty
    Public Property FraccionArancelaria() As String
        Get
            Return mFraccionArancelaria
        End Get
        Set(ByVal value As String)
            mFraccionArancelaria = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing to a Decimal gives 0D, so the amounts start at zero. Decimal keeps
    ''' base-ten values exactly, so 0.1 plus 0.2 reads back as 0.3.
    ''' </summary>
    Private mCantidadAduana As Decimal = Nothing
    Public Property CantidadAduana() As Decimal
        Get
            Return mCantidadAduana
        End Get
        Set(ByVal value As Decimal)
            mCantidadAduana = value
        End Set
    End Property

    Private mUnidadAduana As String = String.Empty
    Public Property UnidadAduana() As String
        Get
            Return mUnidadAduana
        End Get
        Set(ByVal value As String)
            mUnidadAduana = value
        End Set
    End Property

    Private mValorUnitarioAduana As Decimal = Nothing
    Public Property ValorUnitarioAduana() As Decimal
        Get
            Return mValorUnitarioAduana
        End Get
        Set(ByVal value As Decimal)
            mValorUnitarioAduana = value
        End Set
    End Property

    ''' <summary>
    ''' ValorDolares is set on its own: nothing here derives it from CantidadAduana and
    ''' ValorUnitarioAduana. For 3 units at 10, the product 30 is held only if a caller stores it.
    ''' </summary>
    Private mValorDolares As Decimal = Nothing
    Public Property ValorDolares() As Decimal
        Get
            Return mValorDolares
        End Get
        Set(ByVal value As Decimal)
            mValorDolares = value
        End Set
    End Property

    ''' <summary>
    ''' The list starts empty, so details can be added without creating it first. The setter swaps
    ''' the reference, and assigning Nothing leaves the getter returning Nothing.
    ''' </summary>
    Private mDescripcionesEspecificas As New List(Of CLS_DescripcionEspecifica)
    Public Property DescripcionesEspecificas() As List(Of CLS_DescripcionEspecifica)
        Get
            Return mDescripcionesEspecificas
        End Get
        Set(ByVal value As List(Of CLS_DescripcionEspecifica))
            mDescripcionesEspecificas = value
        End Set
    End Property

    Private mOperacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return mOperacionId
        End Get
        Set(ByVal value As Integer)
            mOperacionId = value
        End Set
    End Property


#End Region

#Region "Fields Properties"
    ''' <summary>
    ''' Class which encapsulates the Mercancia fields names
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FieldNames

        ''' <summary>
        ''' Each getter returns a fixed literal. Because these are Overridable instance members, a
        ''' FieldNames object is needed to read them, and a subclass may return other names.
        ''' </summary>
        Public Overridable ReadOnly Property Id() As String
            Get
                Return "Id"
            End Get
        End Property

        Public Overridable ReadOnly Property NoIdentificacion() As String
            Get
                Return "NoIdentificacion"
            End Get
        End Property

        Public Overridable ReadOnly Property FraccionArancelaria() As String
            Get
                Return "FraccionArancelaria"
            End Get
        End Property

        Public Overridable ReadOnly Property CantidadAduana() As String
            Get
                Return "CantidadAduana"
            End Get
        End Property

        Public Overridable ReadOnly Property UnidadAduana() As String
            Get
                Return "UnidadAduana"
            End Get
        End Property

        Public Overridable ReadOnly Property ValorUnitarioAduana() As String
            Get
                Return "ValorUnitarioAduana"
            End Get
        End Property

        Public Overridable ReadOnly Property ValorDolares() As String
            Get
                Return "ValorDolares"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return "OperacionId"
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Class wich encaplustaes all database field names
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Fields
        ''' <summary>
        ''' Code that reads the key column must use "NUM_DOC" from here rather than the property
        ''' name "Id".
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const NoIdentificacion As String = "NoIdentificacion"
        Public Const FraccionArancelaria As String = "FraccionArancelaria"
        Public Const CantidadAduana As String = "CantidadAduana"
        Public Const UnidadAduana As String = "UnidadAduana"
        Public Const ValorUnitarioAduana As String = "ValorUnitarioAduana"
        Public Const ValorDolares As String = "ValorDolares"
        Public Const OperacionId As String = "OperacionId"
    End Class
#End Region

End Class
End Namespace
