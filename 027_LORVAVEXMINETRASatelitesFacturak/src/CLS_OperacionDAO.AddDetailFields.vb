' Adds schema and update helpers for the operation book to CLS_OperacionDAO. AddDetailFields reads
' the detail table schema once and walks eight fixed fields. For each field it appends a column
' definition when the column is absent, and it inserts a CLS_DOC_GRL01 or CLS_Doc_Num03 metadata
' row when none matches the document; it then issues one statement against the detail table that
' CLS_MAESTRA resolves. The schema getters find a table id by BookName, map it to the header or
' detail table name through CLS_MAESTRA, and return the second query as a DataTable. The last
' three methods locate an operation or voucher record by book and id and read from it or write
' field values into it.
Imports Minetra.Cls_file
Imports Minetra.MOD_Globales

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Imports System.Data
Imports Procnasa
Imports System.Data.SqlClient
Imports Minetra.MOD_Reportes


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' FieldName is used twice: once to read the current detail schema and once to resolve the
    ''' detail table name for the final statement. tbInfo becomes both Cve_Doc and Plantilla of
    ''' every metadata row created here.
    ''' </summary>
    Private Function AddDetailFields(ByVal FieldName As String, tbInfo As Integer) As Integer
        Dim FieldCaption As String
        Dim FieldDescription As String = String.Empty
        Dim comando As String = String.Empty
        Dim columnDef As String
        Dim dGrl01 As CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        Dim wGrl01 As CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        Dim dNum03 As CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        Dim wNum03 As CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03

        Dim result As CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01()
        Dim resultNum03 As CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03()

        ' The schema is read once, so every Contains check below compares against this single
        ' snapshot, not against columns added later in the same call.
        Dim dtSchema As DataTable = GetDetailsTableSchema(FieldName)
        Dim sqlCommand As String
        Dim mstInfo As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        ' Three guards must all pass before any work is done. Example: with tbInfo = 0 nothing is
        ' appended, no metadata row is inserted, and no statement runs, even when the schema has
        ' columns.
        If (Not dtSchema Is Nothing) Then
            If (dtSchema.Columns.Count > 0) Then
                If (tbInfo > 0) Then

                    ' Each of the eight blocks repeats one pattern: pick a caption, build its
                    ' column definition, append it when missing, then look up its metadata and
                    ' insert a row when none is found. The column check and the metadata check are
                    ' independent, so a field can get a column, a metadata row, both or neither.
                    FieldCaption = p.a(917345145)
                    columnDef = p.a(917068262) & FieldCaption & p.a(917146526)
                    FieldDescription = String.Empty
                    If (Not dtSchema.Columns.Contains(FieldCaption)) Then
                        ' The first appended definition goes in bare, and each later one gets
                        ' p.a(917055529) in front of it. Example: if only the first and third
                        ' captions are missing, comando ends as def1 followed by that value and
                        ' def3.
                        comando = comando & (IIf(comando.Trim() = String.Empty, columnDef, p.a(917055529) & columnDef))
                    End If
                    ' The lookup matches on Nombre, Cve_Doc and Tipo_Sec "D". A second run with
                    ' the same tbInfo therefore finds the rows the first run created and inserts
                    ' nothing new.
                    wGrl01 = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 With {.Nombre = FieldCaption, .Cve_Doc = tbInfo, .Tipo_Sec = "D"}
                    result = CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(wGrl01)
                    If (result Is Nothing OrElse result.Length = 0) Then
                        ' C_Dato, Cmp_Binding and the coordinates start at zero or empty for every
                        ' CLS_DOC_GRL01 row created by this method.
                        dGrl01 = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 With {.C_Dato = 0, .Cmp_Binding = String.Empty, .Coord_X = 0, .Coord_Y = 0}
                        dGrl01.Cve_Doc = tbInfo
                        dGrl01.Dato_Gen = p.a(917345145)
                        dGrl01.Documentacion = FieldDescription
                        ' This first text field is the only one with Idx_Tab 24, O_Dato "0" and
                        ' Width 110. The next three use 12, "1" and 400.
                        dGrl01.Idx_Tab = 24
                        dGrl01.Llave = p.a(917054930)
                        dGrl01.Nombre = FieldCaption
                        dGrl01.O_Dato = "0"
                        dGrl01.Oculto = p.a(917065403)
                        dGrl01.Plantilla = tbInfo
                        dGrl01.Tab_Bng = 0
                        dGrl01.Tipo_Sec = "D"
                        dGrl01.Width = 110
                        dGrl01.Insert()
                    End If

                    ' This second text field repeats the first block's settings, except for
                    ' Idx_Tab, O_Dato and Width.
                    FieldCaption = p.a(917345141)
                    columnDef = p.a(917068262) & FieldCaption & p.a(917146526)
                    FieldDescription = String.Empty
                    If (Not dtSchema.Columns.Contains(FieldCaption)) Then
                        comando = comando & (IIf(comando.Trim() = String.Empty, columnDef, p.a(917055529) & columnDef))
                    End If
                    wGrl01 = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 With {.Nombre = FieldCaption, .Cve_Doc = tbInfo, .Tipo_Sec = "D"}
                    result = CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(wGrl01)
                    If (result Is Nothing OrElse result.Length = 0) Then
                        dGrl01 = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 With {.C_Dato = 0, .Cmp_Binding = String.Empty, .Coord_X = 0, .Coord_Y = 0}
                        dGrl01.Cve_Doc = tbInfo
                        dGrl01.Dato_Gen = p.a(917345141)
                        dGrl01.Documentacion = FieldDescription
                        dGrl01.Idx_Tab = 12
                        dGrl01.Llave = p.a(917054930)
                        dGrl01.Nombre = FieldCaption
                        dGrl01.O_Dato = "1"
                        dGrl01.Oculto = p.a(917065403)
                        dGrl01.Plantilla = tbInfo
                        dGrl01.Tab_Bng = 0
                        dGrl01.Tipo_Sec = "D"
                        dGrl01.Width = 400
                        dGrl01.Insert()
                    End If

                    ' Same settings as the previous block; only the caption key differs.
                    FieldCaption = p.a(917345095)
                    columnDef = p.a(917068262) & FieldCaption & p.a(917146526)
                    FieldDescription = String.Empty
                    If (Not dtSchema.Columns.Contains(FieldCaption)) Then
                        comando = comando & (IIf(comando.Trim() = String.Empty, columnDef, p.a(917055529) & columnDef))
                    End If
                    wGrl01 = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 With {.Nombre = FieldCaption, .Cve_Doc = tbInfo, .Tipo_Sec = "D"}
                    result = CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(wGrl01)
                    If (result Is Nothing OrElse result.Length = 0) Then
                        dGrl01 = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 With {.C_Dato = 0, .Cmp_Binding = String.Empty, .Coord_X = 0, .Coord_Y = 0}
                        dGrl01.Cve_Doc = tbInfo
                        dGrl01.Dato_Gen = p.a(917345095)
                        dGrl01.Documentacion = FieldDescription
                        dGrl01.Idx_Tab = 12
                        dGrl01.Llave = p.a(917054930)
                        dGrl01.Nombre = FieldCaption
                        dGrl01.O_Dato = "1"
                        dGrl01.Oculto = p.a(917065403)
                        dGrl01.Plantilla = tbInfo
                        dGrl01.Tab_Bng = 0
                        dGrl01.Tipo_Sec = "D"
                        dGrl01.Width = 400
                        dGrl01.Insert()
                    End If

                    ' Last of the CLS_DOC_GRL01 fields, again differing from the two before it
                    ' only by caption.
                    FieldCaption = p.a(917345108)
                    columnDef = p.a(917068262) & FieldCaption & p.a(917146526)
                    FieldDescription = String.Empty
                    If (Not dtSchema.Columns.Contains(FieldCaption)) Then
                        comando = comando & (IIf(comando.Trim() = String.Empty, columnDef, p.a(917055529) & columnDef))
                    End If
                    wGrl01 = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 With {.Nombre = FieldCaption, .Cve_Doc = tbInfo, .Tipo_Sec = "D"}
                    result = CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(wGrl01)
                    If (result Is Nothing OrElse result.Length = 0) Then
                        dGrl01 = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 With {.C_Dato = 0, .Cmp_Binding = String.Empty, .Coord_X = 0, .Coord_Y = 0}
                        dGrl01.Cve_Doc = tbInfo
                        dGrl01.Dato_Gen = p.a(917345108)
                        dGrl01.Documentacion = FieldDescription
                        dGrl01.Idx_Tab = 12
                        dGrl01.Llave = p.a(917054930)
                        dGrl01.Nombre = FieldCaption
                        dGrl01.O_Dato = "1"
                        dGrl01.Oculto = p.a(917065403)
                        dGrl01.Plantilla = tbInfo
                        dGrl01.Tab_Bng = 0
                        dGrl01.Tipo_Sec = "D"
                        dGrl01.Width = 400
                        dGrl01.Insert()
                    End If

                    ' The numeric fields use a different suffix in their column definition and
                    ' store their metadata in CLS_Doc_Num03, not CLS_DOC_GRL01.
                    FieldCaption = p.a(917345060)
                    columnDef = p.a(917068262) & FieldCaption & p.a(917147454)
                    FieldDescription = String.Empty
                    If (Not dtSchema.Columns.Contains(FieldCaption)) Then
                        comando = comando & (IIf(comando.Trim() = String.Empty, columnDef, p.a(917055529) & columnDef))
                    End If
                    wNum03 = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 With {.Nombre = FieldCaption, .Cve_Doc = tbInfo, .Tipo_Sec = "D"}
                    resultNum03 = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(wNum03)
                    ' This first numeric row sets Oculto to the same value as Llave, where every
                    ' other row uses p.a(917065403). It also fills Valida but leaves Formula,
                    ' OrdenCalculo, SoloLectura and Totalizable unset, so they keep whatever
                    ' CLS_Doc_Num03 starts with.
                    If (resultNum03 Is Nothing OrElse resultNum03.Length = 0) Then
                        dNum03 = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 With {.C_Num = 0, .Cmp_Binding = String.Empty, .Coord_X = 0, .Coord_Y = 0}
                        dNum03.Cve_Doc = tbInfo
                        dNum03.Dato_Num = FieldCaption
                        dNum03.Documentacion = FieldDescription
                        dNum03.Idx_Tab = 4
                        dNum03.Letra = p.a(917109009)
                        dNum03.Llave = p.a(917054930)
                        dNum03.Nombre = FieldCaption
                        dNum03.O_Num = "0"
                        dNum03.Oculto = p.a(917054930)
                        dNum03.Plantilla = tbInfo
                        dNum03.Tab_Bng = 0
                        dNum03.Tipo_Sec = "D"
                        dNum03.Valida = p.a(917194736)
                        dNum03.Width = 112
                        dNum03.Insert()
                    End If

                    ' This block and the last two share Idx_Tab 36, Totalizable True and empty
                    ' Formula and Valida. They differ only in caption, Letra and description.
                    FieldCaption = p.a(917345032)
                    columnDef = p.a(917068262) & FieldCaption & p.a(917147454)
                    FieldDescription = String.Empty
                    If (Not dtSchema.Columns.Contains(FieldCaption)) Then
                        comando = comando & (IIf(comando.Trim() = String.Empty, columnDef, p.a(917055529) & columnDef))
                    End If
                    wNum03 = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 With {.Nombre = FieldCaption, .Cve_Doc = tbInfo, .Tipo_Sec = "D"}
                    resultNum03 = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(wNum03)
                    If (resultNum03 Is Nothing OrElse resultNum03.Length = 0) Then
                        dNum03 = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 With {.C_Num = 0, .Cmp_Binding = String.Empty, .Coord_X = 0, .Coord_Y = 0}
                        dNum03.Cve_Doc = tbInfo
                        dNum03.Dato_Num = FieldCaption
                        dNum03.Documentacion = FieldDescription
                        dNum03.Formula = String.Empty
                        dNum03.Idx_Tab = 36
                        dNum03.Letra = p.a(917108969)
                        dNum03.Llave = p.a(917054930)
                        dNum03.Nombre = FieldCaption
                        dNum03.O_Num = "0"
                        dNum03.Oculto = p.a(917065403)
                        dNum03.OrdenCalculo = 0
                        dNum03.Plantilla = tbInfo
                        dNum03.SoloLectura = p.a(917065403)
                        dNum03.Tab_Bng = 0
                        dNum03.Tipo_Sec = "D"
                        dNum03.Totalizable = True
                        dNum03.Valida = String.Empty
                        dNum03.Width = 112
                        dNum03.Insert()
                    End If

                    ' From here on FieldDescription is non-empty, so Documentacion of the new row
                    ' carries that value instead of an empty string.
                    FieldCaption = p.a(917001898)
                    columnDef = p.a(917068262) & FieldCaption & p.a(917147454)
                    FieldDescription = p.a(917345055)
                    If (Not dtSchema.Columns.Contains(FieldCaption)) Then
                        comando = comando & (IIf(comando.Trim() = String.Empty, columnDef, p.a(917055529) & columnDef))
                    End If
                    wNum03 = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 With {.Nombre = FieldCaption, .Cve_Doc = tbInfo, .Tipo_Sec = "D"}
                    resultNum03 = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(wNum03)
                    If (resultNum03 Is Nothing OrElse resultNum03.Length = 0) Then
                        dNum03 = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 With {.C_Num = 0, .Cmp_Binding = String.Empty, .Coord_X = 0, .Coord_Y = 0}
                        dNum03.Cve_Doc = tbInfo
                        dNum03.Dato_Num = FieldCaption
                        dNum03.Documentacion = FieldDescription
                        dNum03.Formula = String.Empty
                        dNum03.Idx_Tab = 36
                        dNum03.Letra = p.a(917353354)
                        dNum03.Llave = p.a(917054930)
                        dNum03.Nombre = FieldCaption
                        dNum03.O_Num = "0"
                        dNum03.Oculto = p.a(917065403)
                        dNum03.OrdenCalculo = 0
                        dNum03.Plantilla = tbInfo
                        dNum03.SoloLectura = p.a(917065403)
                        dNum03.Tab_Bng = 0
                        dNum03.Tipo_Sec = "D"
                        dNum03.Totalizable = True
                        dNum03.Valida = String.Empty
                        dNum03.Width = 112
                        dNum03.Insert()
                    End If

                    ' Last numeric field; its settings match the previous block apart from
                    ' caption, description and Letra.
                    FieldCaption = p.a(917001919)
                    columnDef = p.a(917068262) & FieldCaption & p.a(917147454)
                    FieldDescription = p.a(917345013)
                    If (Not dtSchema.Columns.Contains(FieldCaption)) Then
                        comando = comando & (IIf(comando.Trim() = String.Empty, columnDef, p.a(917055529) & columnDef))
                    End If
                    wNum03 = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 With {.Nombre = FieldCaption, .Cve_Doc = tbInfo, .Tipo_Sec = "D"}
                    resultNum03 = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(wNum03)
                    If (resultNum03 Is Nothing OrElse resultNum03.Length = 0) Then
                        dNum03 = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 With {.C_Num = 0, .Cmp_Binding = String.Empty, .Coord_X = 0, .Coord_Y = 0}
                        dNum03.Cve_Doc = tbInfo
                        dNum03.Dato_Num = FieldCaption
                        dNum03.Documentacion = FieldDescription
                        dNum03.Formula = String.Empty
                        dNum03.Idx_Tab = 36
                        dNum03.Letra = p.a(917353260)
                        dNum03.Llave = p.a(917054930)
                        dNum03.Nombre = FieldCaption
                        dNum03.O_Num = "0"
                        dNum03.Oculto = p.a(917065403)
                        dNum03.OrdenCalculo = 0
                        dNum03.Plantilla = tbInfo
                        dNum03.SoloLectura = p.a(917065403)
                        dNum03.Tab_Bng = 0
                        dNum03.Tipo_Sec = "D"
                        dNum03.Totalizable = True
                        dNum03.Valida = String.Empty
                        dNum03.Width = 112
                        dNum03.Insert()
                    End If

                    ' The statement runs only when at least one column was missing, and all
                    ' missing columns go in a single command. The Insert calls above have already
                    ' run by this point, so an exception from ExecuteNonQuery does not undo them
                    ' within this method. A later call would skip the existing metadata and retry
                    ' only the columns still absent.
                    If (comando.Trim() <> String.Empty) Then
                        mstInfo = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                        ' The table name comes from mstInfo.GetDetailTableName(FieldName), the
                        ' same FieldName the schema was read with. The accumulated definitions are
                        ' appended after the p.a(917333064) value.
                        sqlCommand = p.a(917333095) & mstInfo.GetDetailTableName(FieldName) & p.a(917333064) & comando
                        ExecuteNonQuery(sqlCommand, Nothing, Nothing)
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Takes no input and returns Nothing on every call; GetNum03Info below does the same.
    ''' </summary>
    Private Function GetGrlInfo() As Object
        Return Nothing
    End Function
    Private Function GetNum03Info() As Object
        Return Nothing
    End Function
    ''' <summary>
    ''' Obtener el Schema de Operaciones 
    ''' </summary>
    ''' <returns>Estructura</returns>
    Public Function GetOperacionTableSchema() As DataTable
        ' tbl is still empty when it fills the first placeholder of the id lookup. It is then
        ' replaced by the resolved header table name for the second query.
        Dim tbl As String = String.Empty
        Dim sql As String
        Dim kwik As Integer

        ' Recuperando el contenido de la tabla 
        Try
            ' Obtener el ID de la Tabla segun el Libro 
            sql = String.Format(p.a(917344934), tbl, CLS_OperacionDAO.BookName)
            ' CInt turns a Nothing scalar into 0, so a book with no matching row leads to
            ' GetHeaderTableName(0) rather than an exception at this line.
            kwik = CInt(ExecuteScalar(sql, Nothing, Nothing))
            tbl = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(kwik)
            ' The second query is built only from the resolved table name. Its result is returned
            ' as-is, so the caller receives whatever columns and rows that query yields.
            sql = String.Format(p.a(917344859), tbl)

            Return ExecuteDatatable(sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Obtener el Schema de Operaciones Detail 
    ''' </summary>
    ''' <returns>Estructura</returns>
    Public Function GetOperacionDetailTableSchema() As DataTable
        ' Works step for step like GetOperacionTableSchema. Both use the same lookup and final
        ' query formats; only the name resolution at the CLS_MAESTRA step differs, using
        ' GetDetailTableName.
        Dim tbl As String = String.Empty
        Dim sql As String
        Dim kwik As Integer
        ' Recuperando el contenido de la tabla 
        Try
            ' Obtener el ID de la Tabla segun el Libro 
            sql = String.Format(p.a(917344934), tbl, CLS_OperacionDAO.BookName)
            kwik = CInt(ExecuteScalar(sql, Nothing, Nothing))
            ' The same table id obtained from BookName selects the detail table here instead of
            ' the header table.
            tbl = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetDetailTableName(kwik)
            sql = String.Format(p.a(917344859), tbl)

            Return ExecuteDatatable(sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The series is resolved before the Try block, and its BookId alone chooses which header table
    ''' the query reads.
    ''' </summary>
    Public Function GetLastOperacion(ByVal serie As String) As Integer
        Dim rstSerieBAL As New BusinessLayer.CLS_SerieBAL()
        Dim infoSerie As CLS_SerieInfo = rstSerieBAL.GetSeriesBySerie(serie)
        Dim sqlCmd As String
        Try
            Dim dalMstr As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            ' The query text is formatted with the header table name of the series' book. The
            ' serie argument itself is not placed in the query.
            sqlCmd = String.Format(p.a(917344830), dalMstr.GetHeaderTableName(infoSerie.BookId))
            ' This call goes through PROCNASA.DataAccess.SqlHelper with ConnectionString, not the
            ' inherited ExecuteScalar. As above, CInt maps a Nothing result to 0.
            Return CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sqlCmd, ConnectionString))
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Writes one boolean field, taken from EstadoPagado, into record OperacionInfo.Id of book
    ''' OperacionInfo.BookId. The count or status from UpdateinBook is returned unchanged. Unlike
    ''' UpdatePrepagoTEMP, no connection string is passed to UpdateinBook.
    ''' </summary>
    Public Function UpdateStatusPagado2(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim values As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            ' ftBolean tags the value type so UpdateinBook can treat EstadoPagado as a boolean
            ' field.
            values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(917117185), OperacionInfo.EstadoPagado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftBolean))
            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(OperacionInfo.BookId, values, Nothing, OperacionInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Copies four string properties of ComprobanteInfo into its own record, identified by
    ''' ComprobanteInfo.Id, in the book of the given series. The same method is Overridable, so
    ''' derived DAOs may replace this write.
    ''' </summary>
    Public Overridable Function UpdatePrepagoTEMP(ByVal SerieInfo As CLS_SerieInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim values As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
        With ComprobanteInfo
            ' Each CLS_FieldValues pairs a field key with a value and a FieldType; all four here
            ' are ftCadena.
            values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(917356868), .CertificadoSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftCadena))
            values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(917356842), .DigitalSeal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftCadena))
            values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(917356848), .CertificateSerialNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftCadena))
            values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(p.a(917133313), .OriginalString, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftCadena))
        End With
        ' UpdateinBook's result is only compared with zero. Example: with Id 57, a result of 1
        ' returns 57 and a result of 0 returns 0. IIf yields an Object that is converted back to
        ' Integer on return.
        Return IIf(CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(SerieInfo.BookId, values, Nothing, ComprobanteInfo.Id, ConnectionString) > 0, ComprobanteInfo.Id, 0)
    End Function
End Class
