Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBOOK.Forms

    ''' <summary>
    ''' The processes (action buttons) configured for a program section and element: the list of
    ''' them, and running the one chosen.
    ''' </summary>
    Public Class ProcessInfoForm
        Inherits DevExpress.XtraEditors.XtraForm

        Friend WithEvents GeneralInfoLabel As Label
        Friend WithEvents ProcessesGrid As DataGridView
        Friend WithEvents RunButton As DevExpress.XtraEditors.SimpleButton

        Private m_Processes As New List(Of CLS_ButtonInfo)

        ''' <summary>
        ''' Program, section and element whose processes are shown.
        ''' </summary>
        Public Property ProcessInfo As CLS_ButtonInfo

        ''' <summary>
        ''' Whether the program, section and element are shown above the list.
        ''' </summary>
        Public Property ShowGeneralInfoGroup As Boolean = True

        Public Sub New()
            GeneralInfoLabel = New Label()
            ProcessesGrid = New DataGridView()
            RunButton = New DevExpress.XtraEditors.SimpleButton()
            SuspendLayout()
            GeneralInfoLabel.Dock = DockStyle.Top
            GeneralInfoLabel.Name = "GeneralInfoLabel"
            GeneralInfoLabel.Size = New Size(600, 30)
            ProcessesGrid.AllowUserToAddRows = False
            ProcessesGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ProcessesGrid.Dock = DockStyle.Fill
            ProcessesGrid.MultiSelect = False
            ProcessesGrid.Name = "ProcessesGrid"
            ProcessesGrid.ReadOnly = True
            ProcessesGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ProcessesGrid.Columns.Add("Prompt", "Proceso")
            ProcessesGrid.Columns.Add("Description", "Descripción")
            RunButton.Dock = DockStyle.Bottom
            RunButton.Name = "RunButton"
            RunButton.Text = "Ejecutar"
            ClientSize = New Size(600, 360)
            Controls.Add(ProcessesGrid)
            Controls.Add(GeneralInfoLabel)
            Controls.Add(RunButton)
            Name = "ProcessInfoForm"
            Text = "Procesos"
            ResumeLayout(False)
        End Sub

        Private Sub ProcessInfoForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            GeneralInfoLabel.Visible = ShowGeneralInfoGroup
            If ProcessInfo Is Nothing Then Exit Sub
            GeneralInfoLabel.Text = String.Format("{0} / {1} / {2}", ProcessInfo.ProgramName, ProcessInfo.ProgramSectionName, ProcessInfo.IdConfiguracion)
            m_Processes = New CLS_Button().FindBy(ProcessInfo)
            If m_Processes Is Nothing Then m_Processes = New List(Of CLS_ButtonInfo)
            For Each process As CLS_ButtonInfo In m_Processes
                ProcessesGrid.Rows.Add(process.Prompt, process.Description)
            Next
        End Sub

        Private Sub RunButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RunButton.Click
            If ProcessesGrid.CurrentRow Is Nothing Then Exit Sub
            Try
                Call New CLS_Process().ExecuteProcess(m_Processes(ProcessesGrid.CurrentRow.Index), New Hashtable())
            Catch ex As Exception
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

    End Class

End Namespace
