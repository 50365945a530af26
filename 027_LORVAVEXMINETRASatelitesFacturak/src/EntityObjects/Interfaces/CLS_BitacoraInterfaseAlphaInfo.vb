' Stores one event record as a mutable object with properties for id, event time, origin, event,
' description, user and message, plus three nested classes of names. FieldNames returns each
' property's name through overridable read-only instance properties, so it has to be instantiated,
' or subclassed to change a name, before use. DataBaseFieldName holds the same names as constants,
' except that Id maps to "Num_Doc". EventType holds fixed label texts. No constructor is declared,
' so the text fields start as Nothing and FechaDeEvento at the Date default until assigned.
Namespace EntityObjects.Interfaces
    Public Class CLS_BitacoraInterfaseAlphaInfo


        Public Class FieldNames
            ''' <summary>
            ''' Returns the literal "Id", not the "Num_Doc" held by DataBaseFieldName.Id, so the two
            ''' name sets cannot be swapped for one another.
            ''' </summary>
            Public Overridable ReadOnly Property Id() As String
                Get
                    Return "Id"
                End Get
            End Property

            Public Overridable ReadOnly Property FechaDeEvento() As String
                Get
                    Return "FechaDeEvento"
                End Get
            End Property

            Public Overridable ReadOnly Property Origen() As String
                Get
                    Return "Origen"
                End Get
            End Property

            Public Overridable ReadOnly Property Evento() As String
                Get
                    Return "Evento"
                End Get
            End Property

            Public Overridable ReadOnly Property Descripcion() As String
                Get
                    Return "Descripcion"
                End Get
            End Property

            Public Overridable ReadOnly Property UsuarioEvento() As String
                Get
                    Return "UsuarioEvento"
                End Get
            End Property

            ''' <summary>
            ''' Messsage returns "Message", the same text as DataBaseFieldName.Message and the name
            ''' of the Message property.
            ''' </summary>
            Public Overridable ReadOnly Property Messsage() As String
                Get
                    Return "Message"
                End Get
            End Property
        End Class

        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const FechaDeEvento As String = "FechaDeEvento"
            Public Const Origen As String = "Origen"
            Public Const Evento As String = "Evento"
            Public Const Descripcion As String = "Descripcion"
            Public Const UsuarioEvento As String = "UsuarioEvento"
            Public Const Message As String = "Message"
        End Class

        ''' <summary>
        ''' Fixed label texts containing spaces; Evento stores whatever string it is given and never
        ''' checks it against these.
        ''' </summary>
        Public Class EventType
            Public Const GeneraCtaContableCliente As String = "Genera CtaContable a Cliente"
            Public Const GeneraCtaContableProducto As String = "Genera CtaContable a Producto"
        End Class

        Private m_ID As Integer
        Public Property Id() As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal Value As Integer)
                m_ID = Value
            End Set
        End Property
        ''' <summary>
        ''' Since no constructor sets it, an unassigned value reads as Date.MinValue, midnight on 1
        ''' January 0001.
        ''' </summary>
        Private m_FechaDeEvento As Date
        Public Property FechaDeEvento() As Date
            Get
                Return m_FechaDeEvento
            End Get
            Set(ByVal Value As Date)
                m_FechaDeEvento = Value
            End Set
        End Property
        Private m_Origen As String
        Public Property Origen() As String
            Get
                Return m_Origen
            End Get
            Set(ByVal Value As String)
                m_Origen = Value
            End Set
        End Property
        Private m_Evento As String
        Public Property Evento() As String
            Get
                Return m_Evento
            End Get
            Set(ByVal Value As String)
                m_Evento = Value
            End Set
        End Property
        Private m_Descripcion As String
        Public Property Descripcion() As String
            Get
                Return m_Descripcion
            End Get
            Set(ByVal Value As String)
                m_Descripcion = Value
            End Set
        End Property
        Private m_UsuarioEvento As String
        Public Property UsuarioEvento() As String
            Get
                Return m_UsuarioEvento
            End Get
            Set(ByVal Value As String)
                m_UsuarioEvento = Value
            End Set
        End Property
        Private m_Message As String
        Public Property Message() As String
            Get
                Return m_Message
            End Get
            Set(Value As String)
                m_Message = Value
            End Set
        End Property
    End Class


End Namespace
