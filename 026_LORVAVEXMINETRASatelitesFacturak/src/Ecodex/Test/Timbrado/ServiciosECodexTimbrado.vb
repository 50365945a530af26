' Declares two WCF data contracts: a validation warning made of four string members, and a wrapper
' that holds XML text in one string member. Both keep private backing fields behind DataMember
' properties. Their setters store a value and raise PropertyChanged only when handed a different
' string instance. An ExtensionData slot keeps unknown elements so they survive a round trip.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Ecodex.Test.Timbrado

    ''' <summary>
    ''' The serialized order is Nodo (required, no Order), then Descripcion (Order 1), Antecedente
    ''' (Order 2) and Sugerencia (Order 3); a missing Nodo or Descripcion makes deserialization
    ''' fail.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     DataContract(Name:="AdvertenciaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    Public NotInheritable Class AdvertenciaValidacion
        Implements IExtensibleDataObject, INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As ExtensionDataObject

        ''' <summary>
        ''' Nodo and Descripcion lack OptionalField, matching their required data members, while the
        ''' last two fields tolerate being absent from binary streams.
        ''' </summary>
        Private NodoField As String

        Private DescripcionField As String

        <OptionalField()>
        Private AntecedenteField As String

        <OptionalField()>
        Private SugerenciaField As String

        ''' <summary>
        ''' Holds unmatched elements read by the DataContractSerializer; the field behind it is
        ''' skipped by binary serialization.
        ''' </summary>
        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember(IsRequired:=True)>
        Public Property Nodo() As String
            Get
                Return Me.NodoField
            End Get
            Set(ByVal value As String)
                ' Reference comparison: a different string instance with the same text still
                ' raises PropertyChanged.
                If Not Object.ReferenceEquals(Me.NodoField, value) Then
                    Me.NodoField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862490))
                End If
            End Set
        End Property

        <DataMember(IsRequired:=True, Order:=1)>
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.DescripcionField, value) Then
                    Me.DescripcionField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862523))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Optional, so when the element is absent the property stays Nothing.
        ''' </summary>
        <DataMember(Order:=2)>
        Public Property Antecedente() As String
            Get
                Return Me.AntecedenteField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.AntecedenteField, value) Then
                    Me.AntecedenteField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862445))
                End If
            End Set
        End Property

        <DataMember(Order:=3)>
        Public Property Sugerencia() As String
            Get
                Return Me.SugerenciaField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.SugerenciaField, value) Then
                    Me.SugerenciaField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862463))
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Setters call this only after storing the new value, so handlers read the updated
        ''' property.
        ''' </summary>
        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' The document travels as raw XML text inside a string member, so the serializer escapes it as
    ''' element content instead of nesting it as child elements.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract(Name:="ComprobanteXML", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public NotInheritable Class ComprobanteXML
        Implements IExtensibleDataObject, INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As ExtensionDataObject

        <OptionalField()>
        Private DatosXMLField As String

        Public Property ExtensionData() As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property DatosXML() As String
            Get
                Return Me.DatosXMLField
            End Get
            Set(ByVal value As String)
                ' Reassigning the stored instance is skipped, while assigning Nothing over a
                ' stored value counts as a change.
                If Not Object.ReferenceEquals(Me.DatosXMLField, value) Then
                    Me.DatosXMLField = value
                    Me.OnPropertyChanged(StringTable.GetString(-371862099))
                End If
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
