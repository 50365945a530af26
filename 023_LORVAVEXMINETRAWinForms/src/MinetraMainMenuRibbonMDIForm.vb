Imports System.IO
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common

''' <summary>
''' Base of the programs' main windows: an MDI ribbon window whose menu options open their forms
''' as its children. The status bar shows the form, version, user, project, message, alerts and
''' clock; the products bar on the right opens the product manager.
''' </summary>
Public Class MinetraMainMenuRibbonMDIForm

    ''' <summary>
    ''' Cleared by a handler while it runs, so that events raised meanwhile are ignored.
    ''' </summary>
    Public bEnableEvents As Boolean = True

    ''' <summary>
    ''' Raised when the user clicks the alerts notice in the status bar.
    ''' </summary>
    Public Event ActivateControl()

    ''' <summary>
    ''' The program's alerts panel, brought to the front when the alerts notice is clicked.
    ''' </summary>
    Public Property AlertControl As Control

    Public Sub New()
        InitializeBaseComponent()
    End Sub

    Private Sub MinetraMainMenuRibbonMDIForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ActualTimeBarStaticItem.Caption = Date.Now.ToShortTimeString()
        ClockTimer.Start()
    End Sub

    Private Sub ClockTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ClockTimer.Tick
        ActualTimeBarStaticItem.Caption = Date.Now.ToShortTimeString()
    End Sub

    ''' <summary>
    ''' Shows the message in the status bar and repaints it at once.
    ''' </summary>
    Public Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        RibbonStatusBar.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the signed-in user, the project and the program version in the status bar.
    ''' </summary>
    Public Sub RecognizeUser()
        Dim usuario = LORVAVEX.EVRERA.[GLOBAL].gUsuario
        blblUsuario.Caption = If(usuario Is Nothing, String.Empty, usuario.Nombre)
        Dim config = LORVAVEX.EVRERA.[GLOBAL].CONFIG
        blblProyecto.Caption = If(config Is Nothing, String.Empty, config.ProjectName)
        blblVersion.Caption = Application.ProductVersion
    End Sub

    ''' <summary>
    ''' Shows the background image of the client configuration in the centre of the MDI area, or
    ''' none when the configuration has none.
    ''' </summary>
    Public Sub GetCenterPanelImage()
        Dim client As MdiClient = Controls.OfType(Of MdiClient)().FirstOrDefault()
        If client Is Nothing Then Exit Sub

        Dim configuration As New CLS_ClientConfiguration()
        Dim imageName As String = configuration.GetPublishedImageName(configuration.GetConfig())
        If client.BackgroundImage IsNot Nothing Then
            client.BackgroundImage.Dispose()
            client.BackgroundImage = Nothing
        End If
        If Not String.IsNullOrEmpty(imageName) AndAlso File.Exists(imageName) Then
            ' Read through a copy so that the file is not kept open.
            Using fileImage As Image = Image.FromFile(imageName)
                client.BackgroundImage = New Bitmap(fileImage)
            End Using
            client.BackgroundImageLayout = ImageLayout.Center
        End If
    End Sub

    ''' <summary>
    ''' Brings the window up to date after the project or the configuration changed.
    ''' </summary>
    Public Sub ReloadConfiguration()
        RecognizeUser()
        GetCenterPanelImage()
    End Sub

    ''' <summary>
    ''' Shows the alerts notice in the status bar again, once the alerts panel is done.
    ''' </summary>
    Public Sub ActivateButtons()
        AlertBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
    End Sub

    Private Sub AlertBarStaticItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AlertBarStaticItem.ItemClick
        If AlertControl IsNot Nothing Then AlertControl.BringToFront()
        RaiseEvent ActivateControl()
    End Sub

    ''' <summary>
    ''' Runs an option of the program's own menu-option dispatcher with this window as the parent
    ''' of the forms it opens. The dispatcher is the class of the program that inherits
    ''' BaseMenuOptions.
    ''' </summary>
    Protected Sub MinetraNewMDIChild(ByVal OptionKey As String, ByVal ParamArray Parameters() As String)
        BaseMenuOptions.Perform(Me.GetType().Assembly, OptionKey, Me, Parameters)
    End Sub

    ''' <summary>
    ''' Runs the program option named by OptionCode for the ribbon item ItemName.
    ''' </summary>
    Protected Sub PerformOption(ByVal ItemName As String, ByVal OptionCode As String)
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage(String.Format("Ejecutando {0}", ItemName))
            MinetraNewMDIChild(OptionCode)
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}: {1}", ItemName, ex.Message), Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            SetProgramMessage(String.Empty)
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
