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
    End Class
End Namespace
