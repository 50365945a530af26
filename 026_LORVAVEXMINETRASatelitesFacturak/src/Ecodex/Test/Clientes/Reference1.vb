' Data contracts for certificate information, plus ClientesClient, a WCF proxy for the service's
' Clientes contract. The client follows one pattern: each convenience method puts its arguments
' into a request message, calls the message-level member through the Clientes interface, which
' forwards to ClientBase's Channel, and then unpacks the response. EstatusCuenta overwrites two
' ByRef arguments, while Registrar and TokenCertificado wrap one argument and return one field.
' CertificadoCargado carries only optional strings. ClaveCertificado carries a required Guid and
' two dates, and its setters compare by value.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace Ecodex.Test.Clientes
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CertificadoCargado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public NotInheritable Class CertificadoCargado
        Inherits Object
        Implements IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Keeps elements the serializer could not map to a member, so they survive a read and
        ''' write cycle. It is excluded from binary serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' All four string fields are OptionalField and none of their DataMembers is required. Any
        ''' of them can come back Nothing when the service omits the element.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NoCertificadoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaInicialField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaFinalField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As String
        
        <System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' NoCertificado has no Order, so it is serialized before the members numbered 1 to 3.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NoCertificado() As String
            Get
                Return Me.NoCertificadoField
            End Get
            Set
                ' The check is by reference, so an equal string in a new instance still raises
                ' PropertyChanged.
                If (Object.ReferenceEquals(Me.NoCertificadoField, value) <> true) Then
                    Me.NoCertificadoField = value
                    Me.RaisePropertyChanged("NoCertificado")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' FechaInicial is kept as the text the service sent. Nothing here parses it as a date or
        ''' checks it against FechaFinal.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property FechaInicial() As String
            Get
                Return Me.FechaInicialField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaInicialField, value) <> true) Then
                    Me.FechaInicialField = value
                    Me.RaisePropertyChanged("FechaInicial")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property FechaFinal() As String
            Get
                Return Me.FechaFinalField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaFinalField, value) <> true) Then
                    Me.FechaFinalField = value
                    Me.RaisePropertyChanged("FechaFinal")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 3 makes Estatus the last element of CertificadoCargado.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EstatusField, value) <> true) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each setter passes its own property name here. RaiseEvent does nothing when no handler
        ''' is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClaveCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public NotInheritable Class ClaveCertificado
        Inherits Object
        Implements IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Guid is a value type, so UUIDField is Guid.Empty until it is set or deserialized, never
        ''' Nothing.
        ''' </summary>
        Private UUIDField As System.Guid
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaCreacionField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaExpiracionField As Date
        
        <System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization fail when the UUID element is missing. Without it, a
        ''' missing element could not be told apart from Guid.Empty.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property UUID() As System.Guid
            Get
                Return Me.UUIDField
            End Get
            Set
                ' Value comparison: assigning a Guid equal to the stored one, even one parsed
                ' separately from the same text, raises no event.
                If (UUIDField.Equals(value) <> true) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged("UUID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property FechaCreacion() As Date
            Get
                Return Me.FechaCreacionField
            End Get
            Set
                ' Date.Equals compares ticks only, so two dates with the same ticks but different
                ' Kind count as equal and raise no event.
                If (FechaCreacionField.Equals(value) <> true) Then
                    Me.FechaCreacionField = value
                    Me.RaisePropertyChanged("FechaCreacion")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property FechaExpiracion() As Date
            Get
                Return Me.FechaExpiracionField
            End Get
            Set
                If (FechaExpiracionField.Equals(value) <> true) Then
                    Me.FechaExpiracionField = value
                    Me.RaisePropertyChanged("FechaExpiracion")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class ClientesClient
        Inherits System.ServiceModel.ClientBase(Of Clientes)
        Implements Clientes
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta Implements Clientes.EstatusCuenta
            Return MyBase.Channel.EstatusCuenta(request)
        End Function
        
        ''' <summary>
        ''' ListaCertificados and TransaccionID are ByRef and replaced by the response values, and
        ''' the account status is returned. The incoming ListaCertificados value is never read or
        ''' sent.
        ''' </summary>
        Public Function EstatusCuenta(ByVal RFC As String, ByRef TransaccionID As Long, ByRef ListaCertificados As ListaCertificados) As CuentaEstatus
            Dim inValue As SolicitudEstatusCuenta = New SolicitudEstatusCuenta()
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            ' The cast reaches the message-level EstatusCuenta. If it throws, both ByRef arguments
            ' keep their input values because the copies come after the call.
            Dim retVal As RespuestaEstatusCuenta = CType(Me,Clientes).EstatusCuenta(inValue)
            ListaCertificados = retVal.ListaCertificados
            TransaccionID = retVal.TransaccionID
            Return retVal.Estatus
        End Function
        
        ''' <summary>
        ''' This implementation of Clientes.Registrar has its own name, so the public Registrar
        ''' reaches it only through the interface cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Test_Clientes_Clientes_Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente Implements Clientes.Registrar
            Return MyBase.Channel.Registrar(request)
        End Function
        
        ''' <summary>
        ''' Wraps the caller's SolicitudRegistroCliente in a SolicitudRegistroCliente1 message. Only
        ''' the Respuesta field of the reply is returned.
        ''' </summary>
        Public Function Registrar(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente) As ResultadoRegistroEmisor
            Dim inValue As SolicitudRegistroCliente1 = New SolicitudRegistroCliente1()
            inValue.SolicitudRegistroCliente = SolicitudRegistroCliente
            Dim retVal As RespuestaRegistroCliente = CType(Me,Clientes).Registrar(inValue)
            Return retVal.Respuesta
        End Function
        
        ''' <summary>
        ''' Forwards to the channel like the others, and faults propagate to the caller unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Test_Clientes_Clientes_TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado Implements Clientes.TokenCertificado
            Return MyBase.Channel.TokenCertificado(request)
        End Function
        
        ''' <summary>
        ''' Same wrapping pattern as Registrar. The request object goes into a
        ''' SolicitudTokenCertificado1, and only the reply's ClaveCertificado, a UUID with creation
        ''' and expiry dates, is returned.
        ''' </summary>
        Public Function TokenCertificado(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado) As ClaveCertificado
            Dim inValue As SolicitudTokenCertificado1 = New SolicitudTokenCertificado1()
            inValue.SolicitudTokenCertificado = SolicitudTokenCertificado
            Dim retVal As RespuestaSolicitudTokenCertificado = CType(Me,Clientes).TokenCertificado(inValue)
            Return retVal.ClaveCertificado
        End Function
    End Class
End Namespace
