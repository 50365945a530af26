' Reads and writes the single general-configuration record stored in the book named by m_BookName.
' Every method that touches the database first asks CLS_MAESTRA for the book's physical table
' name, and returns Nothing, 0 or False without running SQL when that name is blank. Reads run
' Select * against that table and map only the first row through GetEntityObjects(Row). Insert and
' Update turn the entity into a CLS_FieldValues list and pass it, with the book name, to
' Functions.InsertinBook or Functions.UpdateinBook. All methods except the transaction read use
' the shared ConnectionString, and all but the parameterless read overwrite m_Table with the name
' they resolved.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess


Namespace Data

    Public Class CLS_GeneralConfigDAL
        ''' <summary>
        ''' Logical book name. CLS_MAESTRA.GetHeaderTableName maps it to the physical table, and
        ''' Insert and Update pass it unchanged to the Functions book helpers.
        ''' </summary>
        Public Const m_BookName As String = "gGeneralConfig"
        ''' <summary>
        ''' Holds the last physical table name a method resolved. Each method that reads it resolves
        ''' it again just before, so no method relies on a value left by an earlier call.
        ''' </summary>
        Private m_Table As String = String.Empty
        ''' <summary>
        ''' Backing store for ConnectionString. Every database method uses it except the transaction
        ''' overload of GetEntityObjects, which goes through the connection behind the transaction.
        ''' </summary>
        Private _ConnectionString As String

        ''' <summary>
        ''' Takes the system connection string only when it is non-blank. Otherwise ConnectionString
        ''' stays Nothing, and the caller must set it before using any method other than the
        ''' transaction read, because each of them builds its CLS_MAESTRA and SQL calls from it.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        Public Property ConnectionString() As String
            Get
                Return Me._ConnectionString
            End Get
            Set(ByVal value As String)
                Me._ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Maps one row of the config table into a new entity. Columns are read by name, so every
        ''' column other than LayoutToUse and TipoMigracion must exist in the row's table. Otherwise
        ''' the indexer throws, and the error surfaces as the plain Exception raised in the Catch.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_GeneralConfigInfo
            Try
                Dim oGeneralConfigInfo As New CLS_GeneralConfigInfo

                ' A DBNull column is skipped, and the property keeps the entity's own default. The
                ' two tax-account columns are the exception: they go through ToString.Trim, so
                ' DBNull becomes an empty string and " 1180 " becomes "1180".
                With oGeneralConfigInfo
                    If Not IsDBNull(Row("Id")) Then
                        .Id = Row("Id")
                    End If
                    If Not IsDBNull(Row("ImportErrorPath")) Then
                        .ImportErrorPath = Row("ImportErrorPath")
                    End If
                    ' This column and the AutoImport ones are named through the entity's
                    ' DataBaseFieldName constants, the same ones Insert and Update write. Changing
                    ' a constant therefore moves the read and the write together.
                    If Not IsDBNull(Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.ImportProcesedPath)) Then
                        .ImportProcesedPath = Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.ImportProcesedPath)
                    End If
                    If Not IsDBNull(Row("ImportXmlPath")) Then
                        .ImportXmlPath = Row("ImportXmlPath")
                    End If

                    '15.- Propiedad placeholder:CtaIvaXCobrar
                    .CtaIvaXCobrar = Row("CtaIvaXCobrar").ToString.Trim()

                    '16.- Propiedad placeholder:CtaIvaXPagar
                    .CtaIvaXPagar = Row("CtaIvaXPagar").ToString.Trim()

                    '17.- Propiedad placeholder:TipoFecha
                    If Not IsDBNull(Row("TipoFecha")) Then
                        .TipoFecha = Row("TipoFecha")
                    End If

                    '18.- Propiedad placeholder:MostrarImpuestos
                    If Not IsDBNull(Row("MostrarImpuestos")) Then
                        .MostrarImpuestos = Row("MostrarImpuestos")
                    End If

                    '19.- Propiedad placeholder:MostrarImpuestosSum
                    If Not IsDBNull(Row("MostrarImpuestosSum")) Then
                        .MostrarImpuestosSum = Row("MostrarImpuestosSum")
                    End If

                    'Propiedad placeholder:MostrarImpuestosDet 20
                    If Not IsDBNull(Row("MostrarImpuestosDet")) Then
                        .MostrarImpuestosDet = Row("MostrarImpuestosDet")
                    End If

                    '21.- Propiedad placeholder:ImportSource --(int)
                    If Not IsDBNull(Row("ImportSource")) Then
                        .ImportSource = Row("ImportSource")
                    End If

                    '22.- AutoImportClient
                    If Not IsDBNull(Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportClient)) Then
                        .AutoImportClient = Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportClient)
                    End If

                    '23.- AutoImportSupplier
                    If Not IsDBNull(Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportSupplier)) Then
                        .AutoImportSupplier = Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportSupplier)
                    End If

                    '24.- AutoImportTrabajador
                    If Not IsDBNull(Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportTrabajador)) Then
                        .AutoImportTrabajador = Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportTrabajador)
                    End If

                    '25.- AutoImportProducts
                    If Not IsDBNull(Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportProducts)) Then
                        .AutoImportProducts = Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportProducts)
                    End If

                    '26.- AutoImportSupplierProducts
                    If Not IsDBNull(Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportSupplierProducts)) Then
                        .AutoImportSupplierProducts = Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportSupplierProducts)
                    End If

                    '27.- AutoImportTrabajadorProducts
                    If Not IsDBNull(Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportTrabajadorProducts)) Then
                        .AutoImportTrabajadorProducts = Row(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportTrabajadorProducts)
                    End If

                    '28.- ImportarZalbeno
                    If Not IsDBNull(Row("ImportarZalbeno")) Then
                        .ImportarZalbeno = Row("ImportarZalbeno")
                    End If

                    '29.- IDProyZalbeno
                    If Not IsDBNull(Row("IDProyZalbeno")) Then
                        .IDProyZalbeno = Row("IDProyZalbeno")
                    End If

                    '30.- ExportNameFormat
                    If Not IsDBNull(Row("ExportNameFormat")) Then
                        .ExportNameFormat = Row("ExportNameFormat")
                    End If

                    '31.- ValidarEstatusSAT
                    If Not IsDBNull(Row("ValidarEstatusSAT")) Then
                        .ValidarEstatusSAT = Row("ValidarEstatusSAT")
                    End If

                    ' The TXT layout the Guardata program's import uses (its general settings window sets it).
                    If Row.Table.Columns.Contains("LayoutToUse") AndAlso Not IsDBNull(Row("LayoutToUse")) Then
                        .LayoutToUse = Row("LayoutToUse")
                    End If
                    ' Checking Columns.Contains first lets a table without these two columns still
                    ' map. The property then keeps its default instead of the indexer throwing.
                    If Row.Table.Columns.Contains("TipoMigracion") AndAlso Not IsDBNull(Row("TipoMigracion")) Then
                        .TipoMigracion = Row("TipoMigracion")
                    End If

                End With

                Return oGeneralConfigInfo

            Catch ex As Exception
                ' Re-raises as a new plain Exception that carries only the message, so callers see
                ' neither the original exception type nor its stack trace.
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Reads the configuration without a transaction. Returns Nothing when the book has no
        ''' table name or the table has no rows. When the table holds several rows, say three, only
        ''' Rows(0) is mapped and the other two are ignored.
        ''' </summary>
        Public Function GetEntityObjects() As CLS_GeneralConfigInfo
            Dim oMaestra As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }

            Dim TableHeader As String

            Try

                ' Keeps the name in the local TableHeader rather than m_Table, so this overload
                ' leaves the shared field untouched.
                TableHeader = oMaestra.GetHeaderTableName(m_BookName)

                If Not String.IsNullOrEmpty(TableHeader) Then
                    ' Select * brings back every column, and the DataRow overload then picks the
                    ' ones it needs by name.
                    Dim Dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * From {0}", TableHeader), ConnectionString)
                    If Dt IsNot Nothing Then
                        If Dt.Rows.Count > 0 Then
                            ' This call goes to the DataRow overload, which does the per-column
                            ' mapping.
                            Return GetEntityObjects(Dt.Rows(0))
                        End If
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function
        ''' <summary>
        ''' Same read as the parameterless overload, with the same Nothing results, but both the
        ''' table-name lookup and the Select run through the caller's transaction. The CLS_MAESTRA
        ''' here gets no connection string, because the lookup is given the transaction instead.
        ''' </summary>
        Public Function GetEntityObjects(Transaction As CLS_SqlCommandWithTransaction) As CLS_GeneralConfigInfo
            Dim oMaestra As New CLS_MAESTRA

            Try
                ' Stores the name resolved through the transaction in m_Table, replacing whatever
                ' an earlier call left there.
                m_Table = oMaestra.GetHeaderTableName(m_BookName, Transaction)

                If Not String.IsNullOrEmpty(Me.m_Table) Then
                    Dim SQL As String = String.Format("Select * From {0}", Me.m_Table)
                    Dim Dt As DataTable = Transaction.ExecuteDatable(SQL)
                    If Dt IsNot Nothing Then
                        If Dt.Rows.Count > 0 Then
                            Return GetEntityObjects(Dt.Rows(0))
                        End If
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function
        ''' <summary>
        ''' Adds a config record through Functions.InsertinBook and returns that call's result.
        ''' Returns 0 without writing when the entity is Nothing or the book has no table name.
        ''' </summary>
        Public Function Insert(GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
            Try


                If GeneralConfigInfo IsNot Nothing Then
                    With GeneralConfigInfo

                        Dim GeneralConfigInfoValues As New List(Of CLS_FieldValues)

                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ImportErrorPath", .ImportErrorPath))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.ImportProcesedPath, .ImportProcesedPath))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ImportXmlPath", .ImportXmlPath))
                        ' The tax accounts are written as CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERO, but they are read back
                        ' as trimmed strings. Any value placed here must convert to a number.
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("CtaIvaXPagar", .CtaIvaXPagar, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERO))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("CtaIvaXCobrar", .CtaIvaXCobrar, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERO))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("TipoFecha", .TipoFecha))
                        ' Booleans are stored as 1/0 with CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN. The mapper reads them
                        ' back by direct assignment from the column.
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("MostrarImpuestos", IIf(.MostrarImpuestos, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("MostrarImpuestosSum", IIf(.MostrarImpuestosSum, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("MostrarImpuestosDet", IIf(.MostrarImpuestosDet, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ImportSource", .ImportSource, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportClient, IIf(.AutoImportClient, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportSupplier, IIf(.AutoImportSupplier, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportTrabajador, IIf(.AutoImportTrabajador, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportProducts, IIf(.AutoImportProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportSupplierProducts, IIf(.AutoImportSupplierProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportTrabajadorProducts, IIf(.AutoImportTrabajadorProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ImportarZalbeno", IIf(.ImportarZalbeno, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("IDProyZalbeno", .IDProyZalbeno))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ExportNameFormat", .ExportNameFormat))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ValidarEstatusSAT", IIf(.ValidarEstatusSAT, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        ' LayoutToUse is the only value written with NumeroSinComillas.
                        ' GetEntityObjects reads it back only when the column exists.
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("LayoutToUse", .LayoutToUse, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumeroSinComillas))

                        Dim oMaestra As New CLS_MAESTRA With {
                            .ConnectionString = Me._ConnectionString
                        }

                        ' The table name serves only as a guard that the book is mapped. The
                        ' insert itself is addressed by m_BookName, not by this name.
                        m_Table = oMaestra.GetHeaderTableName(m_BookName)

                        If Not String.IsNullOrWhiteSpace(m_Table) Then
                            Return Functions.InsertinBook(m_BookName, GeneralConfigInfoValues, Nothing, ConnectionString)
                        End If
                    End With
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return 0
        End Function

        ''' <summary>
        ''' Rewrites the record keyed by the entity's Id through Functions.UpdateinBook and returns
        ''' that call's result. It sends the same column names as Insert. A Nothing entity or a
        ''' blank table name gives 0 without writing.
        ''' </summary>
        Public Function Update(GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
            Try


                If GeneralConfigInfo IsNot Nothing Then
                    With GeneralConfigInfo

                        Dim GeneralConfigInfoValues As New List(Of CLS_FieldValues)

                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ImportErrorPath", .ImportErrorPath))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.ImportProcesedPath, .ImportProcesedPath))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ImportXmlPath", .ImportXmlPath))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("CtaIvaXPagar", .CtaIvaXPagar, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERO))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("CtaIvaXCobrar", .CtaIvaXCobrar, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERO))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("TipoFecha", .TipoFecha))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("MostrarImpuestos", IIf(.m_MostrarImpuestos, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("MostrarImpuestosSum", IIf(.m_MostrarImpuestosSum, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("MostrarImpuestosDet", IIf(.m_MostrarImpuestosDet, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ImportSource", .ImportSource, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportClient, IIf(.AutoImportClient, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportSupplier, IIf(.AutoImportSupplier, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportTrabajador, IIf(.AutoImportTrabajador, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportProducts, IIf(.AutoImportProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportSupplierProducts, IIf(.AutoImportSupplierProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues(Entity.CLS_GeneralConfigInfo.DataBaseFieldName.AutoImportTrabajadorProducts, IIf(.AutoImportTrabajadorProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ImportarZalbeno", IIf(.ImportarZalbeno, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("IDProyZalbeno", .IDProyZalbeno))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ExportNameFormat", .ExportNameFormat))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("ValidarEstatusSAT", IIf(.ValidarEstatusSAT, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN))
                        GeneralConfigInfoValues.Add(New CLS_FieldValues("LayoutToUse", .LayoutToUse, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumeroSinComillas))

                        Dim oMaestra As New CLS_MAESTRA With {
                            .ConnectionString = Me._ConnectionString
                        }

                        m_Table = oMaestra.GetHeaderTableName(m_BookName)

                        If Not String.IsNullOrWhiteSpace(m_Table) Then
                            ' The key comes from the entity's Id, so an entity loaded by
                            ' GetEntityObjects must keep the Id it read from the row for this
                            ' update to reach that record.
                            Return Functions.UpdateinBook(m_BookName, GeneralConfigInfoValues, Nothing, .Id, Me._ConnectionString)
                        End If
                    End With
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return 0
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Try

                Dim oMaestra As New CLS_MAESTRA
                oMaestra.ConnectionString = Me._ConnectionString

                ' Resolved again on every call, so a delete never reuses a table name left in
                ' m_Table by another method.
                Me.m_Table = oMaestra.GetHeaderTableName(m_BookName)

                If Not String.IsNullOrEmpty(Me.m_Table) Then
                    ' Id is an Integer, so the formatted statement holds only digits. For example,
                    ' Id 42 gives "Delete From <table> Where Id=42; Select @@ROWCOUNT".
                    Dim result As Integer = CInt(SqlHelper.ExecuteScalar(String.Format("Delete From {0} Where Id={1}; Select @@ROWCOUNT", Me.m_Table, Id),
                                                                                Me.ConnectionString, 0))
                    Return result
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return 0
        End Function

        ''' <summary>
        ''' Reports whether the config table holds no rows. Returns True when the table name
        ''' resolves and the Select yields no rows or no table. Returns False when a row exists, and
        ''' also when the table name does not resolve, so an unmapped book gives the same answer as
        ''' a filled one.
        ''' </summary>
        Public Function IsGeneralConfigEmpty() As Boolean
            Try
                Dim oMaestra As New CLS_MAESTRA
                oMaestra.ConnectionString = Me._ConnectionString

                Me.m_Table = oMaestra.GetHeaderTableName(m_BookName)

                If Not String.IsNullOrEmpty(Me.m_Table) Then
                    Dim Dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * From {0}", Me.m_Table), ConnectionString)
                    If Dt IsNot Nothing Then
                        If Dt.Rows.Count > 0 Then
                            Return False
                        End If
                    End If
                    ' Reached both for an empty table and for a Nothing DataTable, so either case
                    ' counts as empty.
                    Return True
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return False
        End Function

    End Class
End Namespace
