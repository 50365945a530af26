' Shows a grid of messages, starts a background thread from a toolbar button, and uses a tray icon
' while the window is minimized. InitGrilla builds the message table, gives four columns check-box
' editors with pictures, and then binds the grid through a DataView. Minimizing shows the tray
' icon, double-clicking the icon restores the window, and disposal hides the icon.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase

Partial Public NotInheritable Class InterfaceForm
    Private processThread As Threading.Thread
    Private interfaceBal As CLS_InterfaseBAL

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        AddHandler Me.Load, AddressOf InterfaceForm_Load
    End Sub

    Private Sub InterfaceForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Hiding the icon on disposal keeps it from lingering in the notification area.
        TrayIcon.Visible = False
    End Sub

    Private Sub RunButton_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RunButton.ItemClick
        Try
            SetNewMensaje("Esperando ...")

            ' Starts the thread only if one has been assigned and it is not already running.
            If Not processThread Is Nothing AndAlso processThread.ThreadState <> Threading.ThreadState.Running Then
                processThread.Start()
            End If

            ' Reached only if nothing above threw, so after an error the button stays enabled.
            RunButton.Enabled = False
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub PlaceholderButton_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PlaceholderButton.ItemClick

    End Sub

    Private Sub ExitButton_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitButton.ItemClick
        ' Disposing raises Disposed, which hides the tray icon.
        Me.Dispose(True)
    End Sub

    Private Sub InitGrilla()

        InitMessageLogTable()
        InitColumnasImagenes()

        ' Binding through a DataView lets the grid show rows that are later added to dtMENSAJES.
        Dim bindsource As New DataView(dtMENSAJES)

        MessageGrid.DataSource = bindsource

    End Sub

    'Inicializacion de columnas de la grilla + imagenes TRUE/FALSE
    Private Sub InitColumnasImagenes()

        'creo los items
        Dim imagenTRUE As RepositoryItemCheckEdit = TryCast(MessageGrid.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        ' Using two items lets ERRORES have its own checked picture, while the three total columns
        ' share imagenTRUE.
        Dim imagenFALSE As RepositoryItemCheckEdit = TryCast(MessageGrid.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)

        ''COLUMNA TOTDECLARADOSPC
        'asigno las imagenes
        imagenTRUE.PictureChecked = BookConfigProvider.ts
        imagenTRUE.CheckStyle = CheckStyles.Style15
        'los asigno a la columna
        With MessageGridView.Columns("TOTDECLARADOSPC")
            .ColumnEdit = imagenTRUE
            ' A Nothing caption becomes an empty string, and an existing caption is kept.
            .Caption = If(.Caption, String.Empty)
        End With

        ''COLUMNA TOTOTORGADOS
        imagenTRUE.PictureChecked = BookConfigProvider.ts
        imagenTRUE.CheckStyle = CheckStyles.Style15
        With MessageGridView.Columns("TOTOTORGADOS")
            .ColumnEdit = imagenTRUE
            .Caption = If(.Caption, String.Empty)
        End With

        ''COLUMNA TOTPENDIENTES
        imagenTRUE.PictureChecked = BookConfigProvider.ts
        imagenTRUE.CheckStyle = CheckStyles.Style15
        With MessageGridView.Columns("TOTPENDIENTES")
            .ColumnEdit = imagenTRUE
            .Caption = If(.Caption, String.Empty)
        End With

        ''COLUMNA ERRORES
        imagenFALSE.PictureChecked = BookConfigProvider.f
        imagenFALSE.CheckStyle = CheckStyles.Style15
        With MessageGridView.Columns("ERRORES")
            .ColumnEdit = imagenFALSE
            .Caption = If(.Caption, String.Empty)
        End With

    End Sub

    Private Sub MainForm_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged

        ' Restoring the window by other means leaves the icon visible until it is double-clicked.
        If Me.WindowState = FormWindowState.Minimized Then
            TrayIcon.Visible = True
        End If

    End Sub

    Private Sub notifyIcon1_DoubleClick(sender As Object, e As EventArgs) Handles TrayIcon.DoubleClick
        Me.Show()
        ' Show alone does not un-minimize the window, so its state is reset to Normal.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        End If
        TrayIcon.Visible = False
    End Sub
End Class
