Namespace eBook.BusinessLayer
    ''' <summary>
    ''' The set-up of a satellite's database: its name, description, icon and page, and the books it
    ''' needs. ExecuteAssemblyBookStructure creates the books that are missing and checks the
    ''' fields of those that exist, reporting each book in ProgressTable; satellites override it to
    ''' add their reports, menus and ribbon.
    ''' </summary>
    Public MustInherit Class CLS_AssemblyStructure
        Public MustOverride Function GetAssemblyDescription() As String
        Public MustOverride Function GetAssemblyIcon() As System.Drawing.Image
        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetAssemblyUrl() As String
        Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        ''' <summary>The progress of ExecuteAssemblyBookStructure, in its first row (a progress window shows it).</summary>
        Public ReadOnly Property ProgressTable As New PROCNASA.Data.GeneralTables.ProgressTableDataTable()

        ''' <summary>Creates or checks each book of GetDefaultBookStruct; returns the number of books created.</summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim Created As Integer = 0
            Dim Books As List(Of CLS_BookStructure) = If(GetDefaultBookStruct(), New List(Of CLS_BookStructure))
            If ProgressTable.Rows.Count = 0 Then ProgressTable.Rows.Add(ProgressTable.NewProgressTableRow())
            Dim Progress As PROCNASA.Data.GeneralTables.ProgressTableRow = ProgressTable(0)
            Progress("Maximum") = Books.Count
            For i As Integer = 0 To Books.Count - 1
                Progress.Message = If(Books(i).Book IsNot Nothing, Books(i).Book.Name, String.Empty)
                Progress.Value = i
                Dim BookCreated As Boolean
                Call New CLS_Book().VerifyBookStruct(Books(i), BookCreated)
                If BookCreated Then Created += 1
            Next
            Progress.Value = Books.Count
            Return Created
        End Function
    End Class
End Namespace
