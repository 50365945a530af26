Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Grid

Partial Module FormLauncher

#Region "Opciones sin rutina"
    ' The command-line options OPC029, 030, 046, 050, 077, 081, 082, 090, 093 to 100, 114 to 117
    ' and 140 call these routines, whose code is not in the repository: they answer as the
    ' dispatcher does for an option that is not available.

    Private Sub OptionNotAvailable()
        MessageBox.Show("La aplicación no está disponible.", "Aplicación no disponible", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Public Sub RunTaskA()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskB()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskC()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskD()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskE()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskI()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskJ()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskK()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskW()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskX()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskZ()
        OptionNotAvailable()
    End Sub
    Public Sub RunTaskWithContext(ByVal parentForm As Form)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessParameterB(ByVal parameter As String)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessParameterC(ByVal parameter As String)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessParameterD(ByVal parameter As String)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessParameterE(ByVal parameter As String)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessParameterF(ByVal parameter As String)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessParameterG(ByVal parameter As String)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessParameterH(ByVal parameter As String)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessParameterI(ByVal parameter As String)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessNumberB(ByVal number As Integer)
        OptionNotAvailable()
    End Sub
    Public Sub ProcessOptions(ByVal configKey As String, ByVal firstOption As Boolean, ByVal secondOption As Boolean)
        OptionNotAvailable()
    End Sub
#End Region

#Region "Formas de importación"
    ''' <summary>
    ''' The import window carries the project it works on in its caption.
    ''' </summary>
    Public Sub ConfigurarFormulario(ByVal frm As Form, ByVal processButton As BarItem)
        frm.Text = String.Format("{0} - {1}", frm.Text, LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectName)
    End Sub

    ''' <summary>
    ''' While the loaded rows wait to be processed (the process button is on) the user confirms
    ''' leaving; True keeps the window open.
    ''' </summary>
    Public Function PreguntarGuardarCambios(ByVal frm As Form, ByVal processButton As BarItem) As Boolean
        If Not processButton.Enabled Then Return False
        Return MessageBox.Show("La información cargada no se ha procesado. ¿Desea salir?", frm.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No
    End Function

    Private Function GridLayoutFile(ByVal frm As Form, ByVal view As GridView) As String
        Return IO.Path.Combine(Application.StartupPath, "Layouts", String.Format("{0}.{1}.xml", frm.Name, view.Name))
    End Function

    ''' <summary>
    ''' The grid's columns as the user last left them, kept per window beside the program.
    ''' </summary>
    Public Sub LoadGridLayout(ByVal frm As Form, ByVal view As GridView)
        Dim file As String = GridLayoutFile(frm, view)
        If IO.File.Exists(file) Then view.RestoreLayoutFromXml(file)
    End Sub

    Public Sub SaveGridLayout(ByVal frm As Form, ByVal view As GridView)
        Dim file As String = GridLayoutFile(frm, view)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        view.SaveLayoutToXml(file)
    End Sub
#End Region

End Module
