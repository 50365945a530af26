' Talks to a remote SOAP service over HTTP for the rest of the program. Each remote operation
' appears three ways: a blocking call, a pair of Async overloads, and a Completed event. Every
' blocking method passes the operation name and its arguments, in parameter order, to the
' inherited Invoke, then casts the first element of the returned array to the declared type. Every
' Async overload without userState forwards Nothing to the overload with it. That overload caches
' a callback delegate in a per-operation field on first use and passes it to InvokeAsync. When the
' request ends, the callback wraps the base class's InvokeCompletedEventArgs in a typed args
' object and raises the matching event. The endpoint comes from application settings, and a shared
' flag decides whether a later Url change may switch off default credentials that were enabled
' only because the endpoint was a localhost address.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace FacturakMxService
    
    ''' <summary>
    ''' Binds the class to the SOAP binding named here. The SoapDocumentMethod attribute on each
    ''' method gives the action and the request and response namespaces used to build each message,
    ''' so editing any of them changes what the server receives. DebuggerStepThrough makes the
    ''' debugger step over these members instead of into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the delegate that HelloWorldAsync passes to InvokeAsync. It stays Nothing until
        ''' the first async call creates it, and that same instance is reused for every later call
        ''' on this client object.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for CertificateIsValidAsync, created on first use like the others in
        ''' this group.
        ''' </summary>
        Private CertificateIsValidOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for FoliosIsValidAsync; each operation needs its own field because each
        ''' callback raises a different event.
        ''' </summary>
        Private FoliosIsValidOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for ValidateSATRequirementsWebServiceAsync.
        ''' </summary>
        Private ValidateSATRequirementsWebServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for ValidateSATRequirementsDetalladoAsync; kept apart from the field
        ''' above even though both operations take the same arguments.
        ''' </summary>
        Private ValidateSATRequirementsDetalladoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for ValidateStringXMLSATRequirementsWebServiceAsync.
        ''' </summary>
        Private ValidateStringXMLSATRequirementsWebServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for ConsultaCFDIAsync.
        ''' </summary>
        Private ConsultaCFDIOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for the B64 variant of the string validation call, which returns a
        ''' String rather than a DataTable.
        ''' </summary>
        Private ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for ImportXMLAsync.
        ''' </summary>
        Private ImportXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for GetComprobantePDFAsync.
        ''' </summary>
        Private GetComprobantePDFOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for UploadRPTFileAsync.
        ''' </summary>
        Private UploadRPTFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for GetStatusForRequestAsync.
        ''' </summary>
        Private GetStatusForRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for GetReportInfoAsync.
        ''' </summary>
        Private GetReportInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for ExistRequestAsync.
        ''' </summary>
        Private ExistRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback cached for GetCFDIsXFechasAsync, the last of the per-operation delegates.
        ''' </summary>
        Private GetCFDIsXFechasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has set UseDefaultCredentials through this class, or once the
        ''' constructor finds a non-local endpoint. The Url setter only clears default credentials
        ''' while this is False, so an explicit choice survives later Url changes.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first so that the Url and credential assignments below act
            ' on an initialized client.
            MyBase.New
            ' Goes through the shadowed Url setter, so its localhost check reads whatever URL the
            ' base class holds before this assignment; the settings value then becomes the
            ' endpoint.
            Me.Url = My.MySettings.Default.eFacturasCore_FacturakMxService_Service1
            ' A settings endpoint such as localhost on port 8080 counts as local; a remote host,
            ' or localhost on port 80, does not.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Uses the shadowed property, whose setter also raises the explicit flag as a side
                ' effect.
                Me.UseDefaultCredentials = true
                ' Must follow the line above: it lowers the flag that setter just raised. This
                ' marks the credentials as an automatic default that the Url setter may later
                ' withdraw.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is raised at once, so later Url assignments
                ' leave UseDefaultCredentials as it is.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving away from a localhost endpoint can withdraw
        ''' credentials the constructor enabled on its own.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current endpoint is local, no caller has
                ' chosen the credentials, and the new endpoint is not local. Example: with the
                ' client on localhost port 8080 and the flag False, assigning a remote host turns
                ' default credentials off. Assigning localhost on port 9000 leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly rather than Me.UseDefaultCredentials, so
                    ' this automatic change does not raise the explicit flag.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned after the check, because the check has to read the old endpoint through
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that a caller chose the value, whether True or
        ''' False.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' From here on the Url setter never overrides the caller's choice, even when the
                ' endpoint moves from localhost to a remote host.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event CertificateIsValidCompleted As CertificateIsValidCompletedEventHandler
        
        '''<remarks/>
        Public Event FoliosIsValidCompleted As FoliosIsValidCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateSATRequirementsWebServiceCompleted As ValidateSATRequirementsWebServiceCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateSATRequirementsDetalladoCompleted As ValidateSATRequirementsDetalladoCompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateStringXMLSATRequirementsWebServiceCompleted As ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsultaCFDICompleted As ConsultaCFDICompletedEventHandler
        
        '''<remarks/>
        Public Event ValidateStringXMLSATRequirementsWebServiceB64Completed As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler
        
        '''<remarks/>
        Public Event ImportXMLCompleted As ImportXMLCompletedEventHandler
        
        '''<remarks/>
        Public Event GetComprobantePDFCompleted As GetComprobantePDFCompletedEventHandler
        
        '''<remarks/>
        Public Event UploadRPTFileCompleted As UploadRPTFileCompletedEventHandler
        
        '''<remarks/>
        Public Event GetStatusForRequestCompleted As GetStatusForRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event GetReportInfoCompleted As GetReportInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event ExistRequestCompleted As ExistRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event GetCFDIsXFechasCompleted As GetCFDIsXFechasCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an array with zero elements, matching an operation with no
            ' parameters. Invoke locates the SOAP metadata by this name string, so the string must
            ' match the method's own name. A SOAP fault returned by the server is thrown from this
            ' call.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' The response carries its return value at index 0; if it is absent, CType leaves
            ' Nothing as Nothing for String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Passing Nothing as userState leaves the Completed handler with no way to tell this
            ' call apart from other pending ones by its UserState.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Created on the first async call only. Later calls reuse the stored delegate instead
            ' of allocating a new one each time.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once. The base class sends the request in the background and calls the
            ' cached delegate when the request finishes, fails or is cancelled.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Takes Object because SendOrPostCallback has a single Object parameter; the real value is
        ''' the base class's completion arguments.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden backing field VB creates for the
            ' HelloWorldCompleted event. It is Nothing when no handler is attached, and then the
            ' outcome is dropped without building an args object.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The cast holds because this method is reached only through the delegate handed
                ' to InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged, so a
                ' failed call reaches handlers through the same event as a successful one.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CertificateIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CertificateIsValid(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date) As String
            ' Arguments go in SOAP parameter order: the RFC string, the certificate number, then
            ' the Date, which the serializer writes as an XML date-time value.
            Dim results() As Object = Me.Invoke("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD})
            ' The server's answer comes back as plain text; this client does not interpret it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date)
            ' Same shape as the other short overloads: forwards with Nothing as userState.
            Me.CertificateIsValidAsync(emisorRFC, numCertificado, fechaemisionCFD, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date, ByVal userState As Object)
            ' Builds the CertificateIsValid callback once and keeps it in its field.
            If (Me.CertificateIsValidOperationCompleted Is Nothing) Then
                Me.CertificateIsValidOperationCompleted = AddressOf Me.OnCertificateIsValidOperationCompleted
            End If
            ' The argument array must list the same three values, in the same order, as the
            ' blocking CertificateIsValid.
            Me.InvokeAsync("CertificateIsValid", New Object() {emisorRFC, numCertificado, fechaemisionCFD}, Me.CertificateIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnCertificateIsValidOperationCompleted(ByVal arg As Object)
            ' Skips the event when no handler is attached to CertificateIsValidCompleted.
            If (Not (Me.CertificateIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CertificateIsValidCompleted(Me, New CertificateIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FoliosIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FoliosIsValid(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String
            ' Five String arguments in fixed order. Swapping two positions would still compile,
            ' because all are String, but would send each value under the wrong parameter name.
            Dim results() As Object = Me.Invoke("FoliosIsValid", New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio})
            ' A String result, Nothing if the response holds none.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String)
            ' Forwards with Nothing as userState.
            Me.FoliosIsValidAsync(emisorRFC, numAprobac, anioAprobac, serie, folio, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String, ByVal userState As Object)
            ' Creates the FoliosIsValid callback on first use.
            If (Me.FoliosIsValidOperationCompleted Is Nothing) Then
                Me.FoliosIsValidOperationCompleted = AddressOf Me.OnFoliosIsValidOperationCompleted
            End If
            ' Must list the five values in the same order as FoliosIsValid.
            Me.InvokeAsync("FoliosIsValid", New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio}, Me.FoliosIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnFoliosIsValidOperationCompleted(ByVal arg As Object)
            ' Raises FoliosIsValidCompleted only when something is subscribed.
            If (Not (Me.FoliosIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FoliosIsValidCompleted(Me, New FoliosIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' Sends two values of types declared elsewhere, a directory string and an input
            ' DataTable; the result is another DataTable read back from the response.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            ' When the response holds no table, the cast yields Nothing rather than an empty
            ' table, so callers must test for Nothing.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            ' Forwards with Nothing as userState.
            Me.ValidateSATRequirementsWebServiceAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            ' Creates this operation's callback on first use.
            If (Me.ValidateSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateSATRequirementsWebServiceOperationCompleted
            End If
            ' Uses the same four arguments and order as the blocking call.
            Me.InvokeAsync("ValidateSATRequirementsWebService", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            ' Raises the event only when a handler is attached.
            If (Not (Me.ValidateSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsWebServiceCompleted(Me, New ValidateSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsDetallado", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' Same arguments and return type as ValidateSATRequirementsWebService; only the
            ' operation name differs. Mistyping the string here or in InvokeAsync would silently
            ' target the other operation or fail lookup.
            Dim results() As Object = Me.Invoke("ValidateSATRequirementsDetallado", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            ' Nothing if the response carries no table.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            ' Forwards with Nothing as userState.
            Me.ValidateSATRequirementsDetalladoAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            ' Creates the Detallado callback on first use.
            If (Me.ValidateSATRequirementsDetalladoOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsDetalladoOperationCompleted = AddressOf Me.OnValidateSATRequirementsDetalladoOperationCompleted
            End If
            ' The operation name string must stay identical to the one in the blocking method.
            Me.InvokeAsync("ValidateSATRequirementsDetallado", New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsDetalladoOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateSATRequirementsDetalladoOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.ValidateSATRequirementsDetalladoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsDetalladoCompleted(Me, New ValidateSATRequirementsDetalladoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebService(ByVal CFDXMLString As String) As System.Data.DataTable
            ' The whole XML document is sent as one String argument, escaped by the serializer as
            ' element text.
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString})
            ' The result is a DataTable, or Nothing when none is returned.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String)
            ' Forwards with Nothing as userState.
            Me.ValidateStringXMLSATRequirementsWebServiceAsync(CFDXMLString, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String, ByVal userState As Object)
            ' Creates this callback on first use.
            If (Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceOperationCompleted
            End If
            ' Single-element argument array holding the XML text.
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebService", New Object() {CFDXMLString}, Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceCompleted(Me, New ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaCFDI(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String) As String
            ' Total travels as a String, so any number formatting chosen by the caller reaches the
            ' server unchanged.
            Dim results() As Object = Me.Invoke("ConsultaCFDI", New Object() {EmisorRFC, ReceptorRFC, Total, UUID})
            ' The server's reply as text, or Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsultaCFDIAsync(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String)
            ' Forwards with Nothing as userState.
            Me.ConsultaCFDIAsync(EmisorRFC, ReceptorRFC, Total, UUID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsultaCFDIAsync(ByVal EmisorRFC As String, ByVal ReceptorRFC As String, ByVal Total As String, ByVal UUID As String, ByVal userState As Object)
            ' Creates the ConsultaCFDI callback on first use.
            If (Me.ConsultaCFDIOperationCompleted Is Nothing) Then
                Me.ConsultaCFDIOperationCompleted = AddressOf Me.OnConsultaCFDIOperationCompleted
            End If
            ' Four values in the same order as ConsultaCFDI.
            Me.InvokeAsync("ConsultaCFDI", New Object() {EmisorRFC, ReceptorRFC, Total, UUID}, Me.ConsultaCFDIOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultaCFDIOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.ConsultaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaCFDICompleted(Me, New ConsultaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebServiceB64", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebServiceB64(ByVal CfdXmlB64 As String) As String
            ' Takes one String and, unlike the non-B64 validation call, returns a String instead
            ' of a DataTable.
            Dim results() As Object = Me.Invoke("ValidateStringXMLSATRequirementsWebServiceB64", New Object() {CfdXmlB64})
            ' Nothing if the response holds no value.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String)
            ' Forwards with Nothing as userState.
            Me.ValidateStringXMLSATRequirementsWebServiceB64Async(CfdXmlB64, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String, ByVal userState As Object)
            ' Creates this callback on first use.
            If (Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted
            End If
            ' Single-element argument array holding the B64 string.
            Me.InvokeAsync("ValidateStringXMLSATRequirementsWebServiceB64", New Object() {CfdXmlB64}, Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceB64CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceB64Completed(Me, New ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImportXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportXML(ByVal ProjectId As Integer, ByVal CFDXMLString As String) As CLS_ImportResultInfo
            ' ProjectId is written as an integer element and the XML as text. The response is
            ' deserialized into CLS_ImportResultInfo before the cast.
            Dim results() As Object = Me.Invoke("ImportXML", New Object() {ProjectId, CFDXMLString})
            ' Nothing if the server sends no result object.
            Return CType(results(0),CLS_ImportResultInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String)
            ' Forwards with Nothing as userState.
            Me.ImportXMLAsync(ProjectId, CFDXMLString, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String, ByVal userState As Object)
            ' Creates the ImportXML callback on first use.
            If (Me.ImportXMLOperationCompleted Is Nothing) Then
                Me.ImportXMLOperationCompleted = AddressOf Me.OnImportXMLOperationCompleted
            End If
            ' Two values in the same order as ImportXML.
            Me.InvokeAsync("ImportXML", New Object() {ProjectId, CFDXMLString}, Me.ImportXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnImportXMLOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.ImportXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportXMLCompleted(Me, New ImportXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetComprobantePDF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetComprobantePDF(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The return attribute marks the response element as base64Binary, so the serializer
            ' decodes the text straight into the Byte array cast below.
            Dim results() As Object = Me.Invoke("GetComprobantePDF", New Object() {ProjectId, ComprobanteId})
            ' Nothing if the response holds no data.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer)
            ' Forwards with Nothing as userState.
            Me.GetComprobantePDFAsync(ProjectId, ComprobanteId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer, ByVal userState As Object)
            ' Creates the GetComprobantePDF callback on first use.
            If (Me.GetComprobantePDFOperationCompleted Is Nothing) Then
                Me.GetComprobantePDFOperationCompleted = AddressOf Me.OnGetComprobantePDFOperationCompleted
            End If
            ' Two Integer values in the same order as GetComprobantePDF.
            Me.InvokeAsync("GetComprobantePDF", New Object() {ProjectId, ComprobanteId}, Me.GetComprobantePDFOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetComprobantePDFOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.GetComprobantePDFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetComprobantePDFCompleted(Me, New GetComprobantePDFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadRPTFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadRPTFile(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer) As Integer
            ' Nine arguments, with FileData sent as base64 as its attribute requires. Base64 turns
            ' every 3 bytes into 4 characters, so a 3,000-byte file adds about 4,000 characters to
            ' the request body.
            Dim results() As Object = Me.Invoke("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec})
            ' CType turns a missing result into 0 for Integer, so a 0 here looks the same as an
            ' empty response.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer)
            ' Forwards all nine values with Nothing as userState.
            Me.UploadRPTFileAsync(SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal userState As Object)
            ' Creates the UploadRPTFile callback on first use.
            If (Me.UploadRPTFileOperationCompleted Is Nothing) Then
                Me.UploadRPTFileOperationCompleted = AddressOf Me.OnUploadRPTFileOperationCompleted
            End If
            ' Passes the same operation name as UploadRPTFile, so the byte array is encoded with
            ' that method's metadata even though this overload's parameter has no attribute.
            Me.InvokeAsync("UploadRPTFile", New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec}, Me.UploadRPTFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadRPTFileOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.UploadRPTFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadRPTFileCompleted(Me, New UploadRPTFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetStatusForRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
            ' A single Integer request id goes out and a single Integer comes back.
            Dim results() As Object = Me.Invoke("GetStatusForRequest", New Object() {idRequest})
            ' A missing result becomes 0 through CType.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer)
            ' Forwards with Nothing as userState.
            Me.GetStatusForRequestAsync(idRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer, ByVal userState As Object)
            ' Creates the GetStatusForRequest callback on first use.
            If (Me.GetStatusForRequestOperationCompleted Is Nothing) Then
                Me.GetStatusForRequestOperationCompleted = AddressOf Me.OnGetStatusForRequestOperationCompleted
            End If
            ' Single-element argument array with the request id.
            Me.InvokeAsync("GetStatusForRequest", New Object() {idRequest}, Me.GetStatusForRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStatusForRequestOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.GetStatusForRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStatusForRequestCompleted(Me, New GetStatusForRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReportInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetReportInfo(ByVal idRequest As Integer) As CLS_ReportInfo
            ' The response is deserialized into CLS_ReportInfo for the given request id.
            Dim results() As Object = Me.Invoke("GetReportInfo", New Object() {idRequest})
            ' Nothing if the server sends no object.
            Return CType(results(0),CLS_ReportInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer)
            ' Forwards with Nothing as userState.
            Me.GetReportInfoAsync(idRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer, ByVal userState As Object)
            ' Creates the GetReportInfo callback on first use.
            If (Me.GetReportInfoOperationCompleted Is Nothing) Then
                Me.GetReportInfoOperationCompleted = AddressOf Me.OnGetReportInfoOperationCompleted
            End If
            ' Single-element argument array with the request id.
            Me.InvokeAsync("GetReportInfo", New Object() {idRequest}, Me.GetReportInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetReportInfoOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.GetReportInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetReportInfoCompleted(Me, New GetReportInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean
            ' ProgramSec, IdSec and RFC go in that order; the answer is a Boolean.
            Dim results() As Object = Me.Invoke("ExistRequest", New Object() {ProgramSec, IdSec, RFC})
            ' A missing result becomes False through CType, the same as a negative answer.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String)
            ' Forwards with Nothing as userState.
            Me.ExistRequestAsync(ProgramSec, IdSec, RFC, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String, ByVal userState As Object)
            ' Creates the ExistRequest callback on first use.
            If (Me.ExistRequestOperationCompleted Is Nothing) Then
                Me.ExistRequestOperationCompleted = AddressOf Me.OnExistRequestOperationCompleted
            End If
            ' Three values in the same order as ExistRequest.
            Me.InvokeAsync("ExistRequest", New Object() {ProgramSec, IdSec, RFC}, Me.ExistRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnExistRequestOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.ExistRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistRequestCompleted(Me, New ExistRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCFDIsXFechas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date) As System.Data.DataTable
            ' The two Date values are sent as separate date-time elements; this client does not
            ' check that FechaInicio comes before FechaFin.
            Dim results() As Object = Me.Invoke("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin})
            ' Nothing if no table comes back.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date)
            ' Forwards with Nothing as userState.
            Me.GetCFDIsXFechasAsync(EmisorRFC, FechaInicio, FechaFin, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date, ByVal userState As Object)
            ' Creates the GetCFDIsXFechas callback on first use.
            If (Me.GetCFDIsXFechasOperationCompleted Is Nothing) Then
                Me.GetCFDIsXFechasOperationCompleted = AddressOf Me.OnGetCFDIsXFechasOperationCompleted
            End If
            ' Three values in the same order as GetCFDIsXFechas.
            Me.InvokeAsync("GetCFDIsXFechas", New Object() {EmisorRFC, FechaInicio, FechaFin}, Me.GetCFDIsXFechasOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCFDIsXFechasOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribed.
            If (Not (Me.GetCFDIsXFechasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCFDIsXFechasCompleted(Me, New GetCFDIsXFechasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base class to cancel the pending call started with this same
            ' userState object. The cancelled call still reaches its completion callback, with
            ' Cancelled set.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local when its host reads localhost in any letter case and its port is
        ''' 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or String.Empty counts as not local, which also avoids building a Uri from
            ' them.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw UriFormatException,
            ' which propagates to the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
