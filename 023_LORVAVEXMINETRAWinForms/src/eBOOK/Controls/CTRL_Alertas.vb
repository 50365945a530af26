Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.Controls
    ''' <summary>
    ''' Alerts panel of the main window: lists the active alerts (title, value and instructions).
    ''' The main window shows it when the alerts notice of the status bar is clicked; its close
    ''' button hides it again and tells the window through ActionComplited.
    ''' </summary>
    Public Class CTRL_Alertas
        Inherits UserControl

        ''' <summary>
        ''' Raised when the user is done with the alerts (the panel was closed).
        ''' </summary>
        Public Event ActionComplited As EventHandler

        ''' <summary>
        ''' Whether the main window shows the panel; set by the window.
        ''' </summary>
        Public controlIsVisible As Boolean

        Private _alertas As List(Of CLS_AlertasConfigInfo)
        Private WithEvents AlertsListBox As ListBox
        Private WithEvents CloseButton As Button
        Private InstructionsLabel As Label

        Public Sub New()
            AlertsListBox = New ListBox() With {.Dock = DockStyle.Fill, .IntegralHeight = False}
            InstructionsLabel = New Label() With {.Dock = DockStyle.Bottom, .Height = 40, .AutoEllipsis = True}
            CloseButton = New Button() With {.Dock = DockStyle.Top, .Height = 22, .Text = "Cerrar alertas"}
            Controls.Add(AlertsListBox)
            Controls.Add(InstructionsLabel)
            Controls.Add(CloseButton)
        End Sub

        ''' <summary>
        ''' The alerts the panel lists.
        ''' </summary>
        Public Property Alertas As List(Of CLS_AlertasConfigInfo)
            Get
                Return _alertas
            End Get
            Set(value As List(Of CLS_AlertasConfigInfo))
                _alertas = value
                AlertsListBox.Items.Clear()
                InstructionsLabel.Text = String.Empty
                If value Is Nothing Then Exit Property
                For Each alerta As CLS_AlertasConfigInfo In value
                    AlertsListBox.Items.Add(String.Format("{0}: {1}", alerta.Titulo, alerta.Valor))
                Next
            End Set
        End Property

        ''' <summary>
        ''' Reads the active alerts again; the panel stays shown only while the window shows it and
        ''' there are alerts.
        ''' </summary>
        Public Sub GetActiveAlerts()
            Alertas = New CLS_AlertasConfigBAL().VerifyNewAlerts()
            Visible = controlIsVisible AndAlso _alertas IsNot Nothing AndAlso _alertas.Count > 0
        End Sub

        Private Sub AlertsListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AlertsListBox.SelectedIndexChanged
            Dim index As Integer = AlertsListBox.SelectedIndex
            If _alertas Is Nothing OrElse index < 0 OrElse index >= _alertas.Count Then Exit Sub
            InstructionsLabel.Text = _alertas(index).Instrucciones
        End Sub

        Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
            controlIsVisible = False
            Visible = False
            RaiseEvent ActionComplited(Me, EventArgs.Empty)
        End Sub

    End Class
End Namespace
