' Models a run log: a header with timing, a company RFC, a date range and three counters, plus a
' list of per-item entries in details. The nested FieldName class holds the header's column names
' and its Details class holds the entry columns, so header and entries are mapped by separate
' constant sets. The class neither fills the counters nor creates the list; callers set both.
Namespace EntityObjects.Multiempresa

    Public Class CLS_BitacoraMultiempresa_Info

        Private _Id As Integer
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        ''' <summary>
        ''' FechaEjecucion/FechaTerminacion and FechaInicio/FechaFin are two separate date pairs,
        ''' and every Date field reads as Date.MinValue until assigned.
        ''' </summary>
        Private _FechaEjecucion As Date
        Public Property FechaEjecucion() As Date
            Get
                Return _FechaEjecucion
            End Get
            Set(ByVal value As Date)
                _FechaEjecucion = value
            End Set
        End Property

        Private _FechaTerminacion As Date
        Public Property FechaTerminacion() As Date
            Get
                Return _FechaTerminacion
            End Get
            Set(ByVal value As Date)
                _FechaTerminacion = value
            End Set
        End Property

        Private _FechaInicio As Date
        Public Property FechaInicio() As Date
            Get
                Return _FechaInicio
            End Get
            Set(ByVal value As Date)
                _FechaInicio = value
            End Set
        End Property

        Private _FechaFin As Date
        Public Property FechaFin() As Date
            Get
                Return _FechaFin
            End Get
            Set(ByVal value As Date)
                _FechaFin = value
            End Set
        End Property

        Private _RFC As String
        Public Property RFC() As String
            Get
                Return _RFC
            End Get
            Set(ByVal value As String)
                _RFC = value
            End Set
        End Property

        ''' <summary>
        ''' The three counters are independent Integers that start at 0; nothing here keeps them in
        ''' step with details or with each other.
        ''' </summary>
        Private _NumBuscados As Integer
        Public Property NumBuscados() As Integer
            Get
                Return _NumBuscados
            End Get
            Set(ByVal value As Integer)
                _NumBuscados = value
            End Set
        End Property

        Private _NumError As Integer
        Public Property NumError() As Integer
            Get
                Return _NumError
            End Get
            Set(ByVal value As Integer)
                _NumError = value
            End Set
        End Property

        Private _NumImportados As Integer
        Public Property NumImportados() As Integer
            Get
                Return _NumImportados
            End Get
            Set(ByVal value As Integer)
                _NumImportados = value
            End Set
        End Property

        ''' <summary>
        ''' Named FieldName, singular, unlike the FieldNames classes of the other entity types, so
        ''' references must use this exact name.
        ''' </summary>
        Public Class FieldName

            ''' <summary>
            ''' Id maps to NUM_DOC, the same key column name the entries use in Details.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const FechaEjecucion As String = "FechaEjecucion"
            Public Const FechaTerminacion As String = "FechaTerminacion"
            Public Const FechaInicio As String = "FechaInicio"
            Public Const FechaFin As String = "FechaFin"
            Public Const RFC As String = "RFC"
            Public Const NumBuscados As String = "NumBuscados"
            Public Const NumError As String = "NumError"
            Public Const NumImportados As String = "NumImportados"

            ''' <summary>
            ''' Column names for detailsInfo; each constant matches a detailsInfo property name,
            ''' with Id again mapped to NUM_DOC.
            ''' </summary>
            Public Class Details
                Public Const Id As String = "NUM_DOC"
                Public Const UUID As String = "UUID"
                Public Const FechaCreacion As String = "FechaCreacion"
                Public Const RealizadoPor As String = "RealizadoPor"
                Public Const Archivo As String = "Archivo"
                Public Const RFCEmpresa As String = "RFCEmpresa"
                Public Const Status As String = "Status"
                Public Const Mensaje As String = "Mensaje"
            End Class

        End Class

        ''' <summary>
        ''' A public field, not a property, and never initialised, so it is Nothing until a caller
        ''' assigns a list; adding entries before that throws NullReferenceException.
        ''' </summary>
        Public details As List(Of detailsInfo)
        ''' <summary>
        ''' One logged item from a run: the UUID handled, when it was created, who performed it, the
        ''' file, the company RFC, a status string and a message.
        ''' </summary>
        Public Class detailsInfo

            Private _Id As Integer
            Public Property Id() As Integer
                Get
                    Return _Id
                End Get
                Set(ByVal value As Integer)
                    _Id = value
                End Set
            End Property

            Private _UUID As String
            Public Property UUID() As String
                Get
                    Return _UUID
                End Get
                Set(ByVal value As String)
                    _UUID = value
                End Set
            End Property

            Private _FechaCreacion As Date
            Public Property FechaCreacion() As Date
                Get
                    Return _FechaCreacion
                End Get
                Set(ByVal value As Date)
                    _FechaCreacion = value
                End Set
            End Property

            Private _RealizadoPor As String
            Public Property RealizadoPor() As String
                Get
                    Return _RealizadoPor
                End Get
                Set(ByVal value As String)
                    _RealizadoPor = value
                End Set
            End Property

            Private _Archivo As String
            Public Property Archivo() As String
                Get
                    Return _Archivo
                End Get
                Set(ByVal value As String)
                    _Archivo = value
                End Set
            End Property

            Private _RFCEmpresa As String
            Public Property RFCEmpresa() As String
                Get
                    Return _RFCEmpresa
                End Get
                Set(ByVal value As String)
                    _RFCEmpresa = value
                End Set
            End Property

            ''' <summary>
            ''' Status is a free string; no set of allowed values is enforced here.
            ''' </summary>
            Private _Status As String
            Public Property Status() As String
                Get
                    Return _Status
                End Get
                Set(ByVal value As String)
                    _Status = value
                End Set
            End Property

            Private _Mensaje As String
            Public Property Mensaje() As String
                Get
                    Return _Mensaje
                End Get
                Set(ByVal value As String)
                    _Mensaje = value
                End Set
            End Property
        End Class

    End Class
End Namespace
