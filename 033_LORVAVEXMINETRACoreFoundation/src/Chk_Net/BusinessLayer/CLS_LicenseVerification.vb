' Checks the core license and satellite product licenses against a remote license service and
' stores the outcome locally. Verify starts one background thread that, depending on the global
' satellite product name, runs either VerifyAllLicenses (core plus every satellite) or
' VerifyProductLicense for the single named product. Each check asks a CLS_LicenseServiceProxy for
' the expiration reply and license details, then writes the enabled flag, expiration and
' verification date back through CLS_LocalLicense or CLS_SatelliteBAL. Errors go to the console
' instead of being raised, and AbortVerification stops the running thread so a later Verify can
' start a new one.
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace Chk_Net.BusinessLayer
''' <summary>
''' Verifica si la licencia está bien o no
''' </summary>
''' <remarks></remarks>
Public Class CLS_LicenseVerification
    ''' <summary>
    ''' Holds the worker started by Verify; it is checked there so only one verification runs at a
    ''' time, and cleared by AbortVerification.
    ''' </summary>
    Private AsyncThread As Threading.Thread
    Public OnResponse() As EventArgs

    ''' <summary>
    ''' Receives the SHOW_MESSAGE event when the core license has gone unverified for too long; when
    ''' Nothing, no message is raised.
    ''' </summary>
    Public Property Callback() As CLS_BackgroundCallBack

    ''' <summary>
    ''' Verificar la licencia
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Verify()
        Try

            ' A call made while the previous thread is still alive does nothing, so repeated calls
            ' never start overlapping verifications.
            If AsyncThread Is Nothing OrElse Not AsyncThread.IsAlive Then
                AsyncThread = New System.Threading.Thread( _
                Sub()
                    ' An empty product name or "MINETRA" (any case) means the main application,
                    ' which checks every license; any other name checks only that satellite.
                    If String.IsNullOrWhiteSpace([GLOBAL].SateliteProductName) OrElse [GLOBAL].SateliteProductName.Equals("MINETRA", StringComparison.OrdinalIgnoreCase) Then
                        VerifyAllLicenses()
                    Else
                        VerifyProductLicense()
                    End If
                End Sub)

                AsyncThread.Start()
            End If

        Catch ex As Exception
            Console.WriteLine(String.Format("Verify: {0}", ex.Message))
        End Try
    End Sub

    Public Sub VerifyAllLicenses()
        Try
            Dim down_date As Integer

            'Licencia de Minetra nucleo
            Dim LocalLicenseInfo As CLS_LocalLicenseInfo = Nothing
            Try
                If Not String.IsNullOrWhiteSpace([GLOBAL].CONFIG.LicenseSerial) Then
                    Dim LocalLicense As New CLS_LocalLicense
                    LocalLicenseInfo = LocalLicense.GetEntityObject()

                    If LocalLicenseInfo IsNot Nothing Then
                        ' The service is contacted only when the stored license is disabled or was
                        ' not verified today, which limits calls to about one per day.
                        If Not LocalLicenseInfo.Enabled OrElse LocalLicenseInfo.LastVerification.Date <> Now.Date Then
                            Dim proxy As New CLS_LicenseServiceProxy

                            proxy.LicenseServiceActive()
                            Dim rep As String = proxy.VerifyLicenseExpiration([GLOBAL].CONFIG.LicenseSerial)
                            Dim _license As CLS_LicenseInfo = proxy.GetLicense([GLOBAL].CONFIG.LicenseSerial)

                            LocalLicenseInfo.ExpirationDate = _license.ExpirationDate
                            LocalLicenseInfo.LastVerification = DateTime.Now()

                            ' A reply containing "DESACTIVADA" in any letter case disables the
                            ' license; an empty reply or any other text enables it.
                            If Not String.IsNullOrWhiteSpace(rep) AndAlso rep.ToUpper.Contains("DESACTIVADA") Then
                                LocalLicenseInfo.Enabled = False
                            Else
                                LocalLicenseInfo.Enabled = True
                            End If

                            ' Persisting here is what makes the same-day check above skip the
                            ' service on later runs.
                            LocalLicense.Update(LocalLicenseInfo)
                        End If

                    End If
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("VerifyAllLicenses: {0}", ex.Message))
            End Try

            ' If the service call failed, LastVerification keeps its earlier value, so the day
            ' count below measures time since the last successful check.
            Try
                'Los dias máximos que Minetra debe estar apagado, 30 es el máximo de precaución
                If LocalLicenseInfo IsNot Nothing AndAlso LocalLicenseInfo.LastVerification <> Date.MinValue Then

                    ' TotalDays is a Double rounded into an Integer, e.g. 29.6 days becomes 30 and
                    ' raises the message, while 29.4 becomes 29 and does not.
                    down_date = (Now - LocalLicenseInfo.LastVerification).TotalDays

                    If down_date >= 30 AndAlso Callback IsNot Nothing Then
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOW_MESSAGE", .MssgGral = "Verificación de licencia", .MssgDet = $"Han pasado {down_date} días sin poder verificar la licencia de minetra. Verifique su conexión a internet o contacte a soporte técnico."})

                    End If
                End If
            Catch ex As Exception
            End Try


            ''Licencia de producto 
            Dim SateliteBAL As New CLS_SatelliteBAL
            ' A failure loading the satellite list skips the whole loop and is caught by the outer
            ' handler.
            Dim SateliteInfoList As List(Of CLS_SatelliteInfo) = SateliteBAL.GetSatellites()

            For Each satelite_info As CLS_SatelliteInfo In SateliteInfoList
                ' Each satellite has its own handler, so one failing check does not stop the
                ' others.
                Try
                    ' An enabled, unexpired satellite is rechecked only if its VerificationDate is
                    ' not today; a disabled or expired one is rechecked on every run, e.g. one
                    ' expired yesterday is always sent to the service.
                    Dim verify As Boolean = If(satelite_info.LicenseEnabled AndAlso satelite_info.ExpirationDate.Date >= Now.Date, satelite_info.VerificationDate <> Now.Date, True)

                    If verify Then
                        VerifyProductLicense(satelite_info)
                    End If
                Catch ex As Exception
                    Console.WriteLine(String.Format("VerifyLicense: {0}", ex.Message))
                End Try
            Next

        Catch ex As Exception
            Console.WriteLine(String.Format("VerifyAllLicenses: {0}", ex.Message))
        End Try
    End Sub

    Public Sub VerifyProductLicense()
        Try
            Dim SateliteBAL As New CLS_SatelliteBAL
            ' Looks up the satellite matching the global product name; without a record or serial
            ' key nothing is checked.
            Dim satelite_info As CLS_SatelliteInfo = SateliteBAL.GetSatellite([GLOBAL].SateliteProductName)

            If satelite_info IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(satelite_info.SerialKey) Then
                VerifyProductLicense(satelite_info)
            End If

        Catch ex As Exception
            Console.WriteLine(String.Format("VerifyProductLicense: {0}", ex.Message))
        End Try
    End Sub

    Public Function VerifyProductLicense(ByVal satellite_info As CLS_SatelliteInfo) As Boolean
        ' Return Nothing in a Boolean function yields False, so a missing program code or serial
        ' key returns False without contacting the service or updating the record.
        If String.IsNullOrWhiteSpace(satellite_info.ProgramCode) Then
            Return Nothing
        End If

        If String.IsNullOrWhiteSpace(satellite_info.SerialKey) Then
            Return Nothing
        End If

        Dim proxy As New CLS_LicenseServiceProxy

        proxy.LicenseServiceActive()
        Dim rep As String = proxy.VerifyLicenseExpiration(satellite_info.ProgramCode, satellite_info.SerialKey)
        Dim _license As CLS_SatelliteSerialKeyInfo = proxy.GetSatelliteSerialKey(satellite_info.ProgramCode, satellite_info.SerialKey)

        Dim VerificationResult As Boolean = satellite_info.LicenseEnabled

        ' The service reply alone decides the result: text containing "DESACTIVA" in any case
        ' gives False, anything else, including an empty reply, gives True.
        If Not String.IsNullOrWhiteSpace(rep) AndAlso rep.ToUpper.Contains("DESACTIVA") Then
            VerificationResult = False
        Else
            VerificationResult = True
        End If

        Dim SateliteBAL As New CLS_SatelliteBAL
        ' Stores today's date as the verification date, which VerifyAllLicenses compares against
        ' to skip a second check on the same day.
        SateliteBAL.UpdateSatellite(satellite_info.ProgramCode, _license.ExpirationDate, Now.Date, VerificationResult)

        Return VerificationResult
    End Function


    ''' <summary>
    ''' Verifica si la licencia está bien o no
    ''' </summary>
    ''' <remarks></remarks>
    Public Function VerifyLicenseMinetra() As Boolean
        Try
            Dim LocalLicenseInfo As CLS_LocalLicenseInfo = Nothing

            If Not String.IsNullOrWhiteSpace([GLOBAL].CONFIG.LicenseSerial) Then
                Dim LocalLicense As New CLS_LocalLicense
                LocalLicenseInfo = LocalLicense.GetEntityObject()

                If LocalLicenseInfo IsNot Nothing Then
                    ' Same refresh rule as VerifyAllLicenses; the returned Enabled reflects the
                    ' values refreshed here.
                    If Not LocalLicenseInfo.Enabled OrElse LocalLicenseInfo.LastVerification.Date <> Now.Date Then
                        Dim proxy As New CLS_LicenseServiceProxy

                        proxy.LicenseServiceActive()
                        Dim rep As String = proxy.VerifyLicenseExpiration([GLOBAL].CONFIG.LicenseSerial)
                        Dim _license As CLS_LicenseInfo = proxy.GetLicense([GLOBAL].CONFIG.LicenseSerial)

                        LocalLicenseInfo.ExpirationDate = _license.ExpirationDate
                        LocalLicenseInfo.LastVerification = DateTime.Now()

                        If Not String.IsNullOrWhiteSpace(rep) AndAlso rep.ToUpper.Contains("DESACTIVADA") Then
                            LocalLicenseInfo.Enabled = False
                        Else
                            LocalLicenseInfo.Enabled = True
                        End If

                    End If

                End If
            End If

            ' When no local license was loaded, reading Enabled throws and the handler below
            ' returns False.
            Return LocalLicenseInfo.Enabled
        Catch ex As Exception
            Console.WriteLine(String.Format("VerifyLicenseMinetra: {0}", ex.Message))
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Aborta el hilo asyncronos
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AbortVerification()
        Try
            If AsyncThread IsNot Nothing AndAlso AsyncThread.IsAlive Then
                ' Clearing the reference after aborting lets the next Verify call create a new
                ' thread; any exception here is swallowed.
                AsyncThread.Abort()
                AsyncThread = Nothing
            End If
        Catch
        End Try
    End Sub
End Class
End Namespace
