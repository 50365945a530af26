' Loads, inserts and updates the scheduler's user configuration, which is kept as a row in the
' data book named by BookName. GetEntityObject finds the physical table through CLS_MAESTRA,
' selects its rows and maps only the first one into a CLS_ScheduleUserConfigurationInfo. Insert
' and Update flatten the same entity into a list of CLS_FieldValues and pass it to
' Functions.InsertinBook or Functions.UpdateinBook. Reads and writes must agree on column names
' and encodings: each color is written as the text of its ToArgb integer and read back with CInt
' and Color.FromArgb. On failure, the read shows a message box and returns Nothing, Insert logs to
' the console and rethrows, and Update has no handler.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBook.DataLayer.InternalBooks
''' <summary>
''' Clase DAL que contiene los metodos de acceso a datos para la entidad de usuario de un planificador
''' ojo que aca esta con libro programador, pero es la configuracion de usuario
''' </summary>
''' <remarks>
''' </remarks>
Public Class CLS_ScheduleUserBookConfigurationDAL
#Region "Atributos"

    ''' <summary>
    ''' El nombre de libro de datos que almacena la configuracion de usuario del programador
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BookName As String = "iScheduleUserConfig"

#End Region

#Region "metodos de obtencion de entidades"

    ''' <summary>
    ''' Retorna la configuracion de usuario del programador existente en la base de datos
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetEntityObject() As CLS_ScheduleUserConfigurationInfo
        ' Stays Nothing unless a row is found and fully mapped, so callers get Nothing both when
        ' no configuration exists and when reading it failed.
        Dim ScheduleConfigInfo As CLS_ScheduleUserConfigurationInfo = Nothing
        Try
            Dim ScheduleConfigTable As DataTable
            Dim ScheduleConfigTableName As String
            Dim ScheduleConfigRow As DataRow
            ' This literal must stay equal to BookName, which Insert and Update use; otherwise
            ' reads and writes would go to different books.
            ScheduleConfigTableName = (New CLS_MAESTRA).GetHeaderTableName("iScheduleUserConfig")
            ' The query has no filter, so every row comes back, but only the first is used below.
            ScheduleConfigTable = SqlHelper.ExecuteDatatable("Select *from " & ScheduleConfigTableName & " ", CONFIG.CONN_STRING_BOOK)

            ' A Nothing table or an empty one skips the mapping and leaves the result as Nothing.
            If ScheduleConfigTable IsNot Nothing Then
                If ScheduleConfigTable.Rows.Count > 0 Then
                    ScheduleConfigRow = ScheduleConfigTable.Rows(0)
                    Dim NewConfigInfo As New CLS_ScheduleUserConfigurationInfo
                    With NewConfigInfo
                        ' These two hours have no DBNull check, but DBNull.ToString gives an empty
                        ' string, so a null column becomes "" rather than an error.
                        .InitialHour = ScheduleConfigRow.Item("InitialHour").ToString.Trim
                        .FinalHour = ScheduleConfigRow.Item("FinalHour").ToString.Trim
                        ' Each guarded field keeps the default of
                        ' CLS_ScheduleUserConfigurationInfo when its column is DBNull.
                        If Not IsDBNull(ScheduleConfigRow.Item("Interval")) Then .Interval = CInt(ScheduleConfigRow.Item("Interval"))
                        If Not IsDBNull(ScheduleConfigRow.Item("AnticipationDays")) Then .AnticipationDays = CInt(ScheduleConfigRow.Item("AnticipationDays"))
                        If Not IsDBNull(ScheduleConfigRow.Item("ViewExpiredActivities")) Then .ViewExpiredActivities = CBool(ScheduleConfigRow.Item("ViewExpiredActivities"))
                        ' Colors are stored as signed ARGB integers in text. For example, opaque
                        ' red has ToArgb -65536 and is saved as "-65536". Here it is trimmed,
                        ' parsed by CInt and rebuilt with alpha 255. Text that is not numeric
                        ' makes CInt throw, and the Catch below then discards the whole
                        ' configuration.
                        If Not IsDBNull(ScheduleConfigRow.Item("BackgroundCancelledColor")) Then .BackgroundCancelledColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("BackgroundCancelledColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("BackgroundColor")) Then .BackgroundColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("BackgroundColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("BackgroundFinishedColor")) Then .BackgroundFinishedColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("BackgroundFinishedColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("BackgroundInProcessColor")) Then .BackgroundInProcessColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("BackgroundInProcessColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("DurationCancelledColor")) Then .DurationCancelledColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("DurationCancelledColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("DurationColor")) Then .DurationColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("DurationColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("DurationFinishedColor")) Then .DurationFinishedColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("DurationFinishedColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("DurationInProcessColor")) Then .DurationInProcessColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("DurationInProcessColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("TextCancelledColor")) Then .TextCancelledColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("TextCancelledColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("TextColor")) Then .TextColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("TextColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("TextFinishedColor")) Then .TextFinishedColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("TextFinishedColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("TextInProcessColor")) Then .TextInProcessColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("TextInProcessColor").ToString.Trim))
                        ' The Finalizado colors are a separate set from the Finished colors. Both
                        ' sets are read and written under their own column names.
                        If Not IsDBNull(ScheduleConfigRow.Item("BackgroundFinalizadoColor")) Then .BackgroundFinalizadoColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("BackgroundFinalizadoColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("DurationFinalizadoColor")) Then .DurationFinalizadoColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("DurationFinalizadoColor").ToString.Trim))
                        If Not IsDBNull(ScheduleConfigRow.Item("TextFinalizadoColor")) Then .TextFinalizadoColor = Drawing.Color.FromArgb(CInt(ScheduleConfigRow.Item("TextFinalizadoColor").ToString.Trim))
                        ' GroupType and ActiveViewType are the two fields written with FieldType
                        ' Numero by Insert and Update.
                        If Not IsDBNull(ScheduleConfigRow.Item("GroupType")) Then .GroupType = CInt(ScheduleConfigRow.Item("GroupType"))
                        If Not IsDBNull(ScheduleConfigRow.Item("ActiveViewType")) Then .ActiveViewType = CInt(ScheduleConfigRow.Item("ActiveViewType"))

                    End With
                    ' Assigned only after every field has mapped, so an exception partway through
                    ' never returns a half-filled object.
                    ScheduleConfigInfo = NewConfigInfo
                End If
            End If
        Catch ex As Exception
            ' Catches any exception, including connection and conversion errors, and shows it to
            ' the user instead of passing it on. Execution then continues to the Return with
            ' Nothing.
            MessageBox.Show("hubo un error en la consulta" & ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' Returns Nothing when there is no table, no rows, or an error; otherwise returns the
        ' object built from the first row.
        Return ScheduleConfigInfo
    End Function

    ''' <summary>
    ''' Inserta la configuracion de usuario del programador en el libro de configuracion
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Insert(ByVal ScheduleConfigInfo As CLS_ScheduleUserConfigurationInfo) As Integer
        ' If ScheduleConfigInfo is Nothing, the first member access throws inside this Try, so it
        ' is logged and rethrown like any other failure.
        Try
            ' Holds one entry per column: the column name, the value as a string and a FieldType
            ' tag that tells the book functions how to treat the value.
            Dim camps As New List(Of CLS_FieldValues)
            With ScheduleConfigInfo
                camps.Add(New CLS_FieldValues("InitialHour", .InitialHour, ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("FinalHour", .FinalHour, ModEnums.FieldType.Texto))
                ' Interval, AnticipationDays and ViewExpiredActivities are sent as text even
                ' though they are read back with CInt and CBool. CStr(True) gives "True", which
                ' CBool accepts, so the round trip holds.
                camps.Add(New CLS_FieldValues("Interval", CStr(.Interval), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("AnticipationDays", CStr(.AnticipationDays), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("ViewExpiredActivities", CStr(.ViewExpiredActivities), ModEnums.FieldType.Texto))
                ' The colors are listed in a different order than in GetEntityObject. Columns are
                ' matched by name, so order does not matter, but every name must match a column
                ' read there.
                camps.Add(New CLS_FieldValues("DurationColor", CStr(.DurationColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("TextColor", CStr(.TextColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("BackgroundColor", CStr(.BackgroundColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("DurationInProcessColor", CStr(.DurationInProcessColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("TextInProcessColor", CStr(.TextInProcessColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("BackgroundInProcessColor", CStr(.BackgroundInProcessColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("DurationFinishedColor", CStr(.DurationFinishedColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("TextFinishedColor", CStr(.TextFinishedColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("BackgroundFinishedColor", CStr(.BackgroundFinishedColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("DurationCancelledColor", CStr(.DurationCancelledColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("TextCancelledColor", CStr(.TextCancelledColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("BackgroundCancelledColor", CStr(.BackgroundCancelledColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("DurationFinalizadoColor", CStr(.DurationFinalizadoColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("TextFinalizadoColor", CStr(.TextFinalizadoColor.ToArgb), ModEnums.FieldType.Texto))
                camps.Add(New CLS_FieldValues("BackgroundFinalizadoColor", CStr(.BackgroundFinalizadoColor.ToArgb), ModEnums.FieldType.Texto))
                ' Unlike the fields above, GroupType and ActiveViewType are tagged Numero, so
                ' their text is the plain CStr of the integer.
                camps.Add(New CLS_FieldValues("GroupType", CStr(.GroupType), ModEnums.FieldType.Numero))
                camps.Add(New CLS_FieldValues("ActiveViewType", CStr(.ActiveViewType), ModEnums.FieldType.Numero))
            End With
            ' The integer returned by InsertinBook is passed straight to the caller. The Nothing
            ' argument is the same as the one in Update.
            Return Functions.InsertinBook(CLS_ScheduleUserBookConfigurationDAL.BookName, camps, Nothing, CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            ' Logs to the console only; no message box is shown, unlike the read path.
            Console.WriteLine(String.Format("error en la insercion: {0}", ex.Message))
            ' Rethrows, so the caller must handle insert failures itself.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' actualiza la configuracion de usuario del programador en el libro de configuracion
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Update(ByVal ScheduleConfigInfo As CLS_ScheduleUserConfigurationInfo) As Integer
        ' Update has no Try block, so a Nothing argument or any failure in UpdateinBook reaches
        ' the caller directly.
        Dim camps As New List(Of CLS_FieldValues)
        With ScheduleConfigInfo
            ' The field list must stay identical to Insert's, in names, conversions and FieldType
            ' tags, or an updated row would no longer read back the same way in GetEntityObject.
            camps.Add(New CLS_FieldValues("InitialHour", ScheduleConfigInfo.InitialHour, ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("FinalHour", ScheduleConfigInfo.FinalHour, ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("Interval", CStr(ScheduleConfigInfo.Interval), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("AnticipationDays", CStr(ScheduleConfigInfo.AnticipationDays), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("ViewExpiredActivities", CStr(ScheduleConfigInfo.ViewExpiredActivities), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("DurationColor", CStr(ScheduleConfigInfo.DurationColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("TextColor", CStr(ScheduleConfigInfo.TextColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("BackgroundColor", CStr(ScheduleConfigInfo.BackgroundColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("DurationInProcessColor", CStr(ScheduleConfigInfo.DurationInProcessColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("TextInProcessColor", CStr(ScheduleConfigInfo.TextInProcessColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("BackgroundInProcessColor", CStr(ScheduleConfigInfo.BackgroundInProcessColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("DurationFinishedColor", CStr(ScheduleConfigInfo.DurationFinishedColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("TextFinishedColor", CStr(ScheduleConfigInfo.TextFinishedColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("BackgroundFinishedColor", CStr(ScheduleConfigInfo.BackgroundFinishedColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("DurationCancelledColor", CStr(ScheduleConfigInfo.DurationCancelledColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("TextCancelledColor", CStr(ScheduleConfigInfo.TextCancelledColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("BackgroundCancelledColor", CStr(ScheduleConfigInfo.BackgroundCancelledColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("DurationFinalizadoColor", CStr(ScheduleConfigInfo.DurationFinalizadoColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("TextFinalizadoColor", CStr(ScheduleConfigInfo.TextFinalizadoColor.ToArgb), ModEnums.FieldType.Texto))
            camps.Add(New CLS_FieldValues("BackgroundFinalizadoColor", CStr(ScheduleConfigInfo.BackgroundFinalizadoColor.ToArgb), ModEnums.FieldType.Texto))
            ' Inside the With, these two use the shorthand member access while the lines above
            ' name ScheduleConfigInfo explicitly; both read the same object.
            camps.Add(New CLS_FieldValues("GroupType", CStr(.GroupType), ModEnums.FieldType.Numero))
            camps.Add(New CLS_FieldValues("ActiveViewType", CStr(.ActiveViewType), ModEnums.FieldType.Numero))

        End With
        ' Passes the fixed value 1L along with the book name and the field list, and returns
        ' UpdateinBook's integer result unchanged.
        Return Functions.UpdateinBook(CLS_ScheduleUserBookConfigurationDAL.BookName, camps, Nothing, 1L, CONFIG.CONN_STRING_BOOK)
    End Function

#End Region

End Class
End Namespace
