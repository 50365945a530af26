' Shows a record's XML text in an embedded browser by writing it to a temporary file first. The
' caller must call SetMaestraInfo before the form loads. On load, the text is parsed, saved in the
' temp directory and opened in the browser. The saved path is kept so the file can be deleted when
' the form closes.
Imports System.IO
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Public Class XmlReportForm

#Region "Constructores"

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' If this is Nothing when the form loads, ShowDocument throws and the Load handler shows the
    ''' message.
    ''' </summary>
    Private maestraInfo As Facturak.Entity.CLS_gMaestraInfo
    Public Function GetMaestraInfo() As Facturak.Entity.CLS_gMaestraInfo
        Return Me.maestraInfo
    End Function
    Public Sub SetMaestraInfo(ByVal value As Facturak.Entity.CLS_gMaestraInfo)
        Me.maestraInfo = value
    End Sub
    Private Sub XmlReportForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = MyBase.Name
            Me.ShowDocument()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al mostrar el documento. ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub ShowDocument()
        Try
            ' Crear un nuevo objeto XmlDocument.
            Dim xmlDoc As New XmlDocument()

            ' Cargar el archivo XML en el objeto.
            xmlDoc.LoadXml(Me.maestraInfo.XML.Trim())

            If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If

            ' For example, Serie "A" and Folio 15 give "A - 15.xml", so the same pair overwrites
            ' an earlier file.
            Dim strFileName As String = String.Format("{0} - {1}.xml", Me.GetMaestraInfo().Serie, Me.GetMaestraInfo().Folio)
            strFileName = Path.Combine(gSystemConfig.TempDirectory, strFileName)
            ' Save the document to a file and auto-indent the output.
            xmlDoc.Save(strFileName)

            Me.tempFileName = strFileName
            wbEbookViewer.Navigate(strFileName)
        Catch ex As Exception
            ' Only the message is kept, and Load displays it.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private tempFileName As String

    Private Sub XmlReportForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Errors are ignored here, for example when no file was ever saved and the path is
            ' Nothing.
            File.Delete(Me.tempFileName)
        Catch
        End Try
    End Sub


End Class
