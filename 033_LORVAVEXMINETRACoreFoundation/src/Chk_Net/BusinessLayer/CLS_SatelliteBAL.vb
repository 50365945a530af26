' Exposes satellite program records and licensing checks to the business layer. Most members
' forward straight to a CLS_SatelliteDAL created in the constructor, including the
' ConnectionString property, while the serial-key lookup goes to a license service proxy instead.
' VerifyProductExpiration scans the satellite list for the given program code. When that program
' is more than ten days past expiration and has no serial key, it counts earlier expiration
' notices in the system log and records and shows a new notice through RegistrarAviso. It reports
' failure once three earlier notices exist.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace Chk_Net.BusinessLayer
Public Class CLS_SatelliteBAL


    'Objetos privados
    Private m_SatelliteDAL As CLS_SatelliteDAL


    'Propiedades Públicas
    Public Property ConnectionString() As String
        Get
            ' The property stores nothing itself; reads and writes go to the DAL that the
            ' constructor creates, so it can be used right after New.
            Return m_SatelliteDAL.ConnectionString
        End Get
        Set(value As String)
            m_SatelliteDAL.ConnectionString = value
        End Set
    End Property


    'Constructor
    Public Sub New()
        m_SatelliteDAL = New CLS_SatelliteDAL
    End Sub


    'Métodos Públcos
    Public Function GetSatellite(ProgramCode As String) As CLS_SatelliteInfo
        Return m_SatelliteDAL.GetSatellite(ProgramCode)
    End Function

    Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
        Return m_SatelliteDAL.GetSatellites()
    End Function

    Public Function GetSatellites(ConnectionString As String) As List(Of CLS_SatelliteInfo)
        Return m_SatelliteDAL.GetSatellites(ConnectionString)
    End Function

    Public Function GetAllSatellites() As List(Of CLS_SatelliteInfo)
        Return m_SatelliteDAL.GetAllSatellites()
    End Function

    Public Function RegisterSatellite(ProgramCode As String, Version As String) As Boolean
        Return m_SatelliteDAL.RegisterSatellite(ProgramCode, Version)
    End Function

    Public Function RegisterSatelliteSerialKey(ProgramCode As String, SerialKey As String) As Boolean
        Return m_SatelliteDAL.RegisterSatelliteSerialKey(ProgramCode, SerialKey)
    End Function

    Public Function RegisterSatelliteSerialKey(ProgramCode As String, SerialKey As String, ExpirationDate As Date) As Boolean
        Return m_SatelliteDAL.RegisterSatelliteSerialKey(ProgramCode, SerialKey, ExpirationDate)
    End Function


    Public Function UnregisterSatellite(ProgramCode As String) As Boolean
        Return m_SatelliteDAL.UnRegisterSatellite(ProgramCode)
    End Function

    Public Function GetSatelliteSerialKey(ProgramCode As String, SerialKey As String) As CLS_SatelliteSerialKeyInfo

        'Este bloque se conecta con el servicio de licenciamiento para obtener la clave del producto
        Dim licenceServiceProxy As New CLS_LicenseServiceProxy
        ' LicenseServiceActive runs on the same proxy before the key request, and a fresh proxy is
        ' created on every call.
        licenceServiceProxy.LicenseServiceActive()

        'Invocamos al servicio
        Return licenceServiceProxy.GetSatelliteSerialKey(ProgramCode, SerialKey)

    End Function

    ''' <summary>
    ''' This method is in cahrge to verify the product expirationdate and next version expirationdate
    ''' Argumentos
    ''' ProductCode= String
    ''' Returns
    ''' Boolean
    ''' </summary>
    ''' <param name="ProgramCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerifyProductExpiration(ProgramCode As String) As Boolean
        'If the Product has no problem to be executed
        Dim isValided As Boolean = True
        ' The lookup uses a separate instance with its own DAL, so a ConnectionString set on this
        ' object is not passed to it.
        Dim imite As New CLS_SatelliteBAL
        Dim lstarterSatellites As List(Of CHK_NET.EntityObjects.CLS_SatelliteInfo) = imite.GetSatellites
        If (lstarterSatellites IsNot Nothing AndAlso lstarterSatellites.Count > 0) Then
            For Each item In lstarterSatellites
                ' Codes are trimmed and upper-cased on both sides, so " abc " matches "ABC".
                ' Scanning continues through the whole list unless a match blocks execution.
                Dim imitecode As String = item.ProgramCode.Trim.ToUpper
                If (imitecode = ProgramCode.Trim.ToUpper) Then
                    ' DateDiff counts days from the expiration date to now, so it is positive once
                    ' the program has expired. A program that expired 15 days ago gives 15 and
                    ' enters the check; one exactly 10 days past, or not yet expired, does not.
                    Dim lookupdays As Integer = DateDiff(DateInterval.Day, item.ExpirationDate, Now)
                    If (lookupdays > 10) Then
                        'La licencia no ha sido ni siquiera registrada
                        If (item.SerialKey = String.Empty) Then
                            'No puede valides más de 3 veces si está o no vencido  porque es visualmente molesto.
                            Dim AvisoStandar As String = String.Format("{0}: Aviso expiración de su licencia.", ProgramCode)
                            Dim bitacora As New CLS_Bitacora
                            ' Earlier notices are counted across runs by querying system log
                            ' entries whose text is the standard notice, from the expiration date
                            ' until now.
                            Dim bitacoraes As List(Of CLS_BitacoraInfo) = bitacora.GetBitacora(item.ExpirationDate, Now, CLS_BitacoraInfo.eType.System, AvisoStandar)
                            If (bitacoraes IsNot Nothing) Then
                                'verifica el número de veces que este aviso ha sido desplegado.
                                Dim avisosCount As Integer = bitacoraes.Count + 1
                                ' The notice is logged and shown before the limit test, so the run
                                ' that blocks still adds a log entry. With two earlier entries it
                                ' shows notice 3 of 3 and stays valid; with three it records
                                ' notice 4, shows no box and returns False.
                                RegistrarAviso(ProgramCode, AvisoStandar, avisosCount)
                                If (bitacoraes.Count >= 3) Then
                                    isValided = False
                                    Exit For
                                End If
                            Else
                                'Si aún no ha llegado a tres avisos, entonces no cancele la ejecución
                                RegistrarAviso(ProgramCode, AvisoStandar, 1)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The result stays True unless the three-notice limit was reached. No satellite list, no
        ' matching code or a present serial key all leave it True.
        Return isValided
    End Function

    ''' <summary>
    ''' Always returns True. It writes a system log entry under the current global user's ID, so
    ''' that user must already be set. A modal message box appears only for notice numbers 1 to 3.
    ''' </summary>
    Private Function RegistrarAviso(ProgramCode As String, AvisoEstandar As String, NumeroDeAviso As Integer) As Boolean
        Dim Bitacora As New CLS_Bitacora

        Bitacora.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, CLS_BitacoraInfo.eType.System, AvisoEstandar)
        If (NumeroDeAviso <= 3) Then
            System.Windows.Forms.MessageBox.Show(String.Format("Su licencia de {0} expiró. Favor de contactar a su proveedor de licenciamiento. Solo se le avisará 3 veces antes de que sean deshabilitadas algunas funciones del sistema. Aviso {1} de 3.", ProgramCode, NumeroDeAviso))
        End If
        Return True
    End Function

    Public Function UpdateSatellite(ProgramCode As String, ExpirationDate As Date, VerificationDate As Date, LicenseEnabled As Boolean) As Integer
        Return m_SatelliteDAL.UpdateSatellite(ProgramCode, ExpirationDate, VerificationDate, LicenseEnabled)
    End Function

End Class
End Namespace
