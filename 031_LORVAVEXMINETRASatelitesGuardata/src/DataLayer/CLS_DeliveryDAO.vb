' Stores and reads delivery address records kept in the book named by BookName. Insert and Update
' turn a CLS_DeliveryInfo into a list of column/value pairs and hand it to the base class's
' InsertinBook and UpdateinBook. Each read first resolves the book's header table through
' CLS_MAESTRA, using this object's ConnectionString. It then runs SQL text against
' CONFIG.SystemConnectionString and turns each returned row back into an entity through the
' private GetEntityObject(DataRow). GetDeliveryInformationHelp finds, or else creates, a
' CLS_TAB_EST help entry that points at that same header table.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports System.Data.SqlDbType
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Data


Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
    ''' <summary>
    ''' Data access object for delivery information, built on the shared base data object that
    ''' supplies ConnectionString, InsertinBook and UpdateinBook.
    ''' </summary>
    Public Class CLS_DeliveryDAO
        Inherits Facturak.CLS_BaseDataObject

#Region "Constantes"
        ''' <summary>
        ''' Key that every method here passes to the book helpers (InsertinBook, UpdateinBook,
        ''' GetHeaderTableName, GetBookId). Changing it points the whole class at a different book.
        ''' </summary>
        Public Const BookName = "efact_DeliveryInfo"
        ''' <summary>
        ''' Description used to look up the help entry. If it changes, entries stored under the old
        ''' text stop matching, and GetDeliveryInformationHelp inserts a new one.
        ''' </summary>
        Public Const DeliveryHelpName As String = "AYUDA-EntregarA"

#End Region



#Region "FUNCIONES PUBLICA: COMMAND "
        ''' <summary>
        ''' Sends the eleven address columns without num_doc and returns whatever InsertinBook
        ''' returns. The column names must match the book's columns.
        ''' </summary>
        Public Function Insert(ByVal DeliveryInfo As CLS_DeliveryInfo) As Integer
            Try
                Dim Fields As New List(Of CLS_FieldValues)
                Fields.Add(New CLS_FieldValues("Calle", DeliveryInfo.Calle))
                Fields.Add(New CLS_FieldValues("Ciudad", DeliveryInfo.Ciudad))
                Fields.Add(New CLS_FieldValues("Clave", DeliveryInfo.Clave))
                Fields.Add(New CLS_FieldValues("CodigoPostal", DeliveryInfo.CodigoPostal))
                Fields.Add(New CLS_FieldValues("Colonia", DeliveryInfo.Colonia))
                Fields.Add(New CLS_FieldValues("Estado", DeliveryInfo.Estado))
                Fields.Add(New CLS_FieldValues("NombreSucursal", DeliveryInfo.NombreSucursal))
                Fields.Add(New CLS_FieldValues("NumeroExterior", DeliveryInfo.NumeroExterior))
                Fields.Add(New CLS_FieldValues("NumeroInterior", DeliveryInfo.NumeroInterior))
                Fields.Add(New CLS_FieldValues("Pais", DeliveryInfo.Pais))
                Fields.Add(New CLS_FieldValues("RFC", DeliveryInfo.RFC))

                Return InsertinBook(CLS_DeliveryDAO.BookName, Fields)
            Catch ex As Exception
                ' The failure is written to the console and rethrown as a plain Exception carrying
                ' only the message text, so callers cannot catch by the original exception type.
                Dim m As String = $"CLS_DeliveryDAO.Insert: {ex.Message}"
                Console.WriteLine(m)
                Throw New Exception(m)
            End Try
        End Function

        Public Function Update(ByVal DeliveryInfo As CLS_DeliveryInfo) As Integer
            Try
                Dim Fields As New List(Of CLS_FieldValues)
                ' num_doc is sent as text among the fields, and the same Id is also passed to
                ' UpdateinBook as the record to change.
                Fields.Add(New CLS_FieldValues("num_doc", CStr(DeliveryInfo.Id)))
                Fields.Add(New CLS_FieldValues("Calle", DeliveryInfo.Calle))
                Fields.Add(New CLS_FieldValues("Ciudad", DeliveryInfo.Ciudad))
                Fields.Add(New CLS_FieldValues("Clave", DeliveryInfo.Clave))
                Fields.Add(New CLS_FieldValues("CodigoPostal", DeliveryInfo.CodigoPostal))
                Fields.Add(New CLS_FieldValues("Colonia", DeliveryInfo.Colonia))
                Fields.Add(New CLS_FieldValues("Estado", DeliveryInfo.Estado))
                Fields.Add(New CLS_FieldValues("NombreSucursal", DeliveryInfo.NombreSucursal))
                Fields.Add(New CLS_FieldValues("NumeroExterior", DeliveryInfo.NumeroExterior))
                Fields.Add(New CLS_FieldValues("NumeroInterior", DeliveryInfo.NumeroInterior))
                Fields.Add(New CLS_FieldValues("Pais", DeliveryInfo.Pais))
                Fields.Add(New CLS_FieldValues("RFC", DeliveryInfo.RFC))
                ' The empty third argument lets UpdateinBook use its own default for that optional
                ' parameter.
                Return UpdateinBook(CLS_DeliveryDAO.BookName, Fields, , DeliveryInfo.Id)
            Catch ex As Exception
                Dim m As String = $"CLS_DeliveryDAO.Insert: {ex.Message}"
                Console.WriteLine(m)
                Throw New Exception(m)
            End Try
        End Function

#End Region

#Region "FUNCIONES PUBLICA: QUERY"
        ''' <summary>
        ''' Maps one header-table row to an entity. Every named column must exist in the row, or the
        ''' indexer throws. A DBNull text column becomes an empty string through ToString, and
        ''' surrounding spaces are trimmed.
        ''' </summary>
        Private Function GetEntityObject(ByVal Row As DataRow) As CLS_DeliveryInfo

            Try
                Dim DeliveryInfo As New CLS_DeliveryInfo

                ' A DBNull num_doc maps to Id 0. IIf returns Object, so the value is converted
                ' implicitly when it is assigned to Id.
                DeliveryInfo.Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
                DeliveryInfo.Calle = Row("Calle").ToString.Trim
                DeliveryInfo.Ciudad = Row("Ciudad").ToString.Trim
                DeliveryInfo.Clave = Row("Clave").ToString.Trim
                DeliveryInfo.CodigoPostal = Row("CodigoPostal").ToString.Trim
                DeliveryInfo.Colonia = Row("Colonia").ToString.Trim
                DeliveryInfo.Estado = Row("Estado").ToString.Trim
                DeliveryInfo.NombreSucursal = Row("NombreSucursal").ToString.Trim
                DeliveryInfo.NumeroExterior = Row("NumeroExterior").ToString.Trim
                DeliveryInfo.NumeroInterior = Row("NumeroInterior").ToString.Trim
                DeliveryInfo.Pais = Row("Pais").ToString.Trim
                DeliveryInfo.RFC = Row("RFC").ToString.Trim

                Return DeliveryInfo

            Catch ex As Exception

                ' Throw ex rethrows the same exception object, but its stack trace now starts
                ' here.
                Throw ex

            End Try

        End Function

        ''' <summary>
        ''' Returns the row whose num_doc equals Id, or Nothing when no row matches. If several rows
        ''' match, only the first is used.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_DeliveryInfo
            Try
                Dim cls As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HEADER As String = cls.GetHeaderTableName(BookName)
                ' The braces around "num_doc" just insert that literal, so Id 5 gives "select *
                ' from <header> where num_doc=5;".
                Dim stSQL As String = $"select * from {HEADER} where {"num_doc"}={Id};"
                Dim dt As DataTable = SQLDisconectedSchema.ExecuteDatatable(stSQL, CONFIG.SystemConnectionString)

                Dim DeliveryInfo As CLS_DeliveryInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    DeliveryInfo = GetEntityObject(row)
                End If
                Return DeliveryInfo

            Catch ex As Exception
                Throw ex

            End Try
        End Function
        ''' <summary>
        ''' Looks up a delivery record by RFC and Clave, skipping rows whose num_doc is not
        ''' positive. It returns the first match, or Nothing.
        ''' </summary>
        Public Function GetEntityObject(ByVal RFC As String, Clave As String) As CLS_DeliveryInfo
            Try
                Dim cls As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HEADER As String = cls.GetHeaderTableName(BookName)
                ' A Nothing RFC or Clave is treated as an empty string. Each value goes through
                ' Funciones.sqlEscape before being quoted into the statement.
                Dim st As New StringBuilder($"select * from {HEADER} where num_doc > 0 and {"RFC"}='{Funciones.sqlEscape(If(RFC, ""))}' ")
                st.Append($"and {"Clave"} = '{Funciones.sqlEscape(If(Clave, ""))}';")
                Dim dt As DataTable = SQLDisconectedSchema.ExecuteDatatable(st.ToString, CONFIG.SystemConnectionString)

                Dim DeliveryInfo As CLS_DeliveryInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    DeliveryInfo = GetEntityObject(row)
                End If
                Return DeliveryInfo

            Catch ex As Exception
                Throw ex

            End Try
        End Function

        ''' <summary>
        ''' Query by example: only fields that differ from a newly constructed CLS_DeliveryInfo
        ''' become conditions. It returns Nothing, not an empty list, when the argument is Nothing
        ''' or no row matches.
        ''' </summary>
        Public Function FindBy(ByVal DeliveryInfo As CLS_DeliveryInfo) As List(Of CLS_DeliveryInfo)


            Try
                If DeliveryInfo IsNot Nothing Then
                    ' def supplies the default values. A field counts as set only when its
                    ' trimmed, upper-cased value differs from def's.
                    Dim def As New CLS_DeliveryInfo
                    Dim st As New StringBuilder("where (NUM_DOC>0)")

                    If DeliveryInfo.Id <> def.Id Then st.Append($" and ({"num_doc"}={DeliveryInfo.Id})")

                    ' The comparison ignores case and surrounding spaces, but the value added to
                    ' the SQL is the original, untrimmed text. Calling Trim on a property left as
                    ' Nothing would throw.
                    If DeliveryInfo.Calle.Trim.ToUpper <> def.Calle.Trim.ToUpper Then st.Append($" and ({"Calle"}='{Funciones.sqlEscape(DeliveryInfo.Calle)}')")

                    If DeliveryInfo.Ciudad.Trim.ToUpper <> def.Ciudad.Trim.ToUpper Then st.Append($" and ({"Ciudad"}='{Funciones.sqlEscape(DeliveryInfo.Ciudad)}')")

                    If DeliveryInfo.Clave.Trim.ToUpper <> def.Clave.Trim.ToUpper Then st.Append($" and ({"Clave"}='{Funciones.sqlEscape(DeliveryInfo.Clave)}')")

                    If DeliveryInfo.CodigoPostal.Trim.ToUpper <> def.CodigoPostal.Trim.ToUpper Then st.Append($" and ({"CodigoPostal"}='{Funciones.sqlEscape(DeliveryInfo.CodigoPostal)}')")

                    If DeliveryInfo.Colonia.Trim.ToUpper <> def.Colonia.Trim.ToUpper Then st.Append($" and ({"Colonia"}='{Funciones.sqlEscape(DeliveryInfo.Colonia)}')")

                    If DeliveryInfo.Estado.Trim.ToUpper <> def.Estado.Trim.ToUpper Then st.Append($" and ({"Estado"}='{Funciones.sqlEscape(DeliveryInfo.Estado)}')")

                    If DeliveryInfo.NombreSucursal.Trim.ToUpper <> def.NombreSucursal.Trim.ToUpper Then st.Append($" and ({"NombreSucursal"}='{Funciones.sqlEscape(DeliveryInfo.NombreSucursal)}')")

                    If DeliveryInfo.NumeroExterior.Trim.ToUpper <> def.NumeroExterior.Trim.ToUpper Then st.Append($" and ({"NumeroExterior"}='{Funciones.sqlEscape(DeliveryInfo.NumeroExterior)}')")

                    If DeliveryInfo.NumeroInterior.Trim.ToUpper <> def.NumeroInterior.Trim.ToUpper Then st.Append($" and ({"NumeroInterior"}='{Funciones.sqlEscape(DeliveryInfo.NumeroInterior)}')")

                    If DeliveryInfo.Pais.Trim.ToUpper <> def.Pais.Trim.ToUpper Then st.Append($" and ({"Pais"}='{Funciones.sqlEscape(DeliveryInfo.Pais)}')")

                    If DeliveryInfo.RFC.Trim.ToUpper <> def.RFC.Trim.ToUpper Then st.Append($" and ({"RFC"}='{Funciones.sqlEscape(DeliveryInfo.RFC)}')")

                    ' If only Id is 7 and Ciudad is "Leon" differ from the defaults, the clause
                    ' becomes "where (NUM_DOC>0) and (num_doc=7) and (Ciudad='Leon')".
                    Dim cls As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim HEADER As String = cls.GetHeaderTableName(BookName)
                    ' The built WHERE clause follows the header table name directly, so st must
                    ' always begin with "where".
                    Dim stSQL As String = $"select * from {HEADER} {st.ToString};"

                    Dim dt As DataTable = SQLDisconectedSchema.ExecuteDatatable(stSQL, CONFIG.SystemConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim list As New List(Of CLS_DeliveryInfo)
                        For Each row As DataRow In dt.Rows
                            list.Add(GetEntityObject(row))
                        Next
                        Return list
                    End If

                End If

            Catch ex As Exception

                Throw ex

            End Try
            ' Reached when the argument is Nothing or the query returned no rows.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the Id of the delivery help entry, creating the entry on first use. It returns 0
        ''' when the book id is not positive.
        ''' </summary>
        Public Function GetDeliveryInformationHelp() As Integer

            Try
                Dim cls_confBloq As New CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}
                Dim intbook As Integer = cls_confBloq.GetBookId(BookName)


                Dim intId As Integer = 0
                If intbook > 0 Then
                    Dim clsTabEst As New CLS_TAB_EST
                    Dim clsTabEstInfo As New CLS_TabEstInfo() With {.Description = DeliveryHelpName}
                    ' The search is by Description only, and the first match wins, so duplicate
                    ' descriptions resolve to whichever entry the finder lists first.
                    Dim lstTabEstInfo As List(Of CLS_TabEstInfo) = clsTabEst.FindBy(clsTabEstInfo)

                    If lstTabEstInfo IsNot Nothing AndAlso lstTabEstInfo.Count > 0 Then
                        intId = lstTabEstInfo(0).Id
                    Else

                        Dim cls As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        With clsTabEstInfo
                            ' The help shows Clave, RFC and NombreSucursal, with NombreSucursal
                            ' displayed under the header "Descripción".
                            .Field1 = "Clave"
                            .Field2 = "RFC"
                            .Field3 = "NombreSucursal"
                            ' The code joins "AF4-" with the book id, so book 12 gives "AF4-12".
                            .Code = "AF4-" & intbook
                            .Header1 = "Clave"
                            .Header2 = "RFC"
                            .Header3 = "Descripción"
                            ' Points the help entry at the same header table that the queries
                            ' above read.
                            .TableName = cls.GetHeaderTableName(CLS_DeliveryDAO.BookName)
                        End With

                        ' The new entry keeps Description "AYUDA-EntregarA", so later calls find
                        ' it instead of inserting again.
                        intId = clsTabEst.Insert(clsTabEstInfo)
                    End If

                End If

                Return intId

            Catch ex As Exception
                Throw ex
            End Try


        End Function

#End Region

    End Class

End Namespace
