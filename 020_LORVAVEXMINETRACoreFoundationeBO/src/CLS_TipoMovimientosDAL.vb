' Builds an Id/Descripcion lookup table of movement types, resolving the physical table name
' through CLS_MAESTRA before querying the system database.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Namespace eBOOK.DataLayer.InternalBooks

Public Class CLS_TipoMovimientosDAL
    Public Const BookName As String = "eTipoMovimiento"
    Public Const HeaderTableName As String = "eTipoMovimiento"
    Public Function GetSimpleHelpTable() As DataTable
        Try
            Dim oBook As New CLS_MAESTRA() With {.ConnectionString = CONFIG.SystemConnectionString}
            Dim table = oBook.GetHeaderTableName(HeaderTableName)
            ' Rows with num_doc zero or below are left out of the list.
            Dim sSQL = $"select {"Num_Doc"} as Id, {"Descripcion"} as Descripcion From {table} where num_doc > 0 ;"
            Return DataAccess.SqlHelper.ExecuteDatatable(sSQL, CONFIG.SystemConnectionString)
        Catch ex As Exception
            ' The class and method prefix marks the failing spot in both the console output and
            ' the rethrown exception.
            Dim msg = $"CLS_TipoMovimientosDAL.GetSimpleHelpTable: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
End Class
End Namespace
