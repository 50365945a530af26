' Shared helpers for a Windows Forms desktop application: string and date utilities, a reversible
' text encoding, lookup of the machine's network card address, activity logging to SQL Server, and
' launchers for the application's modal dialog forms. The database helpers build SQL text by
' concatenation. Before doing so they double the apostrophes in the text they receive, through
' sqlEscape, and then run the statement with SqlHelper against connection strings held in CONFIG.
' Most dialog launchers follow one pattern: create the form, set its properties, call ShowDialog,
' read a result property back and dispose the form. Codifica_ and Decodifica_ form a pair, and
' decoding picks its method from whether the input parses as Base64. Failures are handled where
' they occur: by a MessageBox, by a sentinel return value, by an empty Catch, or by a new
' Exception whose Spanish message carries the inner message.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.DirectoryServices.AccountManagement
Imports System.IO
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports [GLOBAL]
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' Every member is Shared and the class cannot be inherited, so it acts as a module of helpers
''' called as Funciones.Name.
''' </summary>
Public NotInheritable Class Funciones

    ''' <summary>
    ''' Win32 SendMessage, with wParam and lParam declared as Integer, so only 32-bit values can be
    ''' passed; the return value is whatever the target window answers for that message.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32.DLL" Alias "SendMessage" (
                                        ByVal hWnd As IntPtr,
                                        ByVal wMsg As Integer,
                                        ByVal wParam As Integer,
                                        ByVal lParam As Integer) As Int32

    ''' <summary>
    ''' Window message number for WM_SETREDRAW. Sent through SendMessage with wParam 0, it stops a
    ''' window from repainting; with a nonzero wParam it lets the window repaint again, so every
    ''' suspend needs a matching resume.
    ''' </summary>
    Public Const WM_SetRedraw As Integer = 11

    ''' <summary>
    ''' Trims the path and makes sure it ends in a backslash: "C:\Datos " becomes "C:\Datos\", while
    ''' "C:\Datos\" comes back only trimmed. A blank path comes back as a lone backslash.
    ''' </summary>
    Public Shared Function mod_path_(path As String) As String
        path = Trim(path)
        If Right(path, 1) <> "\" Then
            Return Trim(path) & "\"
        Else
            Return Trim(path)
        End If
    End Function

    ''' <summary>
    ''' Builds a per-project folder under the user's temp directory, named after CONFIG.ProjectCode,
    ''' and creates it on first use. The returned path ends with that project code, so callers add
    ''' their own separator before a file name.
    ''' </summary>
    Public Shared Function GetTempPath() As String
        Dim PathFiles As String = String.Format("{0}\{1}", System.IO.Path.GetTempPath, CONFIG.ProjectCode)
        If System.IO.Directory.Exists(PathFiles) = False Then
            System.IO.Directory.CreateDirectory(PathFiles)
        End If
        Return PathFiles
    End Function

    ''' <summary>
    ''' The one-argument form always takes the AES256 path; the character-shift method is reached
    ''' only by passing use_old_method as True.
    ''' </summary>
    Public Shared Function Codifica_(ByVal txt As String) As String
        Return Codifica_(txt, False)
    End Function

    ''' <summary>
    ''' Two schemes. The AES256 one delegates to CLS_Encryption. The old one reverses the text and
    ''' then raises each character code by a growing offset. Decodifica_ tells the two apart by
    ''' testing the input for Base64.
    ''' </summary>
    Public Shared Function Codifica_(ByVal txt As String, use_old_method As Boolean) As String
        'Se sustituyó el antiguo método intercambiando caracteres (César) por un método moderno de encriptación AES256
        If use_old_method Then
            ' Starts as an empty Char array, so empty input skips the loop and returns an empty
            ' string.
            Dim enc() As Char = String.Empty
            Dim i As Integer
            Dim sumar As Integer = 121
            If txt.Length > 0 Then
                enc = txt.ToCharArray()
                ' Reversal happens before shifting, so the first offset of 121 lands on the
                ' original last character. Example: "ab" becomes "ba"; then 'b' (98) + 121 = 219
                ' and 'a' (97) + 122 = 219. Both go through Asc and Chr, which map codes above 127
                ' through the current code page.
                Array.Reverse(enc)
                For i = 0 To enc.Length - 1
                    enc(i) = Chr(Asc(enc(i)) + sumar)
                    ' The offset grows by one per character, so a string of n characters uses
                    ' offsets 121 through 120 + n.
                    sumar = sumar + 1
                Next
            End If
            Return New String(enc)
        Else
            Return CLS_Encryption.AES256_Encrypt(txt)
        End If
    End Function

    ''' <summary>
    ''' The method is chosen from the input alone. Any text that Convert.FromBase64String accepts
    ''' goes to AES256_Decrypt; anything else is undone with the old shift.
    ''' </summary>
    Public Shared Function Decodifica_(ByVal txt As String) As String
        'Se sustituyó el antiguo método intercambiando caracteres (César) por un método moderno de encriptación AES256
        If Funciones.IsBase64String(txt) Then
            Return CLS_Encryption.AES256_Decrypt(txt)
        Else
            ' Stays Nothing for empty input; New String(Nothing) then yields an empty string.
            Dim dec() As Char = Nothing
            Dim i As Integer
            Dim restar As Integer = 121
            If txt.Length > 0 Then
                dec = txt.ToCharArray()
                ' Mirror of the old branch of Codifica_. It subtracts 121, 122 and so on from the
                ' characters in their stored order, and only then reverses, which undoes the
                ' encoder's reverse-then-shift. With the example there, two codes of 219 become 98
                ' and 97, "ba", which reverses to "ab".
                For i = 0 To dec.Length - 1
                    dec(i) = Chr(Asc(dec(i)) - restar)
                    restar = restar + 1
                Next
                Array.Reverse(dec)
            End If
            Return New String(dec)
        End If
    End Function

