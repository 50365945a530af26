Imports System.Globalization
Imports System.Threading

Namespace Global.LORVAVEX
    ''' <summary>
    ''' The user's culture and theme, read by the hosts from the Estuder configuration and applied
    ''' to the running thread.
    ''' </summary>
    Public Class CLS_Customization
        Public Property CultureFormat As String = String.Empty
        Public Property Theme As String = String.Empty

        Public Sub Apply()
            If Not String.IsNullOrWhiteSpace(CultureFormat) Then
                Dim Culture As CultureInfo = CultureInfo.CreateSpecificCulture(CultureFormat.Trim)
                Thread.CurrentThread.CurrentCulture = Culture
                Thread.CurrentThread.CurrentUICulture = Culture
                CultureInfo.DefaultThreadCurrentCulture = Culture
                CultureInfo.DefaultThreadCurrentUICulture = Culture
            End If
        End Sub
    End Class
End Namespace
