' Puts two alternative Facturak web service clients, FacturakService and FacturakMxService, behind
' one class, plus a separate FacturakCFDIService client used for CFDI operations.
' FacturakServiceActive probes the first endpoint and then the second with HelloWorld, and records
' the one that answered in ActiveService. Most other methods then branch on that property to send
' the same call to the matching client. Proxy settings come from GeneralCfg, which the constructor
' loads once. Each call creates and disposes its own client, and most failures are written to the
' console and rethrown as a new Exception that carries the original message.
Imports System
Imports System.Web.Services
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
Imports LORVAVEX.eFacturasCore

Namespace BusinessLayer
  Public Class CLS_FacturakServiceProxy

#Region "Declarations"
    ''' <summary>
    ''' Shared by every block that sets a proxy below; only the constructor assigns it, so it is
    ''' effectively read-only afterwards.
    ''' </summary>
    Private GeneralCfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns the first endpoint's reply even when that reply is empty; only an exception moves on
    ''' to the second endpoint, and if both throw the result is the empty string. Unlike
    ''' FacturakServiceActive, it applies no proxy and leaves ActiveService unchanged.
    ''' </summary>
    Public Function HelloWorld() As String
      Dim sResultado As String = ""
      Try
        ' The Using block disposes the client even when Return leaves it early.
        Using FacturakCFD As New FacturakService.Service1()
          sResultado = FacturakCFD.HelloWorld
          Return sResultado
        End Using
      Catch ex_eFac_Com_Mx As Exception
      End Try
      Try
        Using FacturakCFD_Mx As New FacturakMxService.Service1()
          sResultado = FacturakCFD_Mx.HelloWorld
          Return sResultado
        End Using
      Catch ex_eFac_MX As Exception
      End Try
      Return sResultado
    End Function

    ''' <summary>
    ''' Starts as Ninguno, so the dispatching methods below match no case until
    ''' FacturakServiceActive succeeds or a caller sets it; nothing in this class resets it back to
    ''' Ninguno.
    ''' </summary>
    Public Property ActiveService As eActiveService

    ''' <summary>
    ''' Ninguno is the zero member, which makes it both the property's initial value and what
    ''' FacturakServiceActive returns when neither probe succeeds.
    ''' </summary>
    Public Enum eActiveService
      Ninguno
      Facturak_Com_Mx
      Facturak_Mx
    End Enum

    ''' <summary>
    ''' Probes the endpoints in a fixed order and prefers Facturak_Com_Mx. A non-empty HelloWorld
    ''' reply from the first endpoint ends the search; an empty reply or an exception falls through
    ''' to the second. If neither returns text, execution reaches End Function and Ninguno is
    ''' returned while ActiveService keeps its previous value, so callers should check the return
    ''' value rather than the property.
    ''' </summary>
    Public Function FacturakServiceActive() As eActiveService
      Try
        Using FacturakCFD As New FacturakService.Service1()
          If GeneralCfg IsNot Nothing Then
            ' The proxy is applied before the probe, so the reachability test takes the same
            ' network route as later calls; a new WebProxy and credential are built for every
            ' client instance and nothing is cached between calls.
            If GeneralCfg.IsProxy Then
              Dim NetCred As New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
              Dim MyProxy As New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
              MyProxy.Credentials = NetCred
              FacturakCFD.Proxy = MyProxy
            End If
          End If
          Dim sResultado As String = FacturakCFD.HelloWorld
          ' A null or empty reply counts as unreachable, just as an exception does.
          If Not String.IsNullOrEmpty(sResultado) Then
            ActiveService = eActiveService.Facturak_Com_Mx
            Return ActiveService
          End If
        End Using
      Catch ex_eFac_Com_Mx As Exception
      End Try
      Try
        ' Reached when the first endpoint threw or answered with an empty string.
        Using FacturakCFD_Mx As New FacturakMxService.Service1()
          If GeneralCfg IsNot Nothing Then
            If GeneralCfg.IsProxy Then
              Dim NetCred As New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
              Dim MyProxy As New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
              MyProxy.Credentials = NetCred
              FacturakCFD_Mx.Proxy = MyProxy
            End If
          End If
          Dim sResultado As String = FacturakCFD_Mx.HelloWorld
          If Not String.IsNullOrEmpty(sResultado) Then
            ActiveService = eActiveService.Facturak_Mx
            Return ActiveService
          End If
        End Using
      Catch ex_eFac_MX As Exception
      End Try
    End Function

    Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As eCFDDirection,
                                                      ByVal sProcessedDirectory As String,
                                                      ByVal ImportStatusCFD As FacturakService.eImportStatusCFD,
                                                      ByVal dtCFDIn As DataTable) As DataTable
      Dim dtResult As DataTable = Nothing
      Try
        ' ActiveService chooses the client; with Ninguno no case runs, and the method returns
        ' Nothing instead of raising an error.
        Select Case ActiveService
          Case eActiveService.Facturak_Com_Mx
            Using ValidateCFD As New FacturakService.Service1()
              If GeneralCfg IsNot Nothing Then
                If GeneralCfg.IsProxy Then
                  Dim NetCred As New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                  Dim MyProxy As New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                  MyProxy.Credentials = NetCred
                  ValidateCFD.Proxy = MyProxy
                End If
              End If
              ' The arguments pass through unchanged, and the DataTable the service returns is
              ' handed back as is.
              dtResult = ValidateCFD.ValidateSATRequirementsWebService(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
            End Using
          Case eActiveService.Facturak_Mx
            Using ValidateCFD_Mx As New FacturakMxService.Service1()
              If GeneralCfg IsNot Nothing Then
                If GeneralCfg.IsProxy Then
                  Dim NetCred As New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                  Dim MyProxy As New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                  MyProxy.Credentials = NetCred
                  ValidateCFD_Mx.Proxy = MyProxy
                End If
              End If
              dtResult = ValidateCFD_Mx.ValidateSATRequirementsWebService(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
            End Using
        End Select
      Catch ex As Exception
        ' The new exception keeps only the original message text, with a label prefixed, and the
        ' same text is also written to the console.
        Dim msg As String = String.Format("CLS_LicenseService.ValidateSATRequirementsWebService: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
      Return dtResult
    End Function

    ''' <summary>
    ''' Uses the same dispatch and proxy handling as ValidateSATRequirementsWebService but calls the
    ''' service's ValidateSATRequirementsDetallado operation; Ninguno again yields Nothing.
    ''' </summary>
    Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As eCFDDirection,
                                                      ByVal sProcessedDirectory As String,
                                                      ByVal ImportStatusCFD As FacturakService.eImportStatusCFD,
                                                      ByVal dtCFDIn As DataTable) As DataTable
      Dim dtResult As DataTable = Nothing
      Try
        Select Case ActiveService
          Case eActiveService.Facturak_Com_Mx
            Using ValidateCFD As New FacturakService.Service1()
              If GeneralCfg IsNot Nothing Then
                If GeneralCfg.IsProxy Then
                  Dim NetCred As New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                  Dim MyProxy As New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                  MyProxy.Credentials = NetCred
                  ValidateCFD.Proxy = MyProxy
                End If
              End If
              dtResult = ValidateCFD.ValidateSATRequirementsDetallado(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
            End Using
          Case eActiveService.Facturak_Mx
            Using ValidateCFD_Mx As New FacturakMxService.Service1()
              If GeneralCfg IsNot Nothing Then
                If GeneralCfg.IsProxy Then
                  Dim NetCred As New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                  Dim MyProxy As New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                  MyProxy.Credentials = NetCred
                  ValidateCFD_Mx.Proxy = MyProxy
                End If
              End If
              dtResult = ValidateCFD_Mx.ValidateSATRequirementsDetallado(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
            End Using
        End Select
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_LicenseService.ValidateSATRequirementsWebService: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
      Return dtResult
    End Function

    ''' <summary>
    ''' Each Return inside a Using disposes the client before the value leaves the method.
    ''' </summary>
    Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean
      Try
        Select Case ActiveService
          Case eActiveService.Facturak_Com_Mx
            Using ExistReq As New FacturakService.Service1()
              Return ExistReq.ExistRequest(ProgramSec, IdSec, RFC)
            End Using
          Case eActiveService.Facturak_Mx
            Using ExistReq_MX As New FacturakMxService.Service1()
              Return ExistReq_MX.ExistRequest(ProgramSec, IdSec, RFC)
            End Using
        End Select
        ' Reached only when ActiveService matches neither case, so the Ninguno state reports False
        ' instead of throwing.
        ExistRequest = False
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_LicenseService.ExistRequest: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
    End Function

    ''' <summary>
    ''' When ActiveService is Ninguno, the Select falls through and the function ends without a
    ''' Return, which gives the Integer default of 0.
    ''' </summary>
    Public Function UploadRPTFile(ByVal serialKey As String,
                                  ByVal ProjectId As String,
                                  ByVal RFC As String,
                                  ByVal fileName As String,
                                  ByVal eMail As String,
                                  ByVal comment As String,
                                  ByVal file As Byte(),
                                  ByVal ProgramSec As String,
                                  ByVal IdSec As String) As Integer
      Try
        Select Case ActiveService
          Case eActiveService.Facturak_Com_Mx
            Using UploadRPT As New FacturakService.Service1()
              Return UploadRPT.UploadRPTFile(serialKey, ProjectId, RFC, fileName, eMail, comment, file, ProgramSec, IdSec)
            End Using
          Case eActiveService.Facturak_Mx
            Using UploadRPT_Mx As New FacturakMxService.Service1()
              Return UploadRPT_Mx.UploadRPTFile(serialKey, ProjectId, RFC, fileName, eMail, comment, file, ProgramSec, IdSec)
            End Using
        End Select
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_LicenseService.UploadRPTFile: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
    End Function

    ''' <summary>
    ''' Has the same fall-through as UploadRPTFile: Ninguno yields 0, which a caller cannot tell
    ''' apart from a status of 0 returned by the service.
    ''' </summary>
    Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
      Try
        Select Case ActiveService
          Case eActiveService.Facturak_Com_Mx
            Using RequestStatus As New FacturakService.Service1()
              Return RequestStatus.GetStatusForRequest(idRequest)
            End Using
          Case eActiveService.Facturak_Mx
            Using RequestStatus_Mx As New FacturakMxService.Service1()
              Return RequestStatus_Mx.GetStatusForRequest(idRequest)
            End Using
        End Select
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_LicenseService.GetStatusForRequest: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
    End Function

    ''' <summary>
    ''' Returns the service result typed as Object; under Ninguno the fall-through returns Nothing.
    ''' </summary>
    Public Function GetReportInfo(ByVal idRequest As Integer) As Object
      Try
        Select Case ActiveService
          Case eActiveService.Facturak_Com_Mx
            Using ReportInfo As New FacturakService.Service1()
              Return ReportInfo.GetReportInfo(idRequest)
            End Using
          Case eActiveService.Facturak_Mx
            Using ReportInfo_Mx As New FacturakMxService.Service1()
              Return ReportInfo_Mx.GetReportInfo(idRequest)
            End Using
        End Select
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_LicenseService.GetReportInfo: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
    End Function

    ''' <summary>
    ''' sResult starts empty, so Ninguno returns an empty string rather than a verdict from the
    ''' service.
    ''' </summary>
    Public Function FoliosIsValid(ByVal emisorRFC As String,
                                  ByVal numAprobac As String,
                                  ByVal anioAprobac As String,
                                  ByVal serie As String,
                                  ByVal folio As String) As String
      Dim sResult As String = ""
      Try
        Select Case ActiveService
          Case eActiveService.Facturak_Com_Mx
            Using FoliosIsValid_CFD As New FacturakService.Service1
              sResult = FoliosIsValid_CFD.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
            End Using
          Case eActiveService.Facturak_Mx
            Using FoliosIsValid_CFD_Mx As New FacturakMxService.Service1
              sResult = FoliosIsValid_CFD_Mx.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
            End Using
        End Select
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_LicenseService.FoliosIsValid: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
      Return sResult
    End Function

    ''' <summary>
    ''' Has the same shape as FoliosIsValid: the service's string answer is passed back unchanged,
    ''' and Ninguno gives an empty string.
    ''' </summary>
    Public Function CertificateIsValid(ByVal emisorRFC As String,
                                       ByVal numCertificado As String,
                                       ByVal fechaEmisionCFD As Date) As String
      Dim sResult As String = ""
      Try
        Select Case ActiveService
          Case eActiveService.Facturak_Com_Mx
            Using CertificateIsValid_CFD As New FacturakService.Service1
              sResult = CertificateIsValid_CFD.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)
            End Using
          Case eActiveService.Facturak_Mx
            Using CertificateIsValid_CFD_Mx As New FacturakMxService.Service1
              sResult = CertificateIsValid_CFD_Mx.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)
            End Using
        End Select

      Catch ex As Exception
        Dim msg As String = String.Format("CLS_LicenseService.CertificateIsValid: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
      Return sResult
    End Function

#Region "CFDI"

    ''' <summary>
    ''' Always uses the FacturakService client whatever ActiveService holds, so it works even before
    ''' FacturakServiceActive has run, but it never reaches the second endpoint.
    ''' </summary>
    Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As DateTime, ByVal FechaFin As DateTime) As DataTable
      Try
        Using GetCFDIsXFechas_Service As New FacturakService.Service1()
          Return GetCFDIsXFechas_Service.GetCFDIsXFechas(EmisorRFC, FechaInicio, FechaFin)
        End Using
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_FacturakServiceProxy.GetCFDIsXFechas: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
    End Function

    ''' <summary>
    ''' Uses the separate CFDI client, which ActiveService does not govern; the Boolean comes
    ''' straight from the service.
    ''' </summary>
    Public Function CancelaCFDI(ByVal EmisorRFC As String, ByVal UUID As String) As Boolean
      Try
        Using CancelaCFDI_Service As New FacturakCFDIService.Service()
          Return CancelaCFDI_Service.CancelaCFDI(EmisorRFC, UUID)
        End Using
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_FacturakServiceProxy.CancelaCFDI: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
    End Function


    ''' <summary>
    ''' Unlike the methods around it, this one swallows any failure and returns the string -1, so
    ''' callers must test for that value instead of catching an exception. The Object argument is
    ''' forwarded to the service's GetPACByCFDI operation.
    ''' </summary>
    Public Function GetPACByRFC(ByVal EmisorRFC As Object) As String
      Try
        Using GetPAC_Service As New FacturakCFDIService.Service()
          Return GetPAC_Service.GetPACByCFDI(EmisorRFC)
        End Using
      Catch ex As Exception
        Return "-1"
      End Try
    End Function

    ''' <summary>
    ''' Checks reachability of the CFDI client only; it neither reads nor changes ActiveService and
    ''' applies no proxy.
    ''' </summary>
    Public Function HellowWorldCFDI() As String
      Try
        Using HellowWorld_Service As New FacturakCFDIService.Service()
          Return HellowWorld_Service.HelloWorld
        End Using
      Catch ex As Exception
        Dim msg As String = String.Format("CLS_FacturakServiceProxy.CancelaCFDI: {0}", ex.Message)
        Console.WriteLine(msg)
        Throw New Exception(msg)
      End Try
    End Function

#End Region

#End Region

#Region "New Methods"
    ''' <summary>
    ''' Only reads configuration and contacts no endpoint, so ActiveService is still Ninguno when
    ''' construction finishes.
    ''' </summary>
    Public Sub New()
      MyBase.New()
      Dim ClientConfig As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
      ' GetConfig is called only when a connection string exists; otherwise GeneralCfg stays
      ' Nothing and every proxy block is skipped, so clients connect without a proxy.
      If Not String.IsNullOrEmpty(ClientConfig.ConnectionString) Then
        GeneralCfg = ClientConfig.GetConfig()
      End If
    End Sub
#End Region

  End Class

End Namespace
