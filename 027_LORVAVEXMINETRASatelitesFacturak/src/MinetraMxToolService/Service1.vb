' Calls a remote SOAP service over HTTP. It offers a greeting call and four email operations: one
' recipient, several recipients, several recipients with one attachment, and an invoice with an
' XML string and PDF bytes. Each operation has three parts that work together. A blocking method
' packs its arguments in a fixed order for Invoke and casts the first returned value. A short
' async overload forwards Nothing as the user state. A long async overload caches a completion
' callback, starts InvokeAsync, and later raises a typed Completed event. Url and
' UseDefaultCredentials are shadowed so that default credentials switched on for a localhost
' endpoint are switched off again when the endpoint moves elsewhere, unless the caller chose them.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraMxToolService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each of these completion callbacks stays Nothing until its operation's first async call,
        ''' then is created once and reused for every later call.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

        Private SendEmailOperationCompleted As System.Threading.SendOrPostCallback

        Private SendEmail1OperationCompleted As System.Threading.SendOrPostCallback

        Private SendEmail2OperationCompleted As System.Threading.SendOrPostCallback

        Private SendInvoiceEmailOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while the constructor itself turned on default credentials for a localhost
        ''' endpoint; any assignment through the UseDefaultCredentials property sets it to True for
        ''' good.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Reads the endpoint from application settings; the assignment goes through the shadowed
        ''' Url setter below, so the base Url is set before the localhost test reads it.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.eFacturasCore_MinetraMxToolService_Service1
            ' For a localhost endpoint on port 8080 the proxy sends the process's default
            ' credentials and leaves the flag False, so a later move to another host clears them;
            ' on port 80 the test fails and the flag becomes True.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Marking the flag True here means later Url changes never touch the credential
                ' setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Clears default credentials only when all three hold: the current URL is
                ' localhost on a high port, the caller never set credentials, and the new URL is
                ' not local. For example, a proxy built for localhost on port 8080 and then
                ' pointed at a remote host on port 443 stops sending default credentials.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly; going through the shadowed setter would
                    ' mark the flag as explicitly set.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment marks the choice as the caller's, even if it repeats the current
                ' value, so the Url setter will no longer reset it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Each event fires once per finished async call of its operation, carrying either the
        ''' result or the error or cancellation.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler

        Public Event SendEmailCompleted As SendEmailCompletedEventHandler

        Public Event SendEmail1Completed As SendEmail1CompletedEventHandler

        Public Event SendEmail2Completed As SendEmail2CompletedEventHandler

        Public Event SendInvoiceEmailCompleted As SendInvoiceEmailCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' No arguments are sent; the first element of the returned array is the service's
            ' return value, cast to String.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub HelloWorldAsync()
            ' Passing Nothing means the completion event's UserState is Nothing for calls started
            ' this way.
            Me.HelloWorldAsync(Nothing)
        End Sub

        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Lazy creation avoids allocating a new delegate on every call.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs when InvokeAsync finishes; arg is the InvokeCompletedEventArgs produced by the base
        ''' protocol.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the event's hidden delegate field; it is Nothing when no
            ' handler is attached, and then the result is dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args hold the raw results array; their Result property throws the
                ' stored error instead of returning a value when the call failed or was cancelled.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendEmailForOneReceipt", RequestElementName:="SendEmailForOneReceipt", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SendEmailForOneReceiptResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendEmail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail As String) As <System.Xml.Serialization.XmlElementAttribute("SendEmailForOneReceiptResult")> Boolean
            ' Invoke finds this method's SOAP mapping by the name "SendEmail", while the message
            ' itself goes out as the SendEmailForOneReceipt element. The array order must match
            ' the parameter order, and the port travels as text.
            Dim results() As Object = Me.Invoke("SendEmail", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub SendEmailAsync(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail As String)
            Me.SendEmailAsync(SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Nothing)
        End Sub

        Public Overloads Sub SendEmailAsync(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail As String, ByVal userState As Object)
            If (Me.SendEmailOperationCompleted Is Nothing) Then
                Me.SendEmailOperationCompleted = AddressOf Me.OnSendEmailOperationCompleted
            End If
            ' Uses the same name and argument order as the blocking call, so both produce the same
            ' SOAP message.
            Me.InvokeAsync("SendEmail", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail}, Me.SendEmailOperationCompleted, userState)
        End Sub

        Private Sub OnSendEmailOperationCompleted(ByVal arg As Object)
            ' Without subscribers the outcome, including any error, is discarded silently.
            If (Not (Me.SendEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendEmailCompleted(Me, New SendEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendEmailForManyReceipts", RequestElementName:="SendEmailForManyReceipts", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SendEmailForManyReceiptsResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.WebMethodAttribute(MessageName:="SendEmail1")>  _
        Public Function SendEmail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String) As <System.Xml.Serialization.XmlElementAttribute("SendEmailForManyReceiptsResult")> Boolean
            ' ReceiptEmail is a string array here, serialized as a list of recipient elements in
            ' the request.
            Dim results() As Object = Me.Invoke("SendEmail1", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub SendEmail1Async(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String)
            Me.SendEmail1Async(SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Nothing)
        End Sub

        Public Overloads Sub SendEmail1Async(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal userState As Object)
            If (Me.SendEmail1OperationCompleted Is Nothing) Then
                Me.SendEmail1OperationCompleted = AddressOf Me.OnSendEmail1OperationCompleted
            End If
            ' The name must stay "SendEmail1"; using "SendEmail" would select the single-recipient
            ' overload's mapping.
            Me.InvokeAsync("SendEmail1", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail}, Me.SendEmail1OperationCompleted, userState)
        End Sub

        Private Sub OnSendEmail1OperationCompleted(ByVal arg As Object)
            If (Not (Me.SendEmail1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendEmail1Completed(Me, New SendEmail1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The attachment bytes are written into the XML as base64, so the message grows by about a
        ''' third of the file size.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendAttachmentForManyReceipts", RequestElementName:="SendAttachmentForManyReceipts", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SendAttachmentForManyReceiptsResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.WebMethodAttribute(MessageName:="SendEmail2")>  _
        Public Function SendEmail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Attachment() As Byte, ByVal AttachmentFileName As String) As <System.Xml.Serialization.XmlElementAttribute("SendAttachmentForManyReceiptsResult")> Boolean
            ' The argument order adds Attachment and AttachmentFileName after the recipients,
            ' matching the signature.
            Dim results() As Object = Me.Invoke("SendEmail2", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Attachment, AttachmentFileName})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub SendEmail2Async(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal Attachment() As Byte, ByVal AttachmentFileName As String)
            Me.SendEmail2Async(SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Attachment, AttachmentFileName, Nothing)
        End Sub

        Public Overloads Sub SendEmail2Async(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal Attachment() As Byte, ByVal AttachmentFileName As String, ByVal userState As Object)
            If (Me.SendEmail2OperationCompleted Is Nothing) Then
                Me.SendEmail2OperationCompleted = AddressOf Me.OnSendEmail2OperationCompleted
            End If
            ' The argument array must keep the same order as the blocking overload.
            Me.InvokeAsync("SendEmail2", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Attachment, AttachmentFileName}, Me.SendEmail2OperationCompleted, userState)
        End Sub

        Private Sub OnSendEmail2OperationCompleted(ByVal arg As Object)
            If (Not (Me.SendEmail2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendEmail2Completed(Me, New SendEmail2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends the invoice XML as a plain string element and the PDF bytes as base64, together
        ''' with a file name for each.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendInvoiceByEmail", RequestElementName:="SendInvoiceByEmail", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SendInvoiceByEmailResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendInvoiceEmail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal CFDXML As String, ByVal XMLFileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal PDFData() As Byte, ByVal PDFFileName As String) As <System.Xml.Serialization.XmlElementAttribute("SendInvoiceByEmailResult")> Boolean
            ' Thirteen arguments in signature order; the response's first element is the Boolean
            ' SendInvoiceByEmailResult.
            Dim results() As Object = Me.Invoke("SendInvoiceEmail", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, CFDXML, XMLFileName, PDFData, PDFFileName})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub SendInvoiceEmailAsync(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal CFDXML As String, ByVal XMLFileName As String, ByVal PDFData() As Byte, ByVal PDFFileName As String)
            Me.SendInvoiceEmailAsync(SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, CFDXML, XMLFileName, PDFData, PDFFileName, Nothing)
        End Sub

        Public Overloads Sub SendInvoiceEmailAsync(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal CFDXML As String, ByVal XMLFileName As String, ByVal PDFData() As Byte, ByVal PDFFileName As String, ByVal userState As Object)
            If (Me.SendInvoiceEmailOperationCompleted Is Nothing) Then
                Me.SendInvoiceEmailOperationCompleted = AddressOf Me.OnSendInvoiceEmailOperationCompleted
            End If
            ' Same operation name and argument order as the blocking SendInvoiceEmail call above.
            Me.InvokeAsync("SendInvoiceEmail", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, CFDXML, XMLFileName, PDFData, PDFFileName}, Me.SendInvoiceEmailOperationCompleted, userState)
        End Sub

        Private Sub OnSendInvoiceEmailOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendInvoiceEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendInvoiceEmailCompleted(Me, New SendInvoiceEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' userState identifies which pending call to cancel, so distinct async calls need distinct
        ''' state objects to be cancelled separately.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Decides whether an endpoint counts as local: the host must be the text localhost and the
        ''' port must be 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A Nothing URL counts as not local, so the constructor then marks the credential
                ' choice as explicit.
                Return false
            End If
            ' A relative or malformed string throws UriFormatException here, which propagates out
            ' of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

End Namespace
