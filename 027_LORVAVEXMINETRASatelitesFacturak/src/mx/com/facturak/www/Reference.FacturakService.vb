' Wraps a remote SOAP service as a typed proxy on top of SoapHttpClientProtocol. Each remote
' operation gets a blocking method that calls Invoke and casts the returned object array. It also
' gets two Async overloads that call InvokeAsync, whose callback later raises a matching Completed
' event. The constructor takes the endpoint from application settings, and the shadowed Url and
' UseDefaultCredentials properties share one flag. That flag decides whether moving away from a
' local endpoint also switches default credentials off. Each operation caches its own completion
' delegate in a field that starts as Nothing.
Namespace mx.com.facturak.www
    
    ''' <summary>
    ''' Every operation attribute below uses literal use with wrapped parameters. Each request is
    ''' therefore one wrapper element whose children are the arguments, written in the order of the
    ''' object array given to Invoke, and the binding attribute supplies the namespace those
    ''' elements live in.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FacturakServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class FacturakService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate for HelloWorldAsync. It stays Nothing until the first async call
        ''' creates it, and every later HelloWorld async call on this instance reuses the same
        ''' delegate to reach OnHelloWorldOperationCompleted.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CertificateIsValidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FoliosIsValidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateSATRequirementsWebServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateSATRequirementsDetalladoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateStringXMLSATRequirementsWebServiceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Like the other OperationCompleted fields, this one belongs to a single operation, so
        ''' concurrent async calls of different operations never share a callback; calls of the same
        ''' operation share it and are told apart only by their userState.
        ''' </summary>
        Private ImportXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetComprobantePDFOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UploadRPTFileOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetStatusForRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetReportInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExistRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCFDIsXFechasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69ExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69ByListExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69ByDTOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFull69OperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFull69BOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69BOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69BExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidateArticulo69BByListExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHistorialArticulo69ExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHistorialArticulo69BExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once UseDefaultCredentials counts as chosen rather than derived from a local
        ''' address. The Url setter only clears default credentials automatically while this is
        ''' False, so an explicit choice survives later address changes.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Builds the proxy against the address held in application settings, then decides the
        ''' initial credential behaviour from whether that address counts as local.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The address is read from settings each time a proxy is built, so a changed setting
            ' affects new instances only. The assignment runs through the shadowed Url setter
            ' below, not straight into the base property.
            Me.Url = My.MySettings.Default.eFacturasCore_mx_com_facturak_www_FacturakService
            ' Local means whatever IsLocalFileSystemWebService accepts: one particular host,
            ' compared without case, on port 1024 or higher. For example, that host on port 8080
            ' takes this branch, while the same host on port 80 falls to the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed property, whose setter marks the flag True. The
                ' next line must come after it to put the flag back to False; with the order
                ' swapped, the Url setter would treat the constructor's choice as the caller's and
                ' never undo it.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local address the flag is forced True although no credentials were
                ' touched. As a result the Url setter never alters UseDefaultCredentials for this
                ' instance, and the base class default stays in effect until the caller sets it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the address can also withdraw default credentials
        ''' that were switched on only because the previous address was local.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Worked case: a proxy is built on a local address (flag False, default
                ' credentials True), and then Url is set to a remote address. All three tests
                ' hold, so credentials are dropped before the new address is stored. The old
                ' address comes from MyBase.Url, so the check must run before the assignment below
                ' replaces it.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit-choice flag stays False.
                    ' Assigning Me.UseDefaultCredentials instead would mark it True and stop any
                    ' later automatic adjustment.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The address is stored whatever the credential check decided. When the first two
                ' tests held, though, the new value was already parsed as a Uri, and a value
                ' System.Uri rejects throws before reaching here.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that the caller made a choice; reading passes
        ''' straight through to the base value.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment counts as explicit, even one that repeats the current value. For
                ' example, assigning True after a local construction freezes credentials at True
                ' across every later Url change.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised from OnHelloWorldOperationCompleted once a HelloWorldAsync call ends, whether it
        ''' succeeded, failed or was cancelled. The outcome is only reported here, never thrown to
        ''' the code that started the call.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event CertificateIsValidCompleted As CertificateIsValidCompletedEventHandler
        
        Public Event FoliosIsValidCompleted As FoliosIsValidCompletedEventHandler
        
        Public Event ValidateSATRequirementsWebServiceCompleted As ValidateSATRequirementsWebServiceCompletedEventHandler
        
        Public Event ValidateSATRequirementsDetalladoCompleted As ValidateSATRequirementsDetalladoCompletedEventHandler
        
        Public Event ValidateStringXMLSATRequirementsWebServiceCompleted As ValidateStringXMLSATRequirementsWebServiceCompletedEventHandler
        
        Public Event ValidateStringXMLSATRequirementsWebServiceB64Completed As ValidateStringXMLSATRequirementsWebServiceB64CompletedEventHandler
        
        Public Event ImportXMLCompleted As ImportXMLCompletedEventHandler
        
        Public Event GetComprobantePDFCompleted As GetComprobantePDFCompletedEventHandler
        
        Public Event UploadRPTFileCompleted As UploadRPTFileCompletedEventHandler
        
        Public Event GetStatusForRequestCompleted As GetStatusForRequestCompletedEventHandler
        
        Public Event GetReportInfoCompleted As GetReportInfoCompletedEventHandler
        
        Public Event ExistRequestCompleted As ExistRequestCompletedEventHandler
        
        Public Event GetCFDIsXFechasCompleted As GetCFDIsXFechasCompletedEventHandler
        
        ''' <summary>
        ''' For ValidateArticulo69 this event is the only route for the async form to deliver the
        ''' by-reference values. The Async overloads take them by value, so the updated values reach
        ''' subscribers only through the result array behind the event args.
        ''' </summary>
        Public Event ValidateArticulo69Completed As ValidateArticulo69CompletedEventHandler
        
        Public Event ValidateArticulo69ExCompleted As ValidateArticulo69ExCompletedEventHandler
        
        Public Event ValidateArticulo69ByListExCompleted As ValidateArticulo69ByListExCompletedEventHandler
        
        Public Event ValidateArticulo69ByDTCompleted As ValidateArticulo69ByDTCompletedEventHandler
        
        Public Event GetFull69Completed As GetFull69CompletedEventHandler
        
        Public Event GetFull69BCompleted As GetFull69BCompletedEventHandler
        
        Public Event ValidateArticulo69BCompleted As ValidateArticulo69BCompletedEventHandler
        
        Public Event ValidateArticulo69BExCompleted As ValidateArticulo69BExCompletedEventHandler
        
        Public Event ValidateArticulo69BByListExCompleted As ValidateArticulo69BByListExCompletedEventHandler
        
        Public Event GetHistorialArticulo69ExCompleted As GetHistorialArticulo69ExCompletedEventHandler
        
        Public Event GetHistorialArticulo69BExCompleted As GetHistorialArticulo69BExCompletedEventHandler
        
        ''' <summary>
        ''' Blocking call with no arguments. The returned array's first element is the string
        ''' result, and SOAP faults or transport failures surface as exceptions thrown out of Invoke
        ''' rather than as a return value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke looks up the proxy method by the name it receives and reads that method's
            ' SOAP attribute, so the p.a value must resolve to a method of this class. The array
            ' with upper bound -1 is a zero-length argument list.
            Dim results() As Object = Me.Invoke(p.a(917273457), (New Object(-1) {}))
            ' Index 0 of the array returned by Invoke always holds the operation's return value; a
            ' missing string result casts to Nothing here rather than failing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so HelloWorldCompleted subscribers see Nothing in UserState
        ''' and cannot tell two overlapping calls apart.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once; the string result is delivered only through
        ''' HelloWorldCompleted.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the delegate on first use and caches it in the field, so later calls skip
            ' the allocation. Every call then goes through the same callback, which raises the
            ' event for each completion.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' InvokeAsync captures the current synchronization context. The callback, and
            ' therefore the event, runs on that context, for example the UI thread when the call
            ' started there.
            Me.InvokeAsync(p.a(917273457), (New Object(-1) {}), Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this when the request ends. arg is the InvokeCompletedEventArgs it
        ''' built, holding the raw results, any error, the cancellation flag and the caller's
        ''' userState.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the backing field Visual Basic creates for the event.
            ' When nobody has subscribed, the method skips the cast and the args object entirely,
            ' and the result of the call is simply dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw result array goes on unchanged together with Error and Cancelled, so
                ' handlers can tell a failed or cancelled call from one that produced a value.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the issuer identifier, the certificate number and the issue date, in that order,
        ''' and returns the service's verdict as a string. The array below must list them in the
        ''' same order as the declared parameters, because Invoke maps them by position.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CertificateIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CertificateIsValid(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date) As String
            ' The Date is written as an XML date-time, so its Kind (local, UTC or unspecified)
            ' decides whether an offset or zone marker is included in the request.
            Dim results() As Object = Me.Invoke(p.a(916546784), New Object() {emisorRFC, numCertificado, fechaemisionCFD})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date)
            Me.CertificateIsValidAsync(emisorRFC, numCertificado, fechaemisionCFD, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same three arguments as the blocking call, plus userState, which comes back untouched in
        ''' CertificateIsValidCompleted so the caller can match the answer to the request.
        ''' </summary>
        Public Overloads Sub CertificateIsValidAsync(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaemisionCFD As Date, ByVal userState As Object)
            If (Me.CertificateIsValidOperationCompleted Is Nothing) Then
                Me.CertificateIsValidOperationCompleted = AddressOf Me.OnCertificateIsValidOperationCompleted
            End If
            Me.InvokeAsync(p.a(916546784), New Object() {emisorRFC, numCertificado, fechaemisionCFD}, Me.CertificateIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnCertificateIsValidOperationCompleted(ByVal arg As Object)
            ' As with every callback here, no handler means no event args are built, so an
            ' unobserved failure of this call goes unnoticed.
            If (Not (Me.CertificateIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CertificateIsValidCompleted(Me, New CertificateIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' All five values, anioAprobac included, travel as strings, so this class does no
        ''' conversion or validation of them. Formatting them the way the service expects is up to
        ''' the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FoliosIsValid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FoliosIsValid(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String
            ' The array order (emisorRFC, numAprobac, anioAprobac, serie, folio) mirrors the
            ' parameter list. Swapping two string arguments here would still compile but would
            ' send the values under the wrong element names.
            Dim results() As Object = Me.Invoke(p.a(916546763), New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String)
            Me.FoliosIsValidAsync(emisorRFC, numAprobac, anioAprobac, serie, folio, Nothing)
        End Sub
        
        Public Overloads Sub FoliosIsValidAsync(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String, ByVal userState As Object)
            If (Me.FoliosIsValidOperationCompleted Is Nothing) Then
                Me.FoliosIsValidOperationCompleted = AddressOf Me.OnFoliosIsValidOperationCompleted
            End If
            Me.InvokeAsync(p.a(916546763), New Object() {emisorRFC, numAprobac, anioAprobac, serie, folio}, Me.FoliosIsValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnFoliosIsValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.FoliosIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FoliosIsValidCompleted(Me, New FoliosIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends two enum values, a directory string and a DataTable, and receives a DataTable.
        ''' Enums are written by member name, so a numeric value that is not a defined member of the
        ''' enum cannot be serialized and the call fails before sending.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' The DataTable travels together with its schema, which is why the table passed in
            ' needs a TableName. The XML serializer rejects a DataTable whose name is not set.
            Dim results() As Object = Me.Invoke(p.a(916546783), New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            ' The returned table is rebuilt from the schema and rows in the response, so it is a
            ' new object; changes to it do not affect dtCFDIn.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsWebServiceAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        ''' <summary>
        ''' The DataTable reference is captured in the argument array now, but serialization happens
        ''' inside InvokeAsync. Changing the table on another thread while the call starts can
        ''' therefore race with the request being written.
        ''' </summary>
        Public Overloads Sub ValidateSATRequirementsWebServiceAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            If (Me.ValidateSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateSATRequirementsWebServiceOperationCompleted
            End If
            Me.InvokeAsync(p.a(916546783), New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsWebServiceCompleted(Me, New ValidateSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes exactly the same arguments as ValidateSATRequirementsWebService and also returns a
        ''' DataTable. The two differ only in the remote operation named by the attribute and by the
        ''' value passed to Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateSATRequirementsDetallado", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
            ' Reuses the same argument order as the other validation call, so the two can be
            ' swapped at a call site without reordering anything.
            Dim results() As Object = Me.Invoke(p.a(916546743), New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable)
            Me.ValidateSATRequirementsDetalladoAsync(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn, Nothing)
        End Sub
        
        Public Overloads Sub ValidateSATRequirementsDetalladoAsync(ByVal eCFDDirection As eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As eImportStatusCFD, ByVal dtCFDIn As System.Data.DataTable, ByVal userState As Object)
            If (Me.ValidateSATRequirementsDetalladoOperationCompleted Is Nothing) Then
                Me.ValidateSATRequirementsDetalladoOperationCompleted = AddressOf Me.OnValidateSATRequirementsDetalladoOperationCompleted
            End If
            Me.InvokeAsync(p.a(916546743), New Object() {eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn}, Me.ValidateSATRequirementsDetalladoOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateSATRequirementsDetalladoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateSATRequirementsDetalladoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateSATRequirementsDetalladoCompleted(Me, New ValidateSATRequirementsDetalladoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The XML document is sent as plain string content, so the serializer escapes its markup
        ''' characters on the way out. Escaping it beforehand would make the service receive it
        ''' escaped twice.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebService(ByVal CFDXMLString As String) As System.Data.DataTable
            ' A single-element array: the whole document is one argument, and the validation
            ' outcome comes back as a DataTable at index 0.
            Dim results() As Object = Me.Invoke(p.a(916546668), New Object() {CFDXMLString})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String)
            Me.ValidateStringXMLSATRequirementsWebServiceAsync(CFDXMLString, Nothing)
        End Sub
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceAsync(ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceOperationCompleted
            End If
            Me.InvokeAsync(p.a(916546668), New Object() {CFDXMLString}, Me.ValidateStringXMLSATRequirementsWebServiceOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceCompleted(Me, New ValidateStringXMLSATRequirementsWebServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both the argument and the result are plain strings, and nothing in this class performs
        ''' any base64 conversion. Preparing the encoded document and interpreting the returned
        ''' string are left to the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateStringXMLSATRequirementsWebServiceB64", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateStringXMLSATRequirementsWebServiceB64(ByVal CfdXmlB64 As String) As String
            Dim results() As Object = Me.Invoke(p.a(916546592), New Object() {CfdXmlB64})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String)
            Me.ValidateStringXMLSATRequirementsWebServiceB64Async(CfdXmlB64, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same shape as the other async pairs. The returned string reaches
        ''' ValidateStringXMLSATRequirementsWebServiceB64Completed inside the raw result array.
        ''' </summary>
        Public Overloads Sub ValidateStringXMLSATRequirementsWebServiceB64Async(ByVal CfdXmlB64 As String, ByVal userState As Object)
            If (Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted Is Nothing) Then
                Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted = AddressOf Me.OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted
            End If
            Me.InvokeAsync(p.a(916546592), New Object() {CfdXmlB64}, Me.ValidateStringXMLSATRequirementsWebServiceB64OperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateStringXMLSATRequirementsWebServiceB64OperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateStringXMLSATRequirementsWebServiceB64CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateStringXMLSATRequirementsWebServiceB64Completed(Me, New ValidateStringXMLSATRequirementsWebServiceB64CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a project number and an XML document string, and returns a CLS_ImportResultInfo
        ''' deserialized from the response element. The result is a fresh object per call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImportXML", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportXML(ByVal ProjectId As Integer, ByVal CFDXMLString As String) As CLS_ImportResultInfo
            ' ProjectId is boxed into the argument array; the serializer writes it as an XML
            ' integer element before CFDXMLString.
            Dim results() As Object = Me.Invoke(p.a(916546580), New Object() {ProjectId, CFDXMLString})
            Return CType(results(0),CLS_ImportResultInfo)
        End Function
        
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String)
            Me.ImportXMLAsync(ProjectId, CFDXMLString, Nothing)
        End Sub
        
        Public Overloads Sub ImportXMLAsync(ByVal ProjectId As Integer, ByVal CFDXMLString As String, ByVal userState As Object)
            If (Me.ImportXMLOperationCompleted Is Nothing) Then
                Me.ImportXMLOperationCompleted = AddressOf Me.OnImportXMLOperationCompleted
            End If
            Me.InvokeAsync(p.a(916546580), New Object() {ProjectId, CFDXMLString}, Me.ImportXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnImportXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportXMLCompleted(Me, New ImportXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return-value attribute marks the bytes as base64Binary. The response carries base64
        ''' text, and the serializer decodes it into the Byte array returned here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetComprobantePDF", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetComprobantePDF(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The whole document is decoded into memory in one piece. A 3 MB PDF arrives as
            ' roughly 4 MB of base64 text, because base64 turns every 3 bytes into 4 characters.
            Dim results() As Object = Me.Invoke(p.a(916547556), New Object() {ProjectId, ComprobanteId})
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer)
            Me.GetComprobantePDFAsync(ProjectId, ComprobanteId, Nothing)
        End Sub
        
        Public Overloads Sub GetComprobantePDFAsync(ByVal ProjectId As Integer, ByVal ComprobanteId As Integer, ByVal userState As Object)
            If (Me.GetComprobantePDFOperationCompleted Is Nothing) Then
                Me.GetComprobantePDFOperationCompleted = AddressOf Me.OnGetComprobantePDFOperationCompleted
            End If
            Me.InvokeAsync(p.a(916547556), New Object() {ProjectId, ComprobanteId}, Me.GetComprobantePDFOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetComprobantePDFOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetComprobantePDFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetComprobantePDFCompleted(Me, New GetComprobantePDFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uploads a file with its metadata in nine arguments and returns an Integer from the
        ''' service. FileData is marked base64Binary, so the entire byte array is encoded into the
        ''' request body at once rather than streamed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadRPTFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadRPTFile(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer) As Integer
            ' Argument order is SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData,
            ' ProgramSec, IdSec. Because several neighbours are strings, a reordering mistake
            ' compiles cleanly and only shows on the service side.
            Dim results() As Object = Me.Invoke(p.a(916547532), New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' The async overload's FileData parameter has no base64 attribute, but the encoding is
        ''' still applied, because serialization follows the attributes on the blocking
        ''' UploadRPTFile method that Invoke resolves.
        ''' </summary>
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer)
            Me.UploadRPTFileAsync(SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec, Nothing)
        End Sub
        
        ''' <summary>
        ''' The byte array is referenced, not copied, when the argument array is built. Altering its
        ''' contents before the request has been written could change what gets uploaded.
        ''' </summary>
        Public Overloads Sub UploadRPTFileAsync(ByVal SerialKey As String, ByVal ProjectId As Integer, ByVal RFC As String, ByVal FileName As String, ByVal Email As String, ByVal Comment As String, ByVal FileData() As Byte, ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal userState As Object)
            If (Me.UploadRPTFileOperationCompleted Is Nothing) Then
                Me.UploadRPTFileOperationCompleted = AddressOf Me.OnUploadRPTFileOperationCompleted
            End If
            Me.InvokeAsync(p.a(916547532), New Object() {SerialKey, ProjectId, RFC, FileName, Email, Comment, FileData, ProgramSec, IdSec}, Me.UploadRPTFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadRPTFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.UploadRPTFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadRPTFileCompleted(Me, New UploadRPTFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single Integer in and Integer out. The identifier is sent as-is, and the cast on the
        ''' result unboxes the value read from the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetStatusForRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
            Dim results() As Object = Me.Invoke(p.a(916547536), New Object() {idRequest})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer)
            Me.GetStatusForRequestAsync(idRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Like the other userState overloads, this lets several status polls run at once and be
        ''' matched to their request identifiers in GetStatusForRequestCompleted.
        ''' </summary>
        Public Overloads Sub GetStatusForRequestAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetStatusForRequestOperationCompleted Is Nothing) Then
                Me.GetStatusForRequestOperationCompleted = AddressOf Me.OnGetStatusForRequestOperationCompleted
            End If
            Me.InvokeAsync(p.a(916547536), New Object() {idRequest}, Me.GetStatusForRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStatusForRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStatusForRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetStatusForRequestCompleted(Me, New GetStatusForRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same request identifier as GetStatusForRequest but returns a CLS_ReportInfo
        ''' object deserialized from the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetReportInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetReportInfo(ByVal idRequest As Integer) As CLS_ReportInfo
            Dim results() As Object = Me.Invoke(p.a(916547514), New Object() {idRequest})
            Return CType(results(0),CLS_ReportInfo)
        End Function
        
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer)
            Me.GetReportInfoAsync(idRequest, Nothing)
        End Sub
        
        Public Overloads Sub GetReportInfoAsync(ByVal idRequest As Integer, ByVal userState As Object)
            If (Me.GetReportInfoOperationCompleted Is Nothing) Then
                Me.GetReportInfoOperationCompleted = AddressOf Me.OnGetReportInfoOperationCompleted
            End If
            Me.InvokeAsync(p.a(916547514), New Object() {idRequest}, Me.GetReportInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetReportInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetReportInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetReportInfoCompleted(Me, New GetReportInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes ProgramSec, IdSec and RFC, three of the values UploadRPTFile also sends, but in a
        ''' different order, and returns the service's Boolean answer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean
            ' The order here is ProgramSec, IdSec, RFC. It does not follow UploadRPTFile's order,
            ' so values copied between the two calls must be placed by name.
            Dim results() As Object = Me.Invoke(p.a(916547470), New Object() {ProgramSec, IdSec, RFC})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String)
            Me.ExistRequestAsync(ProgramSec, IdSec, RFC, Nothing)
        End Sub
        
        Public Overloads Sub ExistRequestAsync(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String, ByVal userState As Object)
            If (Me.ExistRequestOperationCompleted Is Nothing) Then
                Me.ExistRequestOperationCompleted = AddressOf Me.OnExistRequestOperationCompleted
            End If
            Me.InvokeAsync(p.a(916547470), New Object() {ProgramSec, IdSec, RFC}, Me.ExistRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnExistRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistRequestCompleted(Me, New ExistRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends an issuer identifier and two dates and returns a DataTable. Nothing here checks
        ''' that FechaInicio is not after FechaFin; a reversed range is passed through for the
        ''' service to handle.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCFDIsXFechas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date) As System.Data.DataTable
            ' Both dates go out as XML date-times, so a start at local midnight and an end at
            ' local midnight differ by exactly the intended number of days only if both share the
            ' same Kind.
            Dim results() As Object = Me.Invoke(p.a(916547475), New Object() {EmisorRFC, FechaInicio, FechaFin})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date)
            Me.GetCFDIsXFechasAsync(EmisorRFC, FechaInicio, FechaFin, Nothing)
        End Sub
        
        Public Overloads Sub GetCFDIsXFechasAsync(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date, ByVal userState As Object)
            If (Me.GetCFDIsXFechasOperationCompleted Is Nothing) Then
                Me.GetCFDIsXFechasOperationCompleted = AddressOf Me.OnGetCFDIsXFechasOperationCompleted
            End If
            Me.InvokeAsync(p.a(916547475), New Object() {EmisorRFC, FechaInicio, FechaFin}, Me.GetCFDIsXFechasOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCFDIsXFechasOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCFDIsXFechasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCFDIsXFechasCompleted(Me, New GetCFDIsXFechasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Ten of the eleven parameters are ByRef. The service receives their current values and
        ''' returns new ones, which are copied back into the caller's variables after the call,
        ''' while the function result is a separate Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69(ByVal RFC As String, ByRef RazonSocial As String, ByRef Tipo As String, ByRef Persona As String, ByRef FechaInicial As Date, ByRef FechaPublicacion As Date, ByRef IsArticulo69 As Boolean, ByRef HasError As Boolean, ByRef Message As String, ByRef Fha_Cambio_SAT As String, ByRef Fha_Cambio_Doc As String) As Boolean
            ' The array holds all eleven parameters, so whatever the caller's variables hold
            ' before the call is also sent in the request, not only the RFC.
            Dim results() As Object = Me.Invoke(p.a(916526325), New Object() {RFC, RazonSocial, Tipo, Persona, FechaInicial, FechaPublicacion, IsArticulo69, HasError, Message, Fha_Cambio_SAT, Fha_Cambio_Doc})
            ' Invoke returns the return value at index 0 followed by the by-reference values in
            ' declaration order. RazonSocial is therefore index 1 and Fha_Cambio_Doc index 10, and
            ' reordering the parameters without reordering these indices would fill the wrong
            ' variables.
            RazonSocial = CType(results(1),String)
            Tipo = CType(results(2),String)
            Persona = CType(results(3),String)
            FechaInicial = CType(results(4),Date)
            FechaPublicacion = CType(results(5),Date)
            IsArticulo69 = CType(results(6),Boolean)
            HasError = CType(results(7),Boolean)
            Message = CType(results(8),String)
            Fha_Cambio_SAT = CType(results(9),String)
            Fha_Cambio_Doc = CType(results(10),String)
            ' The return value is cast last, after all ten write-backs. If one of the earlier
            ' casts throws, the ByRef variables before it have already been overwritten.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' In the async form every former ByRef value is taken ByVal. The caller's variables are
        ''' never updated; the new values exist only in the results delivered to
        ''' ValidateArticulo69Completed.
        ''' </summary>
        Public Overloads Sub ValidateArticulo69Async(ByVal RFC As String, ByVal RazonSocial As String, ByVal Tipo As String, ByVal Persona As String, ByVal FechaInicial As Date, ByVal FechaPublicacion As Date, ByVal IsArticulo69 As Boolean, ByVal HasError As Boolean, ByVal Message As String, ByVal Fha_Cambio_SAT As String, ByVal Fha_Cambio_Doc As String)
            Me.ValidateArticulo69Async(RFC, RazonSocial, Tipo, Persona, FechaInicial, FechaPublicacion, IsArticulo69, HasError, Message, Fha_Cambio_SAT, Fha_Cambio_Doc, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69Async(ByVal RFC As String, ByVal RazonSocial As String, ByVal Tipo As String, ByVal Persona As String, ByVal FechaInicial As Date, ByVal FechaPublicacion As Date, ByVal IsArticulo69 As Boolean, ByVal HasError As Boolean, ByVal Message As String, ByVal Fha_Cambio_SAT As String, ByVal Fha_Cambio_Doc As String, ByVal userState As Object)
            If (Me.ValidateArticulo69OperationCompleted Is Nothing) Then
                Me.ValidateArticulo69OperationCompleted = AddressOf Me.OnValidateArticulo69OperationCompleted
            End If
            ' The full eleven-value array is sent just as in the blocking call, so the async
            ' request carries the same inputs.
            Me.InvokeAsync(p.a(916526325), New Object() {RFC, RazonSocial, Tipo, Persona, FechaInicial, FechaPublicacion, IsArticulo69, HasError, Message, Fha_Cambio_SAT, Fha_Cambio_Doc}, Me.ValidateArticulo69OperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69OperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69Completed(Me, New ValidateArticulo69CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single-argument counterpart of ValidateArticulo69 that returns one Articulo69response
        ''' object instead of writing through ByRef parameters. That makes it usable from the async
        ''' path without losing values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69Ex", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69Ex(ByVal RFC As String) As Articulo69response
            Dim results() As Object = Me.Invoke(p.a(916526300), New Object() {RFC})
            Return CType(results(0),Articulo69response)
        End Function
        
        Public Overloads Sub ValidateArticulo69ExAsync(ByVal RFC As String)
            Me.ValidateArticulo69ExAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69ExAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ValidateArticulo69ExOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69ExOperationCompleted = AddressOf Me.OnValidateArticulo69ExOperationCompleted
            End If
            Me.InvokeAsync(p.a(916526300), New Object() {RFC}, Me.ValidateArticulo69ExOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69ExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69ExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69ExCompleted(Me, New ValidateArticulo69ExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns an array built from the repeated item elements of the response. The attribute
        ''' declares those items non-nullable, so the serializer expects no nil entries among them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69ByListEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69ByListEx(ByVal RFC As String) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> Articulo69response()
            Dim results() As Object = Me.Invoke(p.a(916526265), New Object() {RFC})
            ' The cast only converts the reference. If the response holds no array element, the
            ' result is Nothing, so callers iterating it need that check.
            Return CType(results(0),Articulo69response())
        End Function
        
        Public Overloads Sub ValidateArticulo69ByListExAsync(ByVal RFC As String)
            Me.ValidateArticulo69ByListExAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69ByListExAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ValidateArticulo69ByListExOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69ByListExOperationCompleted = AddressOf Me.OnValidateArticulo69ByListExOperationCompleted
            End If
            Me.InvokeAsync(p.a(916526265), New Object() {RFC}, Me.ValidateArticulo69ByListExOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69ByListExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69ByListExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69ByListExCompleted(Me, New ValidateArticulo69ByListExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments and returns a DataTable. The empty array produces a request wrapper
        ''' with no child elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69ByDT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69ByDT() As System.Data.DataTable
            Dim results() As Object = Me.Invoke(p.a(916526232), (New Object(-1) {}))
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub ValidateArticulo69ByDTAsync()
            Me.ValidateArticulo69ByDTAsync(Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69ByDTAsync(ByVal userState As Object)
            If (Me.ValidateArticulo69ByDTOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69ByDTOperationCompleted = AddressOf Me.OnValidateArticulo69ByDTOperationCompleted
            End If
            Me.InvokeAsync(p.a(916526232), (New Object(-1) {}), Me.ValidateArticulo69ByDTOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69ByDTOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69ByDTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69ByDTCompleted(Me, New ValidateArticulo69ByDTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Parameterless call returning a DataTable. The whole table is deserialized in one
        ''' response, so its size is bounded only by the response the service sends.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFull69", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFull69() As System.Data.DataTable
            Dim results() As Object = Me.Invoke(p.a(916526183), (New Object(-1) {}))
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetFull69Async()
            Me.GetFull69Async(Nothing)
        End Sub
        
        Public Overloads Sub GetFull69Async(ByVal userState As Object)
            If (Me.GetFull69OperationCompleted Is Nothing) Then
                Me.GetFull69OperationCompleted = AddressOf Me.OnGetFull69OperationCompleted
            End If
            Me.InvokeAsync(p.a(916526183), (New Object(-1) {}), Me.GetFull69OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFull69OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFull69CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFull69Completed(Me, New GetFull69CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as GetFull69 but names a different remote operation. The two tables may
        ''' differ in columns, because each is rebuilt from the schema in its own response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFull69B", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFull69B() As System.Data.DataTable
            Dim results() As Object = Me.Invoke(p.a(916526199), (New Object(-1) {}))
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetFull69BAsync()
            Me.GetFull69BAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetFull69BAsync(ByVal userState As Object)
            If (Me.GetFull69BOperationCompleted Is Nothing) Then
                Me.GetFull69BOperationCompleted = AddressOf Me.OnGetFull69BOperationCompleted
            End If
            Me.InvokeAsync(p.a(916526199), (New Object(-1) {}), Me.GetFull69BOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFull69BOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFull69BCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFull69BCompleted(Me, New GetFull69BCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Twenty-one of the twenty-two parameters are ByRef, and the Boolean result is separate.
        ''' FechaSATsentenciafavorable and FechaDOFsentenciafavorable are typed String, unlike the
        ''' other Fecha values, so they come back as text with no date conversion.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69B", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69B(ByVal RFC As String, ByRef RazonSocial As String, ByRef InfoSATpresunto As String, ByRef InfoDOFpresunto As String, ByRef InfoDesvirtuaron As String, ByRef InfoDefinitivo As String, ByRef FechaSATpresunto As Date, ByRef FechaDOFpresunto As Date, ByRef FechaSATdesvirtuaron As Date, ByRef FechaDOFdesvirtuaron As Date, ByRef FechaSATdefinitivo As Date, ByRef FechaDOFdefinitivo As Date, ByRef IsArticulo69 As Boolean, ByRef HasError As Boolean, ByRef Message As String, ByRef Tipo As String, ByRef Infosentenciafavorable As String, ByRef FechaSATsentenciafavorable As String, ByRef Infosentenciafavorable2 As String, ByRef FechaDOFsentenciafavorable As String, ByRef Fha_Cambio_SAT As String, ByRef Fha_Cambio_Doc As String) As Boolean
            ' All twenty-two values are sent, including the current contents of the ByRef
            ' variables, in exactly the parameter order. Index n of this array corresponds to
            ' index n of the returned array for every n from 1 upward.
            Dim results() As Object = Me.Invoke(p.a(916526150), New Object() {RFC, RazonSocial, InfoSATpresunto, InfoDOFpresunto, InfoDesvirtuaron, InfoDefinitivo, FechaSATpresunto, FechaDOFpresunto, FechaSATdesvirtuaron, FechaDOFdesvirtuaron, FechaSATdefinitivo, FechaDOFdefinitivo, IsArticulo69, HasError, Message, Tipo, Infosentenciafavorable, FechaSATsentenciafavorable, Infosentenciafavorable2, FechaDOFsentenciafavorable, Fha_Cambio_SAT, Fha_Cambio_Doc})
            RazonSocial = CType(results(1),String)
            InfoSATpresunto = CType(results(2),String)
            InfoDOFpresunto = CType(results(3),String)
            InfoDesvirtuaron = CType(results(4),String)
            InfoDefinitivo = CType(results(5),String)
            ' From here through index 11 the values are cast to Date. A missing element in the
            ' response yields the default Date rather than an error, so an unset date cannot be
            ' told apart from that value by the caller.
            FechaSATpresunto = CType(results(6),Date)
            FechaDOFpresunto = CType(results(7),Date)
            FechaSATdesvirtuaron = CType(results(8),Date)
            FechaDOFdesvirtuaron = CType(results(9),Date)
            FechaSATdefinitivo = CType(results(10),Date)
            FechaDOFdefinitivo = CType(results(11),Date)
            IsArticulo69 = CType(results(12),Boolean)
            HasError = CType(results(13),Boolean)
            Message = CType(results(14),String)
            Tipo = CType(results(15),String)
            Infosentenciafavorable = CType(results(16),String)
            ' Indices 17 and 19 are cast to String although their names match the Date fields
            ' above; they stay text because that is how the parameters are declared.
            FechaSATsentenciafavorable = CType(results(17),String)
            Infosentenciafavorable2 = CType(results(18),String)
            FechaDOFsentenciafavorable = CType(results(19),String)
            Fha_Cambio_SAT = CType(results(20),String)
            Fha_Cambio_Doc = CType(results(21),String)
            ' The return value is read last. A failing cast earlier leaves the caller with some
            ' ByRef variables updated and the rest still holding their old values.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The async form receives all twenty-two values ByVal and forwards them with Nothing as
        ''' userState. None of the caller's variables is written back.
        ''' </summary>
        Public Overloads Sub ValidateArticulo69BAsync(ByVal RFC As String, ByVal RazonSocial As String, ByVal InfoSATpresunto As String, ByVal InfoDOFpresunto As String, ByVal InfoDesvirtuaron As String, ByVal InfoDefinitivo As String, ByVal FechaSATpresunto As Date, ByVal FechaDOFpresunto As Date, ByVal FechaSATdesvirtuaron As Date, ByVal FechaDOFdesvirtuaron As Date, ByVal FechaSATdefinitivo As Date, ByVal FechaDOFdefinitivo As Date, ByVal IsArticulo69 As Boolean, ByVal HasError As Boolean, ByVal Message As String, ByVal Tipo As String, ByVal Infosentenciafavorable As String, ByVal FechaSATsentenciafavorable As String, ByVal Infosentenciafavorable2 As String, ByVal FechaDOFsentenciafavorable As String, ByVal Fha_Cambio_SAT As String, ByVal Fha_Cambio_Doc As String)
            Me.ValidateArticulo69BAsync(RFC, RazonSocial, InfoSATpresunto, InfoDOFpresunto, InfoDesvirtuaron, InfoDefinitivo, FechaSATpresunto, FechaDOFpresunto, FechaSATdesvirtuaron, FechaDOFdesvirtuaron, FechaSATdefinitivo, FechaDOFdefinitivo, IsArticulo69, HasError, Message, Tipo, Infosentenciafavorable, FechaSATsentenciafavorable, Infosentenciafavorable2, FechaDOFsentenciafavorable, Fha_Cambio_SAT, Fha_Cambio_Doc, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69BAsync(ByVal RFC As String, ByVal RazonSocial As String, ByVal InfoSATpresunto As String, ByVal InfoDOFpresunto As String, ByVal InfoDesvirtuaron As String, ByVal InfoDefinitivo As String, ByVal FechaSATpresunto As Date, ByVal FechaDOFpresunto As Date, ByVal FechaSATdesvirtuaron As Date, ByVal FechaDOFdesvirtuaron As Date, ByVal FechaSATdefinitivo As Date, ByVal FechaDOFdefinitivo As Date, ByVal IsArticulo69 As Boolean, ByVal HasError As Boolean, ByVal Message As String, ByVal Tipo As String, ByVal Infosentenciafavorable As String, ByVal FechaSATsentenciafavorable As String, ByVal Infosentenciafavorable2 As String, ByVal FechaDOFsentenciafavorable As String, ByVal Fha_Cambio_SAT As String, ByVal Fha_Cambio_Doc As String, ByVal userState As Object)
            If (Me.ValidateArticulo69BOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69BOperationCompleted = AddressOf Me.OnValidateArticulo69BOperationCompleted
            End If
            ' Sends the same twenty-two-element array as the blocking call, so requests from the
            ' two paths are identical.
            Me.InvokeAsync(p.a(916526150), New Object() {RFC, RazonSocial, InfoSATpresunto, InfoDOFpresunto, InfoDesvirtuaron, InfoDefinitivo, FechaSATpresunto, FechaDOFpresunto, FechaSATdesvirtuaron, FechaDOFdesvirtuaron, FechaSATdefinitivo, FechaDOFdefinitivo, IsArticulo69, HasError, Message, Tipo, Infosentenciafavorable, FechaSATsentenciafavorable, Infosentenciafavorable2, FechaDOFsentenciafavorable, Fha_Cambio_SAT, Fha_Cambio_Doc}, Me.ValidateArticulo69BOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69BOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69BCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69BCompleted(Me, New ValidateArticulo69BCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single-argument counterpart of ValidateArticulo69B returning one Articulo69Bresponse
        ''' object in place of the twenty-one ByRef values, which the async path can carry without
        ''' loss.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69BEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69BEx(ByVal RFC As String) As Articulo69Bresponse
            Dim results() As Object = Me.Invoke(p.a(916526112), New Object() {RFC})
            Return CType(results(0),Articulo69Bresponse)
        End Function
        
        Public Overloads Sub ValidateArticulo69BExAsync(ByVal RFC As String)
            Me.ValidateArticulo69BExAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69BExAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ValidateArticulo69BExOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69BExOperationCompleted = AddressOf Me.OnValidateArticulo69BExOperationCompleted
            End If
            Me.InvokeAsync(p.a(916526112), New Object() {RFC}, Me.ValidateArticulo69BExOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69BExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69BExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69BExCompleted(Me, New ValidateArticulo69BExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Array-returning counterpart of ValidateArticulo69BEx. The items are declared
        ''' non-nullable in the same way as ValidateArticulo69ByListEx.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69BByListEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateArticulo69BByListEx(ByVal RFC As String) As <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> Articulo69Bresponse()
            Dim results() As Object = Me.Invoke(p.a(916526092), New Object() {RFC})
            ' A response without the array element casts to Nothing rather than to an empty array.
            Return CType(results(0),Articulo69Bresponse())
        End Function
        
        Public Overloads Sub ValidateArticulo69BByListExAsync(ByVal RFC As String)
            Me.ValidateArticulo69BByListExAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ValidateArticulo69BByListExAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.ValidateArticulo69BByListExOperationCompleted Is Nothing) Then
                Me.ValidateArticulo69BByListExOperationCompleted = AddressOf Me.OnValidateArticulo69BByListExOperationCompleted
            End If
            Me.InvokeAsync(p.a(916526092), New Object() {RFC}, Me.ValidateArticulo69BByListExOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidateArticulo69BByListExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidateArticulo69BByListExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidateArticulo69BByListExCompleted(Me, New ValidateArticulo69BByListExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the identifier under the parameter name RFc and returns a DataTable. The
        ''' parameter's spelling is what the serializer writes as the element name, so renaming it
        ''' changes the request sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHistorialArticulo69Ex", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHistorialArticulo69Ex(ByVal RFc As String) As System.Data.DataTable
            Dim results() As Object = Me.Invoke(p.a(916527086), New Object() {RFc})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetHistorialArticulo69ExAsync(ByVal RFc As String)
            Me.GetHistorialArticulo69ExAsync(RFc, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the shared async pattern; the DataTable comes back in
        ''' GetHistorialArticulo69ExCompleted.
        ''' </summary>
        Public Overloads Sub GetHistorialArticulo69ExAsync(ByVal RFc As String, ByVal userState As Object)
            If (Me.GetHistorialArticulo69ExOperationCompleted Is Nothing) Then
                Me.GetHistorialArticulo69ExOperationCompleted = AddressOf Me.OnGetHistorialArticulo69ExOperationCompleted
            End If
            Me.InvokeAsync(p.a(916527086), New Object() {RFc}, Me.GetHistorialArticulo69ExOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetHistorialArticulo69ExOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHistorialArticulo69ExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHistorialArticulo69ExCompleted(Me, New GetHistorialArticulo69ExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same argument and parameter spelling as GetHistorialArticulo69Ex but names a different
        ''' remote operation, again returning a DataTable.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHistorialArticulo69BEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHistorialArticulo69BEx(ByVal RFc As String) As System.Data.DataTable
            Dim results() As Object = Me.Invoke(p.a(916527055), New Object() {RFc})
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        Public Overloads Sub GetHistorialArticulo69BExAsync(ByVal RFc As String)
            Me.GetHistorialArticulo69BExAsync(RFc, Nothing)
        End Sub
        
        Public Overloads Sub GetHistorialArticulo69BExAsync(ByVal RFc As String, ByVal userState As Object)
            If (Me.GetHistorialArticulo69BExOperationCompleted Is Nothing) Then
                Me.GetHistorialArticulo69BExOperationCompleted = AddressOf Me.OnGetHistorialArticulo69BExOperationCompleted
            End If
            ' As with every async method here, a fault from the service does not throw at this
            ' point. It is recorded and delivered in the event args once the callback runs.
            Me.InvokeAsync(p.a(916527055), New Object() {RFc}, Me.GetHistorialArticulo69BExOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetHistorialArticulo69BExOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHistorialArticulo69BExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHistorialArticulo69BExCompleted(Me, New GetHistorialArticulo69BExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which aborts the pending call started with the same
        ''' userState object. The matching Completed event then reports the call as cancelled
        ''' instead of delivering a result.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as local for the credential rules. Null and empty
        ''' addresses are rejected up front, so they never reach the Uri parser.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws for a relative or malformed string. A bad address held in settings
            ' therefore makes the constructor itself throw.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must hold: a port of 1024 or above, and a host matching the p.a value
            ' without regard to case. An http address written without a port reports Port 80, so
            ' it never counts as local. For example, port 1024 passes and port 1023 fails.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, p.a(917273371), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
