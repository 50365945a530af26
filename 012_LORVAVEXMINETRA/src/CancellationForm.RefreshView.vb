' Reloads the cancellations grid for the current cancellation type and rebuilds _groupedFields,
' which maps each RFC to its row keys. For the supplier-pending type, the data is refreshed before
' it is loaded. Errors appear as a warning, and the cursor and event flag are always reset.
#Region "Imports"

Imports DevExpress.XtraGrid.Columns

Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

#End Region

Partial Public NotInheritable Class CancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Atributos privados"

    Private Function RefreshCancellationView()
        Try

            CaptionLayoutItem.Text = "Descargando Datos de la Fecha: " + ReadLastVerify()
            If Me.GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor Then
                Dim oCancelacionCFDI As New CLS_CancelacionCFDI
                Me.AttachInterfaces(oCancelacionCFDI)
                ' A configured data source takes precedence; with none set, the CFDI object
                ' completes the receipt information itself.
                If Not String.IsNullOrEmpty(_cancelConfig.GeneralConfig.DataSource) Then
                    Me.ProcessCancellations(_cancelConfig.GeneralConfig.DataSource)
                Else
                    oCancelacionCFDI.AutoCompletarInformacionComprobantes()
                End If

            End If

            ' Cleared so the groups hold only rows from this reload; keys are appended, so a
            ' repeated key under one RFC appears twice.
            Me._groupedFields.Clear()

            GridControl1.DataSource = LoadCancellations(True)

            If Not GridControl1.DataSource Is Nothing Then
                Dim dtbFacturas As DataTable = TryCast(GridControl1.DataSource, DataTable)
                If dtbFacturas IsNot Nothing Then
                    For Each dr As DataRow In dtbFacturas.Rows
                        ' RFCEMISOR groups the client-pending type; REP_FTE groups every other
                        ' type.
                        Dim sRFC As String = dr.Item(If(Me.GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, "RFCEMISOR".ToUpper(), "REP_FTE".ToUpper())).ToString
                        Dim sClave As String = dr.Item("clave".ToUpper()).ToString

                        ' Rows with a null or blank key are skipped, so an RFC whose keys are all
                        ' blank gets no entry.
                        If Not IsDBNull(dr.Item("clave".ToUpper())) AndAlso Not String.IsNullOrWhiteSpace(dr.Item("clave".ToUpper())) Then
                            If Me._groupedFields.ContainsKey(sRFC) Then
                                Me._groupedFields.Item(sRFC).Add(sClave)
                            Else
                                Me._groupedFields.Add(sRFC, New List(Of String) From {sClave})
                            End If
                        End If
                    Next
                End If

            End If

            Try
                ' Layout is keyed by form name and type; a restore failure is ignored so the
                ' loaded data still shows.
                Call New CLS_xtraGridControl().RestoreDevexpressLayout(Me.Name, CStr(Me.GetCancelationType()), GridView1)
            Catch
                'Continuar
            End Try

        Catch ex As Exception
            MessageBox.Show($"No fue posible cargar la información:{vbCr}{ex.Message}", "Cancelaciones", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Function


#End Region

End Class