#Region "Bitácoras"
    ''' <summary>
    ''' Writes one row to the Bitacora log table and returns the number of rows inserted. It returns
    ''' 0 without writing when mUser is Nothing, and also when the INSERT fails, because the inner
    ''' Catch hides database errors. Any other failure shows a MessageBox and the function still
    ''' ends with 0.
    ''' </summary>
    Public Shared Function push_bitacora_(mUser As CLS_USUARIO, Mensaje As String, Tipo As Integer) As Integer
        Try
            If mUser Is Nothing Then Exit Function
            If Mensaje Is Nothing Then Mensaje = String.Empty
            Dim Folio As Integer = mUser.ID
            Dim It As Date = Date.Now
            ' Hora gets the client's short time text in the current culture, while Fecha comes
            ' from the server's GETDATE(). Only Mensaje goes through sqlEscape: Folio and Tipo are
            ' integers, and Terminal is the local machine name.
            Dim sqlstr As String = "INSERT INTO [dbo].[Bitacora]([Folio],[Hora],[Fecha],[Tipo],[Eventos],[Terminal]) VALUES(" &
                Folio.ToString & ",'" & It.ToShortTimeString & "',GETDATE()," &
                Tipo.ToString & ",'" & sqlEscape(Mensaje) & "','" &
                SystemInformation.ComputerName() & "')"
            Dim res As Integer
            ' A database error here is reported only as a return value of 0, with no message to
            ' the user.
            Try
                res = SqlHelper.ExecuteNonQuery(sqlstr, CONFIG.CONN_STRING_SIST)
            Catch
                Return 0
            End Try
            Return res
        Catch ex As Exception
            MessageBox.Show("Error al almacenar el mensaje en bitácora: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Logs an exception as a Bitacora row of type 3, using the user's ID as Folio, and returns the
    ''' rows inserted. If anything fails, including mUser being Nothing, a MessageBox is shown and
    ''' the result is 0.
    ''' </summary>
    Public Shared Function push_error_(mUser As CLS_USUARIO, eEx As Exception) As Integer
        Try
            ' Takes whatever follows the last space in the stack trace, so its content depends on
            ' the trace format. An exception that was never thrown has no stack trace, and the
            ' call then falls into the Catch.
            Dim sFunctionName As String = eEx.StackTrace.Substring(eEx.StackTrace.LastIndexOf(" ")).Trim
            Dim Folio As Integer = mUser.ID
            Dim It As Date = Date.Now
            ' Unlike push_bitacora_, the date is sent as client-side yyyyMMdd text, which SQL
            ' Server reads as an unambiguous date literal. The event text is the failing method's
            ' name, a colon, the stack-trace fragment, a line break and the message, each escaped.
            Dim sqlstr As String = "INSERT INTO [dbo].[Bitacora]([Folio],[Hora],[Fecha],[Tipo],[Eventos],[Terminal]) VALUES(" &
                Folio.ToString & ",'" & It.ToShortTimeString & "','" &
                Format(Date.Now, "yyyyMMdd") & "',3,'" &
                sqlEscape(eEx.TargetSite.Name) & ": " &
                sqlEscape(sFunctionName) & vbNewLine &
                sqlEscape(eEx.Message) & "','" &
                SystemInformation.ComputerName() & "')"
            Return SqlHelper.ExecuteNonQuery(sqlstr, CONFIG.CONN_STRING_SIST)
        Catch ex As Exception
            MessageBox.Show("Error al almacenar el mensaje en bitácora: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns up to 100 rows of backup history, highest FOLIO_BKP first. On failure it shows a
    ''' MessageBox and returns Nothing.
    ''' </summary>
    Public Shared Function getRespaldosBitacoraInfo_() As DataTable
        Dim dt As DataTable = Nothing
        Try
            dt = SqlHelper.ExecuteDatatable("SELECT TOP 100 [CONTENIDO_HIST], [FOLIO_HIST] FROM [dbo].[TR_HISTORICOS_BKP] ORDER BY [FOLIO_BKP] DESC", CONFIG.CONN_STRING_SIST)
            Return dt
        Catch ex As Exception
            MessageBox.Show("Error al obtener información de respaldos de bitácora. " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same ordering, limited to one row, so the result holds the FECHA_HIST of the highest
    ''' FOLIO_BKP. The table is empty when no backups exist, and the result is Nothing after an
    ''' error.
    ''' </summary>
    Public Shared Function getLastBackupBitacoraInfo_() As DataTable
        Dim dt As DataTable = Nothing
        Try
            dt = SqlHelper.ExecuteDatatable("SELECT TOP 1 [FECHA_HIST] FROM [dbo].[TR_HISTORICOS_BKP] ORDER BY [FOLIO_BKP] DESC", CONFIG.CONN_STRING_SIST)
            Return dt
        Catch ex As Exception
            MessageBox.Show("Error al obtener información de fecha del último respaldo " & ex.Message)
        End Try
    End Function
#End Region

#Region "Funciones de texto y fechas"
    'StringLimit
    'This function returns a limited string length

    Public Enum eStringLimitMethod
        ''' <summary>
        ''' Keeps the first characters; a marker replaces the tail of what is kept.
        ''' </summary>
        CutAtEnd
        ''' <summary>
        ''' Keeps the last characters; a marker replaces the head of what is kept.
        ''' </summary>
        CutAtStart
        ''' <summary>
        ''' Keeps characters from both ends; a marker goes in the middle.
        ''' </summary>
        CutInHalf
    End Enum

    ''' <summary>
    ''' Shortcut for CutAtEnd. ExtraString_ defaults to Nothing, which means no marker.
    ''' </summary>
    Public Shared Function StringLimit(ByVal String_ As String, ByVal MaxLength_ As Integer, Optional ByVal ExtraString_ As String = Nothing) As String
        Return StringLimit(
            String_:=String_,
            MaxLength_:=MaxLength_,
            ExtraString_:=ExtraString_,
            Method:=eStringLimitMethod.CutAtEnd)
    End Function

    ''' <summary>
    ''' Shortens String_ to at most MaxLength_ characters. When text was actually removed and
    ''' ExtraString_ is given, the marker (itself cut to MaxLength_) overwrites characters inside
    ''' the kept part, so the result never grows past the limit. Strings already short enough come
    ''' back whole, with no marker.
    ''' </summary>
    Public Shared Function StringLimit(String_ As String, MaxLength_ As Integer, ExtraString_ As String, Method As eStringLimitMethod) As String
        Try
            ' Nothing stays Nothing and an empty string returns itself; a zero or negative limit
            ' gives an empty string even for non-empty input.
            If String_ Is Nothing Then Return Nothing
            If String_.ToString.Length <= 0 Then Return String_
            If MaxLength_ <= 0 Then Return String.Empty

            ' Default result; every Case below recomputes it from String_.
            Dim ReturnString As String = String_.ToString.Substring(0, Math.Min(String_.ToString.Length, MaxLength_))

            Select Case Method
                Case eStringLimitMethod.CutAtStart
                    ' Takes the last min(length, MaxLength_) characters. Example: "ABCDEFGHIJ"
                    ' with limit 6 gives "EFGHIJ".
                    ReturnString = String_.ToString.Substring(String_.ToString.Length - Math.Min(String_.ToString.Length, MaxLength_), Math.Min(String_.ToString.Length, MaxLength_))
                    If ExtraString_ IsNot Nothing Then
                        If ReturnString.Length < String_.ToString.Length Then
                            Dim ExtraSubString_ As String = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))
                            ' The marker replaces the first characters of the kept tail. With
                            ' "...", the example "EFGHIJ" becomes "..." & "HIJ" = "...HIJ".
                            ReturnString = ExtraSubString_ & ReturnString.Substring(ExtraSubString_.Length, ReturnString.Length - ExtraSubString_.Length)
                        End If
                    End If

                Case eStringLimitMethod.CutInHalf
                    ' The head gets the larger half when the kept length is odd: limit 6 splits 3
                    ' and 3, and limit 5 splits 3 and 2 (Ceiling of 2.5). "ABCDEFGHIJ" with limit
                    ' 6 becomes "ABC" & "HIJ" = "ABCHIJ".
                    Dim StartSectionLength As Integer = CInt(Math.Ceiling(Math.Min(String_.ToString.Length, MaxLength_) / 2))
                    Dim EndSectionLength As Integer = CInt(Math.Min(String_.ToString.Length, MaxLength_) - StartSectionLength)
                    ReturnString = String_.ToString.Substring(0, StartSectionLength) & String_.ToString.Substring(String_.ToString.Length - EndSectionLength, EndSectionLength)
                    If ExtraString_ IsNot Nothing Then
                        If ReturnString.Length < String_.ToString.Length Then
                            Dim ExtraSubString_ As String = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))
                            ' Centres the marker in the kept text. Inserting "..." at Ceiling((6 -
                            ' 3) / 2) = 2 gives "AB...CHIJ". Removing the three characters after
                            ' the marker then gives "AB...J", back to six characters.
                            Dim ExtraInsertPosition_ As Integer = CInt(Math.Ceiling((ReturnString.Length - ExtraSubString_.Length) / 2))
                            ReturnString = ReturnString.Insert(ExtraInsertPosition_, ExtraSubString_)
                            ReturnString = ReturnString.Remove(ExtraInsertPosition_ + ExtraSubString_.Length, ExtraSubString_.Length)
                        End If
                    End If

                Case Else 'DEFAULT
                    ' Default cut: "ABCDEFGHIJ" with limit 6 gives "ABCDEF".
                    ReturnString = String_.ToString.Substring(0, Math.Min(String_.ToString.Length, MaxLength_))
                    If ExtraString_ IsNot Nothing Then
                        If ReturnString.Length < String_.ToString.Length Then
                            Dim ExtraSubString_ As String = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))
                            ' The marker overwrites the last kept characters, so "..." turns
                            ' "ABCDEF" into "ABC...". When the marker is as long as the limit,
                            ' only the marker remains.
                            ReturnString = ReturnString.Substring(0, ReturnString.Length - ExtraSubString_.Length) & ExtraSubString_
                        End If
                    End If

            End Select

            Return ReturnString

        Catch ex As Exception
            ' Any failure is rethrown as a new Exception whose text includes only the inner
            ' message.
            Throw New Exception(String.Format("No se pudo limitar el tamaño de la cadena.:" & vbNewLine & vbNewLine & "{0}", ex.Message))
        End Try
    End Function
    'RemoveSpecialCharacters
    'Removes special characters from a string
    Public Shared Function RemoveSpecialCharacters(ByVal Str As String) As String
        ' Returns only the ASCII letters and digits of Str; Nothing or blank input gives an empty
        ' string.
        Dim NewStr As String = String.Empty
        Dim TmpStr As String
        Dim TmpBytes() As Byte
        Try
            If Not IsDBNull(Str) AndAlso Not String.IsNullOrWhiteSpace(Str) Then
                ' Encodes the text with code page IBM860 and reads the bytes back as UTF-8. ASCII
                ' letters and digits pass through unchanged. An accented letter becomes one byte
                ' above 127, which is not valid UTF-8 on its own, so it decodes to the replacement
                ' character and the regex below drops it: "José 1" ends as "Jos1".
                TmpBytes = System.Text.Encoding.GetEncoding("IBM860").GetBytes(Str)
                TmpStr = System.Text.Encoding.UTF8.GetString(TmpBytes)
                ' Removes everything outside a-z, A-Z and 0-9, including spaces, so separate words
                ' are joined.
                Dim Rgx As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9]")
                NewStr = Rgx.Replace(TmpStr, String.Empty)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo remover caracteres especiales.:" & vbNewLine & vbNewLine & "{0}", ex.Message))
        End Try
        Return NewStr
    End Function
    ''' <summary>The letters of the text, in their order; digits, spaces and signs are dropped.</summary>
    Public Shared Function Letras(ByVal Texto As String) As String
        ' Char.IsLetter keeps accented and non-Latin letters, unlike RemoveSpecialCharacters. A
        ' Nothing argument makes Where throw ArgumentNullException.
        Return New String(Texto.Where(Function(c) Char.IsLetter(c)).ToArray())
    End Function
    'SplitDate
    'Splits a DataRange into a specified number of segments
    Public Enum eSplitDateMode
        ''' <summary>
        ''' Produces a single segment covering the whole range.
        ''' </summary>
        None
        ''' <summary>
        ''' Picks the coarsest unit that can supply the requested number of segments; see the Auto
        ''' case in SplitDate.
        ''' </summary>
        Auto
        Seconds
        Minutes
        Hours
        Days
        Weeks
        Months
        Years
    End Enum
    ''' <summary>
    ''' Splits the range from StartDate to EndDate into consecutive segments, returned as rows of
    ''' cut_ini and cut_fin text. Without a time of day, the range covers whole days through
    ''' 23:59:59 of the end day. Boundaries after the first snap to the start of the chosen unit
    ''' (hour, day, Sunday-based week, month or year). Every segment except the last ends one second
    ''' before the next begins, and fewer segments than requested are returned when the range holds
    ''' fewer units.
    ''' </summary>
    Public Shared Function SplitDate(ByVal StartDate As Date, ByVal EndDate As Date, ByVal Segments As Integer, SplitMode As eSplitDateMode) As DataTable
        Try
            'Set the FixedStartDate and FixedEndDate
            Dim FixedStartDate As New Date(StartDate.Year, StartDate.Month, StartDate.Day, StartDate.Hour, StartDate.Minute, StartDate.Second)
            Dim FixedEndDate As New Date(EndDate.Year, EndDate.Month, EndDate.Day, EndDate.Hour, EndDate.Minute, EndDate.Second)
            'Two or more dates with the same time should force the time to contemplate the complete time range in it's last day
            Dim HasTimeRange As Boolean = FixedStartDate.TimeOfDay.TotalSeconds > 1 OrElse FixedEndDate.TimeOfDay.TotalSeconds > 1
            If Not HasTimeRange Then
                FixedStartDate = FixedStartDate.Date
                FixedEndDate = FixedEndDate.Date
            End If
            Dim ForceDateEndFix As Boolean = (FixedStartDate.Date = FixedEndDate.Date AndAlso FixedEndDate.TimeOfDay.TotalSeconds < 1)
            Dim ForceEndTimeFix As Boolean = False
            ' An end at midnight, whether from a date-only input or an explicit 00:00, is pushed
            ' to 23:59:59 of that day so the end day is included, and ForceEndTimeFix records this
            ' for the last segment. Example: 2024-01-01 to 2024-01-31 with no times becomes
            ' 2024-01-01 00:00:00 to 2024-01-31 23:59:59.
            If Not HasTimeRange OrElse ForceDateEndFix OrElse FixedEndDate.TimeOfDay.TotalSeconds < 1 Then
                ForceEndTimeFix = True
                FixedEndDate = FixedEndDate.AddDays(1).AddSeconds(-1)
            End If
            ' Checked after the adjustments above, so equal input dates always pass.
            If FixedStartDate > FixedEndDate Then
                Throw New Exception("La fecha inicial no puede ser mayor que la fecha final.")
            End If

            'Segment sizes in time lapses
            'ALL the following operations consider the whole range
            Dim FullSeconds As Long = DateDiff(DateInterval.Second, FixedStartDate, FixedEndDate) + 1
            ' Compares the endpoints with their seconds removed and adds one when either endpoint
            ' has a time of day. The example gives 44,639 + 1 = 44,640 minutes.
            Dim FullMinutes As Long = DateDiff(DateInterval.Minute, FixedStartDate.AddSeconds(-FixedStartDate.Second), FixedEndDate.AddSeconds(-FixedEndDate.Second))
            FullMinutes += If(FixedStartDate.TimeOfDay.TotalSeconds > 0 OrElse FixedEndDate.TimeOfDay.TotalSeconds > 0, 1, 0)
            ' Same approach at hour level: 743 + 1 = 744 hours for the example.
            Dim FullHours As Long = DateDiff(DateInterval.Hour, FixedStartDate.AddMinutes(-FixedStartDate.Minute).AddSeconds(-FixedStartDate.Second), FixedEndDate.AddMinutes(-FixedEndDate.Minute).AddSeconds(-FixedEndDate.Second))
            FullHours += If(FixedStartDate.TimeOfDay.TotalMinutes > 0 OrElse FixedEndDate.TimeOfDay.TotalMinutes > 0, 1, 0)
            ' Days between the calendar dates, plus one when a time exists: 30 + 1 = 31 for the
            ' example.
            Dim FullDays As Long = DateDiff(DateInterval.Day, FixedStartDate.Date, FixedEndDate.Date)
            FullDays += If(FixedStartDate.TimeOfDay.TotalHours > 0 OrElse FixedEndDate.TimeOfDay.TotalHours > 0, 1, 0)
            ' Counts the Sunday-to-Saturday weeks the range touches. The start moves back to its
            ' Sunday and the end forward to its Saturday. In the example, Monday 2024-01-01 moves
            ' to Sunday 2023-12-31 and Wednesday 2024-01-31 moves to Saturday 2024-02-03; 34 days
            ' / 7, rounded up, gives 5.
            Dim FullWeeks As Long = CLng(Math.Ceiling(DateDiff(DateInterval.Day, FixedStartDate.Date.AddDays(-CInt(FixedStartDate.DayOfWeek)), FixedEndDate.Date.AddDays(7 - (CInt(FixedEndDate.DayOfWeek) + 1))) / 7))
            Dim FullMonths As Long = 0
            ' Counts the calendar months touched by stepping from the first of the start month
            ' until passing the end. The example stops after one step, so FullMonths is 1.
            Dim CheckTemporaryDate As Date = New Date(FixedStartDate.Year, FixedStartDate.Month, 1)
            While CheckTemporaryDate < FixedEndDate
                CheckTemporaryDate = CheckTemporaryDate.AddMonths(1)
                FullMonths = FullMonths + 1
            End While
            Dim FullYears As Long = 0
            ' Counts the calendar years touched, both ends included; 1 for the example.
            For CheckYear As Integer = FixedStartDate.Year To FixedEndDate.Year
                FullYears = FullYears + 1
            Next

            'The SplitMode determines whether all columns will be split based on a fixed time segment or the most convenient time segment will be used
            'ALL the segment split operations consider the complete range
            Dim SegmentSize As Integer = 1
            Dim SegmentMode As eSplitDateMode = eSplitDateMode.None
            Dim SegmentsCount As Integer = Segments
            ' Asking for one segment or fewer, including zero or a negative count, yields a single
            ' segment.
            If SegmentsCount > 1 Then
                Select Case SplitMode
                    Case eSplitDateMode.None
                        SegmentMode = eSplitDateMode.None
                        ' With SegmentSize 0, the cap below turns SegmentsCount into 0 and the
                        ' later guard restores it to 1, so None always produces one row covering
                        ' the whole range.
                        SegmentSize = 0 'Not necessary in this mode
                    Case eSplitDateMode.Auto
                        ' Tries years first and falls through to finer units. A unit qualifies
                        ' only when the range holds at least as many of it as the segments
                        ' requested and the finer counts pass their thresholds. With 4 segments
                        ' the example fails years and months (one of each) and stops at weeks,
                        ' with SegmentSize 5. If no branch matches, SegmentMode stays None and one
                        ' segment results.
                        If SegmentsCount <= FullYears AndAlso FullYears > 1 AndAlso FullMonths > 1 AndAlso FullWeeks > 1 AndAlso FullDays > 1 AndAlso FullHours > 24 AndAlso FullMinutes > 60 AndAlso FullSeconds > 60 Then
                            SegmentMode = eSplitDateMode.Years : SegmentSize = FullYears
                        ElseIf SegmentsCount <= FullMonths AndAlso FullMonths > 1 AndAlso FullWeeks > 1 AndAlso FullDays > 1 AndAlso FullHours > 24 AndAlso FullMinutes > 60 AndAlso FullSeconds > 60 Then
                            SegmentMode = eSplitDateMode.Months : SegmentSize = FullMonths
                        ElseIf SegmentsCount <= FullWeeks AndAlso FullWeeks > 1 AndAlso FullDays > 1 AndAlso FullHours > 24 AndAlso FullMinutes > 60 AndAlso FullSeconds > 60 Then
                            SegmentMode = eSplitDateMode.Weeks : SegmentSize = FullWeeks
                        ElseIf SegmentsCount <= FullDays AndAlso FullDays > 1 AndAlso FullHours > 24 AndAlso FullMinutes > 60 AndAlso FullSeconds > 60 Then
                            SegmentMode = eSplitDateMode.Days : SegmentSize = FullDays
                        ElseIf SegmentsCount <= FullHours AndAlso FullHours > 1 AndAlso FullMinutes > 60 AndAlso FullSeconds > 60 Then
                            SegmentMode = eSplitDateMode.Hours : SegmentSize = FullHours
                        ElseIf SegmentsCount <= FullMinutes AndAlso FullMinutes > 1 AndAlso FullSeconds > 60 Then
                            SegmentMode = eSplitDateMode.Minutes : SegmentSize = FullMinutes
                        ElseIf SegmentsCount <= FullSeconds Then
                            SegmentMode = eSplitDateMode.Seconds : SegmentSize = FullSeconds
                        End If
                    Case eSplitDateMode.Seconds
                        SegmentMode = eSplitDateMode.Seconds : SegmentSize = FullSeconds
                    Case eSplitDateMode.Minutes
                        SegmentMode = eSplitDateMode.Minutes : SegmentSize = FullMinutes
                    Case eSplitDateMode.Hours
                        SegmentMode = eSplitDateMode.Hours : SegmentSize = FullHours
                    Case eSplitDateMode.Days
                        SegmentMode = eSplitDateMode.Days : SegmentSize = FullDays
                    Case eSplitDateMode.Weeks
                        SegmentMode = eSplitDateMode.Weeks : SegmentSize = FullWeeks
                    Case eSplitDateMode.Months
                        SegmentMode = eSplitDateMode.Months : SegmentSize = FullMonths
                    Case eSplitDateMode.Years
                        SegmentMode = eSplitDateMode.Years : SegmentSize = FullYears
                End Select
            Else
                SegmentsCount = 1
            End If
            ' Never more segments than units in the range: asking for 10 day segments over 7 days
            ' gives 7.
            If SegmentsCount > SegmentSize Then SegmentsCount = SegmentSize
            ' Turns the total unit count into units per segment. CInt rounds halves to even, so 5
            ' / 4 gives 1 and 3 / 2 gives 2. Segments after the first advance by this many units,
            ' and the last segment takes whatever is left.
            If SegmentsCount > 0 Then SegmentSize = CInt(SegmentSize / SegmentsCount)

            'Create the results DataTable
            Dim ResultsTable As New DataTable(String.Format("SegmentsSplit_{0}_{1}", SegmentMode.ToString, SegmentSize))
            ' The columns are String, so the Date values placed below are stored as text; for the
            ' last segment, cut_ini is read back with CDate.
            ResultsTable.Columns.Add("cut_ini", GetType(String))
            ResultsTable.Columns.Add("cut_fin", GetType(String))

            'Place the segments in the DataTable
            Dim LastSegmentDate As Date = FixedStartDate
            ' Guard for None mode and any zero-sized unit: exactly one segment in that case.
            If SegmentSize <= 0 Then SegmentsCount = 1
            For CheckSegment As Integer = 1 To SegmentsCount
                Dim IsLastSegment As Boolean = (CheckSegment >= SegmentsCount)
                Dim AddedOneSecondForward As Boolean = True
                Dim NewRow As DataRow = ResultsTable.NewRow()
                ' Each segment starts where the previous boundary landed, so the first starts at
                ' FixedStartDate itself, even mid-unit.
                NewRow("cut_ini") = LastSegmentDate

                If Not IsLastSegment Then
                    Select Case SegmentMode
                        Case eSplitDateMode.Years
                            ' Year boundaries fall on January 1, so a start in mid-year makes the
                            ' first segment shorter than the others.
                            LastSegmentDate = New Date(LastSegmentDate.Year + SegmentSize, 1, 1)
                        Case eSplitDateMode.Months
                            ' Moves SegmentSize months ahead and then back to day 1 of that month.
                            LastSegmentDate = LastSegmentDate.Date.AddMonths(SegmentSize).AddDays(1 - LastSegmentDate.Day)
                        Case eSplitDateMode.Weeks
                            ' Subtracting DayOfWeek lands on a Sunday. In the example, Monday
                            ' 2024-01-01 plus 7 − 1 days gives Sunday 2024-01-07, so the first row
                            ' runs from 01-01 00:00:00 to 01-06 23:59:59; the next rows start on
                            ' 01-07, 01-14 and 01-21.
                            LastSegmentDate = LastSegmentDate.Date.AddDays(7 * SegmentSize - LastSegmentDate.DayOfWeek)
                        Case eSplitDateMode.Days
                            LastSegmentDate = LastSegmentDate.Date.AddDays(SegmentSize)
                        Case eSplitDateMode.Hours
                            ' Adds SegmentSize hours and drops the current minutes and seconds,
                            ' landing on a whole hour.
                            LastSegmentDate = LastSegmentDate.AddMinutes((SegmentSize * 60) - LastSegmentDate.TimeOfDay.Minutes).AddSeconds(0 - LastSegmentDate.TimeOfDay.Seconds)
                        Case eSplitDateMode.Minutes
                            ' Adds SegmentSize minutes and drops the current seconds, landing on a
                            ' whole minute.
                            LastSegmentDate = LastSegmentDate.AddSeconds((SegmentSize * 60) - LastSegmentDate.TimeOfDay.Seconds)
                        Case eSplitDateMode.Seconds
                            LastSegmentDate = LastSegmentDate.AddSeconds(SegmentSize)
                        Case Else
                            LastSegmentDate = FixedEndDate
                    End Select
                Else
                    LastSegmentDate = FixedEndDate
                    ' The last segment runs to FixedEndDate itself. It is pulled back one second
                    ' only when its start differs from the end, the end was not extended to
                    ' 23:59:59 and the end has a zero seconds part. In the example ForceEndTimeFix
                    ' is True, so the fourth row runs from 01-21 00:00:00 to 01-31 23:59:59.
                    AddedOneSecondForward = (CDate(NewRow("cut_ini")) <> LastSegmentDate AndAlso Not ForceEndTimeFix AndAlso FixedEndDate.TimeOfDay.Seconds <= 0)
                End If

                ' Segments other than the last end one second before the next boundary, so
                ' consecutive rows never overlap.
                NewRow("cut_fin") = LastSegmentDate.AddSeconds(If(AddedOneSecondForward, -1, 0))
                ResultsTable.Rows.Add(NewRow)
            Next

            Return ResultsTable
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo separar el rango de fechas en segmentos.:" & vbNewLine & vbNewLine & "{0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Same split with the unit chosen automatically.
    ''' </summary>
    Public Shared Function SplitDate(ByVal StartDate As Date, ByVal EndDate As Date, ByVal Segments As Integer) As DataTable
        Return SplitDate(StartDate, EndDate, Segments, eSplitDateMode.Auto)
    End Function
    'GetNameInitials
    Public Shared Function GetNameInitials(ByVal FullName As String, ByVal NumChars As Integer) As String
        Dim NameSplit() As String
        Dim InitialSplit() As String
        Dim i As Integer
        Dim j As Integer
        Dim ReturnStr As String
        Try
            ' Splits on spaces with empty entries removed, so runs of spaces create no empty
            ' words; Nothing or a blank name gives no words at all.
            NameSplit = If(String.IsNullOrWhiteSpace(FullName), String.Empty, FullName).Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
            ' One slot per word collects the letters taken from that word.
            ReDim InitialSplit(NameSplit.Length - 1)
            j = 0
            For i = 0 To NameSplit.Length - 1
                ' Each word keeps only its ASCII letters and digits. A word made entirely of other
                ' characters becomes empty and is skipped in the loop. j first holds the total
                ' number of characters left.
                NameSplit(i) = RemoveSpecialCharacters(NameSplit(i))
                j = j + NameSplit(i).Length
                InitialSplit(i) = String.Empty
            Next
            ' NumChars of zero or less means one letter per word. Either way the count is capped at
            ' the total number of letters so the loop can finish.
            If Not NumChars > 0 Then j = Math.Min(NameSplit.Length, j) Else If NumChars < j Then j = NumChars
            ReturnStr = String.Empty
            i = 0
            If NameSplit.Length > 0 Then
                ' Round robin: each pass takes the next unused letter of one word and moves to the
                ' next word, wrapping back to the first. The result is rebuilt in word order after
                ' every step, not in pick order. Example: "Juan Perez Lopez" with 0 gives "JPL";
                ' with 4, the fourth letter comes from "Juan", giving "JuPL", returned as "JUPL".
                Do
                    If Not String.IsNullOrWhiteSpace(NameSplit(i)) AndAlso InitialSplit(i).Length < NameSplit(i).Length Then
                        InitialSplit(i) &= NameSplit(i)(InitialSplit(i).Length)
                    End If
                    i = i + 1
                    If i >= NameSplit.Length Then i = 0
                    Dim SB As New Text.StringBuilder
                    For k As Integer = 0 To InitialSplit.Length - 1
                        SB.Append(InitialSplit(k))
                    Next
                    ReturnStr = SB.ToString
                Loop Until ReturnStr.Length >= j
            End If
            ' Always upper case; a name with no words returns an empty string.
            Return ReturnStr.ToUpper
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudieron obtener las iniciales del nombre completo.:" & vbNewLine & vbNewLine & "{0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Zero asks for one initial per word.
    ''' </summary>
    Public Shared Function GetNameInitials(ByVal FullName As String) As String
        Return GetNameInitials(FullName, 0)
    End Function
    'IsBase64String
    'Verifies if the specified string is a proper Base64-encoded value
    Public Shared Function IsBase64String(ByVal str As String) As Boolean
        Try
            ' Any text the framework's Base64 decoder accepts counts, including plain words made
            ' only of Base64 characters whose length is a multiple of four, such as "abcd".
            ' Nothing ends in the Catch and returns False.
            Convert.FromBase64String(str)
            Return True
        Catch
            Return False
        End Try
    End Function
    'GetEnumDescriptions
    'Returns the Description or the name of the constant for the specified Enum item
    Public Shared Function GetEnumDescription(ByVal EnumConstant As [Enum]) As String
        ' Returns the DescriptionAttribute text of an enum value, or its name when there is no
        ' such attribute; Nothing gives Nothing.
        If EnumConstant Is Nothing Then Return Nothing
        Dim FieldInfo As System.Reflection.FieldInfo = EnumConstant.GetType().GetField(EnumConstant.ToString())
        ' No field matches when the value is not a single named constant, for example a
        ' combination of flags or an undefined number. ToString then gives the number or a
        ' comma-separated list of names.
        If FieldInfo Is Nothing Then
            Return EnumConstant.ToString()
        Else
            Dim Attributes As DescriptionAttribute() = DirectCast(FieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            If Attributes.Length > 0 Then
                Return Attributes(0).Description
            Else
                Return EnumConstant.ToString()
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing when the type is Nothing or not an enum. Values come from Enum.GetValues,
    ''' which orders them by numeric value rather than by declaration.
    ''' </summary>
    Public Shared Function GetEnumDescriptions(ByVal EnumType As Type) As List(Of String)
        Try
            If EnumType Is Nothing OrElse Not EnumType.IsEnum Then Return Nothing
            Dim EnumNames As Array = [Enum].GetValues(EnumType)
            Dim ReturnList As List(Of String) = New List(Of String)
            For Each EnumName In EnumNames
                ReturnList.Add(GetEnumDescription(EnumName))
            Next
            Return ReturnList
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudieron obtener las descripciones predeterminadas.:" & vbNewLine & vbNewLine & "{0}", ex.Message))
        End Try
    End Function
    'GetPasswordSecurityLevel
    Public Shared Function GetPasswordSecurityLevel(ByVal password As String) As CLS_ENUMERATORS.eSecurityLevel
        ' Blank or whitespace-only passwords get NONE.
        If String.IsNullOrWhiteSpace(password) Then Return CLS_ENUMERATORS.eSecurityLevel.NONE
        ' The sum of five independent checks, from 0 to 5. Any non-blank password contains a
        ' digit, a lower-case or upper-case ASCII letter, or some other character, so non-blank
        ' input scores at least 1.
        Dim SecurityLevel As Integer = 0
        If (New Text.RegularExpressions.Regex("(?=.*\d)")).Match(password).Success Then SecurityLevel += 1
        If (New Text.RegularExpressions.Regex("([a-z])+")).Match(password).Success Then SecurityLevel += 1
        If (New Text.RegularExpressions.Regex("([A-Z])+")).Match(password).Success Then SecurityLevel += 1
        ' Any character outside ASCII letters and digits earns this point, including spaces and
        ' accented letters.
        If Not (New Text.RegularExpressions.Regex("^[a-zA-Z0-9]+$")).IsMatch(password) Then SecurityLevel += 1
        ' Example: "abc123" scores 2 (a digit and lower case), while "Abc123!xyz" scores 5.
        If password.Length >= 10 Then SecurityLevel += 1
        ' The score is cast directly, so its meaning comes from the numeric values of
        ' eSecurityLevel.
        Return CType(SecurityLevel, CLS_ENUMERATORS.eSecurityLevel)
    End Function
    'PhysicalAddress
    Public Shared Function PhysicalAddress() As String
        ' Looks for a network card address in two stages: WMI first, then the .NET
        ' NetworkInterface list. The stages return different text: WMI's MACAddress property is
        ' colon-separated, while PhysicalAddress.ToString gives hex digits with no separators. An
        ' empty string means no address was found.
        Try
            Try
                Dim pNetworkCards As ManagementObjectCollection
                Dim pMAC As String
                ' Queries only IP-enabled adapters. Any WMI failure is swallowed by the empty
                ' Catch and falls through to the second stage.
                Using query = New ManagementObjectSearcher("root\CIMV2", "SELECT * from Win32_NetworkAdapterConfiguration WHERE IPEnabled = 1")
                    pNetworkCards = query.Get()
                    If pNetworkCards IsNot Nothing AndAlso pNetworkCards.Count > 0 Then
                        For Each pNetworkCard As ManagementObject In pNetworkCards
                            pMAC = CType(pNetworkCard.Item("MACAddress"), String)
                            ' Only the first adapter returned is examined. If its address is
                            ' blank, the loop ends and the second stage runs without trying the
                            ' other adapters.
                            If String.IsNullOrWhiteSpace(pMAC) Then Exit For
                            Return pMAC
                        Next
                    End If
                End Using
            Catch
            End Try
            Dim pNetworkInterfaces As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()
            If pNetworkInterfaces IsNot Nothing AndAlso pNetworkInterfaces.Length > 0 Then
                ' Sorting by name keeps the choice the same each time when several interfaces
                ' qualify.
                pNetworkInterfaces = pNetworkInterfaces.OrderBy(Function(n) n.Name).ToArray()
                ' Prefers interfaces named exactly "Ethernet" or "Ethernet 2", ignoring case;
                ' after the sort, "Ethernet" comes first.
                Dim pNetworkInterface_Specific() As NetworkInterface = pNetworkInterfaces.Where(Function(x As NetworkInterface) x.Name.Equals("Ethernet", StringComparison.OrdinalIgnoreCase) OrElse x.Name.Equals("Ethernet 2", StringComparison.OrdinalIgnoreCase)).ToArray()
                If pNetworkInterface_Specific IsNot Nothing AndAlso pNetworkInterface_Specific.Length > 0 Then
                    Dim pPhysical As System.Net.NetworkInformation.PhysicalAddress = pNetworkInterface_Specific(0).GetPhysicalAddress()
                    If pPhysical IsNot Nothing Then Return pPhysical.ToString
                End If
                ' Otherwise uses the first Ethernet or Wi-Fi interface by name, whatever its
                ' operational state.
                Dim pNetworkInterface_Wifi() As NetworkInterface = pNetworkInterfaces.Where(Function(x As NetworkInterface) x.NetworkInterfaceType = NetworkInterfaceType.Ethernet OrElse x.NetworkInterfaceType = NetworkInterfaceType.Wireless80211).ToArray()
                If pNetworkInterface_Wifi IsNot Nothing AndAlso pNetworkInterface_Wifi.Length > 0 Then
                    Dim pPhysical As System.Net.NetworkInformation.PhysicalAddress = pNetworkInterface_Wifi(0).GetPhysicalAddress()
                    If pPhysical IsNot Nothing Then Return pPhysical.ToString
                End If
            End If
            ' Reached when there are no interfaces or none of the preferred kinds.
            Return String.Empty
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo determinar la dirección física de la tarjeta de red.:" & vbNewLine & vbNewLine & "{0}", ex.Message))
        End Try
    End Function
#End Region

#Region "Funciones de la plataforma"

    ''' <summary>
    ''' Shows the help dialog for a control, passing CONFIG.PATH_STRING; the call blocks until the
    ''' dialog closes, and the form is disposed afterwards.
    ''' </summary>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control)
        Dim frm As New Forms.AyudaF1(CONFIG.PATH_STRING, xcontrol)
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Same as the three-argument form, with an empty index.
    ''' </summary>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal xuser As CLS_USUARIO)
        ayudaF1_(xcontrol, xuser, String.Empty)
    End Sub
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal xuser As CLS_USUARIO, ByVal xindex As String)
        Dim frm As New Forms.AyudaF1(CONFIG.PATH_STRING, xcontrol, xindex, xuser)
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Help built from a message text instead of the configured path.
    ''' </summary>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal cmsg As String)
        Dim frm As New Forms.AyudaF1(xcontrol, cmsg)
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' The note dialogs mirror the ayudaF1_ overloads, and each form is disposed after ShowDialog
    ''' returns.
    ''' </summary>
    Public Shared Sub Nota_(ByVal xcontrol As Control)
        Dim frm As New Forms.Nota(xcontrol)
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal xuser As CLS_USUARIO)
        Nota_(xcontrol, xuser, String.Empty)
    End Sub
    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal xuser As CLS_USUARIO, ByVal xindex As String)
        Dim frm As New Forms.Nota(xcontrol, xuser, xindex)
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal cmsg As String)
        Dim frm As New Forms.Nota(xcontrol, cmsg)
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Lookup dialog over dt with up to three columns, each with its caption; Filtro is handed to
    ''' the form as its filter. Returns the form's SelectedRow. It returns Nothing when dt is
    ''' Nothing or empty (after an alert) or after an error message.
    ''' </summary>
    Public Shared Function ayudaF4_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, ByVal Campo1 As String, ByVal Titulo1 As String, Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "") As DataRow
        Dim ret As DataRow = Nothing
        Dim ResultRow As DataRow = Nothing
        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim fdatos As New Forms.ayuda
                    With fdatos
                        .DataSource = dt
                        .Filtro = Filtro
                        .Caption = Titulo
                        .Campo1 = Campo1
                        .Campo2 = Campo2
                        .Campo3 = Campo3
                        .Titulo1 = Titulo1
                        .Titulo2 = Titulo2
                        .Titulo3 = Titulo3
                        .ShowDialog()
                        ResultRow = .SelectedRow
                        .Dispose()
                    End With
                Else
                    MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ret = ResultRow
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Same contract as ayudaF4_, using the AyudaF4 form, which receives everything through its
    ''' constructor. Descripcion becomes the window title and RowSelected becomes the result.
    ''' </summary>
    Public Shared Function ayuda_F4(ByVal Descripcion As String, ByVal TablaAyuda As DataTable, ByVal PalabraFiltro As String, ByVal Columna1 As String, ByVal TituloColumna1 As String, Optional ByVal Columna2 As String = "", Optional ByVal TituloColumna2 As String = "", Optional ByVal Columna3 As String = "", Optional ByVal TituloColumna3 As String = "") As DataRow
        Dim ret As DataRow = Nothing
        Dim ResultRow As DataRow = Nothing
        Try
            If Not TablaAyuda Is Nothing Then
                If TablaAyuda.Rows.Count > 0 Then
                    Dim fdatos As New Forms.AyudaF4(TablaAyuda, PalabraFiltro, Columna1, TituloColumna1, Columna2, TituloColumna2, Columna3, TituloColumna3)
                    fdatos.Text = Descripcion
                    fdatos.ShowDialog()
                    ResultRow = fdatos.RowSelected
                    fdatos.Dispose()
                Else
                    MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ret = ResultRow
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Four-column variant that first copies dt into a table whose columns are all Decimal. The
    ''' form is shown over the copy, so the returned row belongs to the copy, not to dt.
    ''' </summary>
    Public Shared Function ayudaF4x_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, ByVal Campo1 As String, ByVal Titulo1 As String, Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "") As DataRow
        Dim ret As DataRow = Nothing
        Dim ResultRow As DataRow = Nothing
        Dim dtClon As DataTable
        Dim dr As DataRow

        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Clone copies only the schema, so the column types can still be changed here.
                    ' ImportRow then converts each value, and a value that cannot become Decimal
                    ' ends in the Catch, which shows the error and returns Nothing.
                    dtClon = dt.Clone
                    For Each column As DataColumn In dtClon.Columns
                        If Not column.DataType.Equals(Type.GetType("System.Decimal")) Then
                            column.DataType = System.Type.GetType("System.Decimal")
                        End If
                    Next

                    For Each dr In dt.Rows
                        dtClon.ImportRow(dr)
                    Next

                    Dim fdatos As New Forms.ayudaF4x
                    With fdatos
                        .DataSource = dtClon
                        .Filtro = Filtro
                        .Caption = Titulo
                        .Campo1 = Campo1
                        .Campo2 = Campo2
                        .Campo3 = Campo3
                        .Campo4 = Campo4
                        .Titulo1 = Titulo1
                        .Titulo2 = Titulo2
                        .Titulo3 = Titulo3
                        .Titulo4 = Titulo4
                        .ShowDialog()
                        ResultRow = .SelectedRow
                    End With
                Else
                    MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ret = ResultRow
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Same Decimal conversion as ayudaF4x_, with six column and caption pairs; btnFactura is
    ''' passed to the form as a flag.
    ''' </summary>
    Public Shared Function ayudaF4x__CxC(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, ByVal btnFactura As Boolean, ByVal Campo1 As String, ByVal Titulo1 As String, Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "", Optional ByVal Campo5 As String = "", Optional ByVal Titulo5 As String = "", Optional ByVal Campo6 As String = "", Optional ByVal Titulo6 As String = "") As DataRow
        Dim ret As DataRow = Nothing
        Dim ResultRow As DataRow = Nothing
        Dim dtClon As DataTable
        Dim dr As DataRow

        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    dtClon = dt.Clone
                    For Each column As DataColumn In dtClon.Columns
                        If Not column.DataType.Equals(Type.GetType("System.Decimal")) Then
                            column.DataType = System.Type.GetType("System.Decimal")
                        End If
                    Next

                    For Each dr In dt.Rows
                        dtClon.ImportRow(dr)
                    Next

                    Dim fdatos As New Forms.ayudaF4x__CxC
                    With fdatos
                        .DataSource = dtClon
                        .Filtro = Filtro
                        .Caption = Titulo

                        .Campo1 = Campo1
                        .Campo2 = Campo2
                        .Campo3 = Campo3
                        .Campo4 = Campo4
                        .Campo5 = Campo5
                        .Campo6 = Campo6

                        .Titulo1 = Titulo1
                        .Titulo2 = Titulo2
                        .Titulo3 = Titulo3
                        .Titulo4 = Titulo4
                        .Titulo5 = Titulo5
                        .Titulo6 = Titulo6

                        .btnFactura = btnFactura

                        .ShowDialog()
                        ResultRow = .SelectedRow
                    End With
                Else
                    MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ret = ResultRow
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Opens the payments form for an account, a reference, a balance and a cutoff date, passing
    ''' lEsconderVentanaVacia through. It returns True once the dialog closes and False after an
    ''' error is shown.
    ''' </summary>
    Public Shared Function frmPagosAfacturas(CveCtaContable As String, Referencia As String, Saldo As String, FhaCorte As Date, lEsconderVentanaVacia As Boolean) As Boolean
        Try
            With New Forms.frmPagosAfactura
                .CveCtaContable = CveCtaContable
                .Referencia = Referencia
                .Saldo = Saldo
                .FhaCorte = FhaCorte
                .lEsconderVentanaVacia = lEsconderVentanaVacia
                .ShowDialog()
            End With
            Return True
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Multi-select dialog. Display and Value go to the form's Display and Valor properties, and
    ''' the result is the form's Valores cast to an array of arrays, or Nothing after an error.
    ''' Unlike the other lookups, it does not check dt for Nothing or emptiness.
    ''' </summary>
    Public Shared Function ayudaMultiple_(ByVal dt As DataTable, ByVal Display As String, ByVal Value As String) As Array
        Dim ret As Array = Nothing
        Try
            Dim fdatos As New Forms.ayudaMultiple
            fdatos.DataSource = dt
            fdatos.Display = Display
            fdatos.Valor = Value
            fdatos.ShowDialog()
            ret = CType(fdatos.Valores, Array())
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Multi-select variant that returns text. Filtro seeds the form's Seleccion, and the same
    ''' property is read back, trimmed, after the dialog. With no rows no form is created and the
    ''' result is an empty string; TopMost keeps the dialog above other windows.
    ''' </summary>
    Public Shared Function ayudaMultiplex_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, ByVal Campo1 As String, ByVal Titulo1 As String, Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "") As String
        Dim ret As String = String.Empty
        Dim fdatos As Forms.ayudaMultiplex = Nothing
        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    fdatos = New Forms.ayudaMultiplex
                    With fdatos
                        .DataSource = dt
                        .Seleccion = Filtro
                        .Caption = Titulo
                        .Campo1 = Campo1
                        .Campo2 = Campo2
                        .Campo3 = Campo3
                        .Campo4 = Campo4
                        .Titulo1 = Titulo1
                        .Titulo2 = Titulo2
                        .Titulo3 = Titulo3
                        .Titulo4 = Titulo4
                        .TopMost = True
                        .ShowDialog()
                    End With
                Else
                    MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show(MESSAGES.FORM_NO_RESULTS, MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            If fdatos IsNot Nothing Then ret = fdatos.Seleccion.Trim
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Shows the login form for xUsr and returns False when the form reports bSalir and True
    ''' otherwise. After an error it shows a message and returns False. The form is disposed in
    ''' every case.
    ''' </summary>
    Public Shared Function login_(ByVal xUsr As CLS_USUARIO) As Boolean

        Dim usr As CLS_USUARIO = Nothing
        Dim paso As New Forms.Login(xUsr)
        Try
            paso.ShowDialog()
            If paso.bSalir Then
                Return False
            Else
                xUsr = usr
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        Finally
            paso.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Gives Query and ConnString to frmLlenaTabla, shows it modally and returns the table it
    ''' exposes through Tabla; after an error it shows a message and returns Nothing.
    ''' </summary>
    Public Shared Function llenaTabla_(ByVal Query As String, ByVal ConnString As String) As DataTable
        Dim ret As DataTable = Nothing
        Dim Tabla As DataTable = Nothing
        Dim llenartbl As Forms.frmLlenaTabla = Nothing
        Try
            llenartbl = New Forms.frmLlenaTabla(Query, ConnString)
            llenartbl.ShowDialog()
            Tabla = llenartbl.Tabla()
            ret = Tabla
        Catch ex As Exception
            MessageBox.Show(MESSAGES.SYSTEM_ERROR & ex.TargetSite.Name & vbNewLine & ex.Message, CAPTIONS.SYSTEM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function

#End Region

#Region "aqui se establecen las teclas rapidas"

    ''' <summary>
    ''' Shows the shortcut list built from the parallel keys and desc arrays; errors are ignored.
    ''' </summary>
    Public Shared Sub Shortcuts_(keys() As String, desc() As String)
        Dim teclas As Forms.Teclas = Nothing
        Try
            teclas = New Forms.Teclas(keys, desc)
            teclas.ShowDialog()
        Catch ex As Exception
        Finally
            teclas.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Shows the messages window for the user; errors are ignored.
    ''' </summary>
    Public Shared Sub Mensajes_(ByVal USUARIO As CLS_USUARIO)
        Dim msg As Forms.Mensajes = Nothing
        Try
            msg = New Forms.Mensajes(USUARIO)
            msg.ShowDialog()
        Catch ex As Exception
        Finally
            msg.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Counts the user's rows in TR_MENSAJE with ENTREGADO = 0. nUsrId passes through CLng, so only
    ''' text that converts to a number, rounded to a whole one, reaches the query; other text throws
    ''' to the caller.
    ''' </summary>
    Public Shared Function CheckNewMessage_(ByVal nUsrId As String) As Integer
        Dim sSql As String = "SELECT COUNT(0) FROM TR_MENSAJE WHERE USR_MSJ_ID={0} AND ENTREGADO=0"
        Dim mID As String = CLng(nUsrId).ToString()
        Return CType(SqlHelper.ExecuteScalar(String.Format(sSql, mID), CONFIG.PassConnectionString), Integer)
    End Function

    ''' <summary>
    ''' Returns the user's TR_BANDERAS_AGENDA rows whose FECHA_INICIO matches today's date, written
    ''' as yyyyMMdd, and whose APLICADA_EDITADA is 0.
    ''' </summary>
    Public Shared Function CheckNewBanderas_(ByVal nUsrId As String) As DataTable
        Dim sSqlCurTime As String = "CONVERT(DATETIME, '{0}:{1}:{2}', 108)"
        Dim sSql As String = "SELECT FOLIO_INTERNO,USUARIO,TODO_EL_DIA,HORA_INICIO,HORA_FINAL,DETALLES " &
            "FROM TR_BANDERAS_AGENDA " &
            "WHERE USUARIO={0} AND FECHA_INICIO={1} AND APLICADA_EDITADA=0"
        Dim sqlCurTime As String = String.Format(sSqlCurTime,
            Format(Date.Now.TimeOfDay.Hours, "00"), Format(Date.Now.TimeOfDay.Minutes, "00"), Format(Date.Now.TimeOfDay.Seconds, "00"))
        Return SqlHelper.ExecuteDatatable(String.Format(sSql, CLng(nUsrId), Format(Date.Now, "yyyyMMdd"), sqlCurTime), CONFIG.PassConnectionString)
    End Function

    ''' <summary>
    ''' Runs the calculator against sender through Calcula_ and returns 0, or −1 when that call
    ''' fails; the form is disposed in Finally.
    ''' </summary>
    Public Shared Function Calculadora_(sender As Object) As Integer
        Dim calcu As Forms.Calculadora = Nothing
        Try
            Dim calc As New Forms.Calculadora
            calcu = calc
            calcu.Calcula_(sender)
            Return 0
        Catch ex As Exception
            Return (-1)
        Finally
            calcu.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Opens the calculator on its own as a modal dialog; errors are ignored.
    ''' </summary>
    Public Shared Sub Calculadora_()
        Dim cal As Forms.Calculadora = Nothing
        Try
            cal = New Forms.Calculadora
            cal.ShowDialog()
        Catch ex As Exception
        Finally
            cal.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Calendar counterpart of Calculadora_: Fecha_ works with sender; the result is 0 on success
    ''' and −1 on failure.
    ''' </summary>
    Public Shared Function Calendario_(ByVal sender As Object) As Integer
        Dim cale As Forms.Calendario = Nothing
        Try
            Dim cale_ As New Forms.Calendario
            cale = cale_
            cale.Fecha_(sender)
            Return 0
        Catch ex As Exception
            Return (-1)
        Finally
            cale.Dispose()
        End Try
    End Function

    Public Shared Sub Calendario_()
        Dim cale As Forms.Calendario = Nothing
        Try
            cale = New Forms.Calendario
            cale.ShowDialog()
        Catch ex As Exception
        Finally
            cale.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the agenda as a modal dialog; errors are ignored.
    ''' </summary>
    Public Shared Sub Agenda_()
        Dim agenda As Forms.Agenda = Nothing
        Try
            agenda = New Forms.Agenda
            agenda.ShowDialog()
        Catch ex As Exception
        Finally
            agenda.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the password change form for xUsr, which is passed ByRef; errors are ignored.
    ''' </summary>
    Public Shared Function ChPass_(ByRef xUsr As CLS_USUARIO) As Boolean
        Dim aP As New Forms.ChPass(xUsr)
        Try
            aP.ShowDialog()
        Catch ex As Exception
        Finally
            aP.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same, also handing formPermisivos to the form.
    ''' </summary>
    Public Shared Function ChPass_(ByRef xUsr As CLS_USUARIO, ByVal formPermisivos As Object) As Boolean
        Dim aP As New Forms.ChPass(xUsr, formPermisivos)
        Try
            aP.ShowDialog()
        Catch ex As Exception
        Finally
            aP.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Key dispatcher. Alt+S opens the calculator and Alt+C the calendar, both acting on sender;
    ''' Alt+D opens the agenda. Alt+M (messages) and Alt+L (password change) need a user. Alt+P
    ''' opens the question form with the user's initials, name and level. Other keys do nothing, and
    ''' every error is swallowed.
    ''' </summary>
    Public Shared Sub Teclas_(sender As Object, e As KeyEventArgs, Optional USUARIO As CLS_USUARIO = Nothing)
        Try
            If e.KeyCode = Keys.S And e.Alt Then
                Calculadora_(sender)
            ElseIf e.KeyCode = Keys.D And e.Alt Then
                Agenda_()
            ElseIf e.KeyCode = Keys.C And e.Alt Then
                Calendario_(sender)
            ElseIf e.KeyCode = Keys.M And e.Alt Then
                If USUARIO IsNot Nothing Then
                    Mensajes_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.L And e.Alt Then
                If USUARIO IsNot Nothing Then
                    ChPass_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.P And e.Alt Then
                Dim mpreg As New Forms.Preguntar
                With mpreg
                    .userInitials = USUARIO.Iniciales
                    .userName = USUARIO.Nombre
                    .userLevel = USUARIO.Nivel
                    .ShowDialog()
                End With
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same dispatch as Teclas_. It returns 1 only when the messages window was opened for a user,
    ''' so the caller can tell that case apart, and 0 otherwise.
    ''' </summary>
    Public Shared Function Teclas1_(sender As Object, e As KeyEventArgs, Optional USUARIO As CLS_USUARIO = Nothing) As Integer
        Dim resultado As Integer = 0
        Try
            If e.KeyCode = Keys.S And e.Alt Then
                Calculadora_(sender)
            ElseIf e.KeyCode = Keys.D And e.Alt Then
                Agenda_()
            ElseIf e.KeyCode = Keys.C And e.Alt Then
                Calendario_(sender)
            ElseIf e.KeyCode = Keys.M And e.Alt Then
                If USUARIO IsNot Nothing Then
                    Mensajes_(USUARIO)
                    resultado = 1
                End If
            ElseIf e.KeyCode = Keys.L And e.Alt Then
                If USUARIO IsNot Nothing Then
                    ChPass_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.P And e.Alt Then
                Dim mpreg As New Forms.Preguntar
                With mpreg
                    .userInitials = USUARIO.Iniciales
                    .userName = USUARIO.Nombre
                    .userLevel = USUARIO.Nivel
                    .ShowDialog()
                End With
            End If
        Catch
        End Try
        Return resultado
    End Function
#End Region

#Region "utilerias de formularios"
    ''' <summary>
    ''' Exports a DataGrid bound to a DataTable into a new Excel workbook through late-bound COM
    ''' automation. Headers come from the captions of the first table style's columns, and values
    ''' are looked up by each column's MappingName. Row 1 holds the headers and the data starts in
    ''' row 2.
    ''' </summary>
    Public Shared Sub ExportaDataGrid2Excel(ByVal Datos As DataGrid)
        Dim f As Integer
        Dim c As Integer
        Dim i As Integer
        Dim dr As DataRow
        Dim aux As Object
        ' Room for 300 column styles, indexes 0 to 299.
        Dim encabezados(299) As String
        Dim csMapeos(299) As String
        Dim EstiloColumnas As DataGridColumnStyle

        Dim xlApp As Object = Nothing

        Try
            If (Datos.DataSource Is Nothing) Then
                MessageBox.Show("No hay información para exportar.", MESSAGES.CAPTION_ALERT, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            f = 1
            c = 0
            i = 0

            If Not Datos.TableStyles(0) Is Nothing Then

                With Datos.TableStyles(0)

                    For Each EstiloColumnas In .GridColumnStyles
                        encabezados(i) = EstiloColumnas.HeaderText
                        csMapeos(i) = EstiloColumnas.MappingName
                        i = i + 1
                    Next

                End With

            End If

            Try
                ' CreateObject fails when Excel is not registered on the machine; the user is told
                ' and the method returns.
                xlApp = CreateObject("Excel.Application")
            Catch
                MessageBox.Show("Debes de tener instalado el programa de Microsoft Excel", "ATENCION", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End Try

            ' Initialize
            aux = xlApp  ' To replace copying the content of xlApp internally a lot (faster).
            ' The workbook becomes visible before it is filled, so the user watches the cells
            ' appear.
            aux.visible = 1

            aux.workbooks.Add()
            aux.worksheets(1).Activate()

            'ColumnHeader
            MessageBox.Show("Cargando archivo de excel, espere unos segundos por favor.", "ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            ' i is the number of column styles read above; with no styles, no columns are written.
            For c = 0 To i - 1
                aux.Cells(f, c + 1).value = encabezados(c)
            Next

            f = f + 1
            ' DataSource must be a DataTable for this cast. Each cell is written with its own COM
            ' call, and a cell that fails, such as one whose mapping name is not a column, is left
            ' blank.
            For Each dr In CType(Datos.DataSource, DataTable).Rows
                c = 1
                For c = 0 To i - 1
                    Try
                        aux.Cells(f, c + 1).value = dr.Item(csMapeos(c))
                    Catch
                    End Try

                Next
                f = f + 1
            Next
            xlApp.Visible = True
            aux = Nothing
        Catch ex As Exception
            MessageBox.Show("Ocurrió el siguiente error:" & ex.Message)
        Finally
            ' Releases the COM reference in every case; the visible Excel window stays open for
            ' the user.
            If Not xlApp Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
        End Try

    End Sub

#End Region


    ''' <summary>
    ''' Queues an email instead of sending it: inserts a row into SISTEMA.Correos_Preparados with
    ''' status 'A' and the server's current time. Returns the rows inserted, or −1 after showing an
    ''' error.
    ''' </summary>
    Public Shared Function SendMail(subject As String, target As String, body As String) As Integer
        Dim plainText As String
        Dim IConnectionString As String
        Try
            ' The queue's connection string is obtained by decrypting an AES256 string with
            ' CLS_Encryption on every call.
            IConnectionString = CLS_Encryption.AES256_Decrypt("ENCRYPTED_CONNECTION_STRING_PLACEHOLDER")
            plainText = body

            ' Subject, address and body each go through sqlEscape before being placed inside
            ' single quotes.
            Return SqlHelper.ExecuteNonQuery("INSERT INTO SISTEMA.Correos_Preparados (SUBJECT,TO_ADDRESS,BODY,ESTATUS,FECHA_CREACION) VALUES ('" & sqlEscape(subject) & "'," &
                "'" & sqlEscape(target) & "'" &
                ",'" & sqlEscape(plainText) & "','A',GETDATE())", IConnectionString)
        Catch ex As Exception
            MessageBox.Show("Error al enviar el correo: " & ex.Message)
            Return -1
        End Try

    End Function
    ''' <summary>
    ''' Doubles every apostrophe so the text can sit inside a single-quoted SQL literal: "O'Brien"
    ''' becomes "O''Brien". Nothing or empty input returns an empty string.
    ''' </summary>
    Public Shared Function sqlEscape(s As String) As String
        Dim i As Integer = 0
        Dim strReturn As String = String.Empty
        If String.IsNullOrEmpty(s) = False Then
            strReturn = s
            Do
                i = strReturn.IndexOf("'", i)
                If (i >= 0) Then
                    strReturn = strReturn.Insert(i, "'")
                    ' Skips past both apostrophes of the pair just made, so the inserted one is
                    ' not found again; the loop ends when IndexOf returns −1.
                    i += 2
                End If
            Loop While (i >= 0)
        End If
        Return strReturn
    End Function

End Class
