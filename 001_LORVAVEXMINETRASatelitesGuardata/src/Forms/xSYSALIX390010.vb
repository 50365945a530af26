' Lists stored import connection settings in a check-mark grid and lets the user add, edit,
' delete, import or test them. The settings are server, credentials, database, service name, port,
' protocol, origin, function, procedure and package. Load binds the grid, picks the visible
' columns and creates the check-mark selection, and every toolbar handler then reads the checked
' rows through that selection. Add and Modify open xSYSALIX370010 modally and reload the list once
' it closes. Import and Test copy checked rows into CLS_Conf_Import_SPInfo objects and hand them
' to a non-modal xSYSALIX380010, passing the multi-company flag along.
#Region "Imports"
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
#End Region

Namespace Forms
Public Class xSYSALIX390010

#Region "   Propiedades"
    ''' <summary>
    ''' Check-mark selection over ListaGridView, created at the end of Load. Each handler walks
    ''' selected rows by index from 0 to SelectedCount - 1 and casts each to DataRowView to read
    ''' columns by name.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' The public field and the property share one value. Set it before the form loads, because
    ''' Load hides columns by it and LoadConf_FenreVik filters the list by it.
    ''' </summary>
    Public m_MultiEmpresa As Integer = 0

    Public Property MultiEmpresa As Integer
        Get
            Return m_MultiEmpresa
        End Get
        Set(value As Integer)
            m_MultiEmpresa = value
        End Set
    End Property
#End Region


