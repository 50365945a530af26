Namespace eBOOK.Controls

    ''' <summary>
    ''' Bar of the filters of a report or subset: one SelectFilterBarEditItem per filter.
    ''' </summary>
    Public Class FilterBarXtraUserControl
        Inherits DevExpress.XtraEditors.XtraUserControl

        Friend WithEvents FilterBarManager As DevExpress.XtraBars.BarManager
        Public WithEvents FilterBar As DevExpress.XtraBars.Bar

        Public Sub New()
            FilterBarManager = New DevExpress.XtraBars.BarManager()
            FilterBar = New DevExpress.XtraBars.Bar(FilterBarManager, "Filtros")
            FilterBarManager.Form = Me
            Name = "FilterBarXtraUserControl"
        End Sub

    End Class

End Namespace
