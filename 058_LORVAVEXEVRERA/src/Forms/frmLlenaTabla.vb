Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
    ''' <summary>
    ''' Runs Query on ConnString and lets the user edit the rows in a grid; Tabla returns the
    ''' table as it was left.
    ''' </summary>
    Public Class frmLlenaTabla
        Inherits Form

        Private ReadOnly m_Tabla As DataTable
        Private ReadOnly grdDatos As New DataGridView With {.Dock = DockStyle.Fill}
        Private ReadOnly btnAceptar As New Button With {.Text = "Aceptar", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

        Public Sub New(ByVal Query As String, ByVal ConnString As String)
            m_Tabla = SqlHelper.ExecuteDatatable(Query, ConnString)
            Text = "Llenar tabla"
            Size = New Size(600, 420)
            StartPosition = FormStartPosition.CenterScreen
            grdDatos.DataSource = m_Tabla
            Controls.AddRange(New Control() {grdDatos, btnAceptar})
            AcceptButton = btnAceptar
        End Sub

        Public Function Tabla() As DataTable
            grdDatos.EndEdit()
            Return m_Tabla
        End Function
    End Class
End Namespace
