Namespace eBOOK.Controls

    ''' <summary>
    ''' Bar of the filters of a report or subset: one FilterSelectionXtraUserControl per filter,
    ''' side by side.
    ''' </summary>
    Public Class FilterBarXtraUserControl
        Inherits DevExpress.XtraEditors.XtraUserControl

        ''' <summary>
        ''' The panel that holds the filters; ItemLinks lists them.
        ''' </summary>
        Public Class FilterBarPanel
            Inherits FlowLayoutPanel

            Public ReadOnly Property ItemLinks As Control.ControlCollection
                Get
                    Return Controls
                End Get
            End Property
        End Class

        Public WithEvents FilterBar As FilterBarPanel

        Public Sub New()
            FilterBar = New FilterBarPanel With {.Dock = DockStyle.Fill, .Name = "FilterBar"}
            Controls.Add(FilterBar)
            Name = "FilterBarXtraUserControl"
        End Sub

    End Class

End Namespace
