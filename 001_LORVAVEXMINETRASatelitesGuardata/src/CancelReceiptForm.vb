' Shows a cancellation receipt held as XML text in the master info object. On load, the form
' parses that text, saves it as an .html file in the configured temp directory, and points the
' embedded browser at that file. SetMaestraInfo must be called before the form loads; otherwise
' the failure surfaces as a message box from the load handler. The saved path is remembered so
' that the file is deleted when the form closes.
Imports System.IO
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Public Class CancelReceiptForm

#Region "Properties"
    ''' <summary>
    ''' Read during Load, so it must already be set when the form is shown.
    ''' </summary>
    Private mgMaestraInfo As CLS_gMaestraInfo
    ''' <summary>
    ''' Stays empty until a file has been saved, so closing before then deletes nothing.
    ''' </summary>
    Private mAcuseFilePath As String = String.Empty
#End Region

#Region "Metodos Publicos"

    Public Function GetMaestraInfo() As CLS_gMaestraInfo
        Return Me.mgMaestraInfo
    End Function

    Public Sub SetMaestraInfo(ByVal aMaestraInfo As CLS_gMaestraInfo)
        Me.mgMaestraInfo = aMaestraInfo
    End Sub

#End Region


    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.FormNameBarStaticItem.Caption = Me.Name
            Me.MostrarAcuseCancelado()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If String.IsNullOrEmpty(Me.mAcuseFilePath) Then
            Return
        End If
        Try
            ' Delete errors are ignored so cleanup never interrupts closing the form.
            File.Delete(Me.mAcuseFilePath)
        Catch
        End Try
    End Sub


#Region "Metodos Privados"

    Private Sub MostrarAcuseCancelado()

        Dim stylesheet As XmlDocument

        Try
            stylesheet = New XmlDocument
            Dim filePath As String = String.Empty
            ' The whole receipt text is trimmed and then parsed; malformed XML throws here, before
            ' any file is written.
            stylesheet.LoadXml(Me.mgMaestraInfo.AcuseCancelado.Trim)

            'Valido si el directorio existe
            If (Not System.IO.Directory.Exists(LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory)) Then
                System.IO.Directory.CreateDirectory(LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory)
            End If

            ' For example, Serie "A" and Folio 123 give "A123.html", so reopening the same receipt
            ' overwrites the earlier file.
            filePath = System.IO.Path.Combine(LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory, String.Format("{0}{1}.html", Me.GetMaestraInfo().Serie, Me.GetMaestraInfo().Folio))
            stylesheet.Save(filePath)
            Me.ReceiptBrowser.Navigate(filePath)

            ' The file is deleted when the form closes, after the browser has loaded it.
            Me.mAcuseFilePath = filePath
        Catch ex As Exception
            ' Only the message is passed on, and Form_Load shows it.
            Throw New Exception(ex.Message)
        End Try

    End Sub
#End Region


End Class
