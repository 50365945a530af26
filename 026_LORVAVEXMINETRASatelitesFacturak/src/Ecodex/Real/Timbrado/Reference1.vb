Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace Ecodex.Real.Timbrado
    
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudTimbraXML", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SolicitudTimbraXML
        
        ''' <summary>
        ''' Order 0 to 3 fixes the sequence of elements inside the SolicitudTimbraXML wrapper
        ''' element. Renumbering or renaming a member changes the XML sent to the service.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveEmisor As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ComprobanteXML As ComprobanteXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public RFC As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Leaves every member at its default: Nothing for the strings and ComprobanteXML, and 0
        ''' for TransaccionID.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Sets each of the four body members from the argument of the same name. No argument is
        ''' checked, so Nothing values are sent as they are.
        ''' </summary>
        Public Sub New(ClaveEmisor As String, ComprobanteXML As ComprobanteXML, RFC As String, TransaccionID As Long)
            MyBase.New
            Me.ClaveEmisor = ClaveEmisor
            Me.ComprobanteXML = ComprobanteXML
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaTimbraXML", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class RespuestaTimbraXML
        
        ''' <summary>
        ''' Response members are read back in Order 0 to 2 from inside the RespuestaTimbraXML
        ''' wrapper. TimbraXML copies ComprobanteXML and TransaccionID out and returns Advertencias.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Advertencias As AdvertenciasValidacion
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ComprobanteXML As ComprobanteXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Assigns the three response members directly, with no validation.
        ''' </summary>
        Public Sub New(Advertencias As AdvertenciasValidacion, ComprobanteXML As ComprobanteXML, TransaccionID As Long)
            MyBase.New
            Me.Advertencias = Advertencias
            Me.ComprobanteXML = ComprobanteXML
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoCancelacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public NotInheritable Class ResultadoCancelacion
        Inherits Object
        Implements IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds elements the DataContractSerializer read but did not map to a member, so they can
        ''' be written back on a round trip. NonSerialized keeps this field out of binary
        ''' serialization of this Serializable class.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' UUIDField has no OptionalField attribute, which pairs with IsRequired on the UUID
        ''' property.
        ''' </summary>
        Private UUIDField As String
        
        ''' <summary>
        ''' OptionalField lets binary deserialization succeed when a stream has no value for this
        ''' field.
        ''' </summary>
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
        ''' IsRequired makes the DataContractSerializer fail deserialization when the UUID element
        ''' is absent. UUID has no Order, so it is written before Estatus.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property UUID() As String
            Get
                Return Me.UUIDField
            End Get
            Set
                ' The comparison is by reference, not by text. A different string instance with
                ' the same characters still replaces the field and raises PropertyChanged.
                ' Assigning the same instance, or Nothing over Nothing, raises nothing.
                If (Object.ReferenceEquals(Me.UUIDField, value) <> true) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged("UUID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 puts Estatus after UUID. Estatus is not required, so a missing element leaves it
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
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
        ''' RaiseEvent does nothing when no handler is attached, so setters are cheap when nobody
        ''' listens.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudCancelaTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SolicitudCancelaTimbrado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveEmisor As String
        
        ''' <summary>
        ''' The Guid array is sent as given. Nothing or an empty array goes to the service without
        ''' any local check.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ListadoCancelar() As System.Guid
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public RFC As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>  _
        Public TransaccionID As Long
        
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ClaveEmisor As String, ListadoCancelar() As System.Guid, RFC As String, TransaccionID As Long)
            MyBase.New
            Me.ClaveEmisor = ClaveEmisor
            Me.ListadoCancelar = ListadoCancelar
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudObtenerTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SolicitudObtenerTimbrado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveEmisor As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public RFC As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' TransaccionOriginal is a second transaction number sent next to UUID. ObtenerTimbrado
        ''' only ever sends it and never reads it back.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>  _
        Public TransaccionOriginal As Long
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=4)>  _
        Public UUID As String
        
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ClaveEmisor As String, RFC As String, TransaccionID As Long, TransaccionOriginal As Long, UUID As String)
            MyBase.New
            Me.ClaveEmisor = ClaveEmisor
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
            Me.TransaccionOriginal = TransaccionOriginal
            Me.UUID = UUID
        End Sub
    End Class
    
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public Class SolicitudHora
        
        ''' <summary>
        ''' SolicitudHora is not wrapped, so this TransaccionID element sits directly in the SOAP
        ''' body instead of inside a named wrapper element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public TransaccionID As Long
        
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(TransaccionID As Long)
            MyBase.New
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class TimbradoClient
        Inherits System.ServiceModel.ClientBase(Of Timbrado)
        Implements Timbrado
        
        ''' <summary>
        ''' Message-level implementation of Timbrado.TimbraXML. It forwards the request to
        ''' ClientBase's Channel, and any communication or fault exception reaches the caller
        ''' unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function TimbraXML(ByVal request As SolicitudTimbraXML) As RespuestaTimbraXML Implements Timbrado.TimbraXML
            Return MyBase.Channel.TimbraXML(request)
        End Function
        
        ''' <summary>
        ''' ComprobanteXML and TransaccionID are ByRef, so the caller's variables are replaced by
        ''' the response values. For example, a call made with TransaccionID = 5 leaves that
        ''' variable holding whatever TransaccionID the service returned.
        ''' </summary>
        Public Function TimbraXML(ByVal ClaveEmisor As String, ByRef ComprobanteXML As ComprobanteXML, ByVal RFC As String, ByRef TransaccionID As Long) As AdvertenciasValidacion
            Dim inValue As SolicitudTimbraXML = New SolicitudTimbraXML()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.ComprobanteXML = ComprobanteXML
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            ' The cast dispatches through the Timbrado interface to the message-level overload. If
            ' that call throws, the assignments below never run and both ByRef arguments keep
            ' their input values.
            Dim retVal As RespuestaTimbraXML = CType(Me,Timbrado).TimbraXML(inValue)
            ComprobanteXML = retVal.ComprobanteXML
            TransaccionID = retVal.TransaccionID
            Return retVal.Advertencias
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CancelaTimbrado(ByVal request As SolicitudCancelaTimbrado) As RespuestaCancelaTimbrado Implements Timbrado.CancelaTimbrado
            Return MyBase.Channel.CancelaTimbrado(request)
        End Function
        
        ''' <summary>
        ''' Only TransaccionID is written back. The cancellation results come back as the return
        ''' value, taken from RespuestaCancelaTimbrado.Resultado.
        ''' </summary>
        Public Function CancelaTimbrado(ByVal ClaveEmisor As String, ByVal ListadoCancelar() As System.Guid, ByVal RFC As String, ByRef TransaccionID As Long) As ListaResultadoCancelacion
            Dim inValue As SolicitudCancelaTimbrado = New SolicitudCancelaTimbrado()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.ListadoCancelar = ListadoCancelar
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            ' As in TimbraXML, an exception here leaves TransaccionID unchanged, because the
            ' write-back comes after the call.
            Dim retVal As RespuestaCancelaTimbrado = CType(Me,Timbrado).CancelaTimbrado(inValue)
            TransaccionID = retVal.TransaccionID
            Return retVal.Resultado
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function ObtenerTimbrado(ByVal request As SolicitudObtenerTimbrado) As RespuestaObtenerTimbrado Implements Timbrado.ObtenerTimbrado
            Return MyBase.Channel.ObtenerTimbrado(request)
        End Function
        
        ''' <summary>
        ''' TransaccionOriginal and UUID are ByVal and only sent. TransaccionID is updated from the
        ''' response, and the returned ComprobanteXML comes from RespuestaObtenerTimbrado.
        ''' </summary>
        Public Function ObtenerTimbrado(ByVal ClaveEmisor As String, ByVal RFC As String, ByRef TransaccionID As Long, ByVal TransaccionOriginal As Long, ByVal UUID As String) As ComprobanteXML
            Dim inValue As SolicitudObtenerTimbrado = New SolicitudObtenerTimbrado()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            inValue.TransaccionOriginal = TransaccionOriginal
            inValue.UUID = UUID
            Dim retVal As RespuestaObtenerTimbrado = CType(Me,Timbrado).ObtenerTimbrado(inValue)
            TransaccionID = retVal.TransaccionID
            Return retVal.ComprobanteXML
        End Function
        
        ''' <summary>
        ''' This implementation of Timbrado.ObtenerHoraServidor has its own name. The public
        ''' ObtenerHoraServidor below reaches it through the interface cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function Ecodex_Real_Timbrado_Timbrado_ObtenerHoraServidor(ByVal request As SolicitudHora) As RespuestaHoraSistema Implements Timbrado.ObtenerHoraServidor
            Return MyBase.Channel.ObtenerHoraServidor(request)
        End Function
        
        ''' <summary>
        ''' Unlike the other wrappers, TransaccionID is ByVal here, so the response's transaction
        ''' number is not returned. FechaHora comes back as the service's string, and nothing here
        ''' parses it.
        ''' </summary>
        Public Function ObtenerHoraServidor(ByVal TransaccionID As Long) As String
            Dim inValue As SolicitudHora = New SolicitudHora()
            inValue.TransaccionID = TransaccionID
            Dim retVal As RespuestaHoraSistema = CType(Me,Timbrado).ObtenerHoraServidor(inValue)
            Return retVal.FechaHora
        End Function
    End Class
End Namespace
