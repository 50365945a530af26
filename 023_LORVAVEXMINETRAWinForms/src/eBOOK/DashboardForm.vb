Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBOOK

    ''' <summary>
    ''' Window of a dashboard: its name, its description and the answers it was opened with. The
    ''' dashboard's own layout (XMLContent) is drawn by a dashboard viewer, which this build does
    ''' not include.
    ''' </summary>
    Public Class DashboardForm
        Inherits DevExpress.XtraEditors.XtraForm

        Friend WithEvents DescriptionLabel As Label
        Friend WithEvents AnswersGrid As DataGridView

        Public Property DashboardInfo As CLS_DashboardInfo
        Public Property Answers As Hashtable

        Public Sub New()
            DescriptionLabel = New Label()
            AnswersGrid = New DataGridView()
            SuspendLayout()
            DescriptionLabel.Dock = DockStyle.Top
            DescriptionLabel.Name = "DescriptionLabel"
            DescriptionLabel.Size = New Size(600, 40)
            AnswersGrid.AllowUserToAddRows = False
            AnswersGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            AnswersGrid.Dock = DockStyle.Fill
            AnswersGrid.Name = "AnswersGrid"
            AnswersGrid.ReadOnly = True
            AnswersGrid.Columns.Add("Variable", "Variable")
            AnswersGrid.Columns.Add("Value", "Valor")
            ClientSize = New Size(600, 400)
            Controls.Add(AnswersGrid)
            Controls.Add(DescriptionLabel)
            Name = "DashboardForm"
            StartPosition = FormStartPosition.CenterParent
            ResumeLayout(False)
        End Sub

        Private Sub DashboardForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            If DashboardInfo IsNot Nothing Then DescriptionLabel.Text = DashboardInfo.Description
            If Answers IsNot Nothing Then
                For Each answer As DictionaryEntry In Answers
                    AnswersGrid.Rows.Add(answer.Key, answer.Value)
                Next
            End If
        End Sub

    End Class

End Namespace
