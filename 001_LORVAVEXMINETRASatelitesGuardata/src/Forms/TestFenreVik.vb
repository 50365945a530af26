' Runs a one-time import when the form is first activated. For each entry in List_dbConf it
' resolves an eBook connection string, reads the company record and calls the gMaestra business
' layer import for PROVEEDOR, ACREEDOR or CLIENTE origins. It then binds the resulting table to
' GridControl1, and a ribbon button exports that grid to Excel. FHAINI, FHAFIN, List_dbConf and
' MultiEmpresa are read only during that first activation, so they must be set before the form is
' shown. While the import runs, a wait form shows progress and bEnableEvents blocks reentry.
Imports Bus = LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports Ent = LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports DevExpress.XtraEditors
Imports MinetraGlobal = LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports System.Threading
Imports LORVAVEX.MINETRA.CoreFoundation
Imports DevExpress.XtraGrid

Namespace Forms
Public Class TestFenreVik
    Inherits eBookGeneralRibbonForm
    Private Estatus_Splash As Boolean = False
    Dim trdProgress, trdProcess As Thread
    Dim Seconds As Integer
    Dim Minutes As Integer
    Dim Hours As Integer
    ''' <summary>
    ''' Cleared while the import runs and set back in the Finally of the Activated handler, so a
    ''' nested Activated cannot start a second run.
    ''' </summary>
    Dim bContinua As Boolean = True
    ''' <summary>
    ''' Activated fires every time the form regains focus, and this flag limits the import to the
    ''' first activation.
    ''' </summary>
    Dim bInicio As Boolean = True
    Dim m_SessionId As String = ""
    Private Const ModuleName As String = "gMaestra."
    Private m_bookId As Integer
    Public FinishImportProveedores As Boolean = False
    Public FinishImportAcreedores As Boolean = False
    Public FinishImportClientes As Boolean = False
    Public ProcessStep As Integer
    Public newval As Integer
    Public mensaje As Integer = 0
    Dim ErrorP As String
    Dim ErrorC As String
    Dim ErrorA As String
    Dim m_Servidor As String = ""
    Dim m_protocolo As String = ""
    Dim m_puerto As String = ""
    Dim m_Service_Name As String = ""
    Dim m_database As String = ""
    Dim m_usuario As String = ""
    Dim m_password As String = ""
    Dim m_FHAINI As Integer
    Dim m_FHAFIN As Integer
    Public ImportProceso As String = "Progreso de Importación"
    ''' <summary>
    ''' The sources to import, processed in list order; an empty list runs no import and leaves the
    ''' grid with no data source.
    ''' </summary>
    Dim m_List_dbConf As New List(Of Ent.CLS_Conf_Import_SPInfo)
    ''' <summary>
    ''' A nonzero value makes each source take its eBook connection from its licensed project
    ''' instead of the global configuration.
    ''' </summary>
    Public m_MultiEmpresa As Integer = 0
    Public Dt_Concentrado As DataTable
    Public Dt_Result_Det As New DataTable

    ''' <summary>
    ''' FHAINI and FHAFIN are passed unchanged as the first two arguments of every import call.
    ''' </summary>
    Public Property FHAINI() As Integer
        Get
            Return m_FHAINI
        End Get
        Set(ByVal value As Integer)
            m_FHAINI = value
        End Set
    End Property
    Public Property FHAFIN() As Integer
        Get
            Return m_FHAFIN
        End Get
        Set(ByVal value As Integer)
            m_FHAFIN = value
        End Set
    End Property
    Public Property List_dbConf() As List(Of Ent.CLS_Conf_Import_SPInfo)
        Get
            Return m_List_dbConf
        End Get
        Set(ByVal value As List(Of Ent.CLS_Conf_Import_SPInfo))
            m_List_dbConf = value
        End Set
    End Property
    Public Property MultiEmpresa() As Integer
        Get
            Return m_MultiEmpresa
        End Get
        Set(ByVal value As Integer)
            m_MultiEmpresa = value
        End Set
    End Property

    Private Sub TestFenreVik_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Private Sub TestFenreVik_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated

        ' bInicio is cleared before the import starts, so even a failed run is never retried by
        ' later activations.
        If bInicio Then
            bInicio = False
            If bContinua Then
                Try
                    bContinua = False
                    Me.Cursor = Cursors.WaitCursor
                    ' Lets the wait cursor paint before the synchronous import blocks the UI
                    ' thread.
                    Application.DoEvents()
                    Me.Importar()
                Catch ex As Exception
                    MessageBox.Show("Error en la función ProgressBarFenreVik_Activated(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    Me.Cursor = Cursors.Default
                    bContinua = True
                End Try
            End If
        End If
    End Sub
    Private Sub Importar()
        Dim oObject As New Bus.CLS_gConf_ImportVirtualBAL
        Dim oObjectInfo As New Ent.CLS_gConf_ImportVirtualInfo
        Dim oObjectGrd As New Bus.CLS_gMaestraBAL

        Dim ErrorText As String = String.Empty
        Dim cnStr_Ebook As String = String.Empty
        Dim id_empresa As String = String.Empty
        Dim Dt_Concentrado As System.Data.DataTable

        ' The guard is restored in the Finally below, so an exception does not leave events
        ' disabled.
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Application.DoEvents()
                Dim contador As Integer = 0
                Dim dbConf As Ent.CLS_Conf_Import_SPInfo
                For Each dbConf In m_List_dbConf
                    Me.Cursor = Cursors.WaitCursor
                    ' The check keeps later iterations from reopening a wait form that is already
                    ' showing, and the captions are simply set again on each pass.
                    If Not SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.ShowWaitForm()
                    SplashScreenManager1.SetWaitFormCaption("Espere por favor")
                    SplashScreenManager1.SetWaitFormDescription("Obteniendo datos de servidor Oracle...")

                    ' In multi-company mode the license service supplies the project for
                    ' dbConf.Id_Proyecto, and that project's eBook server, database and
                    ' credentials build the connection string.
                    If MultiEmpresa <> 0 Then
                        Dim ChkLicBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

                        ChkLicBAL.LicenseServiceActive()

                        Dim ChkProjInfo As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

                        ChkProjInfo = ChkLicBAL.GetProject(dbConf.Id_Proyecto)

                        Dim dbInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
                        dbInfo.Server = ChkProjInfo.EbookServer
                        dbInfo.Database = ChkProjInfo.EbookDatabase
                        dbInfo.UserName = ChkProjInfo.EbookUser
                        dbInfo.Password = ChkProjInfo.EbookPassword

                        Dim dbBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection

                        cnStr_Ebook = dbBAL.GetConnectionString(dbInfo)
                    Else
                        cnStr_Ebook = MinetraGlobal.CONFIG.CONN_STRING_BOOK
                    End If

                    Dim oBookInfo As New eBook.BusinessLayer.CLS_Book
                    Dim oBook As eBook.EntityObjects.CLS_BookInfo
                    oBook = oBookInfo.GetBook("gMaestra")
                    Dim Tabla_cabecero As String = oBook.HeaderTableName


                    ' The company record comes from the connection resolved above, so in
                    ' multi-company mode each source can supply a different Rfc to the import.
                    Dim oCompaniaBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = cnStr_Ebook}
                    Dim oCompaniaInfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                    oCompaniaInfo = oCompaniaBAL.GetCompaniaInfo()

                    ' All three branches make the same call with the same arguments, and only
                    ' PROVEEDOR also changes ImportProceso. An Origen matching none of the three
                    ' strings (the comparison is case-sensitive) is skipped and leaves
                    ' Dt_Concentrado as it was.
                    If dbConf.Origen = "PROVEEDOR" Then
                        ImportProceso = "Progreso de Importación de Proveedores"
                        ' Each matching source overwrites Dt_Concentrado, so the table from the
                        ' last matching source is the one shown. For example, with sources
                        ' [PROVEEDOR, CLIENTE] the grid displays only the CLIENTE result.
                        Dt_Concentrado = oObjectGrd.ImportarFenreVikGuardataTest(FHAINI, FHAFIN, dbConf.Servidor, dbConf.Protocolo, dbConf.Puerto, dbConf.Service_Name, dbConf.DataBase, dbConf.USR, dbConf.Password, dbConf.Origen, dbConf.Paquete, dbConf.Funcion, dbConf.Procedimiento, m_MultiEmpresa, dbConf.LicenciaM, dbConf.Id_Proyecto, cnStr_Ebook, id_empresa, oCompaniaInfo.Rfc)

                    End If

                    If dbConf.Origen = "ACREEDOR" Then
                        Dt_Concentrado = oObjectGrd.ImportarFenreVikGuardataTest(FHAINI, FHAFIN, dbConf.Servidor, dbConf.Protocolo, dbConf.Puerto, dbConf.Service_Name, dbConf.DataBase, dbConf.USR, dbConf.Password, dbConf.Origen, dbConf.Paquete, dbConf.Funcion, dbConf.Procedimiento, m_MultiEmpresa, dbConf.LicenciaM, dbConf.Id_Proyecto, cnStr_Ebook, id_empresa, oCompaniaInfo.Rfc)

                    End If

                    If dbConf.Origen = "CLIENTE" Then
                        Dt_Concentrado = oObjectGrd.ImportarFenreVikGuardataTest(FHAINI, FHAFIN, dbConf.Servidor, dbConf.Protocolo, dbConf.Puerto, dbConf.Service_Name, dbConf.DataBase, dbConf.USR, dbConf.Password, dbConf.Origen, dbConf.Paquete, dbConf.Funcion, dbConf.Procedimiento, m_MultiEmpresa, dbConf.LicenciaM, dbConf.Id_Proyecto, cnStr_Ebook, id_empresa, oCompaniaInfo.Rfc)

                    End If
                Next
                ' When no source matched, Dt_Concentrado is still Nothing here and the grid is
                ' bound to no data.
                Me.GridControl1.DataSource = Dt_Concentrado
                Application.DoEvents()
                ' This message is reached only when every source imported without throwing. The
                ' first exception stops the loop, and any later sources are not processed.
                MessageBox.Show("Proceso Finzalizado", "Test", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                Application.DoEvents()
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
                MyBase.SetProgramMessage("")
                ' The wait form is closed in Finally so that a failed import does not leave it on
                ' screen over the error message.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
            End Try
        End If
    End Sub



    ''' <summary>
    ''' The export writes whatever GridControl1 currently displays, which is the last import result,
    ''' or nothing before an import has succeeded.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub
End Class
End Namespace
