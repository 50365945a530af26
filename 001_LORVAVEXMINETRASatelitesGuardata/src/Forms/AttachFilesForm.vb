' Lets the user attach a file on disk to a record under a name and description, then save both the
' file and its attachment record. On load, the fields are filled from FilesAttachedInfo when it
' carries an id above zero; otherwise a blank record is created. Saving first stores the file
' bytes and gets back a file id, writes that id onto the attachment record, and saves the record.
' Only when that save returns a positive result is the previously stored file deleted and the form
' closed. The bStart and bEnableEvents flags stop handlers from re-entering while one is running.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.XtraEditors.Controls

Namespace Forms
Public Class AttachFilesForm

    ''' <summary>
    ''' The attachment record being edited. LoadData replaces it with a new instance when it is
    ''' Nothing or its Id is zero or less.
    ''' </summary>
    Private m_FilesAttachedinfo As CLS_FilesAttechedInfo
    ''' <summary>
    ''' Id of the owning record. It is always written to the file's IdSec, and copied to the
    ''' attachment record only when above zero.
    ''' </summary>
    Private m_gMaestraId As Integer

    Public Property FilesAttachedInfo As CLS_FilesAttechedInfo
        Get
            Return m_FilesAttachedinfo
        End Get
        Set(Value As CLS_FilesAttechedInfo)
            m_FilesAttachedinfo = Value
        End Set
    End Property

    Public Property gMaestraId As Integer
        Get
            Return m_gMaestraId
        End Get
        Set(value As Integer)
            m_gMaestraId = value
        End Set
    End Property

    Private Sub AttachFilesForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' While bStart is False the load body does not run again. The Finally block sets both
        ' flags back even after an exception.
        If Not bStart Then Exit Sub
        bStart = False
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                LoadData()
                FormNameBarStaticItem.Caption = Me.Name
                SetProgramMessage("Obteniendo información...")
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bStart = True
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub FileButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles FileButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Dim psFileName As String

                ' An empty result leaves the previously shown path in place.
                psFileName = CLS_FileAccess.PerformOpenFileDialog("Adjuntar Archivo", Nothing, Nothing)

                If Not String.IsNullOrEmpty(psFileName) Then
                    FileButtonEdit.Text = psFileName
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Dim loBook As New CLS_Book
            Dim loFiles_Att As New CLS_FilesAttachedBAL
            Dim loFiles As New CLS_FileAttach
            Dim loFilesI As New CLS_FileAttachInfo
            Try
                ' FormsIsValid either returns True or throws, so an invalid form reaches the Catch
                ' and shows the message instead of saving.
                If FormsIsValid() Then
                    m_FilesAttachedinfo.Nombre = NameTextEdit.Text
                    m_FilesAttachedinfo.Descripcion = DescriptionTextEdit.Text
                    ' Only an id above zero counts as a stored file. The earlier file is deleted
                    ' only after the new one is saved.
                    Dim oldFileId As Integer = m_FilesAttachedinfo.FileUploadedId

                    loFilesI = New CLS_FileAttachInfo
                    With loFilesI
                        .AttachDate = Now().Date
                        .IdSec = m_gMaestraId
                        .ProgramSec = "GuardataFilesAttached"
                        .FileName = FileButtonEdit.Text
                        ' The whole file is read into memory. A path that no longer exists throws
                        ' here, before anything is stored.
                        .FileData = IO.File.ReadAllBytes(FileButtonEdit.Text)
                        ' For example, a path ending in "report.pdf" gives "pdf", and a file with
                        ' no extension gives an empty string.
                        .ContentType = IO.Path.GetExtension(FileButtonEdit.Text).TrimStart("."c)
                    End With

                    m_FilesAttachedinfo.Ruta_Archivo = FileButtonEdit.Text

                    ' The new file is stored before the attachment record. If the record save then
                    ' returns zero or less, the record object already holds the new id and the old
                    ' file is kept.
                    m_FilesAttachedinfo.FileUploadedId = loFiles.Save(loFilesI)
                    If m_gMaestraId > 0 Then
                        m_FilesAttachedinfo.gMaestraId = m_gMaestraId
                    End If

                    Dim Result As Integer = loFiles_Att.Save(m_FilesAttachedinfo)

                    ' A result of zero or less shows no message and leaves the form open for
                    ' another attempt.
                    If Result > 0 Then
                        If oldFileId > 0 Then
                            loFiles.Delete(oldFileId)
                        End If
                        MessageBox.Show("Informacion Guardada.")
                        Me.Close()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub LoadData()
        Try
            ' Only an existing record with a positive Id is shown. Setting the fields here comes
            ' before the form name and status message are set.
            If m_FilesAttachedinfo IsNot Nothing AndAlso m_FilesAttachedinfo.Id > 0 Then
                LoadDbInformaion()
            Else
                m_FilesAttachedinfo = New CLS_FilesAttechedInfo
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub LoadDbInformaion()
        Try
            With m_FilesAttachedinfo
                NameTextEdit.Text = .Nombre
                DescriptionTextEdit.Text = .Descripcion
                FileButtonEdit.Text = .Ruta_Archivo
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Name and file path are required and each throws with focus on its field. An empty
    ''' description only moves focus and does not block saving.
    ''' </summary>
    Private Function FormsIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(NameTextEdit.Text) Then
                NameTextEdit.Focus()
                Throw New Exception("Debe establecer un nombr.")
            End If

            If String.IsNullOrEmpty(DescriptionTextEdit.Text) Then
                DescriptionTextEdit.Focus()
            End If

            If String.IsNullOrEmpty(FileButtonEdit.Text) Then
                FileButtonEdit.Focus()
                Throw New Exception("Debe seleccionar un archivo.")

            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
End Namespace
