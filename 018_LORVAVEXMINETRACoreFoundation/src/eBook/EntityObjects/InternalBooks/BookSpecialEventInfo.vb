Namespace eBook.EntityObjects.InternalBooks
Public Class BookSpecialEventInfo
    Public Enum eEventType
        ''' <summary>
        ''' Es un evento ejecutado dentro del propio modulo
        ''' </summary>
        ''' <remarks></remarks>
        Ninguno = 0
        ''' <summary>
        ''' Ejecutado justo después de haber creado un documento nuevo
        ''' </summary>
        ''' <remarks></remarks>
        AlCrearDocumentoNuevo = 1
        ''' <summary>
        ''' Ejecutado justo después de haber la inicialización de un documento 
        ''' </summary>
        ''' <remarks></remarks>
        AlSeleccionarDocumentoExistente = 2
        ''' <summary>
        ''' Ejecutado justo antes de intentar guardar un documento
        ''' </summary>
        ''' <remarks></remarks>
        AlIntentarGuardarDocumento = 3
        ''' <summary>
        ''' Ejecutado justo después de haber guardado un documento
        ''' </summary>
        ''' <remarks></remarks>
        DespuesDeGuardarDocumento = 4
    End Enum
    ''' <summary>
    ''' Column names for a stored event registration. Each constant equals the name of the property
    ''' it fills.
    ''' </summary>
    Public Class FieldName
        Public Const BookId As String = "BookId"
        Public Const ViewId As String = "ViewId"
        Public Const EventTypeId As String = "EventTypeId"
        Public Const xBookDelegateName As String = "xBookDelegateName"
        Public Const InParameters As String = "InParameters"
        Public Const OutParameters As String = "OutParameters"
    End Class
    ''' <summary>
    ''' Returns one row per eEventType, with Description holding the member name, such as
    ''' "AlCrearDocumentoNuevo". Any failure is written to the console and rethrown as a plain
    ''' Exception that carries only the message text.
    ''' </summary>
    Public Shared Function GetAvailableEventTypesTable() As DataTable
        Try

            Dim oTable As New DataTable("AvailableEventTypes")

            oTable.Columns.Add("Id", GetType(Long))
            ' The default seed is 0 and the step is 1, so Ids run 0, 1, 2 in row order: Ninguno
            ' gets 0 and DespuesDeGuardarDocumento gets 4. An Id equals its enum value only while
            ' the members stay contiguous from zero.
            oTable.Columns(0).AutoIncrement = True

            oTable.Columns.Add("Description", GetType(String))

            With oTable
                ' GetValues returns the members sorted by value, not by declaration order, which
                ' keeps each row's Id in line with its enum value.
                For Each oEventType As eEventType In [Enum].GetValues(GetType(eEventType))
                    Dim oRow As DataRow = oTable.NewRow
                    oRow("Description") = oEventType.ToString
                    oTable.Rows.Add(oRow)
                Next
            End With

            Return oTable

        Catch oEx As Exception
            Dim swMessage = String.Format("ocurrió un error al obtener la tabla de eventos disponibles =>{0}", oEx.Message)
            System.Console.WriteLine(swMessage)
            Throw New Exception(swMessage)
        End Try

    End Function

    ''' <summary>
    ''' Id is a Long, while BookId and ViewId are Integers.
    ''' </summary>
    Protected m_Id As Long
    Public Property OutParameters As String
    Public Property InParameters As String
    Public Property Id As Long
        Get
            Return m_Id
        End Get
        Set(value As Long)
            m_Id = value
        End Set
    End Property
    Protected m_BookId As Integer
    Protected m_ViewId As Integer
    Protected m_EventTypeId As eEventType ' определяет в какой момент выполнения окна мы запускаем код
    Protected m_xBookDelegateName As String ' Nombre del delegate que se ejecutará para cada libro que esté inscrito y que trabaje con el evento especificado    

    Public Property BookId As Integer
        Get
            Return m_BookId
        End Get
        Set(value As Integer)
            m_BookId = value
        End Set
    End Property

    Public Property ViewId As Integer
        Get
            Return m_ViewId
        End Get
        Set(value As Integer)
            m_ViewId = value
        End Set
    End Property

    Public Property EventTypeId As eEventType
        Get
            Return m_EventTypeId
        End Get
        Set(value As eEventType)
            m_EventTypeId = value
        End Set
    End Property

    Public Property xBookDelegateName As String
        Get
            Return m_xBookDelegateName
        End Get
        Set(value As String)
            m_xBookDelegateName = value
        End Set
    End Property

End Class
End Namespace
