' Defines the SOAP data contracts and the WCF client proxy that a caller uses to query account
' status, register clients and request certificate tokens from the remote service. The
' ClientesClient methods wrap caller arguments in request message types, send them over the
' channel inherited from ClientBase, and unwrap single fields from the replies. The reply data
' arrives as the contract classes here, which the DataContractSerializer fills through their
' setters. Each contract class stores unrecognised elements in ExtensionData and raises
' PropertyChanged when a setter stores a new value, so bound views can refresh.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel


Namespace Ecodex.Real.Clientes
    

    ''' <summary>
    ''' Certificate record whose four string members are all optional on the wire; a missing element
    ''' leaves its field Nothing, and NoCertificado has no Order, so it is serialized before the
    ''' ordered members 1 to 3.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CertificadoCargado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class CertificadoCargado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML elements the contract does not know, so a deserialized object written back out
        ''' keeps them; NonSerialized keeps this field out of binary serialization, where it has no
        ''' meaning.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization accept a stream that lacks this field instead
        ''' of failing, and the same applies to each field marked this way below.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NoCertificadoField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaInicialField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaFinalField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As String
        
        '''<summary>
        '''Obtiene o establece datos de extensión.
        '''</summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Set by the serializer during deserialization through IExtensibleDataObject; user
                ' code normally leaves it untouched.
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NoCertificado() As String
            Get
                Return Me.NoCertificadoField
            End Get
            Set
                ' The test is reference identity, not string content, so assigning an equal string
                ' held in a different instance still stores it and raises PropertyChanged;
                ' assigning the same instance, or Nothing over Nothing, does neither.
                If (Object.ReferenceEquals(Me.NoCertificadoField, value) <> true) Then
                    Me.NoCertificadoField = value
                    ' The property name sent to listeners is taken from StringTable.a with a fixed
                    ' key; each property of this class passes a different key.
                    Me.RaisePropertyChanged(StringTable.a(-371861677))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property FechaInicial() As String
            Get
                Return Me.FechaInicialField
            End Get
            Set
                ' Same reference-identity rule as NoCertificado: the field is replaced and the
                ' event raised only when the new reference differs from the stored one.
                If (Object.ReferenceEquals(Me.FechaInicialField, value) <> true) Then
                    Me.FechaInicialField = value
                    Me.RaisePropertyChanged(StringTable.a(-371861689))
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 places this element after FechaInicial when written, and the serializer expects
        ''' it in that position when reading.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property FechaFinal() As String
            Get
                Return Me.FechaFinalField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaFinalField, value) <> true) Then
                    Me.FechaFinalField = value
                    Me.RaisePropertyChanged(StringTable.a(-371861644))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EstatusField, value) <> true) Then
                    Me.EstatusField = value
                    ' Estatus in CuentaEstatus passes the same StringTable key, so both classes
                    ' report the same property name for their status member.
                    Me.RaisePropertyChanged(StringTable.a(-371861653))
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' With no handlers attached, RaiseEvent does nothing, so setters are harmless on objects
        ''' nobody observes.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Handlers run synchronously on the thread that called the setter, including the
            ' serializer's thread while a reply is being read.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Certificate token contract: a required GUID plus optional creation and expiry dates; a reply
    ''' lacking the UUID element is rejected by the DataContractSerializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClaveCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class ClaveCertificado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Not marked OptionalField, so binary deserialization requires it, in line with IsRequired
        ''' on its data member.
        ''' </summary>
        Private UUIDField As System.Guid
        
        ''' <summary>
        ''' Date is a value type, so when the element is absent this stays at Date.MinValue rather
        ''' than Nothing; check for that value before treating it as a real date.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaCreacionField As Date
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaExpiracionField As Date
        
        '''<summary>
        '''Obtiene o establece datos de extensión.
        '''</summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property UUID() As System.Guid
            Get
                Return Me.UUIDField
            End Get
            Set
                ' Guid.Equals compares values, so unlike the string setters this raises the event
                ' only when the GUID actually changes; setting Guid.Empty on a new instance raises
                ' nothing.
                If (Me.UUIDField.Equals(value) <> true) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862379))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property FechaCreacion() As Date
            Get
                Return Me.FechaCreacionField
            End Get
            Set
                ' DateTime.Equals compares ticks only, so a value that differs just in Kind, such
                ' as UTC against local with the same ticks, counts as unchanged and is not stored.
                If (Me.FechaCreacionField.Equals(value) <> true) Then
                    Me.FechaCreacionField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862398))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property FechaExpiracion() As Date
            Get
                Return Me.FechaExpiracionField
            End Get
            Set
                ' Same tick comparison as FechaCreacion, so assigning Date.MinValue to a fresh
                ' instance leaves it unchanged and silent.
                If (Me.FechaExpiracionField.Equals(value) <> true) Then
                    Me.FechaExpiracionField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862346))
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Proxy for the Clientes service contract; each operation appears twice, once as the interface
    ''' implementation taking the wrapped message and once as a convenience method taking plain
    ''' arguments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ClientesClient
        Inherits System.ServiceModel.ClientBase(Of Clientes)
        Implements Clientes
        
        ''' <summary>
        ''' Interface implementation that forwards the message unchanged to the channel;
        ''' EditorBrowsable Advanced hides it from IntelliSense in favour of the overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta Implements Clientes.EstatusCuenta
            Return MyBase.Channel.EstatusCuenta(request)
        End Function
        
        ''' <summary>
        ''' TransaccionID is passed in and then overwritten with the value from the reply, and
        ''' ListaCertificados is always assigned from the reply, so callers should pass variables
        ''' rather than expect their inputs kept.
        ''' </summary>
        Public Function EstatusCuenta(ByVal RFC As String, ByRef TransaccionID As Long, <System.Runtime.InteropServices.OutAttribute()> ByRef ListaCertificados As ListaCertificados) As CuentaEstatus
            Dim inValue As SolicitudEstatusCuenta = New SolicitudEstatusCuenta()
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            ' The cast to Clientes makes this call bind to the interface method above, not to this
            ' overload, so the message reaches the channel.
            Dim retVal As RespuestaEstatusCuenta = CType(Me,Clientes).EstatusCuenta(inValue)
            ' Both output fields are copied before returning, so the caller receives all three
            ' parts of the reply from one call.
            ListaCertificados = retVal.ListaCertificados
            TransaccionID = retVal.TransaccionID
            Return retVal.Estatus
        End Function
        
        ''' <summary>
        ''' The long name avoids a clash with the convenience Registrar below, which takes a
        ''' different parameter type; it still implements Clientes.Registrar.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Real_Clientes_Clientes_Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente Implements Clientes.Registrar
            Return MyBase.Channel.Registrar(request)
        End Function
        
        ''' <summary>
        ''' Wraps the caller's request in the SolicitudRegistroCliente1 message and returns only the
        ''' Respuesta part of the reply, dropping anything else the reply carries.
        ''' </summary>
        Public Function Registrar(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente) As ResultadoRegistroEmisor
            Dim inValue As SolicitudRegistroCliente1 = New SolicitudRegistroCliente1()
            inValue.SolicitudRegistroCliente = SolicitudRegistroCliente
            ' Calling through the interface reaches the renamed method above, because no public
            ' method of this class named Registrar accepts the wrapper type.
            Dim retVal As RespuestaRegistroCliente = CType(Me,Clientes).Registrar(inValue)
            Return retVal.Respuesta
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Real_Clientes_Clientes_TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado Implements Clientes.TokenCertificado
            Return MyBase.Channel.TokenCertificado(request)
        End Function
        
        ''' <summary>
        ''' Same wrap-and-unwrap pattern as Registrar: the request goes in a
        ''' SolicitudTokenCertificado1 message and only the ClaveCertificado from the reply is
        ''' returned.
        ''' </summary>
        Public Function TokenCertificado(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado) As ClaveCertificado
            Dim inValue As SolicitudTokenCertificado1 = New SolicitudTokenCertificado1()
            inValue.SolicitudTokenCertificado = SolicitudTokenCertificado
            ' Channel errors and service faults surface here as exceptions from the underlying
            ' channel, and nothing in this method catches them.
            Dim retVal As RespuestaSolicitudTokenCertificado = CType(Me,Clientes).TokenCertificado(inValue)
            Return retVal.ClaveCertificado
        End Function
    End Class
    
    ''' <summary>
    ''' Account status reply contract with three optional string members: RFC is unordered and
    ''' written first, then Codigo and Estatus.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CuentaEstatus", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class CuentaEstatus
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodigoField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As String
        
        '''<summary>
        '''Obtiene o establece datos de extensión.
        '''</summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                ' String setters in this class use the same reference-identity check, so equal
                ' text held in a new instance still triggers a change notification.
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    ' The RFC properties of Emisor and FallaServicio pass this same StringTable
                    ' key, so all three report one property name.
                    Me.RaisePropertyChanged(StringTable.a(-371862360))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Codigo() As String
            Get
                Return Me.CodigoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CodigoField, value) <> true) Then
                    Me.CodigoField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862314))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EstatusField, value) <> true) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged(StringTable.a(-371861653))
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Issuer contract; RFC and RazonSocial both lack an Order and are written first, by name,
    ''' followed by Nombre at Order 2 and CorreoElectronico at Order 3. No member uses Order 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Emisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class Emisor
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RazonSocialField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NombreField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CorreoElectronicoField As String
        
        '''<summary>
        '''Obtiene o establece datos de extensión.
        '''</summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862360))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RazonSocial() As String
            Get
                Return Me.RazonSocialField
            End Get
            Set
                ' A null assignment over a non-null value passes the identity test, clears the
                ' field and raises the event.
                If (Object.ReferenceEquals(Me.RazonSocialField, value) <> true) Then
                    Me.RazonSocialField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862335))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Nombre() As String
            Get
                Return Me.NombreField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NombreField, value) <> true) Then
                    Me.NombreField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862281))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property CorreoElectronico() As String
            Get
                Return Me.CorreoElectronicoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CorreoElectronicoField, value) <> true) Then
                    Me.CorreoElectronicoField = value
                    ' The value is stored as given; no format check is applied to the address
                    ' here.
                    Me.RaisePropertyChanged(StringTable.a(-371862302))
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Fault detail contract whose RFC and Numero must both be present in the XML, while
    ''' Descripcion and Evento may be missing and then stay Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public NotInheritable Class FallaServicio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Neither this field nor NumeroField carries OptionalField, so binary deserialization
        ''' requires both, matching their IsRequired data members.
        ''' </summary>
        Private RFCField As String
        
        ''' <summary>
        ''' Integer defaults to 0, so a new instance already reports Numero as 0 before any value is
        ''' set.
        ''' </summary>
        Private NumeroField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EventoField As String
        
        '''<summary>
        '''Obtiene o establece datos de extensión.
        '''</summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired means the element must exist in the XML, but it can still carry a nil value
        ''' and leave the field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862360))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                ' Integer.Equals compares values, so setting 0 on a fresh instance stores nothing
                ' and raises no event.
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862502))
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
                    Me.RaisePropertyChanged(StringTable.a(-371862523))
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set
                ' Same reference-identity rule as the other string setters in this class.
                If (Object.ReferenceEquals(Me.EventoField, value) <> true) Then
                    Me.EventoField = value
                    Me.RaisePropertyChanged(StringTable.a(-371862469))
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEventArgs carries only the name, so listeners must read the property
            ' again to get the new value.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
