Imports System.Drawing
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer

    ''' <summary>
    ''' The set-up of a satellite's database: its name, description, icon and page, and the books it
    ''' needs. ExecuteAssemblyBookStructure creates the books that are missing and checks the
    ''' fields of those that exist, reporting each book in ProgressTable and ProgressPercent; satellites
    ''' override it to add their reports, menus and ribbon.
    ''' </summary>
    Public MustInherit Class CLS_AssemblyStructure

        Public Delegate Sub ProgressPercentEventHandler(ByVal Percent As Integer)
        Public Event ProgressPercent As ProgressPercentEventHandler

        ''' <summary>The progress of ExecuteAssemblyBookStructure, in its first row (a progress window shows it).</summary>
        Public Property ProgressTable As New ProgressTableDataTable()

        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        Public Overridable Function GetAssemblyDescription() As String
            Return String.Empty
        End Function

        Public Overridable Function GetAssemblyIcon() As Image
            Return Nothing
        End Function

        Public Overridable Function GetAssemblyUrl() As String
            Return String.Empty
        End Function

        ''' <summary>Creates or checks each book of GetDefaultBookStruct; returns the number of books created.</summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim Created As Integer = 0
            Dim Books As List(Of CLS_BookStructure) = If(GetDefaultBookStruct(), New List(Of CLS_BookStructure))
            If ProgressTable Is Nothing Then ProgressTable = New ProgressTableDataTable()
            If ProgressTable.Rows.Count = 0 Then ProgressTable.Rows.Add(ProgressTable.NewProgressTableRow())
            Dim Progress As ProgressTableRow = ProgressTable(0)
            Progress("Maximum") = Books.Count
            For i As Integer = 0 To Books.Count - 1
                Progress.Message = If(Books(i) IsNot Nothing AndAlso Books(i).Book IsNot Nothing, Books(i).Book.Name, String.Empty)
                Progress.Value = i
                Dim BookCreated As Boolean
                ' The book keeps the folder its structure names, under which its data classes look it up (CLS_Conf_Bloq.GetBook).
                If Books(i) IsNot Nothing AndAlso String.IsNullOrEmpty(Books(i).Book.Folder) Then Books(i).Book.Folder = Books(i).Folder
                If Books(i) IsNot Nothing Then Call New CLS_Book().VerifyBookStruct(Books(i), BookCreated)
                If BookCreated Then Created += 1
                OnProgressPercent(CInt((i + 1) * 100 / Books.Count))
            Next
            Progress.Value = Books.Count
            Return Created
        End Function

        Protected Sub OnProgressPercent(ByVal Percent As Integer)
            RaiseEvent ProgressPercent(Percent)
        End Sub

    End Class

End Namespace
