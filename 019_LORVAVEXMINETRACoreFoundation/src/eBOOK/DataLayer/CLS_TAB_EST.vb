Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.DataLayer
    ''' <summary>The help table TabEst of the book database; CLS_HELP reads it as help look-ups.</summary>
    Public Class CLS_TAB_EST
        Public Const TableName As String = "TabEst"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>Stores a new help; returns its Id.</summary>
        Public Function Insert(ByVal HelpInfo As CLS_TabEstInfo) As Integer
            HelpInfo.Id = InsertEntity(ConnectionString, TableName, HelpInfo, "Id")
            Return HelpInfo.Id
        End Function

        ''' <summary>The helps matching every property of the filter that differs from a new help's.</summary>
        Public Function FindBy(ByVal HelpInfo As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, HelpInfo)
        End Function

        Public Function Update(ByVal HelpInfo As CLS_TabEstInfo) As Integer
            UpdateEntity(ConnectionString, TableName, HelpInfo, "Id")
            Return HelpInfo.Id
        End Function

        ''' <summary>The book a field bound to another book's field takes its values from: that book's Id (0 when there is none).</summary>
        Public Function GetBindingId(ByVal BookName As String, ByVal KeyField As String, ByVal DescriptionField As String) As Integer
            Return New CLS_Conf_Bloq(ConnectionString).GetBookId(BookName)
        End Function
    End Class
End Namespace
