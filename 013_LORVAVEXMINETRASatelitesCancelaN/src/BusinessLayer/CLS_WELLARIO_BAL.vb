' Calls a SOAP 1.1 web service that checks whether an invoice can be cancelled, and turns its XML
' reply into an estado/mensaje pair. ComprobarFacturasaCancelar packs its four arguments into a
' dictionary, and Invoke wraps them in a hand-built envelope and sends it through the SOAP helper.
' The request and response are then optionally dumped to debug files before the HTTP status is
' checked and the reply is parsed. WebServiceUrl must be set before any call, and xmlns defaults
' to DefaulXmlns. Failures are rethrown as new exceptions that prefix the method name and keep
' only the inner message.
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_WebService
Imports System.Xml
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports LORVAVEX.eFacturasCore.v3.BusinessLayer.CancelaNET
Namespace BusinessLayer
Public Class CLS_WELLARIO_BAL
    Public Const DefaulXmlns = "http://servicios.example"

    Public Property WebServiceUrl As String
    Public Property xmlns() As String = DefaulXmlns
    '
    Public Function Invoke(ByVal MethodName As String, ByVal Params As Dictionary(Of String, String), ByVal Encode As Boolean) As SOAP.WsResponseInfo
        Try
            ' Both checks run before the SOAP object is built, so an empty URL or method name
            ' never reaches the network.
            If String.IsNullOrEmpty(Me.WebServiceUrl) Then Throw New Exception("WebService Url está vacio.")
            If String.IsNullOrEmpty(MethodName) Then Throw New Exception("MethodName está vacio.")
            Dim SoapObject As New SOAP(Me.WebServiceUrl, xmlns, SOAP.eSoapVersion.Soap11)
            Dim wsRequestInfo As New SOAP.WsRequestInfo
            With wsRequestInfo
                .MethodName = MethodName
                .Params = Params
                .Encode = Encode
                ' SoapAction is the bare method name with no namespace prefix, so
                ' "ComprobarFacturasaCancelar" is sent as is.
                .SoapAction = String.Format("{0}", .MethodName)
                .CustomSoapRequestString = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><{1} xmlns=""{0}"">{2}</{1}></soap:Body></soap:Envelope>"
                ' {0} takes the SOAP object's namespace, {1} the method name used as both the
                ' opening and closing body element, and {2} the parameter elements from
                ' GetParamsString. Method "X" with namespace "ns" gives <X xmlns="ns">params</X>
                ' inside soap:Body.
                .CustomSoapRequestString = String.Format(.CustomSoapRequestString, SoapObject.Xmlns, .MethodName, SOAP.GetParamsString(.Params, .Encode))
            End With
            Return SoapObject.Invoke(wsRequestInfo)
        Catch ex As Exception
            Throw New Exception(String.Format("Error en el método WebServiceInvoke. {0}", ex.Message))
        End Try
    End Function
    '
    Public Function ComprobarFacturasaCancelar(ByVal origenComprobante As String, ByVal UUID As String, ByVal emisor As String, ByVal departamento As String) As ComprobarFacturasaCancelarResponse
        Try
            Dim reqMethodParams As New Dictionary(Of String, String)
            With reqMethodParams
                .Add("origenComprobante", origenComprobante)
                .Add("UUID", UUID)
                .Add("emisor", emisor)
                .Add("departamento", departamento)
            End With
            ' Encode is False, so that flag reaches GetParamsString unchanged for the four values.
            Dim wsResponseInfo As SOAP.WsResponseInfo = Me.Invoke("ComprobarFacturasaCancelar", reqMethodParams, False)
            If wsResponseInfo Is Nothing Then Throw New Exception("wsResponseInfo is Nothing.")
            ' Dumps are written before the status check, so failed calls are captured too.
            Me.SaveRequestStringToFile(wsResponseInfo)
            Me.SaveResponseStringToFile(wsResponseInfo)
            ' Any status other than 200 throws, and the helper's exception message is preferred
            ' over the bare status code.
            If wsResponseInfo.StatusCode <> System.Net.HttpStatusCode.OK Then
                If wsResponseInfo.ResponseExceptionInfo IsNot Nothing Then
                    Throw New Exception(wsResponseInfo.ResponseExceptionInfo.Message)
                Else
                    Throw New Exception(String.Format("WsResponseInfo.StatusCode: {0}", wsResponseInfo.StatusCode))
                End If
            End If
            ' This can return Nothing when the reply is blank or lacks the expected Response
            ' element.
            Return Me.GetComprobarFacturasaCancelarResponse(wsResponseInfo.ResponseString)
        Catch ex As Exception
            Throw New Exception(String.Format("Error en el método ComprobarFacturasaCancelar(). {0}", ex.Message))
        End Try
    End Function
    '
    Public Class ComprobarFacturasaCancelarResponse
        Public Property estado As Integer
        Public Property mensaje As String
    End Class
    '
    Public Function GetComprobarFacturasaCancelarResponse(ByVal StringXml As String) As ComprobarFacturasaCancelarResponse
        Try
            If Not String.IsNullOrWhiteSpace(StringXml) Then
                Using ds As New DataSet
                    Using tr As New StringReader(StringXml)
                        ' ReadXml infers tables from element names, so a Response element with
                        ' estado and mensaje children becomes a "Response" table with those
                        ' columns.
                        ds.ReadXml(tr)
                    End Using
                    Dim tableName = "Response"
                    If ds.Tables.Contains(tableName) Then
                        ' Only the first row is read, and both columns must exist. Otherwise the
                        ' method falls through to return Nothing rather than throwing.
                        If ds.Tables(tableName).Rows.Count > 0 AndAlso ds.Tables(tableName).Columns.Contains("estado") AndAlso ds.Tables(tableName).Columns.Contains("mensaje") Then
                            Dim ComprobarFacturasaCancelarResponse As New ComprobarFacturasaCancelarResponse
                            With ds.Tables(tableName).Rows(0)
                                ' A non-numeric estado makes CInt throw, and the Catch below
                                ' rewraps that error.
                                ComprobarFacturasaCancelarResponse.estado = CInt(.Item("estado"))
                                ComprobarFacturasaCancelarResponse.mensaje = CStr(.Item("mensaje"))
                            End With
                            Return ComprobarFacturasaCancelarResponse
                        End If
                    End If
                End Using
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("Error en el método GetComprobarFacturasaCancelarResponse(). {0}", ex.Message))
        End Try
    End Function
    '
    Private Sub SaveRequestStringToFile(ByVal WsResponseInfo As SOAP.WsResponseInfo)
        Try
            ' Logging is opt-in, because the file is only overwritten if it already exists in the
            ' current directory. Creating an empty Debug_SOAP_Request.txt turns it on.
            Dim fileName = Path.Combine(Environment.CurrentDirectory, "Debug_SOAP_Request.txt")
            '
            If Not File.Exists(fileName) Then Exit Sub
            '
            If Not String.IsNullOrWhiteSpace(WsResponseInfo.RequestString) Then
                ' Precedence is the request text first, then the helper's exception message, then
                ' the status code as a last resort.
                File.WriteAllText(fileName, WsResponseInfo.RequestString)
                Exit Sub
            End If
            '
            If WsResponseInfo.ResponseExceptionInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(WsResponseInfo.ResponseExceptionInfo.Message) Then
                File.WriteAllText(fileName, WsResponseInfo.ResponseExceptionInfo.Message)
                Exit Sub
            End If
            '
            File.WriteAllText(fileName, WsResponseInfo.StatusCode.ToString)
        Catch
        End Try
    End Sub
    '
    Private Sub SaveResponseStringToFile(ByVal WsResponseInfo As SOAP.WsResponseInfo)
        Try
            ' This mirrors the request dump, writing the response text, exception message or
            ' status code, in that order, only when Debug_SOAP_Response.txt already exists.
            Dim fileName = Path.Combine(Environment.CurrentDirectory, "Debug_SOAP_Response.txt")
            '
            If Not File.Exists(fileName) Then Exit Sub
            '
            If Not String.IsNullOrWhiteSpace(WsResponseInfo.ResponseString) Then
                File.WriteAllText(fileName, WsResponseInfo.ResponseString)
                Exit Sub
            End If
            '
            If WsResponseInfo.ResponseExceptionInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(WsResponseInfo.ResponseExceptionInfo.Message) Then
                File.WriteAllText(fileName, WsResponseInfo.ResponseExceptionInfo.Message)
                Exit Sub
            End If
            '
            File.WriteAllText(fileName, WsResponseInfo.StatusCode.ToString)
        Catch
        End Try
    End Sub
    '
End Class
End Namespace
