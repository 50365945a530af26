' Prepares the bulk XML import form and checks the status of imported vouchers. LoadImportOptions
' reads the general configuration into the form's shared generalConfigInfo field. It creates any
' missing error and processed folders and copies the auto-import flags into the check boxes. It
' then either fills the branch lookup from the aud_sucursales book or falls back to three folder
' paths split from ImportXmlPath. GetDirectoryFiles shows a wait form, hands the loop to
' ImportarXMLBULK and closes the form in Finally. ValidarDocumento rebuilds a gMaestra object from
' a grid row, asks EstatusAnteSAT for its status and records a recognized result through
' ActualizarFechaCambioEstatus.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraLayout.Utils
Imports DevExpress.Utils
Imports System.Xml


Namespace Forms
Partial Public Class BulkXmlImportForm
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    ' ''' <summary>
    ' ''' Muestra la primera pestaña, con las opciones generales para importar marcando la primera opción con una configuración general. Si no existe en la configuración general, se marca con la predeterminada.
    ' ''' </summary>
    Private Sub LoadImportOptions()

        ' The configuration is kept in form fields rather than locals, so other members of the
        ' partial class read the same settings after the form loads.
        generalConfigBAL = New CLS_GeneralConfigBAL
        generalConfigInfo = generalConfigBAL.GetGeneralConfig


        'pestaña 2
        m_DataSource = CreateSourceTable()
        ' The grid is bound to a fresh table from CreateSourceTable each time the options load, so
        ' rows from an earlier load are not kept.
        ValidatedFilesGridControl.DataSource = m_DataSource

        'armando la interfaz
        If generalConfigInfo IsNot Nothing Then
            With generalConfigInfo
                ' Directory.CreateDirectory also creates missing parent folders; an empty or
                ' invalid path makes it throw out of this method.
                If Not Directory.Exists(.ImportErrorPath) Then
                    'El directorio no existe...lo creo...
                    Directory.CreateDirectory(.ImportErrorPath)
                End If

                If Not Directory.Exists(.ImportProcesedPath) Then
                    'El directorio proceso no exites...lo creo...
                    Directory.CreateDirectory(.ImportProcesedPath)
                End If

                ImportErrorPathButtonEdit.Text = .ImportErrorPath
                ImportProcesedPathButtonEdit.Text = .ImportProcesedPath
            End With
        End If

        If generalConfigInfo IsNot Nothing Then
            With generalConfigInfo
                ' IIf evaluates both branches and returns Object, which is converted back to
                ' Boolean for Checked; a DBNull setting leaves the box unchecked.
                ClienteCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportClient), .AutoImportClient, False)
                ProveedorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportSupplier), .AutoImportSupplier, False)
                TrabajadorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportTrabajador), .AutoImportTrabajador, False)
                ProductoCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportProducts), .AutoImportProducts, False)
                ProdProveedorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportSupplierProducts), .AutoImportSupplierProducts, False)
                ProdTrabajadorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportTrabajadorProducts), .AutoImportTrabajadorProducts, False)
                ChkEValidaEstatusSAT.Checked = IIf(Not IsDBNull(.ValidarEstatusSAT), .ValidarEstatusSAT, False)
            End With
        End If

        Dim book As New CLS_Book
        Dim booksucursal As CLS_BookDataset = Nothing

        ' The branch book is opened only if it exists; otherwise booksucursal stays Nothing and
        ' the Else branch shows the folder boxes instead.
        If book.ChkifBookExists("aud_sucursales") Then
            booksucursal = New CLS_BookDataset("aud_sucursales", "")
        End If

        ' The lookup shows each branch's Nombre and stores its NUM_DOC as the edit value.
        If booksucursal IsNot Nothing AndAlso booksucursal.HeaderTable.Rows.Count > 0 Then
            SucursalLookUpEdit.Properties.DataSource = booksucursal.HeaderTable
            SucursalLookUpEdit.Properties.DisplayMember = "Nombre"
            SucursalLookUpEdit.Properties.ValueMember = "NUM_DOC"
            ' The missing column only raises a warning; the lookup is still filled and usable.
            If Not booksucursal.HeaderTable.Columns.Contains("ImportFilePath") Then
                MessageBox.Show("Para que la importación funcione por sucursal, deber crear y configurar el campo [ImportFilePath] en el book [Aud_Sucursales].")
            End If
            ' bEnableEvents is set before EditValue is assigned, so the change raised by that
            ' assignment already sees the flag as True.
            If SucursalParam IsNot Nothing Then
                bEnableEvents = True
                SucursalLookUpEdit.EditValue = CDec(SucursalParam)
                End
            End If
        Else
            'Se debe de configurar el boton anterior
            SucursalLayoutControlItem.Visibility = LayoutVisibility.Never
            ' With no branches, the branch selector is hidden and RibbonPageGroup2 is shown in its
            ' place.
            RibbonPageGroup2.Visible = True
            If generalConfigInfo IsNot Nothing Then
                With generalConfigInfo
                    Dim path As String = ""
                    Dim pathRecibidas As String = ""
                    Dim pathRecibos As String = ""

                    Try
                        'DIRECTORIO EMITIDAS
                        path = generalConfigInfo.ImportXmlPath.Split(",")(0)
                        If Not Directory.Exists(path) Then
                            ' If the folder is not found, the part after its root is kept and
                            ' placed on the drive of the current directory. For example,
                            ' "E:\Datos\Emitidas" with current directory "C:\App" becomes "C:\" +
                            ' "Datos\Emitidas". A path with no root is kept whole after the new
                            ' root.
                            Dim relative As String = path.Substring(System.IO.Path.GetPathRoot(path).Length)
                            Dim root As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            path = root + relative
                        End If
                    Catch ex As Exception
                    End Try

                    ' The received folder follows the same re-rooting rule, using the second
                    ' comma-separated part.
                    Try
                        'DIRECTORIO RECIBIDAS
                        pathRecibidas = generalConfigInfo.ImportXmlPath.Split(",")(1)
                        If Not Directory.Exists(pathRecibidas) Then
                            Dim relative As String = pathRecibidas.Substring(System.IO.Path.GetPathRoot(pathRecibidas).Length)
                            Dim root As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            pathRecibidas = root + relative
                        End If
                    Catch ex As Exception
                    End Try

                    ' The receipts folder follows the same re-rooting rule, using the third
                    ' comma-separated part.
                    Try
                        'DIRECTORIO RECIBOS
                        pathRecibos = generalConfigInfo.ImportXmlPath.Split(",")(2)
                        If Not Directory.Exists(pathRecibos) Then
                            Dim relative As String = pathRecibos.Substring(System.IO.Path.GetPathRoot(pathRecibos).Length)
                            Dim root As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            pathRecibos = root + relative
                        End If
                    Catch ex As Exception
                    End Try

                    ' The paths are shown even if a re-rooted folder still does not exist; no
                    ' folder is created for them here.
                    ImportXmlPathButtonEdit.Text = path
                    ImportXMLRecibidasEdit.Text = pathRecibidas
                    ImportXMLRecibosEdit.Text = pathRecibos
                End With
            End If
        End If
    End Sub

    ' ''' <summary>
    ' ''' El metodo que recibe un folder, rastrea todos los archivos según el patron indicado (Actualmente se usa el patron Estándar de xml) y llama el metodo para crear un objeto xml y guardarlo en la base de datos.
    ' ''' </summary>
    ' ''' <param name="Directory">URL (Path) del directorio a rastrear.</param>
    Private Sub GetDirectoryFiles(ByVal Directory As String, ByVal MoveXML As Boolean)
        ' Any failure is rethrown as a new Exception whose message carries the original message
        ' and stack trace as text.
        Try

            SetProgramMessage("Obteniendo información del directorio...")

            Dim generalConfigBAL As New CLS_GeneralConfigBAL
            SetProgramMessage("Obteniendo información de la configuración general...")
            Dim generalConfigInfo As CLS_GeneralConfigInfo = generalConfigBAL.GetGeneralConfig

            ' The wait form is shown before the import, and DoEvents lets it paint before the long
            ' import blocks the UI thread.
            SplashScreenManager2.ShowWaitForm()
            SplashScreenManager2.SetWaitFormCaption("Obteniendo informacion del  comprobante")
            Application.DoEvents()

            SetProgramMessage("Inicia el ciclo entre los documentos...")
            ' The directory is passed through unchanged, with False as the second argument.
            ImportarXMLBULK(Directory, False)

        Catch ex As Exception
            Throw New Exception($"{ex.Message}: {vbCrLf}{ex.StackTrace}")
        Finally
            ' Finally clears the status message and closes the wait form only if it is visible, so
            ' it also runs cleanly when the failure came before ShowWaitForm.
            SetProgramMessage("")
            If SplashScreenManager2.IsSplashFormVisible Then
                SplashScreenManager2.CloseWaitForm()
            End If
        End Try
    End Sub

    Private Sub ImportXMLRecibidasEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibidasEdit.ButtonClick
        Try
            ' A cancelled dialog or an empty SelectedPath leaves the box unchanged.
            If FolderBrowserDialog1.ShowDialog() <> DialogResult.OK OrElse String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Return
            Else
                Dim MyImportPath As DevExpress.XtraEditors.ButtonEdit
                ' sender is the edit whose button was clicked, so this code fills whichever box
                ' raised the event.
                MyImportPath = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                MyImportPath.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub ImportXMLRecibosEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibosEdit.ButtonClick
        Try
            ' This handler behaves the same as the received-folder one.
            If FolderBrowserDialog1.ShowDialog() <> DialogResult.OK OrElse String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Return
            Else
                Dim MyImportPath As DevExpress.XtraEditors.ButtonEdit
                MyImportPath = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                ' The selected folder goes into the sending edit, in the same way as in the
                ' received-folder handler.
                MyImportPath.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Checks one imported voucher's status and saves it when a recognized status comes back.
    ''' </summary>
    Private Sub ValidarDocumento(ByVal Row As DataRow)


        Dim CompaniasBAL As New CLS_CompaniaBAL
        Dim InformacionCompaniaInfo As CLS_CompaniaInfo = CompaniasBAL.GetCompaniaInfo
        ' A configured company is required; Nothing or an Id of 0 throws before any XML is parsed.
        If InformacionCompaniaInfo Is Nothing OrElse InformacionCompaniaInfo.Id = 0 Then
            Throw New Exception("No tiene una empresa configurada.")
        End If

        Dim CFDBAL As New CLS_gMaestraBAL
        '' tengo que validar los estatus de los comprobantes..
        Dim ComprobanteInfo As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row) ''aqui lleno mi objeto con los datos que tenia del xml..

        ''NOTA: EL NUMERO DOC DEL GUARDATA ES EL ID DEL CFD Y DEL XML.

        ComprobanteInfo.ID = Row.Item("num_doc")
        If Not ComprobanteInfo Is Nothing Then

            Dim estataus, isCancelado As Boolean
            Dim cont, cont2, contvig, contcanc As Integer
            Dim xmlcontent As Boolean = True
            Dim estatus_passed As Boolean = False


            ''FORMA 1
            Dim maestraBAL As New CLS_gMaestraBAL
            Dim xmldoc As New XmlDocument()
            Dim ds As New DataSet()
            ' LoadXml throws an XmlException if the stored XML is not well formed, before any
            ' status query is made.
            xmldoc.LoadXml(ComprobanteInfo.XML)

            Dim xmlComprobanteInfo As New CLS_ComprobanteInfo
            xmlComprobanteInfo.CFDXML = ComprobanteInfo.XML

            Dim ioBal As New CLS_IoXMLBAL
            ' The DataSet is read from xmlComprobanteInfo.CFDXML after RemoveAddendaNode has been
            ' applied to it, so the addenda does not reach ReadXml.
            ioBal.RemoveAddendaNode(xmlComprobanteInfo)
            Dim x As New StringReader(xmlComprobanteInfo.CFDXML)
            ds.ReadXml(x)

            Dim dtr As New DataTable

            ' ds.Tables(0) is the first table that ReadXml infers. The total comes from its first
            ' row's "total" column, converted from text to Decimal under the current culture; for
            ' example, "1160.00" gives 1160.
            dtr = ds.Tables(0)
            Dim total As Decimal = dtr.Rows(0).Item("total").ToString

            Dim gBAL As New CLS_ComprobanteBAL

            Dim CFDBAL2 As New CLS_gMaestraBAL 'creamos objeto

            ' The status query uses the issuer RFC, the receiver RFC, the total and the uuid
            ' together.
            Dim est As String = gBAL.EstatusAnteSAT(ComprobanteInfo.RFCEmisor, ComprobanteInfo.RFCReceptor, total, ComprobanteInfo.uuid)

            ' Only the exact strings "VIGENTE" and "CANCELADO" count as a status. Any other
            ' result, including an empty one, leaves estatus_passed False, and nothing is saved.
            If est = "VIGENTE" Or est = "CANCELADO" Then
                estatus_passed = True
                If est = "VIGENTE" Then estataus = True
                If est = "CANCELADO" Then estataus = False
            End If


            If estatus_passed Then
                ' A cancelled voucher still gets IsValid True. Here IsValid marks a recognized
                ' status, not an active voucher.
                If estataus = False Then
                    cont2 = cont2 + 1
                    ComprobanteInfo.Cancelado = True
                    ComprobanteInfo.Informacion = "Cancelado"
                    ComprobanteInfo.IsValid = True
                Else 'VIGENTE O CANCELADO ENTONCES ENTRA AQUI PERO VIGENTE NO VALIDARA 

                    ComprobanteInfo.Cancelado = False
                    ComprobanteInfo.Informacion = "Documento Válido."
                    ComprobanteInfo.IsValid = True
                End If

                Dim result_act As Integer = 0
                ' The status change is saved only when the status was recognized, after Cancelado,
                ' Informacion and IsValid have been set.
                result_act = CFDBAL2.ActualizarFechaCambioEstatus(ComprobanteInfo)
                If result_act > 0 Then
                End If
            Else
                cont = cont + 1
            End If
            ' DoEvents lets the form repaint between rows when this method is called in a loop.
            Application.DoEvents()
        End If

    End Sub

End Class
End Namespace
