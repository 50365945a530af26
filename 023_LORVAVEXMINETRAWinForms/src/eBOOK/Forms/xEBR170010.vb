Namespace eBOOK.Forms
    ''' <summary>
    ''' The report viewer: shows the Crystal report of RPTPath over the data set ReportSource.
    ''' </summary>
    Public Class xEBR170010
        Inherits DevExpress.XtraEditors.XtraForm

        Public Property ReportSource As DataSet
        Public Property RPTPath As String = String.Empty

        Private Sub xEBR170010_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Text = IO.Path.GetFileNameWithoutExtension(RPTPath)
            Dim Report As New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Report.Load(RPTPath, CrystalDecisions.Shared.OpenReportMethod.OpenReportByDefault)
            Report.SetDataSource(ReportSource)
        End Sub
    End Class
End Namespace
