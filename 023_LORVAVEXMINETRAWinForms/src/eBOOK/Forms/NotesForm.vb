' Shows and edits the note attached to one document of a given book header table. The constructor
' records the table name and document id. The Load handler then reads any existing note into the
' text box. SaveNote later writes the trimmed text back through CLS_Notes, and creates that object
' first when Load did not.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports DevExpress.Utils.Menu

Namespace eBook.Forms
Public Class NotesForm
    Inherits eBookGeneralRibbonForm
#Region "PRIVATE MEMBERS"
    Private m_objNote As CLS_Notes
    Private m_BookHDRTable As String
    Private m_Num_Doc As Integer
#End Region

#Region "PUBLIC PROPERTIES"
    Public Property BookHDRTable() As String
        Get
            Return m_BookHDRTable
        End Get
        Set(ByVal Value As String)
            m_BookHDRTable = Value
        End Set
    End Property

    Public Property Num_Doc() As Integer
        Get
            Return m_Num_Doc
        End Get
        Set(ByVal Value As Integer)
            m_Num_Doc = Value
        End Set
    End Property
#End Region


#Region "INIT AND CLEAN"
    Public Sub New(ByVal BookTableName As String, ByVal DocumentId As Integer)
        ' Chiamata richiesta da Progettazione Moduli Win Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.m_BookHDRTable = BookTableName
        Me.m_Num_Doc = DocumentId
    End Sub

    ''' <summary>
    ''' Runs only on the first Load while bStart is set, and only if events are enabled.
    ''' bEnableEvents stays cleared while loading and is restored in Finally, so event handlers stay
    ''' quiet in between.
    ''' </summary>
    Private Sub Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not bStart Then Exit Sub
        bStart = False
        If Not bEnableEvents Then Exit Sub
        Try
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            If Me.m_BookHDRTable Is Nothing OrElse Me.m_BookHDRTable.Trim = String.Empty Then
                MessageBox.Show("Nessuna Nota disponibile con la struttura specificata", "INFORMAZIONE", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End If

            ' A zero or negative id loads nothing and leaves m_objNote as Nothing, so SaveNote
            ' will create a fresh object.
            If Me.m_Num_Doc > 0 Then
                Me.m_objNote = New CLS_Notes(Me.m_BookHDRTable, Me.m_Num_Doc)
                Me.txtNote.Text = Me.m_objNote.Note
            End If
        Catch ex As Exception
            ' Failures are only reported here, and the form stays open.
            MessageBox.Show("Errore nella procedura di Inizializzazione: " & ex.TargetSite.Name & "- " & ex.Message, "ERRORE", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub
#End Region

#Region "FUNCTIONS"

    Public Function SaveNote() As Integer
        Try
            ' Rebuilds the object when it is missing or lacks a table name or a positive id, for
            ' example after Load skipped id 0.
            If Me.m_objNote Is Nothing OrElse Me.m_objNote.TableName Is Nothing OrElse Me.m_objNote.TableName = String.Empty OrElse Me.m_objNote.Num_Doc <= 0 Then
                Me.m_objNote = New CLS_Notes
                Me.m_objNote.TableName = Me.m_BookHDRTable
                Me.m_objNote.Num_Doc = Me.m_Num_Doc
            End If
            Me.m_objNote.Note = Me.txtNote.Text.Trim
            Return Me.m_objNote.Save
        Catch ex As Exception
            MessageBox.Show("Errore durante il Salvataggio della Note: " & ex.TargetSite.Name & "- " & ex.Message, "ERRORE", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' -1 tells the caller the save failed; otherwise the value returned by Save is passed
            ' through.
            Return -1
        End Try
    End Function

#End Region


End Class
End Namespace
