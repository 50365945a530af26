' Declares the WCF data contracts and message contracts for a registration result, an
' account-status request, a client-registration request and a certificate-token request. Each data
' contract class keeps private backing fields and exposes them as DataMember properties. Its
' setters store a value and raise PropertyChanged only when the value differs from what is held.
' Each unwrapped message contract class holds a single data contract as its body, so callers build
' the data contract first and pass it to the message constructor. The account-status request
' instead carries its two values directly as body fields.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Ecodex.Test.Clientes

    ''' <summary>
    ''' DataContractSerializer writes the members without an Order first, alphabetically (Emisor,
    ''' then Estatus), and then ClaveCertificado, which has Order 2.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract(Name:="ResultadoRegistroEmisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public NotInheritable Class ResultadoRegistroEmisor
        Implements IExtensibleDataObject, INotifyPropertyChanged

        ''' <summary>
        ''' NonSerialized keeps the binary formatter from writing this field; only the
        ''' DataContractSerializer fills it, through ExtensionData.
        ''' </summary>
        <System.NonSerialized()>
        Private extensionDataField As ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field still deserialize, leaving it
        ''' at 0.
        ''' </summary>
        <OptionalField()>
        Private EmisorField As Integer

        <OptionalField()>
        Private EstatusField As Short

        ''' <summary>
        ''' Unlike the two fields above, this field carries no OptionalField, which matches its
        ''' required data member.
        ''' </summary>
        Private ClaveCertificadoField As ClaveCertificado

        ''' <summary>
        ''' Holds elements that the DataContractSerializer read but that match no data member, so
        ''' they can be written back when the object is serialized again.
        ''' </summary>
        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property Emisor() As Integer
            Get
                Return Me.EmisorField
            End Get
            Set(ByVal value As Integer)
                ' Value types are compared with Equals, so setting 5 when 5 is already stored
                ' raises no event.
                If Not Me.EmisorField.Equals(value) Then
                    Me.EmisorField = value
                    ' The property name is looked up from StringTable by a numeric key; both
                    ' Emisor properties in this namespace use the same key.
                    Me.OnPropertyChanged(StringTable.GetString(-371862416))
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Estatus() As Short
            Get
                Return Me.EstatusField
            End Get
            Set(ByVal value As Short)
                If Not Me.EstatusField.Equals(value) Then
                    Me.EstatusField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371861653))
                End If
            End Set
        End Property

        ''' <summary>
        ''' IsRequired makes deserialization throw when this element is absent; Order 2 puts it
        ''' after the unordered members.
        ''' </summary>
        <DataMember(IsRequired:=True, Order:=2)>
        Public Property ClaveCertificado() As ClaveCertificado
            Get
                Return Me.ClaveCertificadoField
            End Get
            Set(ByVal value As ClaveCertificado)
                ' This is a reference comparison: assigning the same instance does nothing, while
                ' any other instance is stored and raises the event, even if its contents are
                ' equal.
                If Not Object.ReferenceEquals(Me.ClaveCertificadoField, value) Then
                    Me.ClaveCertificadoField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862429))
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so the setters can call this
        ''' without checking.
        ''' </summary>
        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Wrapped, so the body sits inside a SolicitudEstatusCuenta element, and its members follow
    ''' Order: RFC, then TransaccionID.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     System.Diagnostics.DebuggerStepThrough(),
     EditorBrowsable(EditorBrowsableState.Advanced),
     MessageContract(WrapperName:="SolicitudEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudEstatusCuenta

        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public RFC As String

        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public TransaccionID As Long

        ''' <summary>
        ''' Leaves RFC as Nothing and TransaccionID as 0 until the public fields are assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal RFC As String, ByVal TransaccionID As Long)
            MyBase.New()
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class

    ''' <summary>
    ''' No member has an Order, so the elements serialize alphabetically: Emisor, Integrador,
    ''' TransaccionId.
    ''' </summary>
    <System.Serializable(),
     DataContract(Name:="SolicitudRegistroCliente", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Diagnostics.DebuggerStepThrough()>
    Public NotInheritable Class SolicitudRegistroCliente
        Implements IExtensibleDataObject, INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As ExtensionDataObject

        <OptionalField()>
        Private EmisorField As Emisor

        <OptionalField()>
        Private IntegradorField As Long

        <OptionalField()>
        Private TransaccionIdField As Long

        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property Emisor() As Emisor
            Get
                Return Me.EmisorField
            End Get
            Set(ByVal value As Emisor)
                ' Emisor is a reference type, so only a different instance counts as a change.
                If Not Object.ReferenceEquals(Me.EmisorField, value) Then
                    Me.EmisorField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862416))
                End If
            End Set
        End Property

        <DataMember()>
        Public Property Integrador() As Long
            Get
                Return Me.IntegradorField
            End Get
            Set(ByVal value As Long)
                If Not Me.IntegradorField.Equals(value) Then
                    Me.IntegradorField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862124))
                End If
            End Set
        End Property

        <DataMember()>
        Public Property TransaccionId() As Long
            Get
                Return Me.TransaccionIdField
            End Get
            Set(ByVal value As Long)
                If Not Me.TransaccionIdField.Equals(value) Then
                    Me.TransaccionIdField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862133))
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Unwrapped, so the SolicitudRegistroCliente member is written straight into the message body,
    ''' with no extra wrapper element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     EditorBrowsable(EditorBrowsableState.Advanced),
     MessageContract(IsWrapped:=False)>
    Public Class SolicitudRegistroCliente1

        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public SolicitudRegistroCliente As SolicitudRegistroCliente

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' The field keeps a reference to the passed object, so changes made to it before the
        ''' message is sent appear in the message.
        ''' </summary>
        Public Sub New(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente)
            MyBase.New()
            Me.SolicitudRegistroCliente = SolicitudRegistroCliente
        End Sub
    End Class

    ''' <summary>
    ''' Both members are optional strings and serialize alphabetically, ClaveEmisor first and then
    ''' RFC.
    ''' </summary>
    <System.Serializable(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract(Name:="SolicitudTokenCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),
     System.Diagnostics.DebuggerStepThrough()>
    Public NotInheritable Class SolicitudTokenCertificado
        Implements IExtensibleDataObject, INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As ExtensionDataObject

        <OptionalField()>
        Private ClaveEmisorField As String

        <OptionalField()>
        Private RFCField As String

        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property ClaveEmisor() As String
            Get
                Return Me.ClaveEmisorField
            End Get
            Set(ByVal value As String)
                ' Strings are compared by reference, so text equal to the stored value but held in
                ' a different instance still counts as a change and raises the event.
                If Not Object.ReferenceEquals(Me.ClaveEmisorField, value) Then
                    Me.ClaveEmisorField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862081))
                End If
            End Set
        End Property

        <DataMember()>
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.RFCField, value) Then
                    Me.RFCField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862360))
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' The unwrapped body carries one SolicitudTokenCertificado and is built the same way as
    ''' SolicitudRegistroCliente1.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     EditorBrowsable(EditorBrowsableState.Advanced),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
     MessageContract(IsWrapped:=False)>
    Public Class SolicitudTokenCertificado1

        <MessageBodyMember([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public SolicitudTokenCertificado As SolicitudTokenCertificado

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado)
            MyBase.New()
            Me.SolicitudTokenCertificado = SolicitudTokenCertificado
        End Sub
    End Class

End Namespace
