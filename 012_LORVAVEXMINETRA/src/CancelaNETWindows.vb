Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

''' <summary>
''' Asks for the reason of the answer to a cancellation request: shows the question
''' (NotificaMensaje), lets the supplier's address to notify (email) be changed and the reason be
''' written; DialogResult.Yes when the user answers.
''' </summary>
Public Class CancellationReasonForm
    Inherits Form

    Private ReadOnly QuestionLabel As New Label With {.Dock = DockStyle.Top, .Height = 48}
    Private ReadOnly EmailTextBox As New TextBox With {.Dock = DockStyle.Top}
    Private ReadOnly ReasonTextBox As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True}
    Private ReadOnly ButtonsPanel As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}

    Public Sub New()
        Text = "Motivo"
        ClientSize = New Size(420, 240)
        StartPosition = FormStartPosition.CenterParent
        Dim YesButton As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.Yes}
        ButtonsPanel.Controls.AddRange({New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}, YesButton})
        Controls.AddRange({ReasonTextBox, EmailTextBox, QuestionLabel, ButtonsPanel})
        AcceptButton = YesButton
    End Sub

    Public Property NotificaMensaje As String
        Get
            Return QuestionLabel.Text
        End Get
        Set(value As String)
            QuestionLabel.Text = value
        End Set
    End Property

    Public Property email As String
        Get
            Return EmailTextBox.Text
        End Get
        Set(value As String)
            EmailTextBox.Text = value
        End Set
    End Property

    Public Function razoncancelacion() As String
        Return ReasonTextBox.Text
    End Function

End Class

' The windows that CancelaNET's options and main window open and whose content stands nowhere in
' the program (their callers only name them): they open empty, with the members their callers set.

Public Class ConfigurationDialog
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Config As CLS_CancelacionConfig_Info

    Public Sub SetConfigObject(ByVal Value As CLS_CancelacionConfig_Info)
        Config = Value
    End Sub
End Class

Public Class SettingsForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class DetailForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class

Public Class CancellationDetailForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private CancelationType As CLS_FacturasCancelacion_Info.eTipoCancelacion

    Public Sub SetCancelationType(ByVal Value As CLS_FacturasCancelacion_Info.eTipoCancelacion)
        CancelationType = Value
    End Sub
End Class

Public Class IndexedForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Index As Integer

    Public Sub SetIndex(ByVal Value As Integer)
        Index = Value
    End Sub
End Class

Public Class SecondaryForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
End Class
