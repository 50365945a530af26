Option Strict On
Option Explicit On


Namespace ServiceReference1_LANTERO
    
    ''' <summary>
    ''' One selection row sent inside IM_REFDOCDT. SIGN, OPTION, LOW and HIGH are serialized in that
    ''' fixed order, as Order 0 to 3 set.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     Global.System.SerializableAttribute(),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:sap-com:document:sap:rfc:functions")>  _
    Public Class RSDSSELOPT
        Inherits Object
        Implements Global.System.ComponentModel.INotifyPropertyChanged
        
        Private sIGNField As String
        
        Private oPTIONField As String
        
        Private lOWField As String
        
        Private hIGHField As String
        
        '''<remarks/>
        <Global.System.Xml.Serialization.XmlElementAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property SIGN() As String
            Get
                Return Me.sIGNField
            End Get
            Set
                Me.sIGNField = value
                ' This raises change notification on every set, even when the value is unchanged.
                Me.RaisePropertyChanged(Global.StringLookup.a(1663588540))
            End Set
        End Property
        
        '''<remarks/>
        <Global.System.Xml.Serialization.XmlElementAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property [OPTION]() As String
            Get
                Return Me.oPTIONField
            End Get
            Set
                Me.oPTIONField = value
                Me.RaisePropertyChanged(Global.StringLookup.a(1663588521))
            End Set
        End Property
        
        '''<remarks/>
        <Global.System.Xml.Serialization.XmlElementAttribute("LOW", Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property Low() As String
            Get
                Return Me.lOWField
            End Get
            Set
                Me.lOWField = value
                Me.RaisePropertyChanged(Global.StringLookup.a(1663588516))
            End Set
        End Property
        
        '''<remarks/>
        <Global.System.Xml.Serialization.XmlElementAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property HIGH() As String
            Get
                Return Me.hIGHField
            End Get
            Set
                Me.hIGHField = value
                Me.RaisePropertyChanged(Global.StringLookup.a(1663588574))
            End Set
        End Property
        
        ''' <summary>
        ''' Browsable false keeps the event out of designer property grids. It has no effect on
        ''' serialization.
        ''' </summary>
        <Global.System.ComponentModel.Browsable(false)>  _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so the setters also work without
        ''' subscribers.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Calls go through the channel that ClientBase creates, using the binding and address this
    ''' instance was built with.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SI_ListaXML_OBClient
        Inherits Global.System.ServiceModel.ClientBase(Of Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OB)
        Implements Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OB
        
        Public Sub New(ByVal binding As Global.System.ServiceModel.Channels.Binding, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' This explicit implementation only forwards to the channel, and the public overload below
        ''' calls it.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SI_ListaXML_OB(ByVal request As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBRequest) As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBResponse Implements Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OB.SI_ListaXML_OB
                Return MyBase.Channel.SI_ListaXML_OB(request)
        End Function
        
        Public Function SI_ListaXML_OB(ByVal IM_BELNR As String, ByVal IM_REFDOCDT() As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.RSDSSELOPT, ByVal IM_RFC As String, ByVal IM_TYPE_DOC As String) As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.ZW08_ST_LIST_XML()
            Dim inValue As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBRequest = New Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBRequest()
            inValue.IM_BELNR = IM_BELNR
            inValue.IM_REFDOCDT = IM_REFDOCDT
            inValue.IM_RFC = IM_RFC
            inValue.IM_TYPE_DOC = IM_TYPE_DOC
            ' Casting Me to the contract interface reaches the explicit implementation above,
            ' which is otherwise hidden from callers of this class.
            Dim retVal As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBResponse = CType(Me,Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OB).SI_ListaXML_OB(inValue)
            ' Only the list is returned and the wrapper is dropped. Callers should not assume the
            ' array holds any entries.
            Return retVal.EX_LIST_XML
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function SI_ListaXML_OBAsync(ByVal request As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBRequest) As Global.System.Threading.Tasks.Task(Of Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBResponse) Implements Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OB.SI_ListaXML_OBAsync
                Return MyBase.Channel.SI_ListaXML_OBAsync(request)
        End Function
        
        ''' <summary>
        ''' Unlike the synchronous overload, this returns the whole response task, so callers read
        ''' EX_LIST_XML themselves once it completes.
        ''' </summary>
        Public Function SI_ListaXML_OBAsync(ByVal IM_BELNR As String, ByVal IM_REFDOCDT() As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.RSDSSELOPT, ByVal IM_RFC As String, ByVal IM_TYPE_DOC As String) As Global.System.Threading.Tasks.Task(Of Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBResponse)
            Dim inValue As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBRequest = New Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBRequest()
            inValue.IM_BELNR = IM_BELNR
            inValue.IM_REFDOCDT = IM_REFDOCDT
            inValue.IM_RFC = IM_RFC
            inValue.IM_TYPE_DOC = IM_TYPE_DOC
            Return CType(Me,Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OB).SI_ListaXML_OBAsync(inValue)
        End Function
    End Class
    
    '''<remarks/>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(WrapperName:="ZW08_FM_LIST_XML", WrapperNamespace:="urn:sap-com:document:sap:rfc:functions", IsWrapped:=true)>  _
    Public Class SI_ListaXML_OBRequest
        
        ''' <summary>
        ''' The Order values 0 to 3 fix the element sequence inside the ZW08_FM_LIST_XML wrapper.
        ''' Only the wrapper carries the namespace, because the children are unqualified.
        ''' </summary>
        <Global.System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:sap-com:document:sap:rfc:functions", Order:=0), _
         Global.System.Xml.Serialization.XmlElementAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public IM_BELNR As String
        
        ''' <summary>
        ''' Each RSDSSELOPT is written as an unqualified "item" child of IM_REFDOCDT. With
        ''' IsNullable false, Nothing entries in the array are left out of the message rather than
        ''' sent as nil elements.
        ''' </summary>
        <Global.System.Xml.Serialization.XmlArrayItemAttribute("item", Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false),  _
         Global.System.Xml.Serialization.XmlArrayAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         Global.System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:sap-com:document:sap:rfc:functions", Order:=1)>  _
        Public IM_REFDOCDT() As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.RSDSSELOPT
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:sap-com:document:sap:rfc:functions", Order:=2), _
         Global.System.Xml.Serialization.XmlElementAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public IM_RFC As String
        
        <Global.System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:sap-com:document:sap:rfc:functions", Order:=3), _
         Global.System.Xml.Serialization.XmlElementAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public IM_TYPE_DOC As String
        
        ''' <summary>
        ''' The parameterless constructor lets the serializer create the request before it fills the
        ''' fields.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This stores the given array reference as is. Changing the array afterwards changes what
        ''' gets sent.
        ''' </summary>
        Public Sub New(ByVal IM_BELNR As String, ByVal IM_REFDOCDT() As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.RSDSSELOPT, ByVal IM_RFC As String, ByVal IM_TYPE_DOC As String)
            MyBase.New
            Me.IM_BELNR = IM_BELNR
            Me.IM_REFDOCDT = IM_REFDOCDT
            Me.IM_RFC = IM_RFC
            Me.IM_TYPE_DOC = IM_TYPE_DOC
        End Sub
    End Class
    
    '''<remarks/>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
     Global.System.ServiceModel.MessageContractAttribute(WrapperName:="ZW08_FM_LIST_XML.Response", WrapperNamespace:="urn:sap-com:document:sap:rfc:functions", IsWrapped:=true)>  _
    Public Class SI_ListaXML_OBResponse
        
        ''' <summary>
        ''' Each returned document is read from an unqualified "item" child of EX_LIST_XML.
        ''' </summary>
        <Global.System.Xml.Serialization.XmlArrayItemAttribute("item", Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false),  _
         Global.System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:sap-com:document:sap:rfc:functions", Order:=0),  _
         Global.System.Xml.Serialization.XmlArrayAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public EX_LIST_XML() As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.ZW08_ST_LIST_XML
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal EX_LIST_XML() As Global.LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.ZW08_ST_LIST_XML)
            MyBase.New
            Me.EX_LIST_XML = EX_LIST_XML
        End Sub
    End Class
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     Global.System.SerializableAttribute(),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:sap-com:document:sap:rfc:functions")>  _
    Public Class ZW08_ST_LIST_XML
        Inherits Object
        Implements Global.System.ComponentModel.INotifyPropertyChanged
        
        Private xMLField() As Byte
        
        '''<remarks/>
        <Global.System.Xml.Serialization.XmlElementAttribute(Form:=Global.System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=0)>  _
        Public Property XML() As Byte()
            Get
                Return Me.xMLField
            End Get
            Set
                Me.xMLField = value
                Me.RaisePropertyChanged(Global.StringLookup.a(1663670945))
            End Set
        End Property
        
        <Global.System.ComponentModel.Browsable(false)>  _
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
