' Builds a WCF client for the SI_ListaXML_OB service from the web-service configuration record
' loaded through the business layer, with sizes and timeouts from the application settings. The
' client authenticates with HTTP Basic using the stored user name and password. Any failure shows
' an error box and yields Nothing, so callers must check the result.
Imports System.Configuration
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Partial Public NotInheritable Class BookExportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Function CreateServiceClient() As LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBClient

        Try

            _configWsLogic = New CLS_gConfiguracionWS_BAL
            Dim Ss As CLS_gConfiguracionWS_Info = _configWsLogic.GetEntityObject

            If Ss Is Nothing Then
                ' Thrown so that the catch below reports a missing configuration record the same
                ' way as any other setup error.
                Throw New Exception("No se ha encontrado la configuración del web service.")
            End If

            Dim binding As New BasicHttpBinding

            With binding

                ' Credentials go in the HTTP transport, which is why the Basic transport type is
                ' what applies here.
                .Security.Mode = BasicHttpSecurityMode.TransportCredentialOnly
                .Security.Message.ClientCredentialType = BasicHttpMessageCredentialType.UserName
                .Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic

                ' Both settings must exist and parse as integers, or the catch handles the
                ' failure. Timeout is in minutes, so 5 gives every timeout below five minutes.
                Dim nTamano As Integer = Integer.Parse(ConfigurationManager.AppSettings.Item("MaxBufferSize").ToString())
                Dim ts As TimeSpan = TimeSpan.FromMinutes(Integer.Parse(ConfigurationManager.AppSettings.Item("Timeout").ToString()))

                .CloseTimeout = ts
                .OpenTimeout = ts
                .ReceiveTimeout = ts
                .SendTimeout = ts

                .MaxBufferSize = nTamano
                .MaxReceivedMessageSize = nTamano
                .MaxBufferPoolSize = nTamano

                ' The same size value is reused for every reader quota, including nesting depth.
                .ReaderQuotas.MaxDepth = nTamano
                .ReaderQuotas.MaxStringContentLength = nTamano
                .ReaderQuotas.MaxArrayLength = nTamano
                .ReaderQuotas.MaxBytesPerRead = nTamano
                .ReaderQuotas.MaxNameTableCharCount = nTamano

            End With

            Dim endPoint As New EndpointAddress(Ss.URL)

            Dim oClient As New LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.SI_ListaXML_OBClient(binding, endPoint)
            oClient.ClientCredentials.UserName.UserName = Ss.UserName
            oClient.ClientCredentials.UserName.Password = Ss.Password

            Return oClient

        Catch ex As Exception

            MessageBox.Show(String.Format("Error en la configuración del servicio web.{0}", ex.Message), "Guardata", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        ' Reached only after the catch has shown the error.
        Return Nothing

    End Function

End Class
