' Adds a NUMERIC(12,2) column to a named book's header table. The book lookup supplies the table
' name, then an ALTER TABLE statement runs on the system connection. The two methods differ only
' in the column they add: DESCUENTOPCT or IVAPCT.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DataAccess.LorvavexOraHelper
Imports LORVAVEX.EVRERA.Fields
Imports LORVAVEX.EVRERA.Filters
Imports LORVAVEX.EVRERA.Interfaces
Imports LORVAVEX.EVRERA.Security
Imports LORVAVEX.EVRERA.Utilities
Imports System.Data.SqlClient

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    Public Function AlterTableFieldDescuentoPct(ByVal BookName As String) As Integer
        Try
            'Del Libro saco los nombres de las tablas
            Dim objBook As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            Dim tableFacturaName As String = objBook.HeaderTableName


            ' The table name goes straight into the SQL text, so the book must store a valid
            ' identifier. The affected-row count from ExecuteNonQuery is returned unchanged.
            Return SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE {0} ADD {1} NUMERIC(12,2)", tableFacturaName, "DESCUENTOPCT"), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function AlterTableFieldIvaPct(ByVal BookName As String) As Integer
        Try
            'Del Libro saco los nombres de las tablas
            Dim objBook As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            Dim tableFacturaName As String = objBook.HeaderTableName


            ' NUMERIC(12,2) keeps two decimals and up to ten integer digits, so a rate of 21 is
            ' stored as 21.00.
            Return SqlHelper.ExecuteNonQuery(String.Format("ALTER TABLE {0} ADD {1} NUMERIC(12,2)", tableFacturaName, "IVAPCT"), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
