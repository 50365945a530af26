' Defines the wire shapes for a stamping web service client. Four data-contract classes carry
' fault details and per-item cancellation results. Eight message-contract classes fix the body
' layout of the requests and responses for stamping an XML voucher, fetching a stamp, cancelling
' by a list of GUIDs and asking for the server time. DataContractSerializer fills the
' data-contract classes, which keep unrecognised incoming elements in ExtensionData so they
' survive a round trip, and their setters raise PropertyChanged only when the stored value
' changes. The message classes are plain holders whose constructors copy arguments into public
' fields without checks. Every request carries a Long TransaccionID, and three of the four
' responses carry one as well.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Ecodex.Test.Timbrado
    
    ''' <summary>
    ''' Fault detail with a required RFC and Numero and optional Descripcion and Evento text. The
    ''' DataContract Name and Namespace, not the class name, set the XML element name, so renaming
    ''' the class leaves the wire format unchanged. A namespace that differs from the one the
    ''' service sends stops the serializer from matching the element.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class FallaServicio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this field out of classic [Serializable] binary formatting.
        ''' DataContractSerializer reaches the data through the ExtensionData property instead.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' This field has no OptionalField mark, so classic binary deserialization of a stream that
        ''' lacks it fails instead of leaving Nothing.
        ''' </summary>
        Private RFCField As String
        
        Private NumeroField As Integer
        
        ''' <summary>
        ''' OptionalField lets classic binary deserialization accept streams written without this
        ''' field and leave it as Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EventoField As String
        
        ''' <summary>
        ''' Only the data-member setters raise this event. Assigning ExtensionData never does.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' While reading, DataContractSerializer stores here any elements that match no member of
        ''' this class, and it writes them back out on serialization. Setting this to Nothing
        ''' discards them.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization throw when the RFC element is missing. With no Order,
        ''' RFC takes the default position ahead of every ordered member, so it is written first.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                ' ReferenceEquals tests string identity, not content. Assigning "ABC" while a
                ' different "ABC" instance is stored still stores it and raises RFC. Assigning
                ' Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required at position 1. A missing Numero element throws during deserialization rather
        ''' than quietly leaving 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                ' Integers compare by value here. Setting 5 while 5 is stored does nothing, and
                ' setting 6 stores it and raises "Numero" once.
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged("Numero")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Not required, so an absent Descripcion element just leaves the field Nothing with no
        ''' error.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> true) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 3 makes Evento the last element of this contract. Reordering these numbers changes
        ''' both the XML written and the sequence the serializer expects when reading.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EventoField, value) <> true) Then
                    Me.EventoField = value
                    Me.RaisePropertyChanged("Evento")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' VB's RaiseEvent does nothing when no handler is attached, so no null check is needed.
        ''' The name passed must match the property name exactly, because binding listeners match on
        ''' that string.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Session fault detail with a required RFC and an optional Integer Estatus and Descripcion.
    ''' Unlike the other two fault classes it has no Numero or Evento.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class FallaSesion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private RFCField As String
        
        ''' <summary>
        ''' OptionalField on a value type means an older binary stream without this field leaves
        ''' Estatus at 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Not IsRequired, unlike Numero in the other fault classes. An absent element leaves 0,
        ''' which cannot be told apart from a sent 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Estatus() As Integer
            Get
                Return Me.EstatusField
            End Get
            Set
                ' Value comparison, so reassigning the current status raises no PropertyChanged.
                If (Me.EstatusField.Equals(value) <> true) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> true) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Validation fault detail that repeats FallaServicio's RFC, Numero and Descripcion at the same
    ''' positions and adds Nodo, Antecedente and Sugerencia. Evento moves from Order 3 to Order 6,
    ''' so the two classes cannot read each other's XML element for element.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class FallaValidacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private RFCField As String
        
        Private NumeroField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NodoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AntecedenteField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SugerenciaField As String
        
        ''' <summary>
        ''' Same optional Evento text as in FallaServicio, but it is written last here because of
        ''' its Order of 6.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EventoField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required just as in FallaServicio. A validation fault without Numero fails to
        ''' deserialize.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged("Numero")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> true) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Orders 3 to 6 fix the sequence Nodo, Antecedente, Sugerencia, Evento after Descripcion.
        ''' All four are optional and stay Nothing when absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Nodo() As String
            Get
                Return Me.NodoField
            End Get
            Set
                ' Reference comparison as in the other string setters. An equal but distinct
                ' string still raises "Nodo".
                If (Object.ReferenceEquals(Me.NodoField, value) <> true) Then
                    Me.NodoField = value
                    Me.RaisePropertyChanged("Nodo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property Antecedente() As String
            Get
                Return Me.AntecedenteField
            End Get
            Set
                If (Object.ReferenceEquals(Me.AntecedenteField, value) <> true) Then
                    Me.AntecedenteField = value
                    Me.RaisePropertyChanged("Antecedente")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property Sugerencia() As String
            Get
                Return Me.SugerenciaField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SugerenciaField, value) <> true) Then
                    Me.SugerenciaField = value
                    Me.RaisePropertyChanged("Sugerencia")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EventoField, value) <> true) Then
                    Me.EventoField = value
                    Me.RaisePropertyChanged("Evento")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Every setter in this class routes through here, each passing its own property name as a
        ''' literal.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body for a cancellation. IsWrapped wraps Resultado and then TransaccionID inside a
    ''' single RespuestaCancelaTimbrado element in the service namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaCancelaTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class RespuestaCancelaTimbrado
        
        ''' <summary>
        ''' Order 0 puts the cancellation result list first inside the wrapper, and its element
        ''' content follows that type's own contract.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Resultado As ListaResultadoCancelacion
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Assigns both values as given. A Nothing Resultado is accepted and simply stored.
        ''' </summary>
        Public Sub New(ByVal Resultado As ListaResultadoCancelacion, ByVal TransaccionID As Long)
            MyBase.New
            Me.Resultado = Resultado
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    ''' <summary>
    ''' IsWrapped is false, so the FechaHora element sits directly in the message body with no
    ''' wrapper. This response carries no TransaccionID.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RespuestaHoraSistema
        
        ''' <summary>
        ''' The time arrives as text, not DateTime, so any parsing and its format are left to the
        ''' caller.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public FechaHora As String
        
        Public Sub New(ByVal FechaHora As String)
            MyBase.New
            Me.FechaHora = FechaHora
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for fetching an existing stamp. It is wrapped like the cancellation response, with
    ''' the voucher XML first and the transaction number second.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaObtenerTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class RespuestaObtenerTimbrado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ComprobanteXML As ComprobanteXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Stores the references passed in. The ComprobanteXML object is held as is, not cloned.
        ''' </summary>
        Public Sub New(ByVal ComprobanteXML As ComprobanteXML, ByVal TransaccionID As Long)
            MyBase.New
            Me.ComprobanteXML = ComprobanteXML
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for a stamping request. Inside one RespuestaTimbraXML wrapper it carries validation
    ''' warnings at Order 0, the voucher at Order 1 and the transaction number at Order 2.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaTimbraXML", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class RespuestaTimbraXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Advertencias As AdvertenciasValidacion
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ComprobanteXML As ComprobanteXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Parameter order matches the body Order values, so positional construction mirrors the
        ''' element sequence on the wire.
        ''' </summary>
        Public Sub New(ByVal Advertencias As AdvertenciasValidacion, ByVal ComprobanteXML As ComprobanteXML, ByVal TransaccionID As Long)
            MyBase.New
            Me.Advertencias = Advertencias
            Me.ComprobanteXML = ComprobanteXML
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    ''' <summary>
    ''' Result for one cancelled item, with a required UUID and an optional Estatus. Here Estatus is
    ''' String, while in FallaSesion it is Integer, so the two cannot be handled alike.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoCancelacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class ResultadoCancelacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Stored as text even though cancellation requests send Guid values, so any comparison
        ''' against those Guids needs a conversion.
        ''' </summary>
        Private UUIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Required, so a result element without UUID fails to deserialize. Without an Order it is
        ''' written before Estatus.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property UUID() As String
            Get
                Return Me.UUIDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UUIDField, value) <> true) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged("UUID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set
                ' An Estatus string equal to the current one but held in a different instance
                ' still raises PropertyChanged.
                If (Object.ReferenceEquals(Me.EstatusField, value) <> true) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Cancellation request wrapped as SolicitudCancelaTimbrado. Its members are ordered
    ''' ClaveEmisor, ListadoCancelar, RFC, TransaccionID, which is alphabetical by name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudCancelaTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class SolicitudCancelaTimbrado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveEmisor As String
        
        ''' <summary>
        ''' Each Guid in the array becomes one list item in the body. An empty array sends an empty
        ''' list, and Nothing sends no items.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ListadoCancelar() As System.Guid
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public RFC As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' ClaveEmisor and RFC are both String, so swapping them at a call site compiles without
        ''' complaint. Only the parameter names keep them apart.
        ''' </summary>
        Public Sub New(ByVal ClaveEmisor As String, ByVal ListadoCancelar() As System.Guid, ByVal RFC As String, ByVal TransaccionID As Long)
            MyBase.New
            Me.ClaveEmisor = ClaveEmisor
            ' Stores the caller's array reference rather than a copy. Changes the caller makes to
            ' the array before the message is sent appear in the request.
            Me.ListadoCancelar = ListadoCancelar
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    ''' <summary>
    ''' Time request with IsWrapped false, so TransaccionID is the only element, placed directly in
    ''' the body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SolicitudHora
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public TransaccionID As Long
        
        Public Sub New(ByVal TransaccionID As Long)
            MyBase.New
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    ''' <summary>
    ''' Request to fetch a stamp, wrapped as SolicitudObtenerTimbrado. It carries the issuer key and
    ''' RFC, the request's own TransaccionID, a second Long TransaccionOriginal and a UUID string.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudObtenerTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class SolicitudObtenerTimbrado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveEmisor As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public RFC As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Order 3, between TransaccionID and UUID. Both Long values follow the same pattern, so
        ''' confusing them at the call site goes undetected.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>  _
        Public TransaccionOriginal As Long
        
        ''' <summary>
        ''' Sent as a plain string, unlike the Guid array in the cancellation request. Its format is
        ''' not checked here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=4)>  _
        Public UUID As String
        
        ''' <summary>
        ''' Takes all five members in body order and assigns them without validation. Nothing
        ''' strings are sent as given.
        ''' </summary>
        Public Sub New(ByVal ClaveEmisor As String, ByVal RFC As String, ByVal TransaccionID As Long, ByVal TransaccionOriginal As Long, ByVal UUID As String)
            MyBase.New
            Me.ClaveEmisor = ClaveEmisor
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
            Me.TransaccionOriginal = TransaccionOriginal
            Me.UUID = UUID
        End Sub
    End Class
    
    ''' <summary>
    ''' Stamping request wrapped as SolicitudTimbraXML, carrying the issuer key, the voucher, the
    ''' RFC and the transaction number in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudTimbraXML", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class SolicitudTimbraXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveEmisor As String
        
        ''' <summary>
        ''' Order 1 places the voucher between the two string members ClaveEmisor and RFC.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ComprobanteXML As ComprobanteXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public RFC As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' As with the cancellation request, ClaveEmisor and RFC are adjacent String parameters at
        ''' positions one and three, so a swapped call still compiles. The ComprobanteXML reference
        ''' is stored without copying.
        ''' </summary>
        Public Sub New(ByVal ClaveEmisor As String, ByVal ComprobanteXML As ComprobanteXML, ByVal RFC As String, ByVal TransaccionID As Long)
            MyBase.New
            Me.ClaveEmisor = ClaveEmisor
            Me.ComprobanteXML = ComprobanteXML
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
End Namespace