#Region "   Eventos"

    Private Sub xSYSALIX390010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any login other than the fixed name "LORVAVEX" loses Delete, Modify and Add, while
        ' Import and Test stay enabled for everyone.
        If LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login <> "LORVAVEX" Then

            Me.EliminarBarButtonItem.Enabled = False
            Me.ModificarBarButtonItem.Enabled = False
            Me.AgregarBarButtonItem.Enabled = False

        End If

        'Compañia
        Dim cls_compania As New CLS_CompaniaBAL
        Dim compania As New CLS_CompaniaInfo

        compania = cls_compania.GetCompaniaInfo()

        ' Close is requested when no company record exists, but this handler does not return, so
        ' the column setup and list load below still run.
        If compania Is Nothing Then
            MessageBox.Show("No se ha Configurado la Empresa", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
        End If

        ' Load tests for 0 while the other handlers test for 1, so a value such as 2 keeps the
        ' multi-company columns visible yet takes the single-company branches elsewhere.
        If (m_MultiEmpresa = 0) Then
            ListaGridView.Columns("Id_Proyecto").Visible = False
            ListaGridView.Columns("MultiEmpresa").Visible = False
            ListaGridView.Columns("LicenciaM").Visible = False
        Else
            Me.Text = Me.Text & " MultiEmpresa"

        End If


        Me.FormNameBarStaticItem.Caption = Me.Name

        Me.ListaGridControl.DataSource = LoadConf_FenreVik()

        ' The selection is attached after the data source is set, and later reloads keep the same
        ' selection object on the same view.
        Me.TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.ListaGridView)

    End Sub

    Private Sub AgregarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgregarBarButtonItem.ItemClick
        Dim xfrm As xSYSALIX370010
        xfrm = New xSYSALIX370010
        xfrm.Nuevo = True
        xfrm.m_MultiEmpresa = Me.m_MultiEmpresa
        ' A new record starts with the multi-company box checked in either mode.
        xfrm.CheckEditMultiEmpresa.Checked = True

        ' The 702-pixel width leaves room for the multi-company fields, and the 374-pixel width
        ' leaves them out.
        If MultiEmpresa = 1 Then
            xfrm.Height = 515
            xfrm.Width = 702
        Else
            xfrm.Height = 515
            xfrm.Width = 374
        End If

        ' ShowDialog blocks until the editor closes, so the reload below sees whatever it saved;
        ' the check marks are not cleared here.
        xfrm.ShowDialog()
        Me.ListaGridControl.DataSource = LoadConf_FenreVik()
    End Sub

    Private Sub ModificarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ModificarBarButtonItem.ItemClick

        ' Zero checked rows stops here; exactly one edits, and two or more reach the message at
        ' the end.
        If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
            MessageBox.Show("No se ha seleccionado Conexion a Modificar", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        If TempGridCheckMarksSelection.SelectedCount = 1 Then

            Dim xfrm As New xSYSALIX370010

            xfrm.Nuevo = False

            ' Every field comes from the single checked row, index 0, and each cell is assigned to
            ' the editor controls through implicit conversion.
            xfrm.txtservidor.Text = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("SERVIDOR")
            xfrm.txtUsuario.Text = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("USR")
            xfrm.txtpassword.Text = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("PASSWORD")
            xfrm.DBComboBoxEdit.Text = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("DATABASE")
            xfrm.txtNombreServicio.Text = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("SERVICE_NAME")
            xfrm.txtPuerto.Text = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("PUERTO")
            xfrm.txtProtocolo.Text = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("PROTOCOLO")

            ' NUM_DOC becomes the editor's record id, and ORIGEN goes into TipoComprobante.
            xfrm.IDConexion = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("NUM_DOC")
            xfrm.TipoComprobante = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("ORIGEN")
            xfrm.TextEditFuncion.EditValue = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("FUNCION")
            xfrm.TextEditSP.EditValue = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("PROCEDIMIENTO")
            xfrm.TextEditPaquete.EditValue = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("PAQUETE")
            If Me.MultiEmpresa = 1 Then
                xfrm.Height = 515
                xfrm.Width = 702

                ' The box is checked only when the cell compares equal to the string "True".
                xfrm.CheckEditMultiEmpresa.Checked = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("MultiEmpresa") = "True"
                xfrm.TextEditLicencia.EditValue = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("LicenciaM")
                xfrm.ProyectosLookUpEdit1.EditValue = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Id_Proyecto")
            Else
                xfrm.Height = 515
                xfrm.Width = 374

            End If

            ' The mode flag is copied just before showing, after the size and multi-company fields
            ' were set above.
            xfrm.m_MultiEmpresa = Me.m_MultiEmpresa
            xfrm.ShowDialog()

            Me.ListaGridControl.DataSource = LoadConf_FenreVik()
            ' After the editor closes, the list is reloaded and the check marks are cleared, so
            ' the next edit starts from an empty selection.
            Me.TempGridCheckMarksSelection.ClearSelection()
        Else

            ' Clearing the marks here forces the user to pick a single row again.
            MessageBox.Show("Solo se Puede Modificar un registro ala vez", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.TempGridCheckMarksSelection.ClearSelection()
        End If

    End Sub

    Private Sub EliminarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        Dim pConec_Import_SPBAL As New CLS_Conf_Import_SPBAL

        If Me.TempGridCheckMarksSelection.SelectedCount < 1 Then
            MessageBox.Show("No se ha seleccionado Conexion a Eliminar", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' Nothing is deleted unless the user answers Yes.
        If MessageBox.Show("Desea eliminar las Conexiones Seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            For i As Integer = 0 To (Me.TempGridCheckMarksSelection.SelectedCount - 1)
                Dim ID As Integer
                ' NUM_DOC is the key handed to Delete, one call per checked row.
                ID = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("NUM_DOC")
                pConec_Import_SPBAL.Delete(ID)
            Next
            ' The list is reloaded only after the loop, so it is not replaced while selected rows
            ' are still being read.
            Me.ListaGridControl.DataSource = LoadConf_FenreVik()
            MessageBox.Show("Conexiones Eliminadas", "Eliminar", MessageBoxButtons.OK)
            Me.TempGridCheckMarksSelection.ClearSelection()
        End If
    End Sub

    Private Sub ImportarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportarBarButtonItem.ItemClick

        Dim L_termPol As New List(Of CLS_Conf_Import_SPInfo)
        Dim m_termPol As New CLS_Conf_Import_SPInfo

        If Me.TempGridCheckMarksSelection.SelectedCount < 1 Then
            MessageBox.Show("No se ha seleccionado Conexion para iniciar importacion", "Importar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.TempGridCheckMarksSelection.ClearSelection()
            Return

        End If

        ' One new info object is built per checked row, so the list passed on has the same count
        ' and order as the selection.
        For i As Integer = 0 To (Me.TempGridCheckMarksSelection.SelectedCount - 1)
            m_termPol = New CLS_Conf_Import_SPInfo

            m_termPol.Servidor = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("SERVIDOR")
            m_termPol.USR = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("USR")
            m_termPol.Password = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PASSWORD")
            m_termPol.DataBase = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("DATABASE")
            m_termPol.Service_Name = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("SERVICE_NAME")
            m_termPol.Puerto = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PUERTO")
            m_termPol.Protocolo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PROTOCOLO")
            m_termPol.Origen = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("ORIGEN")
            m_termPol.Funcion = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FUNCION")
            m_termPol.Procedimiento = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PROCEDIMIENTO")
            m_termPol.Paquete = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PAQUETE")

            If Me.m_MultiEmpresa = 1 Then
                m_termPol.MultiEmpresa = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("MultiEmpresa")
                m_termPol.LicenciaM = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("LicenciaM")
                m_termPol.Id_Proyecto = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Id_Proyecto")
            Else
                ' In single-company mode the multi-company cells are not read, and each object
                ' gets False, an empty licence and project 0 instead.
                m_termPol.MultiEmpresa = False
                m_termPol.LicenciaM = String.Empty
                m_termPol.Id_Proyecto = 0
            End If

            L_termPol.Add(m_termPol)
        Next

        ' Test = 0 marks this launch as a real import, unlike the test button, which sets 1.
        Dim xfrm As New xSYSALIX380010

        xfrm.m_MultiEmpresa = Me.m_MultiEmpresa
        xfrm.List_dbConf = L_termPol
        xfrm.Test = 0
        ' Show is non-modal, so the marks are cleared at once while the import form is still open;
        ' the list it got was already built.
        xfrm.Show()
        Me.TempGridCheckMarksSelection.ClearSelection()


    End Sub
#End Region

#Region "   Metodos"
    ''' <summary>
    ''' Loads the connection list for the current MultiEmpresa value and returns it for binding, or
    ''' Nothing when there are no rows or the load fails.
    ''' </summary>
    Private Function LoadConf_FenreVik() As DataTable
        Dim pConec_Import_SPBAL As New CLS_Conf_Import_SPBAL
        Try
            Dim DT As DataTable
            ' MultiEmpresa is passed straight to the business layer call, so changing it after
            ' Load only takes effect on the next reload.
            DT = pConec_Import_SPBAL.GetEntityObjectList(MultiEmpresa)
            ' An empty table becomes Nothing, so the grid shows no rows. Any exception is shown
            ' in a message and also returns Nothing.
            If DT.Rows.Count > 0 Then

                Return DT

            Else
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function


#End Region

    Private Sub BarButtonItemTest_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemTest.ItemClick
        Dim L_termPol As New List(Of CLS_Conf_Import_SPInfo)
        Dim m_termPol As New CLS_Conf_Import_SPInfo


        ' Exactly one checked row is required, so zero checked rows also reaches the else branch
        ' and its message.
        If Me.TempGridCheckMarksSelection.SelectedCount = 1 Then

            For i As Integer = 0 To (Me.TempGridCheckMarksSelection.SelectedCount - 1)
                m_termPol = New CLS_Conf_Import_SPInfo

                m_termPol.Servidor = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("SERVIDOR")
                m_termPol.USR = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("USR")
                m_termPol.Password = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PASSWORD")
                m_termPol.DataBase = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("DATABASE")
                m_termPol.Service_Name = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("SERVICE_NAME")
                m_termPol.Puerto = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PUERTO")
                m_termPol.Protocolo = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PROTOCOLO")
                m_termPol.Origen = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("ORIGEN")
                m_termPol.Funcion = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("FUNCION")
                m_termPol.Procedimiento = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PROCEDIMIENTO")
                m_termPol.Paquete = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("PAQUETE")
                If Me.m_MultiEmpresa = 1 Then
                    m_termPol.MultiEmpresa = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("MultiEmpresa")
                    m_termPol.LicenciaM = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("LicenciaM")
                    m_termPol.Id_Proyecto = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Id_Proyecto")
                Else
                    m_termPol.MultiEmpresa = False
                    m_termPol.LicenciaM = String.Empty
                    m_termPol.Id_Proyecto = 0

                End If

                L_termPol.Add(m_termPol)
            Next

            Dim xfrm As New xSYSALIX380010


            xfrm.m_MultiEmpresa = Me.m_MultiEmpresa
            xfrm.List_dbConf = L_termPol
            ' Test = 1 tells the shared import form to test the single connection rather than
            ' import with it.
            xfrm.Test = 1
            xfrm.Show()
            Me.TempGridCheckMarksSelection.ClearSelection()

        Else

            MessageBox.Show("No se puede seleccionar mas de una Conexion para el Test", "Importar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.TempGridCheckMarksSelection.ClearSelection()
            Return

        End If

    End Sub

End Class
End Namespace
