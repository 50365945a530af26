' Routes calls to one of two interchangeable service clients, FacturakService.Service1 and
' FacturakMxService.Service1, and exposes a third client, FacturakCFDIService.Service, for CFDI
' operations. The constructor reads client configuration once and keeps it for proxy setup.
' FacturakServiceActive probes the first client and falls back to the second, recording in
' ActiveService which one answered. Most business methods switch on ActiveService, create a fresh
' client per call, dispose it through Using and pass their arguments through unchanged. Failures
' are written to the console and rethrown as a new Exception carrying a formatted message.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports Proc = LORVAVEX.MINETRA.CoreFoundation.Procnasa

Namespace BusinessLayer
''' <summary>
''' Callers should run FacturakServiceActive, or set ActiveService, before any method that switches
''' on ActiveService. Until then the field is Ninguno and those methods make no remote call and
''' return their type's default value.
''' </summary>
Public Class CLS_FacturakServiceProxy


    ''' <summary>
    ''' Stays Nothing when the client configuration has no connection string. Every proxy block
    ''' checks for Nothing first, so in that case clients are used without a proxy.
    ''' </summary>
    Private m_MinetraConfiguration As CLS_EstuderConfigurationInfo
    ''' <summary>
    ''' Starts as Ninguno (0) because enum fields default to zero. It changes only through the
    ''' property setter, which FacturakServiceActive also uses.
    ''' </summary>
    Private m_ActiveService As eActiveService

    ''' <summary>
    ''' Builds a CLS_ClientConfiguration only to test its ConnectionString. GetConfig is called only
    ''' when that test passes.
    ''' </summary>
    Public Sub New()

        Dim MinetraConfig = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()

        ' With an empty or null connection string, GetConfig is skipped and m_MinetraConfiguration
        ' keeps its default of Nothing.
        If Not String.IsNullOrEmpty(MinetraConfig.ConnectionString) Then
            m_MinetraConfiguration = MinetraConfig.GetConfig
        End If

    End Sub

    ''' <summary>
    ''' The numeric values matter: Ninguno is 0, the default for the field and for the return value
    ''' of FacturakServiceActive when neither service answers.
    ''' </summary>
    Public Enum eActiveService

        Ninguno = 0
        Facturak_Com_Mx = 1
        Facturak_Mx = 2
    End Enum

    ''' <summary>
    ''' Setting this directly skips the availability probe. Later calls then go to the chosen client
    ''' even if it is unreachable.
    ''' </summary>
    Public Property ActiveService() As CLS_FacturakServiceProxy.eActiveService
        Get
            Return Me.m_ActiveService
        End Get
        Set(ByVal value As CLS_FacturakServiceProxy.eActiveService)
            Me.m_ActiveService = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first client's greeting when that call succeeds. Otherwise it returns the second
    ''' client's greeting, or String.Empty if both fail. Exceptions from both attempts are swallowed
    ''' and no proxy is applied here.
    ''' </summary>
    Public Function HelloWorld() As String

        Dim retorno As String = String.Empty

        ' A Return inside Using disposes the client before the value leaves the method, so a
        ' successful first call never reaches the second block.
        Try
            Using oA As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                Return oA.HelloWorld
            End Using
        Catch
        End Try

        ' Reached only when the first client threw. If this call also throws, retorno keeps
        ' String.Empty.
        Try
            Using oA As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                retorno = oA.HelloWorld
            End Using
        Catch
        End Try

        ' An empty result cannot tell a failed call apart from a service that answered with an
        ' empty string.
        Return retorno

    End Function

    ''' <summary>
    ''' Probes the two clients in fixed order and stops at the first that returns a non-empty
    ''' HelloWorld. For example, if the first throws and the second answers, ActiveService becomes
    ''' Facturak_Mx (2). If both fail, the function returns 0 (Ninguno) but leaves ActiveService at
    ''' whatever value it held before.
    ''' </summary>
    Public Function FacturakServiceActive() As eActiveService


        Try
            Using oA As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                ' The proxy must be attached before HelloWorld is called, because the probe's
                ' request should take the same route that later calls will use.
                If Not m_MinetraConfiguration Is Nothing Then

                    If m_MinetraConfiguration.IsProxy Then

                        Dim login As New System.Net.NetworkCredential(m_MinetraConfiguration.ProxyLogin, m_MinetraConfiguration.ProxyPass)
                        ' The WebProxy is built from ProxyServer as host and SmtpPort as port,
                        ' with ProxyLogin and ProxyPass as its credentials.
                        Dim proxy As New System.Net.WebProxy(m_MinetraConfiguration.ProxyServer, m_MinetraConfiguration.SmtpPort)
                        proxy.Credentials = login
                        oA.Proxy = proxy

                    End If

                End If

                ' An empty greeting counts as failure, just like an exception, and control falls
                ' through to the second client.
                If Not String.IsNullOrEmpty(oA.HelloWorld) Then
                    Me.ActiveService = eActiveService.Facturak_Com_Mx
                    Return Me.ActiveService
                End If

            End Using
        Catch
        End Try

        ' Same proxy setup and test as the first block, against the second client.
        Try
            Using oA As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                If Not m_MinetraConfiguration Is Nothing Then

                    If m_MinetraConfiguration.IsProxy Then

                        Dim login As New System.Net.NetworkCredential(m_MinetraConfiguration.ProxyLogin, m_MinetraConfiguration.ProxyPass)
                        Dim proxy As New System.Net.WebProxy(m_MinetraConfiguration.ProxyServer, m_MinetraConfiguration.SmtpPort)
                        proxy.Credentials = login
                        oA.Proxy = proxy

                    End If

                End If

                ' If this check also fails, the function ends without a Return and yields the enum
                ' default, Ninguno.
                If Not String.IsNullOrEmpty(oA.HelloWorld) Then
                    Me.ActiveService = eActiveService.Facturak_Mx
                    Return Me.ActiveService
                End If

            End Using
        Catch
        End Try

    End Function

