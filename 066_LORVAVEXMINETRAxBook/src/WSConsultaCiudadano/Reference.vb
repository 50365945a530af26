' Implements a WCF client proxy for a SOAP citizen-lookup service with three operations: lookup by
' NUI, lookup by NUI with an extra IndividualDactilar field, and search by name. Each request
' class is a wrapped message contract that carries four credential fields followed by that
' operation's search criteria. Each response class wraps a single member named return, holding
' either a ciudadano or a ciudadanos. ConsultaCiudadanoClient gives every operation two overloads.
' The plain-string overload fills a request object, sends it through the contract overload to
' ClientBase's channel, and hands back only the unwrapped return value.
Option Strict On
Option Explicit On


Namespace WSConsultaCiudadano
    
    ''' <summary>
    ''' Request message for the NUI lookup that also carries IndividualDactilar. IsWrapped puts all
    ''' body members inside one wrapper element named BusquedaPorNuiIndividual. The element order on
    ''' the wire comes from each member's Order value, not from the order of declaration.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="BusquedaPorNuiIndividual", WrapperNamespace:="http://www.registrocivil.gob.ec"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class BusquedaPorNuiIndividual
        
        ''' <summary>
        ''' The first four members, CodigoInstitucion, CodigoAgencia, Usuario and Contrasenia,
        ''' appear with the same names and Orders 0 to 3 in all three request classes. This keeps
        ''' the credential prefix identical across operations. Unqualified form writes these child
        ''' elements without the namespace that the wrapper element carries.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CodigoInstitucion As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CodigoAgencia As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Usuario As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=3),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Contrasenia As String
        
        ''' <summary>
        ''' NUI takes Order 4 here and in BusquedaPorNui, so both lookups place it right after the
        ''' credentials.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=4),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public NUI As String
        
        ''' <summary>
        ''' Order 5 makes IndividualDactilar the last element, which is the only difference on the
        ''' wire from BusquedaPorNui.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=5),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public IndividualDactilar As String
        
        ''' <summary>
        ''' The parameterless constructor leaves every field as Nothing, so the serializer can
        ''' create the object, or a caller can fill the fields one at a time as the client's string
        ''' overload does.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Each parameter shadows the field of the same name, so Me is what directs the assignment
        ''' to the field instead of back to the parameter.
        ''' </summary>
        Public Sub New(ByVal CodigoInstitucion As String, ByVal CodigoAgencia As String, ByVal Usuario As String, ByVal Contrasenia As String, ByVal NUI As String, ByVal IndividualDactilar As String)
            MyBase.New
            Me.CodigoInstitucion = CodigoInstitucion
            Me.CodigoAgencia = CodigoAgencia
            Me.Usuario = Usuario
            Me.Contrasenia = Contrasenia
            Me.NUI = NUI
            Me.IndividualDactilar = IndividualDactilar
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the plain NUI lookup: the same first five members as BusquedaPorNuiIndividual,
    ''' with Orders 0 to 4, inside a wrapper named BusquedaPorNui.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="BusquedaPorNui", WrapperNamespace:="http://www.registrocivil.gob.ec"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class BusquedaPorNui
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CodigoInstitucion As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CodigoAgencia As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Usuario As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=3),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Contrasenia As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=4),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public NUI As String
        
        ''' <summary>
        ''' Leaves all five fields Nothing for the serializer or for field-by-field filling.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the five arguments into the same-named fields in the same order as their Order
        ''' values.
        ''' </summary>
        Public Sub New(ByVal CodigoInstitucion As String, ByVal CodigoAgencia As String, ByVal Usuario As String, ByVal Contrasenia As String, ByVal NUI As String)
            MyBase.New
            Me.CodigoInstitucion = CodigoInstitucion
            Me.CodigoAgencia = CodigoAgencia
            Me.Usuario = Usuario
            Me.Contrasenia = Contrasenia
            Me.NUI = NUI
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for BusquedaPorNui. The single body member is called return and is bracketed
    ''' because return is a Visual Basic keyword. It holds one ciudadano, which the client's string
    ''' overload hands back to the caller.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="BusquedaPorNuiResponse", WrapperNamespace:="http://www.registrocivil.gob.ec"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class BusquedaPorNuiResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As ciudadano
        
        ''' <summary>
        ''' Lets the serializer build the object before it fills return from the reply.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Builds a response around an existing ciudadano, mainly useful when a response has to be
        ''' constructed by hand.
        ''' </summary>
        Public Sub New(ByVal [return] As ciudadano)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the name search. It has eleven body members with Orders 0 to 10: the four
    ''' credentials, two surnames, two given names, an age range and Sexo. Every member is a String,
    ''' so any format or numeric checks on these values happen outside this class.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="BusquedaPorNombre", WrapperNamespace:="http://www.registrocivil.gob.ec"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class BusquedaPorNombre
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CodigoInstitucion As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CodigoAgencia As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Usuario As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=3),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Contrasenia As String
        
        ''' <summary>
        ''' Apellido1 and Apellido2 take Orders 4 and 5, followed by Nombre1 and Nombre2 at 6 and 7.
        ''' Swapping values between these fields changes which element the value is sent in, because
        ''' nothing here checks them.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=4),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Apellido1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=5),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Apellido2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=6),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Nombre1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=7),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Nombre2 As String
        
        ''' <summary>
        ''' EdadInicio and EdadFinal are strings at Orders 8 and 9. Nothing here parses them or
        ''' compares the start with the end.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=8),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public EdadInicio As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=9),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public EdadFinal As String
        
        ''' <summary>
        ''' Sexo is the last element at Order 10, sent as a string.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=10),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Sexo As String
        
        ''' <summary>
        ''' Leaves all eleven fields Nothing for the serializer or for field-by-field filling.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameter order follows the Order values, so positional arguments land in the
        ''' matching wire positions. For example, the fifth argument becomes Apellido1 at Order 4.
        ''' </summary>
        Public Sub New(ByVal CodigoInstitucion As String, ByVal CodigoAgencia As String, ByVal Usuario As String, ByVal Contrasenia As String, ByVal Apellido1 As String, ByVal Apellido2 As String, ByVal Nombre1 As String, ByVal Nombre2 As String, ByVal EdadInicio As String, ByVal EdadFinal As String, ByVal Sexo As String)
            MyBase.New
            Me.CodigoInstitucion = CodigoInstitucion
            Me.CodigoAgencia = CodigoAgencia
            Me.Usuario = Usuario
            Me.Contrasenia = Contrasenia
            Me.Apellido1 = Apellido1
            Me.Apellido2 = Apellido2
            Me.Nombre1 = Nombre1
            Me.Nombre2 = Nombre2
            Me.EdadInicio = EdadInicio
            Me.EdadFinal = EdadFinal
            Me.Sexo = Sexo
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for BusquedaPorNuiIndividual. It has the same shape as BusquedaPorNuiResponse, with
    ''' a single ciudadano in return, but a different wrapper name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="BusquedaPorNuiIndividualResponse", WrapperNamespace:="http://www.registrocivil.gob.ec"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class BusquedaPorNuiIndividualResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As ciudadano
        
        ''' <summary>
        ''' Lets the serializer build the object before it fills return.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Wraps a given ciudadano as the return member.
        ''' </summary>
        Public Sub New(ByVal [return] As ciudadano)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for the name search. Unlike the two NUI responses, return is typed ciudadanos, so
    ''' this operation's string overload returns that type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="BusquedaPorNombreResponse", WrapperNamespace:="http://www.registrocivil.gob.ec"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Class BusquedaPorNombreResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.registrocivil.gob.ec", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As ciudadanos
        
        ''' <summary>
        ''' Lets the serializer build the object before it fills return.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Wraps a given ciudadanos as the return member.
        ''' </summary>
        Public Sub New(ByVal [return] As ciudadanos)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
    
    ''' <summary>
    ''' Client proxy. ClientBase supplies the Channel typed as the ConsultaCiudadano contract, and
    ''' each contract-typed method here forwards to it. A ClientBase instance, and the channel it
    ''' creates, is released through its Close or Abort methods.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ConsultaCiudadanoClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano)
        Implements LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano
        
        ''' <summary>
        ''' Uses the endpoint configuration that the configuration file holds for the
        ''' ConsultaCiudadano contract. ClientBase throws if that lookup cannot settle on a single
        ''' endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint element from configuration when more than one is defined for
        ''' the contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding from the named configuration but overrides the address with the given
        ''' string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the previous constructor, but the address is given as an EndpointAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client without any configuration file, from an explicit binding and address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Contract implementation for the NUI-with-IndividualDactilar lookup. It passes the
        ''' request object unchanged to the channel and returns the full response wrapper. The
        ''' Advanced browsable state hides it from default IntelliSense listings so that callers see
        ''' the string overload first.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BusquedaPorNuiIndividual(ByVal request As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividual) As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividualResponse Implements LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano.BusquedaPorNuiIndividual
            Return MyBase.Channel.BusquedaPorNuiIndividual(request)
        End Function
        
        ''' <summary>
        ''' String overload: fills a new BusquedaPorNuiIndividual field by field, sends it through
        ''' the contract overload above, and returns only the ciudadano in the response's return
        ''' member, discarding the wrapper.
        ''' </summary>
        Public Function BusquedaPorNuiIndividual(ByVal CodigoInstitucion As String, ByVal CodigoAgencia As String, ByVal Usuario As String, ByVal Contrasenia As String, ByVal NUI As String, ByVal IndividualDactilar As String) As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ciudadano
            Dim inValue As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividual = New LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividual()
            inValue.CodigoInstitucion = CodigoInstitucion
            inValue.CodigoAgencia = CodigoAgencia
            inValue.Usuario = Usuario
            inValue.Contrasenia = Contrasenia
            inValue.NUI = NUI
            inValue.IndividualDactilar = IndividualDactilar
            ' Casting Me to the ConsultaCiudadano interface makes the call go through the
            ' interface member, which this class implements with the request-typed overload. This
            ' keeps the call from resolving to the string overload.
            Dim retVal As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiIndividualResponse = CType(Me,LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano).BusquedaPorNuiIndividual(inValue)
            ' Only return is read from retVal, so this overload's result is whatever ciudadano the
            ' reply deserialized into that member.
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Contract implementation for the plain NUI lookup. It forwards the request to the channel
        ''' and returns the whole BusquedaPorNuiResponse.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BusquedaPorNui(ByVal request As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNui) As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiResponse Implements LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano.BusquedaPorNui
            Return MyBase.Channel.BusquedaPorNui(request)
        End Function
        
        ''' <summary>
        ''' String overload for the NUI lookup: the same pattern as BusquedaPorNuiIndividual, but
        ''' without the IndividualDactilar argument.
        ''' </summary>
        Public Function BusquedaPorNui(ByVal CodigoInstitucion As String, ByVal CodigoAgencia As String, ByVal Usuario As String, ByVal Contrasenia As String, ByVal NUI As String) As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ciudadano
            Dim inValue As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNui = New LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNui()
            inValue.CodigoInstitucion = CodigoInstitucion
            inValue.CodigoAgencia = CodigoAgencia
            inValue.Usuario = Usuario
            inValue.Contrasenia = Contrasenia
            inValue.NUI = NUI
            ' The interface cast again routes the call to the request-typed overload through the
            ' contract.
            Dim retVal As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNuiResponse = CType(Me,LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano).BusquedaPorNui(inValue)
            Return retVal.[return]
        End Function
        
        ''' <summary>
        ''' Contract implementation for the name search. It forwards the request to the channel and
        ''' returns the whole BusquedaPorNombreResponse.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BusquedaPorNombre(ByVal request As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombre) As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombreResponse Implements LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano.BusquedaPorNombre
            Return MyBase.Channel.BusquedaPorNombre(request)
        End Function
        
        ''' <summary>
        ''' String overload for the name search. It copies all eleven arguments into a new
        ''' BusquedaPorNombre, with the same names and order as the request's Order values, then
        ''' calls the contract overload.
        ''' </summary>
        Public Function BusquedaPorNombre(ByVal CodigoInstitucion As String, ByVal CodigoAgencia As String, ByVal Usuario As String, ByVal Contrasenia As String, ByVal Apellido1 As String, ByVal Apellido2 As String, ByVal Nombre1 As String, ByVal Nombre2 As String, ByVal EdadInicio As String, ByVal EdadFinal As String, ByVal Sexo As String) As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ciudadanos
            Dim inValue As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombre = New LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombre()
            inValue.CodigoInstitucion = CodigoInstitucion
            inValue.CodigoAgencia = CodigoAgencia
            inValue.Usuario = Usuario
            inValue.Contrasenia = Contrasenia
            inValue.Apellido1 = Apellido1
            inValue.Apellido2 = Apellido2
            inValue.Nombre1 = Nombre1
            inValue.Nombre2 = Nombre2
            inValue.EdadInicio = EdadInicio
            inValue.EdadFinal = EdadFinal
            inValue.Sexo = Sexo
            ' Goes through the interface to the request-typed overload, then returns the
            ' ciudadanos from return instead of the response wrapper.
            Dim retVal As LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.BusquedaPorNombreResponse = CType(Me,LORVAVEX.MINETRA.xBook.WSConsultaCiudadano.ConsultaCiudadano).BusquedaPorNombre(inValue)
            Return retVal.[return]
        End Function
    End Class
End Namespace
