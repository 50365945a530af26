''' <summary>
''' Wait window that the programs show through SplashScreenManager while a task runs; the task
''' sets its caption and description.
''' </summary>
Public Class WaitForm1
    Inherits DevExpress.XtraWaitForm.WaitForm

    Friend WithEvents ProgressPanel1 As DevExpress.XtraWaitForm.ProgressPanel

    Public Sub New()
        ProgressPanel1 = New DevExpress.XtraWaitForm.ProgressPanel()
        SuspendLayout()
        ProgressPanel1.Caption = "Por favor espere"
        ProgressPanel1.Description = "Procesando..."
        ProgressPanel1.Dock = DockStyle.Fill
        ProgressPanel1.Name = "ProgressPanel1"
        ClientSize = New Size(246, 73)
        Controls.Add(ProgressPanel1)
        Name = "WaitForm1"
        StartPosition = FormStartPosition.Manual
        ResumeLayout(False)
    End Sub

    Public Overrides Sub SetCaption(ByVal caption As String)
        MyBase.SetCaption(caption)
        ProgressPanel1.Caption = caption
    End Sub

    Public Overrides Sub SetDescription(ByVal description As String)
        MyBase.SetDescription(description)
        ProgressPanel1.Description = description
    End Sub

End Class
