' Holds one record that ties a comprobante, identified by UUID, to a group through GruposNombreId,
' together with gMaestraId, a month, a year, an RFC and an amount. Each value sits in a private
' field behind a plain property with no checks, so any value is accepted, including Nothing for
' the strings. Two nested classes carry the names: FieldNames gives the property names through
' overridable instance properties, and DataBaseFieldName gives the stored column names as
' constants. The two agree for every member except Id, which FieldNames reports as "Id" while its
' column is "NUM_DOC".
Namespace Entity
Public Class CLS_GruposComprobantesInfo

#Region "Class Attributes"

    ''' <summary>
    ''' Until set, the key is 0, the Integer default, and the setter accepts 0 or negative values.
    ''' </summary>
    Private mId As Integer
    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    Private mGruposNombreId As Integer
    Public Property GruposNombreId() As Integer
        Get
            Return mGruposNombreId
        End Get
        Set(ByVal Value As Integer)
            mGruposNombreId = Value
        End Set
    End Property

    Private mUUID As String
    Public Property UUID() As String
        Get
            Return mUUID
        End Get
        Set(ByVal Value As String)
            mUUID = Value
        End Set
    End Property

    Private mgMaestraId As Integer
    Public Property gMaestraId() As Integer
        Get
            Return mgMaestraId
        End Get
        Set(ByVal Value As Integer)
            mgMaestraId = Value
        End Set
    End Property

    ''' <summary>
    ''' The month is kept as text while the year below is an Integer, so comparing or sorting months
    ''' uses string order, where "10" comes before "9".
    ''' </summary>
    Private mMes As String
    Public Property Mes() As String
        Get
            Return mMes
        End Get
        Set(ByVal Value As String)
            mMes = Value
        End Set
    End Property

    Private mAño As Integer
    Public Property Año() As Integer
        Get
            Return mAño
        End Get
        Set(ByVal Value As Integer)
            mAño = Value
        End Set
    End Property

    Private mRFC As String
    Public Property RFC() As String
        Get
            Return mRFC
        End Get
        Set(ByVal Value As String)
            mRFC = Value
        End Set
    End Property

    ''' <summary>
    ''' Double stores the amount in binary floating point, so adding 0.1 and 0.2 reads back as
    ''' 0.30000000000000004, not exactly 0.3.
    ''' </summary>
    Private mMonto As Double
    Public Property Monto() As Double
        Get
            Return mMonto
        End Get
        Set(ByVal Value As Double)
            mMonto = Value
        End Set
    End Property
#End Region

#Region "Fields Properties"
    ''' <summary>
    ''' Class which encapsulates the GruposComprobantes fields names
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FieldNames

        ''' <summary>
        ''' These names are Overridable instance properties, so a caller needs a FieldNames object
        ''' to read them and a subclass can return other names.
        ''' </summary>
        Public Overridable ReadOnly Property Id() As String
            Get
                Return "Id"
            End Get
        End Property

        Public Overridable ReadOnly Property GruposNombreId() As String
            Get
                Return "GruposNombreId"
            End Get
        End Property

        Public Overridable ReadOnly Property UUID() As String
            Get
                Return "UUID"
            End Get
        End Property

        Public Overridable ReadOnly Property gMaestraId() As String
            Get
                Return "gMaestraId"
            End Get
        End Property

        Public Overridable ReadOnly Property Mes() As String
            Get
                Return "Mes"
            End Get
        End Property

        Public Overridable ReadOnly Property Año() As String
            Get
                Return "Año"
            End Get
        End Property

        Public Overridable ReadOnly Property RFC() As String
            Get
                Return "RFC"
            End Get
        End Property

        Public Overridable ReadOnly Property Monto() As String
            Get
                Return "Monto"
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Class wich encaplustaes all database field names
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DataBaseFieldName
        ''' <summary>
        ''' A reader that maps columns must look up the key under this constant rather than under
        ''' the property name.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const UUID As String = "UUID"
        Public Const gMaestraId As String = "gMaestraId"
        Public Const GruposNombreId As String = "GruposNombreId"
        Public Const Año As String = "Año"
        Public Const Mes As String = "Mes"
        Public Const RFC As String = "RFC"
        Public Const Monto As String = "Monto"
    End Class
#End Region

End Class
End Namespace
