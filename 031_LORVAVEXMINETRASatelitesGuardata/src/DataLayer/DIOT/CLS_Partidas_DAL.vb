' Reads, inserts, updates and soft-deletes records of the "gAduana_Partidas" book, mapping them to
' and from CLS_Partidas_Info. The constructor takes the connection string from global
' configuration and resolves the physical table name once. Reads and Delete build SQL against that
' resolved table, while Insert and Update hand a typed field list and the book name to the eBOOK
' helper functions. A record counts as deleted when its NUM_DOC is not positive: Delete negates
' NUM_DOC, and both read queries keep only NUM_DOC > 0. Every method except Delete writes failures
' to the console and rethrows them as a plain Exception whose message is prefixed with the class
' and method name.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT

Namespace DataLayer.DIOT

Public Class CLS_Partidas_DAL

    ''' <summary>
    ''' Logical book name. Insert and Update pass it to the eBOOK helpers, and the constructor uses
    ''' it as the key for looking up the physical table name.
    ''' </summary>
    Public Const BookName As String = "gAduana_Partidas"
    ''' <summary>
    ''' Starts equal to BookName and is replaced in the constructor only when configuration is
    ''' present. It is a public field, so a caller can point the reads and Delete at another table,
    ''' but Insert and Update still use BookName.
    ''' </summary>
    Public HeaderTableName As String = BookName
    ''' <summary>
    ''' Left as Nothing when the constructor finds no configuration or an empty system connection
    ''' string, so a caller must then set it before any query runs.
    ''' </summary>
    Public Property ConnectionString As String

    ''' <summary>
    ''' Both configuration checks must pass before anything is assigned. If either fails, the
    ''' instance keeps ConnectionString = Nothing and HeaderTableName = BookName.
    ''' </summary>
    Sub New()
        If Not [GLOBAL].CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString

                ' The table name returned for BookName replaces the default, and the SQL text in
                ' GetEntityObject and Delete is built from it.
                Dim cls As New eBOOK.DataLayer.CLS_MAESTRA
                HeaderTableName = cls.GetHeaderTableName(BookName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns all rows that are not soft-deleted, or Nothing when the query yields no table or
    ''' zero rows. Callers must check for Nothing rather than for an empty table. No ORDER BY is
    ''' given, so the row order is whatever the database returns.
    ''' </summary>
    Public Function GetEntityObject() As DataTable
        Try
            Dim SQL As String = $"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0"
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

            If Not Table Is Nothing Then
                If Table.Rows.Count > 0 Then
                    Return (Table)
                End If
            End If

            Return Nothing

        Catch ex As Exception
            ' Only the message text survives. The rethrown Exception carries no reference to the
            ' original exception or its stack.
            Dim InnerException As String = $"CLS_Partidas_DAL.GetEntityObject: {ex.Message}"
            Console.WriteLine(InnerException)
            Throw New Exception(InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Copies each non-null column into a new CLS_Partidas_Info. A DBNull column leaves that
    ''' property at the value a fresh instance gives it. The Id overload reuses this method to build
    ''' its result.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_Partidas_Info
        Try
            ' A null row raises an error that the Catch below rewraps, so the caller sees
            ' "CLS_Partidas_DAL.GetEntityObject: " followed by this text.
            If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

            Dim item As New CLS_Partidas_Info
            If (Not Row Is Nothing) Then

                With item
                    ' NUM_DOC is the only column checked with Columns.Contains, so a row without
                    ' it still maps with Id left unset. Every other column listed here must exist
                    ' in the row, or the indexer throws and the Catch rewraps the error. A value
                    ' that cannot be converted to its property's type also throws and is rewrapped
                    ' the same way.
                    If Row.Table.Columns.Contains("NUM_DOC") AndAlso Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                    If Not IsDBNull(Row("Clave")) Then .Clave = Row("Clave")
                    If Not IsDBNull(Row("Patente")) Then .Patente = Row("Patente")
                    If Not IsDBNull(Row("Pedimento")) Then .Pedimento = Row("Pedimento")
                    If Not IsDBNull(Row("SeccionAduanera")) Then .SeccionAduanera = Row("SeccionAduanera")
                    If Not IsDBNull(Row("Fraccion")) Then .Fraccion = Row("Fraccion")
                    If Not IsDBNull(Row("SecuenciaFraccion")) Then .SecuenciaFraccion = Row("SecuenciaFraccion")
                    If Not IsDBNull(Row("SubdivisionFraccion")) Then .SubdivisionFraccion = Row("SubdivisionFraccion")
                    If Not IsDBNull(Row("DescripcionMercancia")) Then .DescripcionMercancia = Row("DescripcionMercancia")
                    If Not IsDBNull(Row("PrecioUnitario")) Then .PrecioUnitario = Row("PrecioUnitario")
                    If Not IsDBNull(Row("ValorAduana")) Then .ValorAduana = Row("ValorAduana")
                    If Not IsDBNull(Row("ValorComercial")) Then .ValorComercial = Row("ValorComercial")
                    If Not IsDBNull(Row("ValorDolares")) Then .ValorDolares = Row("ValorDolares")
                    If Not IsDBNull(Row("CantidadUMComercial")) Then .CantidadUMComercial = Row("CantidadUMComercial")
                    If Not IsDBNull(Row("UnidadMedidaComercial")) Then .UnidadMedidaComercial = Row("UnidadMedidaComercial")
                    If Not IsDBNull(Row("CantidadUMTarifa")) Then .CantidadUMTarifa = Row("CantidadUMTarifa")
                    If Not IsDBNull(Row("UnidadMedidaTarifa")) Then .UnidadMedidaTarifa = Row("UnidadMedidaTarifa")
                    If Not IsDBNull(Row("ValorAgregado")) Then .ValorAgregado = Row("ValorAgregado")
                    If Not IsDBNull(Row("ClaveVinculacion")) Then .ClaveVinculacion = Row("ClaveVinculacion")
                    If Not IsDBNull(Row("MetodoValorizacion")) Then .MetodoValorizacion = Row("MetodoValorizacion")
                    If Not IsDBNull(Row("CodigoMercanciaProducto")) Then .CodigoMercanciaProducto = Row("CodigoMercanciaProducto")
                    If Not IsDBNull(Row("MarcaMercanciaProducto")) Then .MarcaMercanciaProducto = Row("MarcaMercanciaProducto")
                    If Not IsDBNull(Row("ModeloMercanciaProducto")) Then .ModeloMercanciaProducto = Row("ModeloMercanciaProducto")
                    If Not IsDBNull(Row("PaisOrigenDestino")) Then .PaisOrigenDestino = Row("PaisOrigenDestino")
                    If Not IsDBNull(Row("PaisCompradorVendedor")) Then .PaisCompradorVendedor = Row("PaisCompradorVendedor")
                    If Not IsDBNull(Row("EntidadFedOrigen")) Then .EntidadFedOrigen = Row("EntidadFedOrigen")
                    If Not IsDBNull(Row("EntidadFedDestino")) Then .EntidadFedDestino = Row("EntidadFedDestino")
                    If Not IsDBNull(Row("EntidadFedComprador")) Then .EntidadFedComprador = Row("EntidadFedComprador")
                    If Not IsDBNull(Row("EntidadFedVendedor")) Then .EntidadFedVendedor = Row("EntidadFedVendedor")
                    If Not IsDBNull(Row("TipoOperacion")) Then .TipoOperacion = Row("TipoOperacion")
                    If Not IsDBNull(Row("ClaveDocumento")) Then .ClaveDocumento = Row("ClaveDocumento")
                    ' FechaPagoReal is the last field mapped. Any column the query returns that is
                    ' not named above is ignored.
                    If Not IsDBNull(Row("FechaPagoReal")) Then .FechaPagoReal = Row("FechaPagoReal")

                End With
            End If

            Return (item)
        Catch ex As Exception
            Dim InnerException As String = $"CLS_Partidas_DAL.GetEntityObject: {ex.Message}"
            Console.WriteLine(InnerException)
            Throw New Exception(InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the parameterless overload, this one never returns Nothing when no row is found. It
    ''' returns a fresh, unfilled CLS_Partidas_Info instead.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_Partidas_Info
        Try
            ' The extra NUM_DOC > 0 keeps deleted rows out when a negative Id is passed. For
            ' example, after Delete(7) the row holds -7, and GetEntityObject(-7) still finds
            ' nothing.
            Dim SQL As String = $"SELECT * FROM {HeaderTableName} WHERE NUM_DOC = {Id} AND NUM_DOC > 0"
            Dim Table As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)

            ' This default instance is the "not found" result, so callers cannot tell a missing
            ' record from a record whose columns are all null by checking for Nothing.
            Dim itemInfo As New CLS_Partidas_Info
            If Not Table Is Nothing Then
                If Table.Rows.Count > 0 Then
                    ' Only the first row is mapped, so if several rows share a NUM_DOC, the rest
                    ' are ignored.
                    itemInfo = GetEntityObject(Table.Rows(0))
                End If
            End If

            Return (itemInfo)
        Catch ex As Exception
            Dim InnerException As String = $"CLS_Partidas_DAL.GetEntityObject: {ex.Message}"
            Console.WriteLine(InnerException)
            Throw New Exception(InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Builds one CLS_FieldValues per column: the column name, the value from the entity, and a
    ''' FieldType tag. It passes them to InsertinBook under BookName and returns that helper's
    ''' integer unchanged. Id is not part of the list.
    ''' </summary>
    Public Function Insert(PartidasInfo As CLS_Partidas_Info) As Integer
        Try
            If Not PartidasInfo Is Nothing Then
                With PartidasInfo
                    ' The list order matches Update's, which makes it easier to add a column to
                    ' both methods together.
                    Dim Values As New List(Of Common.DataLayer.CLS_FieldValues)

                    With PartidasInfo
                        ' Each FieldType tag tells the helper what kind of value it is getting.
                        ' Changing a tag changes how that field is handed over, not which field it
                        ' is.
                        Values.Add(New Common.DataLayer.CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.Booleano))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("Patente", .Patente, eBOOK.DataLayer.ModEnums.FieldType.Booleano))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("Pedimento", .Pedimento, eBOOK.DataLayer.ModEnums.FieldType.Booleano))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("SeccionAduanera", .SeccionAduanera, eBOOK.DataLayer.ModEnums.FieldType.Booleano))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("Fraccion", .Fraccion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("SecuenciaFraccion", .SecuenciaFraccion, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("SubdivisionFraccion", .SubdivisionFraccion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("DescripcionMercancia", .DescripcionMercancia, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("PrecioUnitario", .PrecioUnitario, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ValorAduana", .ValorAduana, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ValorComercial", .ValorComercial, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ValorDolares", .ValorDolares, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("CantidadUMComercial", .CantidadUMComercial, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("UnidadMedidaComercial", .UnidadMedidaComercial, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("CantidadUMTarifa", .CantidadUMTarifa, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("UnidadMedidaTarifa", .UnidadMedidaTarifa, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ValorAgregado", .ValorAgregado, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ClaveVinculacion", .ClaveVinculacion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("MetodoValorizacion", .MetodoValorizacion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("CodigoMercanciaProducto", .CodigoMercanciaProducto, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("MarcaMercanciaProducto", .MarcaMercanciaProducto, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ModeloMercanciaProducto", .ModeloMercanciaProducto, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("PaisOrigenDestino", .PaisOrigenDestino, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("PaisCompradorVendedor", .PaisCompradorVendedor, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("EntidadFedOrigen", .EntidadFedOrigen, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("EntidadFedDestino", .EntidadFedDestino, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("EntidadFedComprador", .EntidadFedComprador, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("EntidadFedVendedor", .EntidadFedVendedor, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("TipoOperacion", .TipoOperacion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ClaveDocumento", .ClaveDocumento, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        ' The date field is tagged Fecha. A DateTime that was never set is passed
                        ' as its default value, not as Nothing.
                        Values.Add(New Common.DataLayer.CLS_FieldValues("FechaPagoReal", .FechaPagoReal, eBOOK.DataLayer.ModEnums.FieldType.Fecha))

                    End With

                    ' Nothing is passed for the third helper argument, and the connection string
                    ' comes from this instance, so it must be set first.
                    Return eBOOK.DataLayer.Functions.InsertinBook(BookName, Values, Nothing, Me.ConnectionString)
                End With
            Else
                ' This throw is inside the Try, so the caller receives "CLS_Partidas_DAL.Insert:
                ' No recibí el parámetro correcto."
                Throw New Exception("No recibí el parámetro correcto.")
            End If
        Catch ex As Exception
            Dim InnerException As String = $"CLS_Partidas_DAL.Insert: {ex.Message}"
            Console.WriteLine(InnerException)
            Throw New Exception(InnerException)
        End Try
    End Function

    ''' <summary>
    ''' Sends the same set of columns as Insert to UpdateinBook and identifies the target record by
    ''' PartidasInfo.Id. It returns the helper's integer unchanged. Every listed field is sent, so
    ''' properties left unset on the entity are written as their current values too.
    ''' </summary>
    Public Function Update(PartidasInfo As CLS_Partidas_Info) As Integer
        Try
            If Not PartidasInfo Is Nothing Then
                With PartidasInfo
                    ' This list mirrors Insert's column order. A column added to or removed from
                    ' one method should be handled in the other as well.
                    Dim Values As New List(Of Common.DataLayer.CLS_FieldValues)

                    With PartidasInfo
                        Values.Add(New Common.DataLayer.CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.Booleano))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("Patente", .Patente, eBOOK.DataLayer.ModEnums.FieldType.Booleano))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("Pedimento", .Pedimento, eBOOK.DataLayer.ModEnums.FieldType.Booleano))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("SeccionAduanera", .SeccionAduanera, eBOOK.DataLayer.ModEnums.FieldType.Booleano))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("Fraccion", .Fraccion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("SecuenciaFraccion", .SecuenciaFraccion, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("SubdivisionFraccion", .SubdivisionFraccion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("DescripcionMercancia", .DescripcionMercancia, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("PrecioUnitario", .PrecioUnitario, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ValorAduana", .ValorAduana, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ValorComercial", .ValorComercial, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ValorDolares", .ValorDolares, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("CantidadUMComercial", .CantidadUMComercial, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("UnidadMedidaComercial", .UnidadMedidaComercial, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("CantidadUMTarifa", .CantidadUMTarifa, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("UnidadMedidaTarifa", .UnidadMedidaTarifa, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ValorAgregado", .ValorAgregado, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ClaveVinculacion", .ClaveVinculacion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("MetodoValorizacion", .MetodoValorizacion, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("CodigoMercanciaProducto", .CodigoMercanciaProducto, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("MarcaMercanciaProducto", .MarcaMercanciaProducto, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ModeloMercanciaProducto", .ModeloMercanciaProducto, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("PaisOrigenDestino", .PaisOrigenDestino, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("PaisCompradorVendedor", .PaisCompradorVendedor, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("EntidadFedOrigen", .EntidadFedOrigen, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("EntidadFedDestino", .EntidadFedDestino, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("EntidadFedComprador", .EntidadFedComprador, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("EntidadFedVendedor", .EntidadFedVendedor, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("TipoOperacion", .TipoOperacion, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        Values.Add(New Common.DataLayer.CLS_FieldValues("ClaveDocumento", .ClaveDocumento, eBOOK.DataLayer.ModEnums.FieldType.Numerico))
                        ' The last entry again carries the date field. After this, the list is
                        ' complete and goes to the helper together with the record Id.
                        Values.Add(New Common.DataLayer.CLS_FieldValues("FechaPagoReal", .FechaPagoReal, eBOOK.DataLayer.ModEnums.FieldType.Fecha))

                    End With

                    ' PartidasInfo.Id is the only thing that picks the row. An entity returned as
                    ' "not found" by GetEntityObject(Id) has no Id filled in from the database.
                    Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Values, Nothing, PartidasInfo.Id, Me.ConnectionString)
                End With
            Else
                ' As in Insert, this is caught below, so the message the caller receives starts
                ' with "CLS_Partidas_DAL.Update: ".
                Throw New Exception("No recibí el parámetro correcto.")
            End If
        Catch ex As Exception
            Dim InnerException As String = $"CLS_Partidas_DAL.Update: {ex.Message}"
            Console.WriteLine(InnerException)
            Throw New Exception(InnerException)
        End Try
    End Function

    ''' <summary>
    ''' A soft delete that has no Try/Catch, so database errors reach the caller unwrapped and are
    ''' not written to the console. It returns how many rows the UPDATE changed.
    ''' </summary>
    Public Function Delete(Id As Integer) As Integer
        ' Negating NUM_DOC hides the row from both read queries while keeping its data. For
        ' example, Delete(7) turns 7 into -7 and returns 1, and calling Delete(7) again matches
        ' nothing and returns 0. Calling Delete(-7) would turn the value back into 7.
        Dim SQL As String = $"UPDATE {HeaderTableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {Id}; SELECT @@RowCount "

        ' The single scalar is the @@RowCount from the second statement, converted to Integer for
        ' the return value.
        Return SqlHelper.ExecuteScalar(SQL, Me.ConnectionString)
    End Function
End Class

End Namespace
