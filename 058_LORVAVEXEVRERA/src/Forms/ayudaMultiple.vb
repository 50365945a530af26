' Shows the rows of a DataTable in a checked list so the user can tick several and returns their
' key values to the caller. The caller sets DataSource, Display and Valor before the form loads,
' because Load binds the list from them. Accepting fills Valores, sets Seleccion to "OK" or
' "ESCOGER" and disposes the form. Cancelling disposes it and leaves Seleccion empty.
Imports System.Windows.Forms
Imports System.ComponentModel


Namespace Forms
Public Class ayudaMultiple

    Dim _Display As String
    Dim _Valor As String
    Dim _Caption As String
    Dim _Datasource As DataTable
    Dim _Seleccion As String = String.Empty
    ''' <summary>
    ''' Holds the Valor column of each ticked row, in checked order, and is Nothing whenever the
    ''' selection is rejected.
    ''' </summary>
    Dim _Valores As String()

#Region "Metodo Constructor"

    Public Sub New()
        MyBase.New()
        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
    End Sub
#End Region

#Region "Propiedades"

    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
            ' The window title changes at once, so the caption can be set before or after the form
            ' is shown.
            Me.Text = _Caption
        End Set
    End Property

    Public Property DataSource() As DataTable
        Get
            Return _Datasource
        End Get
        Set(ByVal value As DataTable)
            _Datasource = value
        End Set
    End Property

    Public Property Display() As String
        Get
            Return _Display
        End Get
        Set(ByVal value As String)
            _Display = value
        End Set
    End Property

    Public Property Valor() As String
        Get
            Return _Valor
        End Get
        Set(ByVal value As String)
            _Valor = value
        End Set
    End Property

    Public ReadOnly Property Valores() As Array
        Get
            Return _Valores
        End Get
    End Property

    Public ReadOnly Property Seleccion() As String
        Get
            Return _Seleccion
        End Get
    End Property
#End Region

#Region "Eventos"
    Private Sub ayudaMultiple_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Display and Valor are column names of the DataTable. Binding happens only here, so
            ' later changes to these properties do not rebind the list.
            Me.cboAyuda.DataSource = Me._Datasource
            Me.cboAyuda.DisplayMember = _Display
            Me.cboAyuda.ValueMember = _Valor
        Catch ex As Exception
            MessageBox.Show("Error al cargar los datos" & ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Sub ayudaMultiple_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    End Sub

    Private Sub ayudaMultiple_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Dim coll As CheckedListBox.CheckedIndexCollection
        Dim i As Integer = 0

        Try
            ' Cleared first so that a rejected selection leaves Nothing here rather than an
            ' earlier result.
            _Valores = Nothing
            coll = cboAyuda.CheckedIndices
            ' Only a partial selection counts. With 5 items, ticking indices 1 and 3 gives two
            ' values and "OK", while ticking none or all 5 gives "ESCOGER".
            If coll.Count < cboAyuda.Items.Count And coll.Count <> 0 Then
                ' Bounds 0 To Count - 1 give one slot for each ticked item.
                ReDim _Valores(0 To coll.Count - 1)
                If coll.Count < _Datasource.Rows.Count Then
                    For Each item In coll
                        ' Each checked index is used directly as a row position in the DataTable,
                        ' so the list must keep the table's row order.
                        _Valores(i) = _Datasource.Rows(CInt(item))(_Valor).ToString.Trim
                        i = i + 1
                    Next
                    _Seleccion = "OK"
                Else
                    _Seleccion = "ESCOGER"
                End If
            Else
                _Seleccion = "ESCOGER"
            End If
            ' The caller reads Seleccion and Valores from the fields after the form is gone.
            Me.Dispose(True)
        Catch ex As Exception
            MessageBox.Show("Error al seleccionar los los valores " & ex.Message)
        End Try

    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Leaves Seleccion and Valores unchanged.
        Me.Dispose(True)
    End Sub

#End Region

End Class
End Namespace