#Region "Validaciones"

    ''' <summary>
    ''' Forwards the direction, the directory, the import status and the input DataTable to the
    ''' active client and returns the table that client produces. It returns Nothing when
    ''' ActiveService is Ninguno. The eImportStatusCFD type comes from the first client's namespace
    ''' but is passed to both clients.
    ''' </summary>
    Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection,
                                                      ByVal sProcessedDirectory As String,
                                                      ByVal ImportStatusCFD As LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD,
                                                      ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
        Dim dt As DataTable = Nothing
        Try
            ' Each branch repeats the proxy setup from FacturakServiceActive, so the validation
            ' request takes the same route as the probe.
            Select Case Me.ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        If Not m_MinetraConfiguration Is Nothing Then
                            If m_MinetraConfiguration.IsProxy Then
                                Dim login As New System.Net.NetworkCredential(m_MinetraConfiguration.ProxyLogin, m_MinetraConfiguration.ProxyPass)
                                Dim proxy As New System.Net.WebProxy(m_MinetraConfiguration.ProxyServer, m_MinetraConfiguration.SmtpPort)
                                proxy.Credentials = login
                                oPAC.Proxy = proxy
                            End If
                        End If
                        dt = oPAC.ValidateSATRequirementsWebService(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        If Not m_MinetraConfiguration Is Nothing Then
                            If m_MinetraConfiguration.IsProxy Then
                                Dim login As New System.Net.NetworkCredential(m_MinetraConfiguration.ProxyLogin, m_MinetraConfiguration.ProxyPass)
                                Dim proxy As New System.Net.WebProxy(m_MinetraConfiguration.ProxyServer, m_MinetraConfiguration.SmtpPort)
                                proxy.Credentials = login
                                oPAC.Proxy = proxy
                            End If
                        End If
                        dt = oPAC.ValidateSATRequirementsWebService(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
                    End Using
            End Select
        Catch ex As Exception
            ' Every failure, including a proxy or connection error, becomes a plain Exception
            ' whose message is the formatted text. The original exception is not attached as
            ' InnerException.
            Dim sMessage = String.Format(p.a(917027031), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
        ' Holds the client's result, or Nothing when neither branch ran.
        Return dt

    End Function

    ''' <summary>
    ''' Same routing, proxy handling and error handling as ValidateSATRequirementsWebService, but it
    ''' calls the detailed validation operation. It shares that method's message id in its catch
    ''' block.
    ''' </summary>
    Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection,
                                                      ByVal sProcessedDirectory As String,
                                                      ByVal ImportStatusCFD As LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD,
                                                      ByVal dtCFDIn As System.Data.DataTable) As System.Data.DataTable
        Dim dt As DataTable = Nothing
        Try
            Select Case Me.ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        If Not m_MinetraConfiguration Is Nothing Then
                            If m_MinetraConfiguration.IsProxy Then
                                Dim login As New System.Net.NetworkCredential(m_MinetraConfiguration.ProxyLogin, m_MinetraConfiguration.ProxyPass)
                                Dim proxy As New System.Net.WebProxy(m_MinetraConfiguration.ProxyServer, m_MinetraConfiguration.SmtpPort)
                                proxy.Credentials = login
                                oPAC.Proxy = proxy
                            End If
                        End If
                        dt = oPAC.ValidateSATRequirementsDetallado(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        If Not m_MinetraConfiguration Is Nothing Then
                            If m_MinetraConfiguration.IsProxy Then
                                Dim login As New System.Net.NetworkCredential(m_MinetraConfiguration.ProxyLogin, m_MinetraConfiguration.ProxyPass)
                                Dim proxy As New System.Net.WebProxy(m_MinetraConfiguration.ProxyServer, m_MinetraConfiguration.SmtpPort)
                                proxy.Credentials = login
                                oPAC.Proxy = proxy
                            End If
                        End If
                        dt = oPAC.ValidateSATRequirementsDetallado(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
                    End Using
            End Select
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917027031), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
        Return dt

    End Function

#End Region

#Region "Migración Validaciones"

    ''' <summary>
    ''' Returns the active client's answer. With ActiveService at Ninguno, no branch runs and the
    ''' function returns False. Unlike the validation methods, no proxy is applied here or in the
    ''' other methods of this region.
    ''' </summary>
    Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean

        Try

            Select Case Me.ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        Return oPAC.ExistRequest(ProgramSec, IdSec, RFC)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        Return oPAC.ExistRequest(ProgramSec, IdSec, RFC)
                    End Using
            End Select
        Catch ex As Exception
            ' Each method here formats its own message id with ex.Message, logs it to the console
            ' and throws a new Exception.
            Dim sMessage = String.Format(p.a(917026967), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

    End Function

    ''' <summary>
    ''' Sends the file bytes and metadata to the active client and returns its integer result. It
    ''' returns 0 when ActiveService is Ninguno. IdSec is a String here but an Integer in
    ''' ExistRequest.
    ''' </summary>
    Public Function UploadRPTFile(ByVal serialKey As String, ByVal ProjectId As String, ByVal RFC As String, ByVal fileName As String, ByVal eMail As String, ByVal comment As String, ByVal file() As Byte, ByVal ProgramSec As String, ByVal IdSec As String) As Integer

        Try

            Select Case Me.ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        Return oPAC.UploadRPTFile(serialKey, ProjectId, RFC, fileName, eMail, comment, file, ProgramSec, IdSec)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        Return oPAC.UploadRPTFile(serialKey, ProjectId, RFC, fileName, eMail, comment, file, ProgramSec, IdSec)
                    End Using
            End Select
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917026880), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

    End Function

    ''' <summary>
    ''' Returns the active client's status code for idRequest, or 0 when no service is selected.
    ''' </summary>
    Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer

        Try

            Select Case Me.ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        Return oPAC.GetStatusForRequest(idRequest)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        Return oPAC.GetStatusForRequest(idRequest)
                    End Using
            End Select
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917026876), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

    End Function

    ''' <summary>
    ''' Returns the client's report object as typed Object, or Nothing when no service is selected.
    ''' Callers must cast it themselves.
    ''' </summary>
    Public Function GetReportInfo(ByVal idRequest As Integer) As Object

        Dim retorno As Object = Nothing

        Try

            Select Case Me.ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        retorno = oPAC.GetReportInfo(idRequest)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        retorno = oPAC.GetReportInfo(idRequest)
                    End Using
            End Select
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917027822), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Passes the issuer RFC, the approval number and year, the series and the folio through
    ''' unchanged. It returns the client's string, or String.Empty when no branch runs.
    ''' </summary>
    Public Function FoliosIsValid(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String

        Dim retorno As String = String.Empty

        Try

            Select Case Me.ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        retorno = oPAC.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        retorno = oPAC.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
                    End Using
            End Select
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917027802), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

        Return retorno


    End Function

    ''' <summary>
    ''' Same pattern as FoliosIsValid, checking a certificate number against the issue date. It
    ''' returns String.Empty when no service is selected.
    ''' </summary>
    Public Function CertificateIsValid(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As Date) As String

        Dim retorno As String = String.Empty

        Try

            Select Case Me.ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        retorno = oPAC.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        retorno = oPAC.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)
                    End Using
            End Select
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917027766), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

        Return retorno

    End Function

