' Lets the user create or edit one classification grouping and save it under an existing parent
' grouping. On load, the form either starts a new CLS_AgrupacionesInfo or copies the supplied one
' into the editors, then fills the origin and voucher-type lists and applies any preset values.
' Saving validates the editors, finds the parent among all stored groupings, copies the editor
' values into the same info object, saves it through CLS_AgrupacionesBAL and logs the event text
' chosen at load. bEnableEvents is cleared while a handler runs and restored in Finally, so
' re-entrant calls skip their work.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms


Namespace Forms
Public Class ClassificationSettingsForm2

    ''' <summary>
    ''' Log event text chosen in Load (add or edit) and passed to the bitácora only when a save
    ''' succeeds.
    ''' </summary>
    Dim Evento As String = ""
#Region " Propiedades "
    Private m_AgrupacionInfo As CLS_AgrupacionesInfo
    ''' <summary>
    ''' Set by the caller before the form loads to edit an existing grouping; if left Nothing, Load
    ''' creates a new one. Save writes the editor values back into this same object.
    ''' </summary>
    Public Property AgrupacionInfo() As CLS_AgrupacionesInfo
        Get
            Return m_AgrupacionInfo
        End Get
        Set(ByVal value As CLS_AgrupacionesInfo)
            m_AgrupacionInfo = value
        End Set
    End Property
    Private m_Origen As String
    ''' <summary>
    ''' Optional preset for the origin combo. It is applied after any edited values, so it overrides
    ''' them.
    ''' </summary>
    Public Property Origen() As String
        Get
            Return m_Origen
        End Get
        Set(ByVal value As String)
            m_Origen = value
        End Set
    End Property
    Private m_TipoComprobante As String
    Public Property TipoComprobante() As String
        Get
            Return m_TipoComprobante
        End Get
        Set(ByVal value As String)
            m_TipoComprobante = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' The body runs only when both bStart and bEnableEvents are True. Both are cleared while
    ''' loading and set back to True in Finally, even after an error message.
    ''' </summary>
    Private Sub ClassificationSettingsForm2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    SetProgramMessage("Obteniendo información")

                    FormNameBarStaticItem.Caption = Name

                    If m_AgrupacionInfo Is Nothing Then
                        m_AgrupacionInfo = New CLS_AgrupacionesInfo
                        Evento = "Agregar agrupación"
                    Else
                        ' Must run before LoadOrigenTipoComprobante so that the preset Origen and
                        ' TipoComprobante properties take precedence over the stored values.
                        IsEditing()
                        Evento = "Editar agrupación"
                    End If

                    LoadOrigenTipoComprobante()

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage("")
                End Try
            End If
        End If
    End Sub

#Region "Bar Buttons"
    Private Sub SaveBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If FormsIsValid() Then
                    Dim BAL As New CLS_AgrupacionesBAL()
                    Dim AgrupacionList = BAL.GetEntityObjects()
                    ' The parent is the grouping whose Origen and TipoComprobante match the combos
                    ' and whose Nombre equals the voucher type itself. For example, Clientes with
                    ' ingreso looks for a record named ingreso under Clientes.
                    Dim Agrupacion = AgrupacionList.Find(Function(x) x.Origen = OrigenComboBoxEdit.EditValue And x.TipoComprobante = TipoComprobanteComboBoxEdit.EditValue And x.Nombre = TipoComprobanteComboBoxEdit.EditValue)
                    If Agrupacion IsNot Nothing AndAlso Agrupacion.Id > 0 Then
                        With m_AgrupacionInfo
                            .Descripcion = DescriptionMemoEdit.Text
                            .Nombre = NameTextEdit.Text
                            .ParentId = Agrupacion.Id
                            .Origen = OrigenComboBoxEdit.EditValue
                            .TipoComprobante = TipoComprobanteComboBoxEdit.EditValue
                        End With

                        ' When Save returns 0 or less, nothing is logged and the form stays open
                        ' with no message.
                        Dim result = BAL.Save(m_AgrupacionInfo)
                        If result > 0 Then
                            CLS_BitacoraBAL.PushBitacora(Evento, m_AgrupacionInfo.Nombre, "", 0, "OK", m_AgrupacionInfo.Origen, "")
                            MessageBox.Show("Clasificación actualizada.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.Close()
                        End If
                    Else
                        ' Reaches the Catch below, which shows this text in a message box.
                        Throw New Exception(String.Format("No encontre una clasificación del tipo {0} {1}", OrigenComboBoxEdit.EditValue, TipoComprobanteComboBoxEdit.EditValue))
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub
#End Region
#Region "Funciones cedis"
    ''' <summary>
    ''' Returns True or throws. After focus moves to the empty editor, the caller's Catch shows the
    ''' message. The voucher type is not checked here.
    ''' </summary>
    Private Function FormsIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(NameTextEdit.Text) Then
                NameTextEdit.Focus()
                Throw New Exception("Debe establecer un nombre.")
            End If
            If String.IsNullOrEmpty(OrigenComboBoxEdit.EditValue) Then
                OrigenComboBoxEdit.Focus()
                Throw New Exception("Debe establecer un origen")
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Private Sub LoadOrigenTipoComprobante()
        ' These fixed strings are the only choices the combos list.
        Dim OrigenList As String() = New String() {"Clientes", "Proveedores", "Recibos de Nómina"}
        Dim TipoComprobanteList As String() = New String() {"ingreso", "egreso", "traslado"}
        OrigenComboBoxEdit.Properties.DataSource = OrigenList
        TipoComprobanteComboBoxEdit.Properties.DataSource = TipoComprobanteList

        If Not String.IsNullOrEmpty(Origen) Then
            OrigenComboBoxEdit.EditValue = Origen
        End If

        If Not String.IsNullOrEmpty(TipoComprobante) Then
            TipoComprobanteComboBoxEdit.EditValue = TipoComprobante
        End If

    End Sub
    Private Sub IsEditing()
        With m_AgrupacionInfo
            NameTextEdit.Text = .Nombre
            DescriptionMemoEdit.Text = .Descripcion
            OrigenComboBoxEdit.EditValue = .Origen
            TipoComprobanteComboBoxEdit.EditValue = .TipoComprobante

        End With
    End Sub
#End Region


End Class
End Namespace
