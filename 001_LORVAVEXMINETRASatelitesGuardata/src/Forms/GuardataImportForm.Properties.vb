' Partial code-behind for the import form: it holds the session id, connection string and
' cancel-visibility settings, and handles the form's Load, Activated and FormClosing events. Each
' handler runs only while bEnableEvents is True, clears it while working and restores it in
' Finally, so a handler cannot re-enter itself or run during another. Load shows a wait form, sets
' up the ribbon buttons and date, makes sure three grid layout files exist, and then applies the
' "Clientes" layout. Activated attaches check-mark row selection to the grid, at most once, while
' bStart is True.
Imports System
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraCharts
Imports System.Data.SqlClient
Imports SpreadsheetGear
Imports System.Xml
Imports DevExpress.XtraSplashScreen
Imports System.IO
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Namespace Forms
Partial Public Class GuardataImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Load uses this to show a wait form and to update its text, and closes it again in Load's
    ''' Finally block.
    ''' </summary>
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

#Region " Propiedades "

    ''' <summary>
    ''' Load shows the SINF selection button only when this is greater than zero; for zero or a
    ''' negative value the button keeps its design-time visibility.
    ''' </summary>
    Public Property SessionId As Integer
        Get
            Return M_SessionId
        End Get
        Set(ByVal value As Integer)
            M_SessionId = value
        End Set
    End Property

    Public Property stringConexionSINF As String
        Get
            Return M_stringConexionSINF
        End Get
        Set(ByVal value As String)
            M_stringConexionSINF = value
        End Set
    End Property

    Public Property IsCancelledVisible As Boolean
        Get
            Return m_IsCancelledVisible
        End Get
        Set(ByVal value As Boolean)
            m_IsCancelledVisible = value
        End Set
    End Property

#End Region

#Region " Eventos "

    Private Sub ctrL_GeneralAgrupacion1_FocuserRowChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub xSYSALIX100011_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' bStart is cleared before any work and again in Finally, so a failed attempt is not
        ' retried on later activations.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    Try
                        ' A failure here is only shown in a message box, and the grid then has no
                        ' check-mark selection.
                        TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(ImportGrid1View)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                Finally
                    bStart = False
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub
    Private Sub xSYSALIX100013_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Try
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            Finally
                ' The status text and cursor are reset on every close, so no "loading" state is
                ' left showing.
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try

        End If
    End Sub
    Private Sub xSYSALIX100011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Try

                    ' This guard avoids opening a second wait form if one is already visible.
                    If Not SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.ShowWaitForm()
                    End If

                    m_gMaestraBAL = New Core.BusinessLayer.CLS_gMaestraBAL

                    If SessionId > 0 Then SeleccionarSINFBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always


                    LoadUserPermissions()
                    ActDesButtons()

                    ' These two buttons are hidden after LoadUserPermissions and ActDesButtons
                    ' have run, so they stay hidden whatever those calls set.
                    ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    TrabajadoresZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never


                    SetProgramMessage("Cargando información")
                    SplashScreenManager1.SetWaitFormDescription("Cargando información...")
                    FormNameBarStaticItem.Caption = MyBase.Name

                    ' lPrimera is True only while LoadActualDate runs.
                    lPrimera = True
                    LoadActualDate()
                    lPrimera = False

                    Dim CLS_cgc = New CLS_xtraGridControl
                    Try

                        ' Missing layout files are created on first use. Both "Clientes" and
                        ' "Proveedores" are saved from the grid's current state, so they start out
                        ' identical.
                        If Not File.Exists(String.Format("{0}", GetPathFileLayout("Clientes"))) Then
                            CLS_cgc.SaveDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View)
                        End If

                        If Not File.Exists(String.Format("{0}", GetPathFileLayout("Proveedores"))) Then
                            CLS_cgc.SaveDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View)
                        End If

                        If Not File.Exists(String.Format("{0}", GetPathFileLayout("Recibos de Nómina"))) Then
                            ' The payroll-receipt layout comes from embedded resource XML. If
                            ' LoadXml or Save throws, the inner Catch shows the error and the
                            ' "Clientes" layout is not restored.
                            Dim xmlDoc As New XmlDocument
                            Dim stringLayout As String = My.Resources.Resources.Recibol.ToString

                            xmlDoc.LoadXml(stringLayout)

                            xmlDoc.Save(GetPathFileLayout("Recibos de Nómina"))
                        End If


                        ' "Clientes" is the grid's starting layout. Columns are then best-fitted
                        ' to the loaded layout.
                        CLS_cgc.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View)
                        ImportGrid1View.BestFitColumns()

                    Catch ex As Exception

                        MessageBox.Show(ex.Message)
                    End Try

                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Finally

                ' The wait form is closed and events are re-enabled even when loading fails.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                bEnableEvents = True
                SetProgramMessage("")
            End Try
        End If
    End Sub

#End Region

End Class
End Namespace
