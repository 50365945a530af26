' Adds a client configuration check and two ribbon click handlers to the main ribbon MDI form. The
' check loads the stored client configuration and, when no client name is set, opens a modal setup
' dialog, keeping a wait cursor up until it ends. Each handler forwards its click to PerformOption
' with a handler key string and an option code.
#Region " Imports "

Imports LORVAVEX.eBOOK

Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

Imports LORVAVEX.MINETRA.CoreFoundation.BAL

Imports LORVAVEX.MINETRA.CoreFoundation.DAL
Imports LORVAVEX.MINETRA.CoreFoundation.DAL.DAO
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Imports LORVAVEX.MINETRA.CoreFoundation.Framework.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Framework.XtraExtensions
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects

Imports LORVAVEX.MINETRA.WinForms.Framework.XtraExtensions
Imports LORVAVEX.MINETRA.WinForms.Estuder
Imports LORVAVEX.MINETRA.WinForms.Estuder.Forms
Imports LORVAVEX.MINETRA.WinForms.Framework.Management

Imports ProcLorvavex.MINETRA_BasicConfig
Imports Minetra.ModuloEstuder.Acceso
Imports OracleClient = Oracle.ManagedDataAccess.Client

Imports ProcLorvavex.MinetraData
Imports ProcLorvavex
Imports ProcLorvavex.General.Acceso
Imports bcParser.NET

#End Region '---------------------------------------------------------------------------------------------------------------------------------------

Partial Public Class xEBM100012
    Inherits LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

#Region "Wizard Configuration"

#Region "Services"

    Private Function ChekWizardConfigurationInfo() As Boolean

        Try
            ' The Finally block restores the default cursor and clears the program message even
            ' when loading the configuration or the dialog throws.
            Cursor = Cursors.WaitCursor

            Dim clientConfiguration As New CLS_ClientConfiguration()
            Dim estuderConfigurationInfo As CLS_EstuderConfigurationInfo = clientConfiguration.GetConfig()

            ' A null or empty ClientName counts as unconfigured, and ShowDialog blocks until the
            ' user closes the setup form.
            If String.IsNullOrEmpty(estuderConfigurationInfo.ClientName) Then
                Dim ClientConfigForm As New xESC320010()
                ClientConfigForm.ShowDialog()
            End If

        Catch ex As Exception
            Throw ex
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
        End Try

    End Function


    Private Sub NewVirtualBookOracleBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("NewVirtualBookBarButtonItem_ItemClick", "FA")
    End Sub

    Private Sub ActualizarMenusProyectoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        PerformOption("ActualizarMenusProyectoBarButtonItem_ItemClick", "XEBW100010")
    End Sub

#End Region

#End Region

End Class