#End Region

#Region "Validación Radial"

    ''' <summary>
    ''' Always uses the first client, whatever ActiveService holds, and sets no proxy. Its DataTable
    ''' comes straight from that call.
    ''' </summary>
    Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As DateTime, ByVal FechaFin As DateTime) As DataTable
        Try
            Using oPAC As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                Return oPAC.GetCFDIsXFechas(EmisorRFC, FechaInicio, FechaFin)
            End Using
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917027705), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function

#End Region

#Region "Webservice CFDI Cancelación"

    ''' <summary>
    ''' Uses the separate CFDI client and ignores ActiveService. It returns the client's Boolean and
    ''' rethrows on failure.
    ''' </summary>
    Public Function CancelaCFDI(ByVal EmisorRFC As String, ByVal UUID As String) As Boolean

        Try
            Using oPac As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service
                Return oPac.CancelaCFDI(EmisorRFC, UUID)
            End Using
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917027629), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try

    End Function

    ''' <summary>
    ''' The parameter is typed Object and is passed straight to GetPACByCFDI on the CFDI client.
    ''' </summary>
    Public Function GetPACByRFC(EmisorRFC As Object) As String

        Try
            Using oPac As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service
                Return oPac.GetPACByCFDI(EmisorRFC)
            End Using
        Catch ex As Exception
            ' Unlike its neighbours, this method does not rethrow. Any failure returns the fixed
            ' p.a(917027613) value, and the exception message is discarded.
            Return p.a(917027613)
        End Try

    End Function

    ''' <summary>
    ''' Checks that the CFDI client responds. Unlike HelloWorld, failures are rethrown, and it uses
    ''' the same message id as CancelaCFDI.
    ''' </summary>
    Public Function HellowWorldCFDI() As String
        Try
            Using oA As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service
                Return oA.HelloWorld()
            End Using
        Catch ex As Exception
            Dim sMessage = String.Format(p.a(917027629), ex.Message)
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function

#End Region

End Class
End Namespace
