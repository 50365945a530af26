' Models a response holding an error code, an error message and a set of citizen records, mapped
' to XML by XmlSerializer and observable through INotifyPropertyChanged. Each setter stores the
' value in its backing field before raising PropertyChanged, so a handler reading the property
' sees the new value. The Order values fix the element sequence codigoError, error, persona, both
' when writing and when reading.
Option Strict On
Option Explicit On

Imports System
Imports System.Xml.Serialization

Namespace WSConsultaCiudadano
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.registrocivil.gob.ec"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ciudadanos
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private codigoErrorField As String
        
        Private errorField As String
        
        Private personaField() As ciudadano
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property codigoError() As String
            Get
                Return Me.codigoErrorField
            End Get
            Set
                Me.codigoErrorField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078677461))
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property [error]() As String
            Get
                Return Me.errorField
            End Get
            Set
                Me.errorField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078677443))
            End Set
        End Property
        
        ''' <summary>
        ''' No wrapper element is used, so each persona element becomes one array entry; IsNullable
        ''' lets an entry be written or read as a nil element, so the array can hold null items.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("persona", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true, Order:=2)>  _
        Public Property persona() As ciudadano()
            Get
                Return Me.personaField
            End Get
            Set
                Me.personaField = value
                Me.RaisePropertyChanged(StringLookup.dc(1078677495))
            End Set
        End Property
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so the setters also work
            ' without subscribers.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
