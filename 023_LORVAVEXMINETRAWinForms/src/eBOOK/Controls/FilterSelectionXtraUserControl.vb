Namespace eBOOK.Controls

    ''' <summary>
    ''' One filter of a filter bar: its name, its field type, and the editor of its value (a date
    ''' editor for date fields, a text editor for the rest).
    ''' </summary>
    Public Class FilterSelectionXtraUserControl
        Inherits DevExpress.XtraEditors.XtraUserControl

        Public Property FilterName As String = String.Empty
        Public Property FieldType As String = String.Empty

        Public WithEvents FilterEdit As DevExpress.XtraEditors.TextEdit
        Public WithEvents FilterDateEdit As DevExpress.XtraEditors.DateEdit

        Public Sub New()
            FilterEdit = New DevExpress.XtraEditors.TextEdit()
            FilterDateEdit = New DevExpress.XtraEditors.DateEdit()
            FilterEdit.Dock = DockStyle.Fill
            FilterDateEdit.Dock = DockStyle.Fill
            FilterDateEdit.Visible = False
            Controls.Add(FilterEdit)
            Controls.Add(FilterDateEdit)
            Name = "FilterSelectionXtraUserControl"
        End Sub

    End Class

End Namespace
