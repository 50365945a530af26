' Lets the user pick a start and end date and launches an import for that range, using the
' configuration list and company flag that the caller sets through the properties. On the import
' click the dates become yyyyMMdd numbers. If Test is 1 they go to a test dialog. Otherwise, after
' the user confirms, they go to a progress dialog, whose result tables are then shown in a viewer
' dialog. A shared bEnableEvents flag is cleared while the import runs and restored afterwards.
Namespace Forms
Public Class xSYSALIX380010

    ''' <summary>
    ''' Import configuration entries, handed unchanged to whichever dialog runs; the caller must set
    ''' them before clicking import.
    ''' </summary>
    Dim m_List_dbConf As New List(Of Facturak.Entity.CLS_Conf_Import_SPInfo)
    Public m_MultiEmpresa As Integer = 0
    ''' <summary>
    ''' Only the value 1 sends the click to the test dialog; any other value runs the confirmed
    ''' import path.
    ''' </summary>
    Public m_Test As Integer = 0

    Public Property List_dbConf As List(Of Facturak.Entity.CLS_Conf_Import_SPInfo)
        Get
            Return m_List_dbConf
        End Get
        Set(value As List(Of Facturak.Entity.CLS_Conf_Import_SPInfo))
            m_List_dbConf = value
        End Set
    End Property

    Public Property MultiEmpresa As Integer
        Get
            Return m_MultiEmpresa
        End Get
        Set(value As Integer)
            m_MultiEmpresa = value
        End Set
    End Property

    Public Property Test As Integer
        Get
            Return m_Test
        End Get
        Set(value As Integer)
            m_Test = value
        End Set
    End Property


    Private Sub xSYSALIX380010_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Both pickers start at today, so the default range covers a single day.
        DateEditFHAFIN.EditValue = Now.Date
        DateEditFHAINI.EditValue = Now.Date
        FormNameBarStaticItem.Caption = Name
    End Sub

    Private Sub SimpleButtonCancelar_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonCancelar.Click
        Close()
    End Sub

    Private Sub SimpleButtonImportar_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonImportar.Click

        Dim BussinesLayer As New Core.BusinessLayer.CLS_gConf_ImportVirtualBAL
        Dim EntityObject As New Facturak.Entity.CLS_gConf_ImportVirtualInfo
        Dim BussinesMaestraLayer As New Core.BusinessLayer.CLS_gMaestraBAL

        Dim Fecha_Inicial As String
        Dim Fecha_Final As String

        Dim Dt_Concentrado_Met As New DataTable
        Dim Dt_Result_Det As New DataTable
        ' Each part is zero-padded, so CInt gives an eight-digit number whose numeric order
        ' matches calendar order. These conversions sit outside the Try, so a failure here is not
        ' caught by this handler. Nothing checks that the start is not after the end.
        Fecha_Inicial = CDate(DateEditFHAINI.EditValue).ToString("yyyy") & CDate(DateEditFHAINI.EditValue).ToString("MM") & CDate(DateEditFHAINI.EditValue).ToString("dd")
        Fecha_Final = CDate(DateEditFHAFIN.EditValue).ToString("yyyy") & CDate(DateEditFHAFIN.EditValue).ToString("MM") & CDate(DateEditFHAFIN.EditValue).ToString("dd")

        ' When the flag is False, for example during a running import, the click does nothing.
        If bEnableEvents = True Then
            Try

                If m_Test = 1 Then

                    Dim x As New TestFenreVik
                    x.FHAINI = CInt(Fecha_Inicial)
                    x.FHAFIN = CInt(Fecha_Final)
                    x.MultiEmpresa = m_MultiEmpresa
                    x.List_dbConf = List_dbConf
                    x.ShowDialog()
                    x.Dispose()

                Else


                    If MessageBox.Show("¿Desea Iniciar el Proceso de Importacion?", "Importar", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then


                        SetProgramMessage("Actualizando gMaestra...")
                        Windows.Forms.Application.DoEvents()
                        ' Events are disabled only after confirmation. The Finally below
                        ' re-enables them on every path, including the test and cancelled paths.
                        bEnableEvents = False
                        Cursor = Cursors.WaitCursor

                        Dim xFrmFenreVik As New ProgressBarFenreVik
                        xFrmFenreVik.FHAINI = CInt(Fecha_Inicial)
                        xFrmFenreVik.FHAFIN = CInt(Fecha_Final)
                        xFrmFenreVik.MultiEmpresa = m_MultiEmpresa
                        xFrmFenreVik.List_dbConf = List_dbConf
                        xFrmFenreVik.ShowDialog()
                        ' The summary table is copied so the viewer keeps independent data after
                        ' the progress form is disposed. The detail table is passed by reference.
                        Dt_Concentrado_Met = xFrmFenreVik.Dt_Concentrado.Copy
                        Dt_Result_Det = xFrmFenreVik.Dt_Result_Det
                        xFrmFenreVik.Dispose()

                        Dim xFrmVisor As New Visor_FenreVik
                        xFrmVisor.GridControlResultados.DataSource = Dt_Concentrado_Met
                        xFrmVisor.GridControlDetalles.DataSource = Dt_Result_Det
                        ' Opens all groups so grouped summary rows show expanded at once.
                        xFrmVisor.GridView1.ExpandAllGroups()
                        xFrmVisor.ShowDialog()
                        xFrmVisor.Dispose()

                    Else

                        MessageBox.Show("Proceso Cancelado", "Importar", MessageBoxButtons.OK)

                    End If
                End If

            Catch ex As Exception
                ' Any error from the dialogs is shown as a message. Cleanup still runs in the
                ' Finally.
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True
                SetProgramMessage("")
            End Try
        End If

    End Sub

End Class
End Namespace
