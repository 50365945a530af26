''' <summary>
''' ValidaNET's main window, opened when the program starts without an option code: the programs'
''' MDI ribbon window with the signed-in user and project in its status bar.
''' </summary>
Public Class xVEM100011
    Inherits LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    Private Sub xVEM100011_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Text = LORVAVEX.EVRERA.[GLOBAL].SateliteProductName
        RecognizeUser()
    End Sub

End Class
