Namespace DataLayer
    ''' <summary>
    ''' The statements the series' data class sends by name (restarting a project's folios, the
    ''' SAT folio list, the payment series). The first commit lacks them; each is written from the
    ''' arguments its caller formats into it.
    ''' </summary>
    Public NotInheritable Class Queries
        Private Sub New()
        End Sub

        ''' <summary>{0}: the series' folio table; its folio details go.</summary>
        Public Const Remove_Folio_Details_Records As String = "DELETE FROM [{0}];"
        ''' <summary>{0}: a series' header table, {1}: its detail table; the details are filled again from the header's folios.</summary>
        Public Const RestartProject_InsertDataInDetailsFoliosFromHeader As String = "INSERT INTO [{1}] ([CVE_BLOQ], [CVE_ENC], [Num_Doc]) SELECT [CVE_BLOQ], [CVE_ENC], [Num_Doc] FROM [{0}];"
        ''' <summary>{0}, {1}: tables whose rows go; {2}: the condition that selects every row.</summary>
        Public Const DeleteTableFormat As String = "DELETE FROM [{0}] {2}; DELETE FROM [{1}] {2};"
        ''' <summary>{0}: a statement appended to the batch.</summary>
        Public Const AppendSqlFormat As String = "{0};"
        ''' <summary>{0}: the statement that inserts a series' folios.</summary>
        Public Const InsertFoliosFastFormat As String = "{0};"
        ''' <summary>The condition that selects every row, and the two halves of a SELECT around a table's name.</summary>
        Public Const AllRecordsFormat As String = "WHERE 1 = 1"
        Public Const TableExistsFormat As String = "SELECT * FROM "
        Public Const SelectWhereFormat As String = " WHERE "
        ''' <summary>The folios of the SAT's list of invoice folios.</summary>
        Public Const GetFoliosListadoSAT As String = "SELECT * FROM [" & TableNames.FIELKSAT_FOLIOSFACTURA_TableName & "]"
        ''' <summary>{0}: the series' table, {1}: the table of payment series to complete; the payment series (operation type 13 and the ones listed).</summary>
        Public Const GetSeriesPAG As String = "SELECT s.* FROM [{0}] s WHERE s.[SERIE] IN (SELECT [SERIE] FROM [{1}])"
    End Class

    ''' <summary>The tables of the SAT's lists of invoice folios and product-service equivalences.</summary>
    Public NotInheritable Class TableNames
        Private Sub New()
        End Sub

        Public Const FIELKSAT_FOLIOSFACTURA_TableName As String = "FIELKSAT_FOLIOSFACTURA"
        Public Const FIELKSAT_EQUIVPRODSERVCFD_TableName As String = "FIELKSAT_EQUIVPRODSERVCFD"
    End Class
End Namespace
