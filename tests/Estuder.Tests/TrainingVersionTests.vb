Imports System.Reflection

''' <summary>
''' The training programs' window (TrainingProjectForm): a training program whose version is newer
''' than the one the window serves (1.5.3) only offers the videos; the versions compare by their
''' numbers, not as text.
''' </summary>
Public Class TrainingVersionTests

    Private Shared Function Member(ByVal Window As TrainingProjectForm, ByVal Name As String) As Object
        Return GetType(TrainingProjectForm).GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window)
    End Function

    <Fact>
    Public Sub A_training_program_of_a_newer_two_digit_version_only_offers_the_videos()
        Using Window As New TrainingProjectForm(), Closer As New DialogCloser()
            ' One row, its status column holding the version, bound as the window binds its list.
            Dim Status As String = CType(Member(Window, "StatusColumn"), DevExpress.XtraGrid.Columns.GridColumn).FieldName
            Dim Rows As New DataTable()
            Rows.Columns.Add(Status, GetType(String))
            Rows.Rows.Add("1.10.0")
            CType(Member(Window, "GridControl"), DevExpress.XtraGrid.GridControl).DataSource = Rows
            GetType(TrainingProjectForm).GetMethod("HyperLinkEditItem_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Window, Nothing)
            Assert.Contains("In this version (1.5.3) the training program is not available. Would you like to see the training videos?", Closer.Texts)
        End Using
    End Sub

End Class
