' Provides the business-layer calls for satellite program records: reads, registration, serial
' keys, expiration checks and updates. Most methods pass straight through to the shared
' data-access object, and the ConnectionString property reads and writes that object's value
' directly. GetSatelliteSerialKey goes to a license service proxy instead of the data layer.
' VerifyProductExpiration combines the satellite list with log (Bitacora) entries to count how
' many expiration warnings were already given, and it uses RegistrarAviso to log and show each new
' warning.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports System.Threading.Thread
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Components
Imports LORVAVEX.MINETRA.Library.Regional
Namespace Chk_Net.BusinessLayer
Public Class CLS_SatelliteBAL

#Region "Attributes"

    ''' <summary>
    ''' Single data-access instance used by every pass-through method; the connection string is
    ''' stored on it, not on this class.
    ''' </summary>
    Dim m_SatelliteDAL As New DataLayer.CLS_SatelliteDAL

#End Region

#Region "Properties"

    Public Property ConnectionString As String
        Get
            Return m_SatelliteDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_SatelliteDAL.ConnectionString = value
        End Set
    End Property

#End Region

#Region "Methods"
#Region "Old Functions"
    Public Function GetSatellite(ByVal ProgramCode As String) As CLS_SatelliteInfo
        Return m_SatelliteDAL.GetSatellite(ProgramCode)
    End Function

    Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
        Return m_SatelliteDAL.GetSatellites()
    End Function

    Public Function GetSatellites(ByVal ConnectionString As String) As List(Of CLS_SatelliteInfo)
        Return m_SatelliteDAL.GetSatellites(ConnectionString)
    End Function

    Public Function RegisterSatellite(ByVal ProgramCode As String, ByVal Version As String) As Boolean
        Return m_SatelliteDAL.RegisterSatellite(ProgramCode, Version)
    End Function

    Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
        Return m_SatelliteDAL.RegisterSatelliteSerialKey(ProgramCode, SerialKey)
    End Function
    ''' <summary>
    ''' Registers a SerialKey with its expiration date.
    ''' </summary>
    Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal ExpirationDate As DateTime) As Boolean
        Return m_SatelliteDAL.RegisterSatelliteSerialKey(ProgramCode, SerialKey, ExpirationDate)
    End Function

    Public Function UnregisterSatellite(ByVal ProgramCode As String) As Boolean
        Return m_SatelliteDAL.UnRegisterSatellite(ProgramCode)
    End Function

#End Region

    ''' <summary>
    ''' A new proxy is built on each call, and LicenseServiceActive is called on it before the key
    ''' lookup.
    ''' </summary>
    Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
        Dim proxy As New CLS_LicenseServiceProxy
        proxy.LicenseServiceActive()
        Return proxy.GetSatelliteSerialKey(ProgramCode, SerialKey)
    End Function

    ''' <summary>
    ''' Returns True unless a matching, unkeyed record expired more than 10 days ago and at least 3
    ''' warnings were already logged since its expiration date. It loads satellites through a new
    ''' CLS_SatelliteBAL, so a ConnectionString set on this instance is not handed to that lookup.
    ''' Example: with 2 prior log entries, RegistrarAviso is called with 3 and shows "Aviso 3 de 3",
    ''' and the result stays True; on the next call 3 entries are found, a 4th is logged with no
    ''' message box, and the result is False.
    ''' </summary>
    Public Function VerifyProductExpiration(ByVal ProgramCode As String) As Boolean
        Dim Retorno As Boolean = True
        Dim SatelliteBAL As New CLS_SatelliteBAL
        Dim Satellites As List(Of CLS_SatelliteInfo) = SatelliteBAL.GetSatellites()
        If Satellites IsNot Nothing AndAlso Satellites.Count > 0 Then
            For Each Satellite As CLS_SatelliteInfo In Satellites
                ' Program codes are compared after trimming and upper-casing, so "abc " matches
                ' "ABC".
                If Satellite.ProgramCode.Trim.ToUpper = ProgramCode.Trim.ToUpper Then
                    ' DateDiff(Day, expiration, now) is positive once now is past the expiration
                    ' date. Exactly 10 days past gives 10, which is not greater than 10, so no
                    ' warning yet; 11 days past gives a warning.
                    If CInt(DateDiff(DateInterval.Day, Satellite.ExpirationDate, Now())) > 10 Then
                        ' Records that already carry a serial key are never warned or disabled,
                        ' however long they are expired.
                        If Satellite.SerialKey = String.Empty Then
                            Dim AvisoEstandar As String = String.Format("{0}: Aviso expiración de su licencia.", ProgramCode)
                            Dim Bitacora As New CLS_Bitacora
                            ' Counts earlier warnings by looking for log entries of this type with
                            ' the exact warning text, between the expiration date and now.
                            Dim Avisos As List(Of CLS_BitacoraInfo) = Bitacora.GetBitacora(Satellite.ExpirationDate, Now(), CLS_BitacoraInfo.eType.LOGA_REC_FB_DIS, AvisoEstandar)
                            If Avisos IsNot Nothing Then
                                RegistrarAviso(ProgramCode, AvisoEstandar, Avisos.Count + 1)
                                ' The warning just logged is not part of this count, so False
                                ' starts once three earlier warnings exist. Exit For stops at the
                                ' first record that reaches the limit.
                                If Avisos.Count >= 3 Then
                                    Retorno = False
                                    Exit For
                                Else
                                    Continue For
                                End If
                            Else
                                ' When the log lookup returns Nothing, the call is treated as the
                                ' first warning, and the result stays True.
                                RegistrarAviso(ProgramCode, AvisoEstandar, 1)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return Retorno
    End Function

    ''' <summary>
    ''' Every call writes a log entry for the current global user, and that entry feeds the count on
    ''' later checks. The message box appears only for warning numbers 1 to 3. The return value is
    ''' True in every case.
    ''' </summary>
    Private Function RegistrarAviso(ByVal ProgramCode As String, ByVal AvisoEstandar As String, ByVal NumeroDeAviso As Integer) As Boolean
        Dim Bitacora As New CLS_Bitacora
        Bitacora.PushBitacora([GLOBAL].gUsuario, CLS_BitacoraInfo.eType.LOGA_REC_FB_DIS, AvisoEstandar)
        If NumeroDeAviso <= 3 Then
            MessageBox.Show(String.Format("Su licencia de {0} expiró. Favor de contactar a su proveedor de licenciamiento. Solo se le avisará 3 veces antes de que sean deshabilitadas algunas funciones del sistema. Aviso {1} de 3.",
                                          ProgramCode, NumeroDeAviso))
        End If
        Return True
    End Function

    Public Function UpdateSatellite(ByVal ProgramCode As String, ByVal ExpirationDate As Date, ByVal VerificationDate As Date, ByVal LicenseEnabled As Boolean) As Integer
        Return m_SatelliteDAL.UpdateSatellite(ProgramCode, ExpirationDate, VerificationDate, LicenseEnabled)
    End Function

#End Region
End Class
End Namespace
