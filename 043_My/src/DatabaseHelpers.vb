Imports System.IO
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.WinForms.ABCP.Classes

''' <summary>
''' Checks of the start (the project's databases answer, the user signs in) and the icon images of
''' the shortcuts.
''' </summary>
Public NotInheritable Class DatabaseHelpers

    Private Sub New()
    End Sub

    ''' <summary>
    ''' True when the System, Pass and Estuder databases of the configuration all answer. False
    ''' sends the start to the project wizard.
    ''' </summary>
    Public Shared Function ValidateConnectionStrings() As Boolean
        Try
            Return [GLOBAL].CONFIG.VerifyConnectionToDatabases()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates the account: the user signs in against the project's Pass database. False when
    ''' the sign-in is cancelled or the user is not known; the start then ends.
    ''' </summary>
    Public Shared Function CheckConfiguration() As Boolean
        If [GLOBAL].gUsuario Is Nothing Then
            [GLOBAL].gUsuario = New CLS_USUARIO()
        End If
        Dim logon As New CLS_User()
        If Not logon.Login([GLOBAL].gUsuario, Nothing) Then
            Return False
        End If
        Return [GLOBAL].gUsuario.Existe
    End Function

    ''' <summary>
    ''' Shows the image of the icon file in the picture box; an empty or missing file clears it.
    ''' </summary>
    Public Shared Sub ApplyWindowIcon(ByVal FileName As String, ByVal Target As PictureBox)
        Target.Image = LoadIconImage(FileName)
    End Sub

    ''' <summary>
    ''' The image of an icon (.ico) or picture file, or Nothing when the file does not exist. The
    ''' file is not kept open.
    ''' </summary>
    Public Shared Function LoadIconImage(ByVal FileName As String) As Image
        If String.IsNullOrWhiteSpace(FileName) OrElse Not File.Exists(FileName) Then
            Return Nothing
        End If
        If String.Equals(Path.GetExtension(FileName), ".ico", StringComparison.OrdinalIgnoreCase) Then
            Using fileIcon As New Icon(FileName)
                Return fileIcon.ToBitmap()
            End Using
        End If
        Using fileImage As Image = Image.FromFile(FileName)
            Return New Bitmap(fileImage)
        End Using
    End Function

End Class
