Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBOOK.Forms
    ''' <summary>The integrator screen: the documents of the book an integrator configuration names.</summary>
    Public Class xEBC860010
        Inherits DevExpress.XtraEditors.XtraForm

        Public ReadOnly CtrL_SeguimientoEmpresas1 As New CTRL_SeguimientoEmpresas With {.Dock = DockStyle.Fill}

        Public Sub New()
            ClientSize = New Size(800, 500)
            Controls.Add(CtrL_SeguimientoEmpresas1)
        End Sub
    End Class

    ''' <summary>The documents of the integrator's book, as a grid.</summary>
    Public Class CTRL_SeguimientoEmpresas
        Inherits UserControl

        Public Property idConfigIntegrador As Integer

        Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New()
            Controls.Add(Grid)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            Dim Info As CLS_IntegradorConfigInfo = New CoreFoundation.eBook.DataLayer.InternalBooks.CLS_IntegradorConfigDAL().GetById(idConfigIntegrador)
            If Info Is Nothing Then Exit Sub
            Dim ConnectionString As String = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim TableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBookName(Info.BookId))
            Grid.DataSource = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}]", TableName), ConnectionString)
        End Sub
    End Class
End Namespace
