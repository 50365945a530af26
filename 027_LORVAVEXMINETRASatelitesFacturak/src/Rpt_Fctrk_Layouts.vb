''' <summary>
''' The typed reports whose designer classes and .rpt layouts the first commit lacks. Each names
''' the layout of its own name; the layouts are not in the repository (README), so loading one
''' fails as a missing report would.
''' </summary>
Public MustInherit Class Rpt_Fctrk_Layout
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return Me.GetType().Name & ".rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class

Public Class Rpt_Fctrk_GetImportResult_v1_0 : Inherits Rpt_Fctrk_Layout : End Class
Public Class Rpt_Fctrk_GetResultFile01 : Inherits Rpt_Fctrk_Layout : End Class
Public Class Rpt_Fctrk_GetResultFile_v1_4 : Inherits Rpt_Fctrk_Layout : End Class
Public Class Rpt_Fctrk_ProdByClient : Inherits Rpt_Fctrk_Layout : End Class
Public Class Rpt_Fctrk_ProdByClient_01 : Inherits Rpt_Fctrk_Layout : End Class
