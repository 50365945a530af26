' Reads the payment-form and payment-method catalogs. Each getter asks CLS_MAESTRA, with this
' object's connection string, for the header table name of its eBook. It then returns every row of
' that table through the inherited ExecuteDatatable.
Imports LORVAVEX.EVRERA.DataAccess

Public Class CLS_CatalogosDAO
    Inherits CLS_BaseDataObject

#Region "libros"
    ''' <summary>
    ''' These constants hold the same book names that the getters below pass as literals.
    ''' </summary>
    Public Const m_BookNamePrefixFormaPago As String = "eFact_FormaPago"
    Public Const m_BookNamePrefixMetodoPago As String = "eFact_MetodoPago"


    Public Function GetFormasPagoTable() As DataTable
        Try
            ' The resolved table name goes directly into the SQL text and the query takes no
            ' parameters; an empty table comes back when the book has no rows.
            Dim tableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName("eFact_FormaPago")
            Dim Mycmd As String = String.Format("SELECT * FROM {0}", tableName)
            Return ExecuteDatatable(Mycmd, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetMetodosPagoTable() As DataTable
        Try
            Dim tableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName("eFact_MetodoPago")
            Dim Mycmd As String = String.Format("SELECT * FROM {0}", tableName)
            Return ExecuteDatatable(Mycmd, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
