Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' The virtual books of the catalogue (CONF_BLOQ rows marked IsVirtualBook): books whose
    ''' documents another database or view fills.
    ''' </summary>
    Public Class CLS_BookVirtual

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>The active virtual books (Id, Name, Description), for help lists.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [Id], [Name], [Description] FROM [{0}] WHERE [Status] = 0 AND [IsVirtualBook] = 1 ORDER BY [Name]", eBOOK.DataLayer.CLS_Conf_Bloq.TableName))
        End Function

    End Class
End Namespace
