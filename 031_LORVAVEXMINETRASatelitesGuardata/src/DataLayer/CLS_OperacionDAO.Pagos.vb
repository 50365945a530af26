' Data access for operation and payment documents kept in per-series "book" tables. Most methods
' turn a series or book id into a physical header table name through CLS_MAESTRA, then either run
' raw SQL through sqlhelper or go through the inherited UpdateinBook helper. Series lookups go
' through CLS_SerieBAL, whose BookId picks the table. AlterObservacionesPagos widens the four
' Observaciones22–25 columns to varchar(MAX) in every active payment series table.
' UpdatePrepagoTEMP writes a receipt's certificate, digital seal, certificate serial number and
' original string into those same four columns.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Namespace DataLayer
  Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Returns the largest absolute Nocontrol among rows with num_doc &gt; 0 in the series' header
    ''' table. When no such rows exist, isnull turns the NULL max into 0. For example, Nocontrol
    ''' values -7 and 5 become 7 and 5, so the result is 7.
    ''' </summary>
    Public Function GetLastOperacion(ByVal serie As String) As Integer
      Dim query As String
      Dim serieBAL As New CLS_SerieBAL
      ' The series lookup runs before the Try block, so a failure here propagates straight to the
      ' caller.
      Dim seriesInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo = serieBAL.GetSeriesBySerie(serie)

      Try

        Dim busc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        ' The SQL convert to int makes the scalar an integer before CInt converts it on the client
        ' side.
        query = String.Format("Select convert(int, isnull(max(ABS(Nocontrol)), 0)) as NoControl from {0} where num_doc > 0;", busc.GetHeaderTableName(seriesInfo.BookId))

        Dim result As Integer = CInt(sqlhelper.ExecuteScalar(query, ConnectionString))

        Return result
      Catch ex As Exception
        Throw ex
      End Try


    End Function

    ''' <summary>
    ''' Updates only the EstadoPagado field of the row OperacionInfo.Id in book
    ''' OperacionInfo.BookId, and passes back UpdateinBook's result unchanged.
    ''' </summary>
    Public Function UpdateStatusPagado2(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
      Try
        Dim resultado As Integer


        Dim lsFieldValues As New List(Of CLS_FieldValues)
        ' CLS_FieldValues takes the value as a string plus a FieldType, so the numeric status is
        ' converted to text here and tagged TYPE_NUMERIC.
        lsFieldValues.Add(New CLS_FieldValues("EstadoPagado", CType(OperacionInfo.EstadoPagado, String), FieldType.TYPE_NUMERIC))
        resultado = UpdateinBook(OperacionInfo.BookId, lsFieldValues, Nothing, OperacionInfo.Id)
        Return resultado

      Catch ex As Exception
        Throw ex
      End Try


    End Function

    ''' <summary>
    ''' Stores the stamping data of a receipt in the Observaciones22–25 fields of its row in the
    ''' series' book.
    ''' </summary>
    Public Overridable Function UpdatePrepagoTEMP(ByVal SerieInfo As CLS_SerieInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
      Dim result As Integer
      Dim lsFieldValues As New List(Of CLS_FieldValues)
      With ComprobanteInfo
        lsFieldValues.Add(New CLS_FieldValues("Observaciones22", .CertificadoSAT, FieldType.TYPE_STRING))
        lsFieldValues.Add(New CLS_FieldValues("Observaciones23", .DigitalSeal, FieldType.TYPE_STRING))
        lsFieldValues.Add(New CLS_FieldValues("Observaciones24", .CertificateSerialNumber, FieldType.TYPE_STRING))
        lsFieldValues.Add(New CLS_FieldValues("Observaciones25", .OriginalString, FieldType.TYPE_STRING))
      End With

      ' Unlike UpdateStatusPagado2, this call passes the connection string explicitly.
      result = UpdateinBook(SerieInfo.BookId, lsFieldValues, Nothing, ComprobanteInfo.Id, ConnectionString)
      ' Returns the receipt Id when UpdateinBook reports a positive count, otherwise 0. IIf yields
      ' an Object, which is converted to Integer on return.
      Return IIf(result > 0, ComprobanteInfo.Id, 0)
    End Function

    ''' <summary>
    ''' Builds one T-SQL batch and runs it as a single command. The batch finds the PAGOS operation
    ''' type, loops over its active series, and widens each series table's Observaciones22–25
    ''' columns to varchar(MAX).
    ''' </summary>
    Public Overridable Function AlterObservacionesPagos() As Integer
      Dim Resultado As Integer
      Try

        Dim StrQuery As New StringBuilder
        Dim busc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim enc As String = busc.GetHeaderTableName("efact_Folios")


        StrQuery.AppendLine(String.Format("DECLARE @queryOT NVARCHAR(2000)"))
        StrQuery.AppendLine(String.Format("DECLARE @BOOKNAME AS NVARCHAR(50)"))
        StrQuery.AppendLine(String.Format("DECLARE @OPERTYPE NVARCHAR(50)"))
        StrQuery.AppendLine(String.Format("DECLARE @Seriepago nvarchar(20)"))
        StrQuery.AppendLine(String.Format("DECLARE @BookIdPago INT"))
        StrQuery.AppendLine(String.Format("DECLARE @CHARACTER_MAXIMUM_LENGTH INT"))
        StrQuery.AppendLine(String.Format("DECLARE @QUERY AS NVARCHAR(MAX)"))

        ' Looks up the header table of the active 'eFact_OperType' block, which holds the
        ' operation-type catalog.
        StrQuery.AppendLine(String.Format("SELECT @BOOKNAME=tab_enc from dbMaestra m inner join dbconf_bloq b on m.cve_bloq = b.cve_bloq where b.estatus = 'A' and b.des_bloq = 'eFact_OperType'"))

        ' Dynamic SQL is needed because the catalog table name is only known at run time. The
        ' output parameter copies the operationType whose TypeDescription is 'PAGOS' into
        ' @OPERTYPE.
        StrQuery.AppendLine(String.Format("SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {0} where operationType = (Select NUM_DOC from ' + @BOOKNAME + ' WHERE TypeDescription = ''PAGOS'')' ", enc))
        StrQuery.AppendLine(String.Format("EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output"))


        ' The cursor walks every active folio row with num_doc > 0 that has the payment operation
        ' type, yielding each series' BookId.
        StrQuery.AppendLine(String.Format("DECLARE #SeriesPagos1 CURSOR LOCAL "))
        StrQuery.AppendLine(String.Format("FOR SELECT  F.BookId,F.Series FROM  {0} F   where F.active=1 and F.num_doc>0 and F.operationType=@OPERTYPE", enc))
        StrQuery.AppendLine(String.Format("OPEN #SeriesPagos1 "))
        StrQuery.AppendLine(String.Format("FETCH #SeriesPagos1 INTO @BookIdPago,@Seriepago"))
        StrQuery.AppendLine(String.Format("WHILE @@FETCH_STATUS=0  "))
        StrQuery.AppendLine(String.Format("BEGIN"))
        ' @BOOKNAME is reused here and now names the current series' header table rather than the
        ' catalog.
        StrQuery.AppendLine(String.Format("SELECT @BOOKNAME=tab_enc from dbMaestra m WHERE CVE_BLOQ = @BookIdPago"))

        ' INFORMATION_SCHEMA reports CHARACTER_MAXIMUM_LENGTH as -1 for MAX types. Columns that
        ' are already varchar(MAX) are therefore skipped, and running the batch again alters
        ' nothing.
        StrQuery.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones22'"))
        StrQuery.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
        StrQuery.AppendLine(String.Format("	SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
        StrQuery.AppendLine(String.Format("				ALTER COLUMN Observaciones22 varchar(MAX);'"))
        StrQuery.AppendLine(String.Format("	EXECUTE SP_EXECUTESQL @QUERY"))
        StrQuery.AppendLine(String.Format("END"))

        StrQuery.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones23'"))
        StrQuery.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
        StrQuery.AppendLine(String.Format("	SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
        StrQuery.AppendLine(String.Format("				ALTER COLUMN Observaciones23 varchar(MAX);'"))
        StrQuery.AppendLine(String.Format("	EXECUTE SP_EXECUTESQL @QUERY"))
        StrQuery.AppendLine(String.Format("END"))

        StrQuery.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones24'"))
        StrQuery.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
        StrQuery.AppendLine(String.Format("	SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
        StrQuery.AppendLine(String.Format("				ALTER COLUMN Observaciones24 varchar(MAX);'"))
        StrQuery.AppendLine(String.Format("	EXECUTE SP_EXECUTESQL @QUERY"))
        StrQuery.AppendLine(String.Format("END"))

        StrQuery.AppendLine(String.Format("SELECT @CHARACTER_MAXIMUM_LENGTH=CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @BOOKNAME AND COLUMN_NAME='Observaciones25'"))
        StrQuery.AppendLine(String.Format("IF (@CHARACTER_MAXIMUM_LENGTH<>-1)BEGIN"))
        StrQuery.AppendLine(String.Format("	SET @QUERY = N'ALTER TABLE '+@BOOKNAME+'"))
        StrQuery.AppendLine(String.Format("				ALTER COLUMN Observaciones25 varchar(MAX);'"))
        StrQuery.AppendLine(String.Format("	EXECUTE SP_EXECUTESQL @QUERY"))
        StrQuery.AppendLine(String.Format("END"))
        ' This second fetch advances the cursor. When rows run out, @@FETCH_STATUS becomes nonzero
        ' and the loop ends.
        StrQuery.AppendLine(String.Format("FETCH #SeriesPagos1 INTO @BookIdPago,@Seriepago "))
        StrQuery.AppendLine(String.Format("END"))
        StrQuery.AppendLine(String.Format("CLOSE #SeriesPagos1 "))
        StrQuery.AppendLine(String.Format("DEALLOCATE #SeriesPagos1"))

        ' Resultado takes whatever count sqlhelper.ExecuteNonQuery reports for the whole batch.
        Resultado = sqlhelper.ExecuteNonQuery(StrQuery.ToString, ConnectionString)
      Catch ex As Exception
        ' Errors are shown in a message box and not rethrown, so on failure the method returns
        ' Resultado's default of 0.
        MessageBox.Show(ex.ToString)
      End Try
      Return Resultado

    End Function

    ''' <summary>
    ''' Sets Pedido on the header row whose NUM_DOC equals OperacionId in the named series' table,
    ''' and returns the affected row count from ExecuteNonQuery.
    ''' </summary>
    Public Function UpdatePedidoPreFactura(ByVal OperacionId As Integer, ByVal SerieName As String, ByVal Pedido As Integer) As Integer
      Try
        Dim busc As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim serieBAL As New CLS_SerieBAL
        Dim seriesInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo = serieBAL.GetSeriesBySerie(SerieName)
        Dim tabla As String = busc.GetHeaderTableName(seriesInfo.BookId)

        ' Both values are Integers, so they are formatted directly into the SQL text.
        Dim query As String = String.Format("UPDATE {0} SET Pedido = {1} WHERE NUM_DOC = {2}", tabla, Pedido, OperacionId)

        Dim result As Integer = sqlhelper.ExecuteNonQuery(query, ConnectionString)

        Return result
      Catch ex As Exception
        ' The original exception is replaced by a new one carrying only the method prefix and the
        ' message, without the inner exception.
        Throw New Exception(String.Format("UpdatePedidoPrfeFactura: {0}", ex.Message))
      End Try
    End Function


  End Class
End Namespace
