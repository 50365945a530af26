Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>The tabs (pages) of each integrator configuration (book iIntegradorPestanas).</summary>
    Public Class CLS_IntegradorPestanasDAL
        Inherits CLS_BookDAL(Of CLS_IntegradorPestanasInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL.m_BookName
            End Get
        End Property

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_IntegradorPestanasInfo
            Return GetById(Id)
        End Function

        ''' <summary>The Id of the configuration's tab with this name (0 when none).</summary>
        Public Function GetTabId_ByIntregadorIdAndTabName(ByVal IdIntegrador As Integer, ByVal PageName As String) As Integer
            Dim Tab As CLS_IntegradorPestanasInfo = Record(String.Format("{0} = @p0 AND {1} = @p1", Column("IdConfiguracion"), Column("PageName")), IdIntegrador, PageName)
            Return If(Tab Is Nothing, 0, Tab.Id)
        End Function

        Public Function Insert(ByVal Additional As CLS_IntegradorPestanasInfo) As Integer
            Return InsertRecord(Additional)
        End Function

        Public Function Update(ByVal Additional As CLS_IntegradorPestanasInfo) As Integer
            Return UpdateRecord(Additional)
        End Function

        Public Function FindBy(ByVal Additional As CLS_IntegradorPestanasInfo) As List(Of CLS_IntegradorPestanasInfo)
            Return Search(Additional)
        End Function

        Public Function GetSimpleReport() As DataTable
            Return HelpTable("IdConfiguracion", "PageName", "PageDescription", "BookId", "ViewId", "OrderIndex")
        End Function

        Public Function GetSimpleReportByIdConfig(ByVal IdConfig As Integer) As DataTable
            Dim Report As DataTable = GetSimpleReport()
            Report.DefaultView.RowFilter = String.Format("IdConfiguracion = {0}", IdConfig)
            Return Report.DefaultView.ToTable()
        End Function
    End Class
End Namespace
