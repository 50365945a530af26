' Extends the item with file attachment data kept in clmprocnasa_opciones_file, tied to its owning
' item through the IDPARENT that the constructor sets. Insert loads the table's columns into an
' empty DataTable through a CLS_DATA adapter, adds one row and lets the adapter write it. Clear
' deletes the parent's live file rows, and GetAllFiles_ lists them.
Imports LORVAVEX.EVRERA.DataAccess
Imports [GLOBAL]
Namespace Classes

Public Class CLS_ITEMS_FILE
    Inherits CLS_ITEMS

    Public Icono() As Byte
    ''' <summary>
    ''' The only constructor takes the owning item's ID, which Insert and Clear then use as
    ''' IDPARENT.
    ''' </summary>
    Sub New(ByVal IDparent As Integer)
        MyBase.Parent = IDparent
    End Sub
    Property Archivo As String
    Property Tipo As Integer
    Property Parametros As String
    Property User As String
    Property FileDate As Date
    Property FileLength As Integer
    Public ActualFile() As Byte

    ''' <summary>
    ''' Declared Overloads, so a call through a CLS_ITEMS reference runs the base Insert instead.
    ''' The ID = 0 query serves to give dt the table's columns for NewRow. The method returns the
    ''' row count that DataAdapter.Update reports.
    ''' </summary>
    Public Overloads Function Insert() As Integer

        Dim dt As New DataTable, row As DataRow

        Try

            With New CLS_DATA(CONFIG.CONN_STRING_SIST)
                .SetDataAdapter_("select * from clmprocnasa_opciones_file where ID = 0")
                .DataAdapter.Fill(dt)

                row = dt.NewRow

                row("IDPARENT") = IDPADRE00.ToString.Trim
                row("TYPEITEM") = Tipo.ToString.Trim
                row("FILEITEM") = Archivo
                ' NAMEITEM keeps only the first 30 characters of the option text, so a
                ' 40-character text is cut to 30.
                row("NAMEITEM") = Mid(OPCITEM00, 1, 30)
                row("LABEITEM") = DESITEM00
                row("PATHITEM") = Parametros
                ' Optional columns that are not supplied are left unset in the new row: Icono or
                ' ActualFile when Nothing, and FileLength when 0.
                If Not Icono Is Nothing Then
                    row("ICONFILE") = Icono
                End If
                row("CREATEDATE") = Now
                row("CREATEUSER") = User
                ' #12:00:00 AM# is the default Date value, so an unset FileDate leaves FILEDATE
                ' unset.
                If FileDate <> #12:00:00 AM# Then
                    row("FILEDATE") = FileDate
                End If
                If FileLength <> 0 Then
                    row("FILELENGTH") = FileLength
                End If
                If Not ActualFile Is Nothing Then
                    row("ACTUALFILE") = ActualFile
                End If

                dt.Rows.Add(row)

                Return .DataAdapter.Update(dt)

            End With

        Catch ex As Exception
            MessageBox.Show("Error al Insertar a la BD - " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Removes every file row of this parent whose DELETEDITEM is 0.
    ''' </summary>
    Public Sub Clear()

        Try

            SqlHelper.ExecuteNonQuery("delete clmprocnasa_opciones_file where IDPARENT=" & IDPADRE00.ToString & " and DELETEDITEM=0", CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            MessageBox.Show("Error al Insertar a la BD - " & ex.Message)
        End Try
    End Sub

    Public Shared Function GetAllFiles_(Id As Integer) As DataTable

        Dim dt As DataTable

        dt = Nothing
        Try
            dt = SqlHelper.ExecuteDatatable("select * from clmprocnasa_opciones_file where IDPARENT=" & Id.ToString & " and DELETEDITEM=0", CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            MessageBox.Show("Error al obtener las Opciones de la BD - " & ex.Message)
        End Try

        Return dt

    End Function

End Class

End Namespace
