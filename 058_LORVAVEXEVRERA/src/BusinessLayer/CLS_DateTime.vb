' Turns month numbers into Spanish month names and parses date text in a fixed set of day, month
' and year layouts. It also reports the short date pattern, either from the current culture or
' straight from the user's registry settings. All members are shared and keep no state beyond the
' month-name array built from the enum.
Imports Microsoft.Win32


Namespace BusinessLayer
Public Class CLS_DateTime
#Region "Constantes"

    Enum eMonthNames
        Enero = 1
        Febrero = 2
        Marzo = 3
        Abril = 4
        Mayo = 5
        Junio = 6
        Julio = 7
        Agosto = 8
        Septiembre = 9
        Octubre = 10
        Noviembre = 11
        Diciembre = 12
    End Enum

    ''' <summary>
    ''' GetNames orders names by underlying value, so index 0 is Enero and index 11 is Diciembre.
    ''' </summary>
    Public Shared MonthArray As String() = [Enum].GetNames(GetType(eMonthNames))
#End Region

#Region "Public Properties"
    Public Shared Function GetMonthName_ESMX(MonthNumber As Int32) As String
        Dim strRetVal As String = Nothing
        Try
            ' Numbers outside 1 to 12 return Nothing rather than throwing; for 3 the lookup reads
            ' index 2, giving Marzo.
            If (MonthNumber > 0 AndAlso MonthNumber < 13) Then
                Dim strExtract As String = MonthArray(MonthNumber - 1)
                strRetVal = strExtract
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Ocurrió un error al intentar procesar la función Clss_DateTime.GetMonthName_ESMX: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return strRetVal
    End Function
    Public Shared Function GetCurrentDateFormats() As String
        '****************************************************************************
        '* Verifica de esta forma el formato que se ha configurado 
        '* para tener homologación de formato de fechas con texto.
        '****************************************************************************
        Return System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
    End Function
    Public Shared Function ParseExact(DateString As String) As DateTime
        Dim formats As String()
        Dim date_result As DateTime
        Try
            ' Formats are tried in order, so "2020-03-04" matches yyyy-M-d before yyyy-d-M and
            ' gives 4 March; the slash stands for the current culture's date separator.
            formats = New [String]() {"d/M/yyyy", "d-M-yyyy", "d.M.yyyy", "yyyy-M-d", "yyyy.M.d", "yyyy-d-M", "yyyy.d.M", "dd/MM/yyyy", "dd-MM-yyyy", "dd.MM.yyyy"}
            date_result = DateTime.ParseExact(DateString, formats, System.Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None)
            ' Guarantees a midnight value with no time part.
            date_result = date_result.Date

            Return date_result
        Catch ex As Exception
            ' Any parse failure, including bad input, surfaces as a FormatException carrying the
            ' original message.
            Throw New FormatException(ex.Message)
        End Try

    End Function
    Public Shared Function GetCurrentDateFormatsCustom() As [String]
        '********************************************************************
        '* 2020.02.26/Localiza en el registro el formato que será utilizado
        '********************************************************************
        Try

            Dim key368 As Microsoft.Win32.RegistryKey

            ' Opens the user's regional settings read-only; a missing key leaves the pattern
            ' empty, and any error also yields an empty string.
            key368 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Control Panel\International", False)
            Dim shortDatePattern As String = String.Empty
            If key368 IsNot Nothing Then
                shortDatePattern = CStr(key368.GetValue("sShortDate", String.Empty))
                key368.Close()
            End If

            Return shortDatePattern
        Catch
            Return [String].Empty
        End Try
    End Function
#End Region

End Class
End Namespace
