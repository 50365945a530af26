''' <summary>
''' Dialog that lists options with check boxes under a title; the caller fills the list, and after
''' Aceptar (DialogResult.OK) reads the checked indices.
''' </summary>
Public Class SelectionDialog
    Inherits DevExpress.XtraEditors.XtraForm

    Public WithEvents lblTitle As Label
    Public WithEvents clbOptions As CheckedListBox
    Friend WithEvents btnAccept As Button
    Friend WithEvents btnCancel As Button

    Public Sub New()
        lblTitle = New Label()
        clbOptions = New CheckedListBox()
        btnAccept = New Button()
        btnCancel = New Button()
        SuspendLayout()
        lblTitle.Dock = DockStyle.Top
        lblTitle.Height = 28
        lblTitle.Name = "lblTitle"
        lblTitle.TextAlign = ContentAlignment.MiddleLeft
        clbOptions.CheckOnClick = True
        clbOptions.Location = New Point(8, 32)
        clbOptions.Size = New Size(384, 224)
        clbOptions.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        clbOptions.Name = "clbOptions"
        btnAccept.Text = "Aceptar"
        btnAccept.DialogResult = DialogResult.OK
        btnAccept.Location = New Point(236, 264)
        btnAccept.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnAccept.Name = "btnAccept"
        btnCancel.Text = "Cancelar"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(317, 264)
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Name = "btnCancel"
        AcceptButton = btnAccept
        CancelButton = btnCancel
        ClientSize = New Size(400, 296)
        Controls.Add(clbOptions)
        Controls.Add(lblTitle)
        Controls.Add(btnAccept)
        Controls.Add(btnCancel)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "SelectionDialog"
        StartPosition = FormStartPosition.CenterParent
        ResumeLayout(False)
    End Sub

End Class
