Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' Reads the record of a menu element by its id, for the icon and the type that the menu tree
''' and the shortcuts show.
''' </summary>
Public NotInheritable Class ActivityRecord

    Private Sub New()
    End Sub

    Public Shared Function FetchRecords(ByVal Id As Integer) As DataTable
        Dim parameters As New Hashtable()
        parameters.Add("@Id", Id)
        Return SqlHelper.ExecuteDatatable("SELECT * FROM MENUS WHERE MENUID = @Id", parameters, [GLOBAL].CONFIG.EstuderConnectionString, 30)
    End Function

End Class
