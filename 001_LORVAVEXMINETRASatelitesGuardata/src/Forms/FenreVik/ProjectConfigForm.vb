' Edits which projects a user, identified by initials, may access, showing the projects in a grid
' whose check marks stand for granted access. On first load it binds the caller-supplied project
' list, fetches and saves the list from the license service when the grid is empty, then checks
' the rows the stored permissions grant. Saving first updates or offers to create the user in each
' checked project's database, then stores one flag per project and closes the form. The Actualizar
' button refetches the project list and reapplies the stored permissions. The inherited
' bEnableEvents flag is cleared while a handler runs, so a second click or load cannot start
' overlapping work.
Namespace Forms.FenreVik
Public Class ProjectConfigForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Holds the grid's check-mark state, which both loading and saving read. It is created in Load
    ''' after the data source is bound, so it is Nothing until then.
    ''' </summary>
    Private CheckMarkSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Dim aPERMISOS As New PROCNASA.Classes.CLS_PERMISOS_COLLECTION

    ''' <summary>
    ''' Supplied by the caller before Load, and replaced whenever the list is refetched from the
    ''' license service.
    ''' </summary>
    Public Property Projects As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
    ''' <summary>
    ''' User initials whose permissions are loaded and saved; when empty, Load checks no rows.
    ''' </summary>
    Public Property Iniciales As String
    ''' <summary>
    ''' Used by the save handler, which only assigns its ID, so the caller must set it before
    ''' Guardar is clicked.
    ''' </summary>
    Public Property m_User As PROCNASA.Classes.CLS_USUARIO

    Private Sub ProjectConfigForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs the setup only once, on the first Load.
        If Me.bStart Then
            Me.bStart = False
            If Me.bEnableEvents Then
                Me.bEnableEvents = False

                Me.Cursor = Windows.Forms.Cursors.WaitCursor
                Me.FormNameBarStaticItem.Caption = Me.Name
                Me.ProjectsGridView.ShowFindPanel()

                Try

                    ' If Projects is Nothing or empty the grid shows no rows, which triggers the
                    ' fetch below.
                    Me.ProjectsGridControl.DataSource = Me.Projects

                    'si es la primera vez entra a leer los projects de la BD
                    If ProjectsGridView.RowCount = 0 Then
                        ' A failed fetch only shows a message. Load still goes on to create the
                        ' selection helper, so the form remains usable with an empty grid.
                        Try
                            SincronizeAndCreateProjectFile()
                        Catch ex As Exception
                            MessageBox.Show($"Ocurrió un problema por lo cual usted no podrá utilizar esta opción. Intente más tarde. {vbCrLf}{vbCrLf}{vbCrLf}La respuesta del servidor fue: {ex.Message}")
                        End Try
                    End If

                    ' Created after any fetch has rebound the grid, and it must exist before
                    ' LoadProjectPermitions, which clears and fills it.
                    Me.CheckMarkSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(Me.ProjectsGridView)

                    If Not String.IsNullOrEmpty(Me.Iniciales) Then
                        Me.InicialesButtonEdit.Text = Me.Iniciales
                        LoadProjectPermitions(Me.Iniciales)
                        ProjectsGridControl.Focus()
                    End If

                Catch ex As Exception
                    MessageBox.Show(String.Format("xPWC300010_Load: {0}", ex.Message))
                Finally
                    ' Runs on success and failure alike, so events are re-enabled and the cursor
                    ' restored even when setup throws.
                    Me.SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Windows.Forms.Cursors.Default
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Matches stored permissions to the grid by position in the bound list. For each project Id
    ''' that appears in the permissions table with a non-null value, it checks that row.
    ''' </summary>
    Private Function LoadProjectPermitions(Iniciales As String) As Boolean
        ' The selection is cleared first, so a refresh never keeps check marks from the previous
        ' list. With no list or no initials, the method stops after this clear.
        Me.CheckMarkSelection.ClearSelection()
        Dim CustomerList As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = Me.ProjectsGridControl.DataSource
        If CustomerList IsNot Nothing Then
            If Not String.IsNullOrEmpty(Iniciales) Then
                Dim LC_PERMITIONS As New CoreFoundation.ABCP.BusinessLayer.CLS_ProjectPermit
                Dim CustomerPermitions As Hashtable = LC_PERMITIONS.GetProjectPermitions(Iniciales)
                If CustomerPermitions IsNot Nothing Then
                    If CustomerPermitions.Keys.Count > 0 Then
                        For i As Integer = 0 To CustomerList.Count - 1
                            Dim projectId As Integer = CustomerList.Item(i).Id
                            ' A Hashtable returns Nothing for a missing key, so projects without a
                            ' stored entry are left unchecked. Values read from the database can
                            ' also be DBNull, which is skipped.
                            Dim PermititedProject = CustomerPermitions.Item(projectId)
                            If PermititedProject IsNot Nothing AndAlso Not IsDBNull(PermititedProject) Then
                                ' For example, with a list whose Ids are 5, 8 and 12 and a table
                                ' of {8: True}, only index 1 is passed, together with True.
                                Me.CheckMarkSelection.SelectRow(i, PermititedProject)
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True whenever it completes; any service or file error propagates to the caller's
    ''' handler.
    ''' </summary>
    Private Function SincronizeAndCreateProjectFile() As Boolean

        Dim schkServices As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        schkServices.LicenseServiceActive()

        ' The list is requested for the configured license serial, and it replaces the
        ' caller-supplied list.
        Projects = schkServices.GetProjects(PROCNASA.[GLOBAL].CONFIG.LicenseSerial)

        Me.ProjectsGridControl.DataSource = Projects
        Dim schkProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        ' Writes the fetched list out through CLS_Project after the grid is rebound.
        schkProject.SerializeProjects(Projects)

        Return True
    End Function

    Private Sub BarButtonItemGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemGuardar.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Try
                Me.Cursor = Windows.Forms.Cursors.WaitCursor

                Dim length As Integer = 0
                Dim clave As String = String.Empty

                Dim crProjectInfo As New CoreFoundation.ChK_Net.EntityObjects.CLS_ProjectInfo

                Dim SelectionByProjectId As New Hashtable
                Dim ProjectList As List(Of LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = Me.ProjectsGridControl.DataSource
                For Each pProject In ProjectList
                    ' Every project is stored, checked or not, keyed by project Id, so the save
                    ' records revoked permissions as well as granted ones. Checked projects are
                    ' taken from the selection itself, so rows hidden by the find panel count too.
                    SelectionByProjectId(pProject.Id) = False
                Next
                ' For example, Ids 5, 8 and 12 with only 8 checked give {5: False, 8: True, 12:
                ' False}.
                For i As Integer = 0 To Me.CheckMarkSelection.SelectedCount - 1
                    Dim pChecked As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Me.CheckMarkSelection.GetSelectedRow(i)
                    SelectionByProjectId(pChecked.Id) = True
                Next

                'Recuperación de los datos encapsulados en la interfase de usuario
                For i As Integer = 0 To Me.CheckMarkSelection.SelectedCount - 1
                    ' Each checked project gets its own service call and database connection,
                    ' built from the ebook server, user and password returned for that project.
                    Dim pSelectedProject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Me.CheckMarkSelection.GetSelectedRow(i)

                    Dim schkService As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    schkService.LicenseServiceActive()

                    Dim pcrProjectInfo As New CoreFoundation.ChK_Net.EntityObjects.CLS_ProjectInfo
                    pcrProjectInfo = schkService.GetProject(pSelectedProject.Id)
                    Dim bDatabaseConnectionInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
                    bDatabaseConnectionInfo.Server = pcrProjectInfo.EbookServer
                    bDatabaseConnectionInfo.Database = pcrProjectInfo.PasswordDatabase
                    bDatabaseConnectionInfo.UserName = pcrProjectInfo.EbookUser
                    bDatabaseConnectionInfo.Password = pcrProjectInfo.EbookPassword
                    'Obtener cadena de conexión
                    Dim bDatabaseConnection As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                    clave = bDatabaseConnection.GetConnectionString(bDatabaseConnectionInfo)
                    'darlo de alta

                    Dim user As New PROCNASA.Classes.CLS_USUARIO
                    ' If the initials exist in that project's database, the user is updated;
                    ' otherwise the operator may create the user. Answering No skips only this
                    ' project.
                    If PROCNASA.Classes.CLS_USUARIO.GetUsuarioByInicialConexion(Iniciales, clave) Then
                        ' ID is overwritten on each pass, so it ends with the value from the last
                        ' project processed.
                        m_User.ID = m_User.Update2User(clave)
                    Else
                        Dim answer = MessageBox.Show($"Usuario {Iniciales} No Existente, ¿desea Crearlo?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If answer = DialogResult.Yes Then
                            m_User.ID = m_User.Insert2User(clave)
                        End If
                    End If
                Next

                Dim bPROJECTPERMITIONS As New CoreFoundation.ABCP.BusinessLayer.CLS_ProjectPermit
                ' Reached only if every project in the loop succeeded. An exception skips the save
                ' and the Close call, and leaves the form open.
                bPROJECTPERMITIONS.SaveProjectPermitions(Me.Iniciales, SelectionByProjectId)

                MessageBox.Show("Permisivos de proyecto guardados correctamente.",
                                "Información",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)

                Me.Close()


            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Windows.Forms.Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub BarButtonItemActualizar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemActualizar.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Try
                Me.Cursor = Windows.Forms.Cursors.WaitCursor

                ' The refetch rebinds the grid, so permissions are reapplied afterwards against
                ' the new row order.
                If SincronizeAndCreateProjectFile() Then
                    'ahora sí cargo la info
                    LoadProjectPermitions(Me.Iniciales)
                    MessageBox.Show("Sincronización realizada correctamente.",
                                    "Información",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ActualizarProyectosBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Windows.Forms.Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

End Class
End Namespace
