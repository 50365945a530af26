' Defines the WCF message contracts and data contracts that carry one request and several
' responses of a SOAP service, along with records for error and warning details. Data contract
' classes keep each value in a private backing field and expose it through a property whose setter
' raises PropertyChanged only when the stored value actually changes. Incoming XML elements that a
' class does not declare are kept in ExtensionData, so they survive when the object is sent back.
' Message contract classes are plain public fields, and their Order values fix the sequence of
' body elements. Unwrapped messages put their single member directly in the SOAP body, while
' wrapped ones enclose their members in a named element.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Ecodex.Real.Clientes
	
''' <summary>
''' With IsWrapped false, the SolicitudTokenCertificado element goes straight into the body with no
''' enclosing element named after this class; the trailing 1 keeps this class's name apart from the
''' data type of the same name that it carries.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class SolicitudTokenCertificado1
	
	''' <summary>
	''' Order 0 makes this the first body part, and the XML namespace must match the one the service
	''' uses or the element is not recognised on the other side.
	''' </summary>
	<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
	Public SolicitudTokenCertificado As SolicitudTokenCertificado
	
	''' <summary>
	''' A parameterless constructor lets the WCF runtime create the message and fill its field
	''' afterwards.
	''' </summary>
	Public Sub New()
	    MyBase.New
	End Sub

	''' <summary>
	''' The argument is stored as given, with no checks, so Nothing is accepted as well.
	''' </summary>
	Public Sub New(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado)
		MyBase.New
		Me.SolicitudTokenCertificado = SolicitudTokenCertificado
	End Sub
End Class
End Namespace

Namespace Ecodex.Real.Timbrado
	
''' <summary>
''' Name and Namespace on DataContract fix the XML element identity independently of the class name;
''' Serializable also enables runtime serialization, which is why ExtensionData below is excluded
''' from that path.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="AdvertenciaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
 System.SerializableAttribute()>  _
Public NotInheritable Class AdvertenciaValidacion
	Inherits Object
	Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
	
	''' <summary>
	''' NonSerialized keeps the extension data out of runtime serialization; this field is only
	''' filled by the data contract serializer through the ExtensionData property.
	''' </summary>
	<System.NonSerializedAttribute()>  _
	Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
	
	''' <summary>
	''' OptionalField is placed on exactly the fields whose DataMember is not IsRequired, so Nodo
	''' and Descripcion must be present in both serialization paths, while Antecedente and
	''' Sugerencia may be missing.
	''' </summary>
	Private NodoField As String
	
	Private DescripcionField As String
	
	<System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private AntecedenteField As String
	
	<System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private SugerenciaField As String
	
	''' <summary>
	''' Holds elements received but not declared here, so re-serializing the object writes them
	''' back; the setter raises no PropertyChanged because this is not a data member.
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
	''' A DataMember without an Order sorts before the ordered members, so the element sequence is
	''' Nodo, Descripcion (1), Antecedente (2), Sugerencia (3); IsRequired makes deserialization
	''' fail if the Nodo element is absent.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
	Public Property Nodo() As String
		Get
			Return Me.NodoField
		End Get
		Set
			' ReferenceEquals compares string references, not their text: assigning an equal
			' string held in a different instance still raises PropertyChanged, while assigning
			' the same instance again, or Nothing twice, raises nothing.
			If (Object.ReferenceEquals(Me.NodoField, value) <> true) Then
				Me.NodoField = value
				Me.RaisePropertyChanged("Nodo")
			End If
		End Set
	End Property
	
	<System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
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
	''' Not required, so when the element is absent this property stays Nothing after
	''' deserialization.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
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
	
	<System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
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
	
	''' <summary>
	''' Listeners receive the property name that was passed to RaisePropertyChanged by each setter.
	''' </summary>
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' RaiseEvent does nothing when no handler is attached, so the setters need no null check
	''' before calling this.
	''' </summary>
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class

''' <summary>
''' Wraps a single optional string; the same change-notification and extension-data pattern as the
''' other data contracts applies.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="ComprobanteXML", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
 System.SerializableAttribute()>  _
Public NotInheritable Class ComprobanteXML
	Inherits Object
	Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
	
	<System.NonSerializedAttribute()>  _
	Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
	
	<System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private DatosXMLField As String
	
	Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
		Get
			Return Me.extensionDataField
		End Get
		Set
			Me.extensionDataField = value
		End Set
	End Property
	
	''' <summary>
	''' The document travels as a string value, so the serializer escapes any markup in it instead
	''' of nesting it as child XML elements; callers must parse the text themselves.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()>  _
	Public Property DatosXML() As String
		Get
			Return Me.DatosXMLField
		End Get
		Set
			If (Object.ReferenceEquals(Me.DatosXMLField, value) <> true) Then
				Me.DatosXMLField = value
				Me.RaisePropertyChanged("DatosXML")
			End If
		End Set
	End Property
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class

''' <summary>
''' Required RFC and Numero come first, followed by the optional Descripcion and Evento in Order 2
''' and 3.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
 System.SerializableAttribute()>  _
