' Models a header record with a list of detail rows: CLS_ConcentradorInfo carries id,
' claveSucursal, idProyectoRaiz and fechaProceso, and Detalle holds CLS_ConcentradorDetalleInfo
' entries, each pairing a serieSucursal with a bookDestino. FieldName lists the key text for each
' property, with id mapped to "num_doc". The header constructor sets its scalar values through the
' properties, but Detalle stays Nothing until a list is assigned, so callers must create that list
' before adding rows.
Namespace EntityObjects.Interfaces
    Public Class CLS_ConcentradorDetalleInfo

        '''' <summary>
        '''' LLAVE! Unico. La maxima longitud de Longintud de proyecto es 4
        '''' Por lo que no me preocupa.
        '''' </summary>

        Public Property serieSucursal As String


        ''' <summary>
        ''' Both auto-properties start as Nothing, since this class declares no constructor.
        ''' </summary>
        Public Property bookDestino As String
    End Class


    Public Class CLS_ConcentradorInfo
        Public Class FieldName
            Public Const id As String = "num_doc" 'Consore no salio con Id_
            Public Const claveSucursal As String = "claveSucursal"
            Public Const idProyectoRaiz As String = "idProyectoRaiz"
            Public Const fechaProceso As String = "fechaProceso"
            Public Const serieSucursal As String = "serieSucursal"
            Public Const bookDestino As String = "bookDestino"
        End Class

        Private m_Id As Integer
        Private m_ClaveSucursal As String
        ''' <summary>
        ''' Declared String while idProyectoRaiz exposes Integer; the getter and setter convert
        ''' implicitly, so setting 12 stores "12" and reading it back converts it to 12.
        ''' </summary>
        Private m_idProyectoRaiz As String
        Private m_FechaProceso As Date
        ''' <summary>
        ''' Assigns through the properties rather than the fields, so idProyectoRaiz = 0 is stored
        ''' as "0" and fechaProceso takes the local time at construction.
        ''' </summary>
        Sub New()
            Id = 0
            claveSucursal = String.Empty
            idProyectoRaiz = 0
            fechaProceso = Now
        End Sub
        '''' <summary>
        '''' LLAVE PRIMARIA Y AUTOINCREMENT
        '''' </summary>
        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Integer)
                m_Id = Value
            End Set
        End Property

        '''' <summary>
        '''' LLAVE PRIMARIA!
        '''' </summary>

        Public Property claveSucursal() As String
            Get
                Return m_ClaveSucursal
            End Get
            Set(ByVal Value As String)
                m_ClaveSucursal = Value
            End Set
        End Property

        Public Property idProyectoRaiz() As Integer
            Get
                Return m_idProyectoRaiz
            End Get
            Set(ByVal Value As Integer)
                m_idProyectoRaiz = Value
            End Set
        End Property

        Public Property fechaProceso() As Date
            Get
                Return m_FechaProceso
            End Get
            Set(ByVal Value As Date)
                m_FechaProceso = Value
            End Set
        End Property

        ''' <summary>
        ''' Protected, so derived classes can assign the list directly; the constructor never sets
        ''' it, so it is Nothing on a new object.
        ''' </summary>
        Protected m_DETALLE As List(Of CLS_ConcentradorDetalleInfo)
        Public Property Detalle() As List(Of CLS_ConcentradorDetalleInfo)
            Get
                Return m_DETALLE
            End Get
            Set(ByVal value As List(Of CLS_ConcentradorDetalleInfo))
                m_DETALLE = value
            End Set
        End Property

    End Class
End Namespace
