Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.Forms

    ''' <summary>
    ''' The questions window of the eBook reports (xEBR230013): asks the questions of a report or dashboard. Each
    ''' answer starts with the one given, or the question's default; the mandatory ones must be answered.
    ''' </summary>
    Public Class xEBR230013
        Inherits DevExpress.XtraEditors.XtraForm

        Friend WithEvents QuestionsGrid As DataGridView
        Friend WithEvents AcceptButtonControl As DevExpress.XtraEditors.SimpleButton
        Friend WithEvents CancelButtonControl As DevExpress.XtraEditors.SimpleButton

        Private m_Questions As New List(Of CLS_ReportQuestionInfo)

        Public Sub New()
            QuestionsGrid = New DataGridView()
            AcceptButtonControl = New DevExpress.XtraEditors.SimpleButton()
            CancelButtonControl = New DevExpress.XtraEditors.SimpleButton()
            SuspendLayout()
            QuestionsGrid.AllowUserToAddRows = False
            QuestionsGrid.AllowUserToDeleteRows = False
            QuestionsGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            QuestionsGrid.Location = New Point(12, 12)
            QuestionsGrid.Name = "QuestionsGrid"
            QuestionsGrid.Size = New Size(460, 200)
            QuestionsGrid.Columns.Add("Question", "Pregunta")
            QuestionsGrid.Columns.Add("Answer", "Respuesta")
            QuestionsGrid.Columns(0).ReadOnly = True
            AcceptButtonControl.Location = New Point(262, 222)
            AcceptButtonControl.Name = "AcceptButtonControl"
            AcceptButtonControl.Size = New Size(100, 26)
            AcceptButtonControl.Text = "Aceptar"
            CancelButtonControl.DialogResult = DialogResult.Cancel
            CancelButtonControl.Location = New Point(372, 222)
            CancelButtonControl.Name = "CancelButtonControl"
            CancelButtonControl.Size = New Size(100, 26)
            CancelButtonControl.Text = "Cancelar"
            CancelButton = CancelButtonControl
            ClientSize = New Size(484, 260)
            Controls.AddRange(New Control() {QuestionsGrid, AcceptButtonControl, CancelButtonControl})
            FormBorderStyle = FormBorderStyle.FixedDialog
            Name = "xEBR230013"
            StartPosition = FormStartPosition.CenterParent
            Text = "Parámetros"
            ResumeLayout(False)
        End Sub

        Public Sub New(ByVal Questions As List(Of CLS_ReportQuestionInfo), ByVal Answers As ArrayList)
            Me.New()
            ShowQuestions(Questions, Answers)
        End Sub

        ''' <summary>
        ''' The questions asked, each starting with its default.
        ''' </summary>
        Public Property ReportQuestions As List(Of CLS_ReportQuestionInfo)
            Get
                Return m_Questions
            End Get
            Set(ByVal value As List(Of CLS_ReportQuestionInfo))
                ShowQuestions(value, Nothing)
            End Set
        End Property

        Private Sub ShowQuestions(ByVal Questions As List(Of CLS_ReportQuestionInfo), ByVal Answers As ArrayList)
            m_Questions = If(Questions, New List(Of CLS_ReportQuestionInfo))
            QuestionsGrid.Rows.Clear()
            For index As Integer = 0 To m_Questions.Count - 1
                Dim question As CLS_ReportQuestionInfo = m_Questions(index)
                Dim answer As Object = If(Answers IsNot Nothing AndAlso index < Answers.Count, Answers(index), question.DefaultValue)
                QuestionsGrid.Rows.Add(If(String.IsNullOrEmpty(question.FilterPrompt), question.FilterName, question.FilterPrompt), answer)
                QuestionsGrid.Rows(index).Cells(1).ReadOnly = question.SoloLectura
            Next
        End Sub

        ''' <summary>
        ''' The answers, keyed by the question's variable.
        ''' </summary>
        Public Function GetAnswers() As Hashtable
            Return Answers
        End Function

        Public ReadOnly Property Answers As Hashtable
            Get
                Dim result As New Hashtable
                For index As Integer = 0 To m_Questions.Count - 1
                    result(m_Questions(index).FilterName) = QuestionsGrid.Rows(index).Cells(1).Value
                Next
                Return result
            End Get
        End Property

        Private Sub AcceptButtonControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AcceptButtonControl.Click
            QuestionsGrid.EndEdit()
            For index As Integer = 0 To m_Questions.Count - 1
                Dim value As Object = QuestionsGrid.Rows(index).Cells(1).Value
                If m_Questions(index).Obligatorio AndAlso (value Is Nothing OrElse String.IsNullOrWhiteSpace(value.ToString())) Then
                    MessageBox.Show(String.Format("Conteste: {0}", QuestionsGrid.Rows(index).Cells(0).Value), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    QuestionsGrid.CurrentCell = QuestionsGrid.Rows(index).Cells(1)
                    Exit Sub
                End If
            Next
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
