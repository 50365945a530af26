' Shows the XML stored in gMaestraInfo.XML in an embedded browser, with the same steps as the
' acknowledgement view. It parses the text, saves it to the configured temp directory under Serie
' plus Folio, navigates WebBrowser1 to the file and deletes the file when the form closes.
' gMaestraInfo must be set before the form loads, otherwise the Load handler only shows the error.
Imports DevExpress.XtraBars
Imports System.Windows.Forms

Namespace Forms
Public Class XmlViewForm
    Inherits WinForms.eBookGeneralRibbonForm

#Region " Propiedades privadas "
    Dim m_gMaestraInfo As Facturak.Entity.CLS_gMaestraInfo
    ''' <summary>
    ''' Left Nothing until StartXMLView has saved a file.
    ''' </summary>
    Dim m_FileName As String

#End Region

#Region " Propiedades "
    Public Property gMaestraInfo() As Facturak.Entity.CLS_gMaestraInfo
        Get
            Return Me.m_gMaestraInfo
        End Get
        Set(ByVal value As Facturak.Entity.CLS_gMaestraInfo)
            Me.m_gMaestraInfo = value
        End Set
    End Property
#End Region

#Region " Funciones / Procedimientos Privados "
    Private Sub XmlViewForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Name

            StartXMLView()

        Catch ex As Exception
            MessageBox.Show(ex.Message,
                            "Información",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub StartXMLView()
        Try
            Dim DocumentXML As New Xml.XmlDocument
            Dim FileName As String = String.Empty

            ' Parsing first means malformed XML raises before any file is created.
            DocumentXML.LoadXml(Me.m_gMaestraInfo.XML.Trim)

            If Not IO.Directory.Exists(Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory) Then
                IO.Directory.CreateDirectory(Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory)
            End If

            ' Serie "A" and Folio 15 give A15.xml; reopening the same document overwrites it.
            FileName = String.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio)
            FileName = IO.Path.Combine(Core.BusinessLayer.MOD_General.gSystemConfig.TempDirectory, FileName)

            DocumentXML.Save(FileName)

            ' Set before Navigate, so the file is still deleted on close if navigation fails.
            m_FileName = FileName
            WebBrowser1.Navigate(FileName)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub XmlViewForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' With no saved file the path is Nothing and Delete throws; that and any other error
            ' are swallowed.
            IO.File.Delete(m_FileName)
        Catch ex As Exception
            'Error silencioso
        End Try
    End Sub

#End Region

End Class
End Namespace
