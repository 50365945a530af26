' Defines five data contracts and three response message contracts for a web service whose
' elements live in a single CFDI namespace URI. WCF's DataContractSerializer reads and writes the
' data-contract classes using that namespace and the member sequence fixed by each DataMember
' Order. The message-contract classes lay out the SOAP body of a reply and expose their parts as
' public fields. Each data-contract class keeps unrecognised incoming elements in ExtensionData,
' so they survive a round trip. Each class also raises PropertyChanged from its setters, so bound
' UI or other code can follow edits.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace Ecodex.Test.Clientes
    
    ''' <summary>
    ''' Sealed data contract named CuentaEstatus with three optional string members. Serializable
    ''' also admits field-based formatters, which is why the fields carry OptionalField and
    ''' NonSerialized markers as well as the DataMember attributes on the properties.
    ''' DebuggerStepThrough makes the debugger step over these accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Runtime.Serialization.DataContractAttribute(Name:="CuentaEstatus", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     Serializable()>  _
    Public NotInheritable Class CuentaEstatus
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML elements the serializer read but could not map to any member, so writing the
        ''' object back emits them again. NonSerialized keeps this buffer out of field-based
        ''' serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a field-based deserializer accept a stream that lacks this field and
        ''' leave it Nothing instead of failing. CodigoField and EstatusField below are marked the
        ''' same way.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodigoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As String
        
        ''' <summary>
        ''' Browsable(false) hides this plumbing from property grids. The serializer fills it while
        ''' reading and consumes it while writing, so other code normally leaves it alone.
        ''' </summary>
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
        ''' With no Order given, RFC takes the default position and is written before Codigo (Order
        ''' 1) and Estatus (Order 2). Because it is not IsRequired, a reply without an RFC element
        ''' leaves the property Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                ' The guard compares string references, not contents. Assigning the very same
                ' instance stores nothing and stays silent, but equal text held in a different
                ' String object is stored and raises PropertyChanged. For example, if RFC holds a
                ' string, reassigning that object does nothing, while assigning a newly
                ' concatenated copy of the same text fires "RFC".
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.OnPropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 places Codigo after RFC in the XML. Changing these Order values changes the
        ''' element sequence the serializer expects, so they have to agree with the service's
        ''' schema.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Codigo() As String
            Get
                Return Me.CodigoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CodigoField, value) <> true) Then
                    Me.CodigoField = value
                    Me.OnPropertyChanged("Codigo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Estatus is a String here, unlike the Integer Estatus in FallaSesion, so the two cannot
        ''' share handling code without conversion.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EstatusField, value) <> true) Then
                    Me.EstatusField = value
                    Me.OnPropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by OnPropertyChanged with only the property name as payload, so a subscriber must
        ''' read the new value back from the property.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected inside a NotInheritable class, so only this class's own setters call it.
        ''' </summary>
        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            ' In Visual Basic, RaiseEvent does nothing when no handler is attached, so the setters
            ' need no null check before notifying.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Sealed data contract named Emisor with four string members, none of them IsRequired, so any
    ''' subset may be absent on the wire. Like CuentaEstatus, it keeps unknown elements and notifies
    ''' on each stored change.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Runtime.Serialization.DataContractAttribute(Name:="Emisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     Serializable()>  _
    Public NotInheritable Class Emisor
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same role as in CuentaEstatus: a per-instance store for unmapped elements, excluded from
        ''' field-based serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RazonSocialField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NombreField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CorreoElectronicoField As String
        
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
        ''' RFC and RazonSocial both use the default Order, so the serializer orders that pair by
        ''' member name. Both are placed ahead of Nombre (Order 2) and CorreoElectronico (Order 3).
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                ' Same reference guard as the other string setters. Only a different String
                ' instance is stored and announced.
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.OnPropertyChanged("RFC")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RazonSocial() As String
            Get
                Return Me.RazonSocialField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RazonSocialField, value) <> true) Then
                    Me.RazonSocialField = value
                    Me.OnPropertyChanged("RazonSocial")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order starts at 2 here because the two preceding members share the default slot. Only
        ''' the relative order of the values matters, so the gap has no effect.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Nombre() As String
            Get
                Return Me.NombreField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NombreField, value) <> true) Then
                    Me.NombreField = value
                    Me.OnPropertyChanged("Nombre")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' CorreoElectronico is last (Order 3) and optional. A reply that stops after Nombre still
        ''' deserializes, with this property left Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property CorreoElectronico() As String
            Get
                Return Me.CorreoElectronicoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CorreoElectronicoField, value) <> true) Then
                    Me.CorreoElectronicoField = value
                    Me.OnPropertyChanged("CorreoElectronico")
                End If
            End Set
        End Property
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Sealed data contract named FallaServicio. Unlike the earlier types, RFC and Numero are
    ''' IsRequired, so reading a message that lacks either element fails, while Descripcion and
    ''' Evento may be absent.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     Serializable()>  _
    Public NotInheritable Class FallaServicio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Unlike DescripcionField and EventoField, this field has no OptionalField marker, in line
        ''' with IsRequired on its property.
        ''' </summary>
        Private RFCField As String
        
        ''' <summary>
        ''' Integer field that defaults to 0. Because Numero is IsRequired, a deserialized 0 came
        ''' from the message itself rather than from a missing element.
        ''' </summary>
        Private NumeroField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EventoField As String
        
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
        ''' IsRequired without an Order keeps RFC first in the element sequence. A reply missing
        ''' this element makes DataContractSerializer throw a SerializationException while reading.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.OnPropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 follows RFC. Because Numero is IsRequired, 0 is written and expected like any
        ''' other number.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                ' For the Integer, Equals compares values, so unlike the string setters, a repeat
                ' of the current number never raises PropertyChanged. For example, if Numero is 5,
                ' setting 5 is silent, while setting 7 stores it and fires "Numero".
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.OnPropertyChanged("Numero")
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
                    Me.OnPropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Evento is last (Order 3) and optional, so messages that omit it still deserialize, with
        ''' Evento left Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EventoField, value) <> true) Then
                    Me.EventoField = value
                    Me.OnPropertyChanged("Evento")
                End If
            End Set
        End Property
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Sealed data contract named FallaSesion. RFC is required, while Estatus (an Integer here) and
    ''' Descripcion are optional.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Runtime.Serialization.DataContractAttribute(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     Serializable()>  _
    Public NotInheritable Class FallaSesion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private RFCField As String
        
        ''' <summary>
        ''' OptionalField on a value type means a field-based stream without it leaves EstatusField
        ''' at 0, the same value a stream carrying 0 produces.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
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
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.OnPropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Not IsRequired, so a reply without an Estatus element still deserializes and the
        ''' property reads 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Estatus() As Integer
            Get
                Return Me.EstatusField
            End Get
            Set
                ' Values are compared with Equals, so only a different number is stored and
                ' announced.
                If (Me.EstatusField.Equals(value) <> true) Then
                    Me.EstatusField = value
                    Me.OnPropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set
                ' The reference guard applies as in the other string setters: distinct instances
                ' of equal text still count as a change.
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> true) Then
                    Me.DescripcionField = value
                    Me.OnPropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Sealed data contract named FallaValidacion. RFC and Numero are required, as in
    ''' FallaServicio, and are followed by five optional strings whose Order values 2 through 6 fix
    ''' their element sequence.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Runtime.Serialization.DataContractAttribute(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     Serializable()>  _
    Public NotInheritable Class FallaValidacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' RFCField and NumeroField have no OptionalField marker, in line with IsRequired on their
        ''' properties. The five string fields below all carry it.
        ''' </summary>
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
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EventoField As String
        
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
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.OnPropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Required Integer at Order 1. Together with RFC, it is one of the two elements every
        ''' reading of this type needs.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                ' Value comparison for the Integer means reassigning the current number neither
                ' stores nor notifies.
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.OnPropertyChanged("Numero")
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
                    Me.OnPropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Nodo() As String
            Get
                Return Me.NodoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NodoField, value) <> true) Then
                    Me.NodoField = value
                    Me.OnPropertyChanged("Nodo")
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
                    Me.OnPropertyChanged("Antecedente")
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
                    Me.OnPropertyChanged("Sugerencia")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Evento sits last at Order 6. A new member needs Order values consistent with the service
        ''' schema; otherwise elements arrive out of the expected sequence and end up in
        ''' ExtensionData instead of their properties.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EventoField, value) <> true) Then
                    Me.EventoField = value
                    Me.OnPropertyChanged("Evento")
                End If
            End Set
        End Property
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Message contract for a wrapped reply. The three body members are written inside a
    ''' RespuestaEstatusCuenta element in the service namespace, in Order 0, 1, 2. EditorBrowsable
    ''' Advanced hides the type from default IntelliSense listings.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class RespuestaEstatusCuenta
        
        ''' <summary>
        ''' First body part: a CuentaEstatus data contract, deserialized with the rules set out on
        ''' that class.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Estatus As CuentaEstatus
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ListaCertificados As ListaCertificados
        
        ''' <summary>
        ''' Third body part: a Long value rather than a reference, so it always holds a number and
        ''' is never Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Assigns all three body members in one call. Each argument is stored directly with no
        ''' checks, so Nothing is accepted for Estatus or ListaCertificados.
        ''' </summary>
        Public Sub New(ByVal Estatus As CuentaEstatus, ByVal ListaCertificados As ListaCertificados, ByVal TransaccionID As Long)
            MyBase.New
            Me.Estatus = Estatus
            Me.ListaCertificados = ListaCertificados
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped message contract. IsWrapped false puts the single Respuesta element directly in
    ''' the SOAP body, with no enclosing wrapper element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class RespuestaRegistroCliente
        
        ''' <summary>
        ''' The only body part, at Order 0, in the service namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Respuesta As ResultadoRegistroEmisor
        
        ''' <summary>
        ''' Stores the argument without validation, so a Nothing Respuesta is kept as is.
        ''' </summary>
        Public Sub New(ByVal Respuesta As ResultadoRegistroEmisor)
            MyBase.New
            Me.Respuesta = Respuesta
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped reply like RespuestaRegistroCliente. Its only body part is a ClaveCertificado
    ''' element placed directly in the SOAP body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class RespuestaSolicitudTokenCertificado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveCertificado As ClaveCertificado
        
        ''' <summary>
        ''' Assigns the single body member. With no validation, Nothing passes straight through to
        ''' the field.
        ''' </summary>
        Public Sub New(ByVal ClaveCertificado As ClaveCertificado)
            MyBase.New
            Me.ClaveCertificado = ClaveCertificado
        End Sub
    End Class
End Namespace