Public NotInheritable Class FallaServicio
	Inherits Object
	Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
	
	<System.NonSerializedAttribute()>  _
	Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
	
	Private RFCField As String
	
	Private NumeroField As Integer
	
	<System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private DescripcionField As String
	
	<System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private EventoField As String
	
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
	
	<System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
	Public Property Numero() As Integer
		Get
			Return Me.NumeroField
		End Get
		Set
			' Integer compares by value, so Equals replaces the reference check here: setting 5
			' when 5 is stored raises nothing, while changing 5 to 6 stores it and raises
			' PropertyChanged.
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
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class

''' <summary>
''' Only RFC is required; Estatus and Descripcion may be absent from the received element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
 System.SerializableAttribute()>  _
Public NotInheritable Class FallaSesion
	Inherits Object
	Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
	
	<System.NonSerializedAttribute()>  _
	Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
	
	Private RFCField As String
	
	''' <summary>
	''' Because Estatus is an Integer and not required, a missing element leaves it at 0, which
	''' cannot be told apart from an explicit 0 sent by the service.
	''' </summary>
	<System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private EstatusField As Integer
	
	<System.Runtime.Serialization.OptionalFieldAttribute()>  _
	Private DescripcionField As String
	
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
	
	<System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
	Public Property Estatus() As Integer
		Get
			Return Me.EstatusField
		End Get
		Set
			' The same value comparison as for Numero elsewhere: only a different integer triggers
			' the store and the notification.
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
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class

''' <summary>
''' Carries the members of both the warning record and the service-error record; the XML must list
''' them in Order sequence: RFC, Numero, Descripcion, Nodo, Antecedente, Sugerencia, Evento.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
 System.SerializableAttribute()>  _
Public NotInheritable Class FallaValidacion
	Inherits Object
	Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
	
	<System.NonSerializedAttribute()>  _
	Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
	
	''' <summary>
	''' RFC and Numero are the only fields without OptionalField, matching their IsRequired data
	''' members.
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
	''' Order 3 places Nodo after Descripcion here, unlike in AdvertenciaValidacion, where Nodo
	''' comes first because it has no Order.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
	Public Property Nodo() As String
		Get
			Return Me.NodoField
		End Get
		Set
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
	
	''' <summary>
	''' Evento is last (Order 6); a reordered element in an incoming message is not matched to this
	''' member under the data contract serializer's ordering rules.
	''' </summary>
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
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub
End Class

''' <summary>
''' IsWrapped true with WrapperName means Resultado and TransaccionID are read from inside a
''' RespuestaCancelaTimbrado element in the service namespace rather than directly from the body.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaCancelaTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
Public Class RespuestaCancelaTimbrado
	
	<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
	Public Resultado As ListaResultadoCancelacion
	
	''' <summary>
	''' Order 1 puts the transaction number after the cancellation result inside the wrapper.
	''' </summary>
	<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
	Public TransaccionID As Long
	
	''' <summary>
	''' Copies both body members as given; neither is checked.
	''' </summary>
	Public Sub New(ByVal Resultado As ListaResultadoCancelacion, ByVal TransaccionID As Long)
		MyBase.New
		Me.Resultado = Resultado
		Me.TransaccionID = TransaccionID
	End Sub
End Class

''' <summary>
''' Unwrapped, so the single FechaHora element sits directly in the body.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Public Class RespuestaHoraSistema
	
	''' <summary>
	''' The time arrives as text; turning it into a date value, and choosing a format for that, is
	''' left to the caller.
	''' </summary>
	<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
	Public FechaHora As String
	
	Public Sub New(ByVal FechaHora As String)
		MyBase.New
		Me.FechaHora = FechaHora
	End Sub
End Class

''' <summary>
''' Wrapped in a RespuestaObtenerTimbrado element; the document comes first (Order 0) and the
''' transaction number second (Order 1).
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaObtenerTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
Public Class RespuestaObtenerTimbrado
	
	''' <summary>
	''' The field has the same name as its type; inside this class, member access through Me refers
	''' to the field.
	''' </summary>
	<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
	Public ComprobanteXML As ComprobanteXML
	
	<System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
	Public TransaccionID As Long
	
	''' <summary>
	''' Stores both values as passed, so a Nothing document is kept as Nothing.
	''' </summary>
	Public Sub New(ByVal ComprobanteXML As ComprobanteXML, ByVal TransaccionID As Long)
		MyBase.New
		Me.ComprobanteXML = ComprobanteXML
		Me.TransaccionID = TransaccionID
	End Sub
End Class
End Namespace
