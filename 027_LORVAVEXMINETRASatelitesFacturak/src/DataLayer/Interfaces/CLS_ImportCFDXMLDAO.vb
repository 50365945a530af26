' Keeps an in-memory DataTable of import rows and an SqlDataAdapter that loads it and writes its
' changes back. The constructor decides the setup. With a direction, and optionally a status
' filter and a connection string, it fills the table from a select and has SqlCommandBuilder
' derive the insert, update and delete commands. The parameterless form sets up neither table nor
' adapter, and the IsWs overload builds the columns by hand without an adapter. Every constructor
' also gives ProgressTable one blank row. Update and UpdateOnly depend on the adapter, while the
' lookup and creation methods run standalone queries through SqlHelper.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Cls_Base
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Esta clase implementa las funcionalidades del DAO de la entidad CLS_ImportCFDXML
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_ImportCFDXMLDAO
        Inherits CLS_BaseDataObject

        'Variables para el Data Adapter que se autogenera localmente
        Private adaptador As SqlClient.SqlDataAdapter
        'Variables para el Data Builder que se autogenera localmente
        Private constructorComandos As SqlClient.SqlCommandBuilder
        'Variables para el Data Table que se autogenera localmente
        Private tablaImportacion As DataTable

        ''' <summary>
        ''' Backing field for ProgressTable; each constructor replaces it with a new table that
        ''' holds exactly one row.
        ''' </summary>
        Private tablaProgreso As ProgressTableDataTable

#Region "Constructors"


        ''' <summary>
        ''' Constructor de la clase
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection)
            ' The enum value is passed where InitDAOClass expects an Integer, so its numeric value
            ' is what gets formatted into the select text.
            Call InitDAOClass(CFDDirection)
            Me.ProgressTable = New ProgressTableDataTable
            ' NewRow only creates a detached row; adding it to Rows is what gives ProgressTable
            ' its single row.
            ProgressTable.Rows.Add(ProgressTable.NewRow)
        End Sub

        ''' <summary>The form the business class uses before a direction is known: its callers use the connection alone, no table, no adapter.</summary>
        Public Sub New()
            Me.ProgressTable = New ProgressTableDataTable
            ProgressTable.Rows.Add(ProgressTable.NewRow)
        End Sub

        ''' <summary>
        ''' Neither argument reaches InitDAOClass here: the parameterless overload runs, so the
        ''' table gets a hand-built schema with no rows, and no adapter or command builder is
        ''' created.
        ''' </summary>
        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal IsWs As Boolean)
            Call InitDAOClass()
            Me.ProgressTable = New ProgressTableDataTable
            ProgressTable.Rows.Add(ProgressTable.NewRow)
        End Sub


        ''' <summary>
        ''' Constructor de la clase con FILTRO
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal ImportStatusCFD As eImportStatusCFD)
            ' The status only chooses which select template InitDAOClass uses; the adapter is
            ' filled from the database during construction.
            Call InitDAOClass(CFDDirection, ImportStatusCFD)
            Me.ProgressTable = New ProgressTableDataTable
            ProgressTable.Rows.Add(ProgressTable.NewRow)
        End Sub

        ''' <summary>
        ''' ConnectionString must be assigned before InitDAOClass runs, because that method creates
        ''' the adapter from Me.ConnectionString and fills it straight away.
        ''' </summary>
        Public Sub New(ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal ImportStatusCFD As eImportStatusCFD, ByVal Connstring As String)
            ConnectionString = Connstring
            Call InitDAOClass(CFDDirection, ImportStatusCFD)
            Me.ProgressTable = New ProgressTableDataTable
            ProgressTable.Rows.Add(ProgressTable.NewRow)
        End Sub

#End Region


        ''' <summary>
        ''' Update and UpdateOnly act on whatever table is assigned here, while the adapter's
        ''' generated commands still refer to the columns of the select they were built from.
        ''' </summary>
        Public Property ImportCFDXMLTable() As DataTable
            Get
                Return tablaImportacion
            End Get
            Set(ByVal value As DataTable)
                tablaImportacion = value
            End Set
        End Property

        Public Property ProgressTable() As ProgressTableDataTable
            Get
                Return tablaProgreso
            End Get
            Set(ByVal value As ProgressTableDataTable)
                tablaProgreso = value
            End Set
        End Property

#Region "Methods"

        ''' <summary>
        ''' Builds the schema column by column without touching the database. Unlike the
        ''' adapter-based setup, it sets no DefaultValue and calls no AcceptChanges, because the new
        ''' table starts empty.
        ''' </summary>
        Private Sub InitDAOClass()
            Try
                tablaImportacion = New DataTable(p.a(917423044))
                Dim col As DataColumn = New DataColumn
                col.DataType = System.Type.GetType(p.a(917423020))
                col.ColumnName = p.a(917476286)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917229335)
                ' MaxLength is enforced by the DataTable itself: assigning a longer value to this
                ' column raises an exception when the value is set, before any database call.
                col.MaxLength() = 1000
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917223464)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917032972)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917223480)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917022777)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917033018)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917223434)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917050747)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917050649)
                col.MaxLength() = 4000
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917056441)
                col.MaxLength() = 50
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917224416)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917423020))
                col.ColumnName = p.a(917033258)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917032979)
                col.MaxLength() = 50
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917064480)
                col.MaxLength() = 50
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917064536)
                col.MaxLength() = 300
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917031127)
                col.MaxLength() = 500
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917065199)
                col.MaxLength() = 50
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917064197)
                col.MaxLength() = 300
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917062956)
                col.MaxLength() = 50
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917062968)
                col.MaxLength() = 50
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917077756)
                col.MaxLength() = 100
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034988))
                col.ColumnName = p.a(917222193)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917218911)
                col.MaxLength() = 50
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917220886)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917223455)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917312950))
                col.ColumnName = p.a(917271905)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917076703)
                col.MaxLength() = 1000
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917229305)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917034032))
                col.ColumnName = p.a(917218002)
                tablaImportacion.Columns.Add(col)
                col = New DataColumn
                col.DataType = System.Type.GetType(p.a(917440883))
                col.ColumnName = p.a(917102588)
                tablaImportacion.Columns.Add(col)
            Catch ex As Exception

                ' The failure is written to the console and rethrown as a new Exception that
                ' carries only the formatted message. Every later method except GetImportCFDtable
                ' follows the same pattern.
                Dim msg1 = String.Format("En CLS_ImportCFDXML no se pudo implementar InitDAOClass porque: {0}", ex.Message)
                Console.WriteLine(msg1)

                Throw New Exception(msg1)
            End Try
        End Sub


        ''' <summary>
        ''' The select text comes from a template whose only argument is FromRemoto.
        ''' SqlCommandBuilder derives the insert, update and delete commands from that select's
        ''' metadata, and for update and delete it needs the select to return a key or unique
        ''' column.
        ''' </summary>
        Private Sub InitDAOClass(ByVal FromRemoto As Integer)
            Try
                Dim query As String = String.Format(p.a(917422954), FromRemoto)
                ' Built from a query string and a connection string, the adapter opens and closes
                ' its own connection on each Fill and Update.
                adaptador = New SqlClient.SqlDataAdapter(query, Me.ConnectionString)
                'Creates the command builder to generate 
                'INSERT, UPDATE, and DELETE commands automatically.
                constructorComandos = New SqlClient.SqlCommandBuilder(Me.adaptador)
                'Specifies the quote prefix to use.
                constructorComandos.QuotePrefix = p.a(917068262)
                'Specifies the quote suffix to use.
                constructorComandos.QuoteSuffix = p.a(917068286)
                'Esto lo hace porque el Add lo hace clonando el Insert
                adaptador.InsertCommand = constructorComandos.GetInsertCommand(True).Clone()
                ' The generated insert text is formatted into a second template together with
                ' another fragment, so the command that runs for each added row is this combined
                ' text, not the builder's statement alone.
                adaptador.InsertCommand.CommandText = String.Format(p.a(917422904), adaptador.InsertCommand.CommandText, p.a(917062579))
                ' The Int output parameter is bound to a source column, so after each row is
                ' inserted, the value returned for it is copied back into that row's column.
                Dim param As System.Data.SqlClient.SqlParameter = New System.Data.SqlClient.SqlParameter(p.a(917422871), SqlDbType.Int, 0, p.a(917077602))
                param.Direction = ParameterDirection.Output
                adaptador.InsertCommand.Parameters.Add(param)

                'Creates the DeleteCommand Command based on the generated SELECT
                adaptador.DeleteCommand = constructorComandos.GetDeleteCommand(True)
                'Creates the UpdateCommand Command based on the generated SELECT
                adaptador.UpdateCommand = constructorComandos.GetUpdateCommand(True)
                'Creates the local Data Table based on the current local connection Select Command
                tablaImportacion = New DataTable(p.a(917423044))
                ' Fill runs only when the global configuration exists and a connection string is
                ' set. Otherwise the table has no columns, the column lookups below find nothing,
                ' and the method ends in its Catch.
                If LORVAVEX.EVRERA.[GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.ConnectionString) Then adaptador.Fill(tablaImportacion)
                'Se asigna el valor por defecto para que se auto-llene en los insert
                tablaImportacion.Columns(p.a(917476286)).DefaultValue = Now
                tablaImportacion.Columns(p.a(917220886)).DefaultValue = True
                tablaImportacion.Columns(p.a(917271905)).DefaultValue = 1
                ' AcceptChanges leaves the loaded rows unchanged, so the first Update sends only
                ' edits made after construction.
                tablaImportacion.AcceptChanges()

            Catch ex As Exception

                Dim msg1 = String.Format("En CLS_ImportCFDXML no se pudo implementar InitDAOClass porque: {0}", ex.Message)
                Console.WriteLine(msg1)

                Throw New Exception(msg1)
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same steps as the overload above, with two differences: the select template
        ''' depends on the status, and Fill runs without the configuration and connection-string
        ''' check.
        ''' </summary>
        Private Sub InitDAOClass(ByVal FromRemoto As Integer, ByVal filterEstatus As eImportStatusCFD)
            Try

                Dim Comando As String
                ' Unknown uses the same template as the unfiltered overload, and any other status
                ' uses a second one. Only FromRemoto is formatted into either template; the status
                ' value itself never enters the text.
                If (filterEstatus = eImportStatusCFD.Unknown) Then
                    Comando = String.Format(p.a(917422954), FromRemoto)

                Else
                    Comando = String.Format(p.a(917422823), FromRemoto)
                End If

                adaptador = New SqlClient.SqlDataAdapter(Comando, Me.ConnectionString)

                'Creates the command builder to generate
                'INSERT, UPDATE, and DELETE commands automatically. 
                constructorComandos = New SqlClient.SqlCommandBuilder(Me.adaptador)

                constructorComandos.QuotePrefix = p.a(917068262)
                constructorComandos.QuoteSuffix = p.a(917068286)

                'Esto lo hace porque el Add lo hace clonando el Insert
                adaptador.InsertCommand = constructorComandos.GetInsertCommand(True).Clone()

                adaptador.InsertCommand.CommandText = String.Format(p.a(917422904), adaptador.InsertCommand.CommandText, p.a(917062579))

                Dim param As System.Data.SqlClient.SqlParameter = New System.Data.SqlClient.SqlParameter(p.a(917422871), SqlDbType.Int, 0, p.a(917077602))
                param.Direction = ParameterDirection.Output
                adaptador.InsertCommand.Parameters.Add(param)

                'Creates the DeleteCommand Command based on the generated SELECT
                adaptador.DeleteCommand = constructorComandos.GetDeleteCommand(True)

                'Creates the UpdateCommand Command based on the generated SELECT
                adaptador.UpdateCommand = constructorComandos.GetUpdateCommand(True)

                'Creates the local Data Table based on the current local connection Select Command
                tablaImportacion = New DataTable(p.a(917423044))
                ' Because Fill runs unconditionally, a missing or empty connection string makes it
                ' throw, and the Catch below rethrows that failure.
                adaptador.Fill(tablaImportacion)

                'Se asigna el valor por defecto para que se auto-llene en los insert
                tablaImportacion.Columns(p.a(917476286)).DefaultValue = Now
                tablaImportacion.Columns(p.a(917220886)).DefaultValue = True
                tablaImportacion.Columns(p.a(917271905)).DefaultValue = 1
                tablaImportacion.AcceptChanges()
            Catch ex As Exception

                Dim msg1 = String.Format("En CLS_ImportCFDXML no se pudo implementar InitDAOClass por Estatus porque: {0}", ex.Message)
                Console.WriteLine(msg1)

                Throw New Exception(msg1)
            End Try
        End Sub

        ''' <summary>
        ''' Sends the pending inserts, updates and deletes, then reloads the table from the same
        ''' select so it shows the server's state, including values written back by the insert. It
        ''' returns the adapter's count of affected rows; for example, two added rows and one edited
        ''' row give 3 when each statement affects one row. If Update throws, the table is neither
        ''' cleared nor refilled.
        ''' </summary>
        Public Function Update() As Integer
            Try
                Dim res As Integer
                res = adaptador.Update(Me.ImportCFDXMLTable)
                ' Clearing first keeps Fill from adding the reloaded rows next to the existing
                ' ones.
                Me.ImportCFDXMLTable.Clear()
                adaptador.Fill(Me.ImportCFDXMLTable)
                Return res
            Catch ex As Exception
                Dim msg1 = String.Format("No pudo actualizar la tabla de XML de importación de Comprobantes fiscales porque: {0}", ex.Message)
                Console.WriteLine(msg1)
                Throw New Exception(msg1)
            End Try
        End Function

        ''' <summary>
        ''' Same write as Update, but the table is not reloaded. The adapter accepts each row it
        ''' saves, so calling this again without new edits sends nothing.
        ''' </summary>
        Public Function UpdateOnly() As Integer
            Try
                Dim res As Integer
                res = adaptador.Update(Me.ImportCFDXMLTable)
                Return res
            Catch ex As Exception
                Dim msg1 = String.Format("No pudo actualizar la tabla de XML de importación de Comprobantes fiscales porque: {0}", ex.Message)
                Console.WriteLine(msg1)
                Throw New Exception(msg1)
            End Try
        End Function

        Public Function GetImportCFDtable(ByVal UUID As String) As DataTable
            Try
                ' Single quotes are doubled before the UUID is formatted into the text, and
                ' Nothing becomes an empty string; for example, a'b becomes a''b. This lookup uses
                ' the instance ConnectionString, unlike the shared UUID lookup, which uses the
                ' global system connection.
                Dim datatbl As DataTable = SqlHelper.ExecuteDatatable(String.Format(p.a(917422603), If(UUID, "").Replace("'", "''")), Me.ConnectionString)
                Return datatbl
            Catch ex As Exception
                ' Only the message of the original exception is kept; the console logging used
                ' elsewhere is not done here.
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region

#Region "Shared Methods"

        ''' <summary>
        ''' Runs the text returned by m.td() as a non-query against the global system connection
        ''' string. It returns True on success and never returns False, because every failure is
        ''' thrown instead.
        ''' </summary>
        Public Shared Function CreateImportCFDXMLTable() As Boolean
            Try
                SqlHelper.ExecuteNonQuery(m.td(), LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                Return True
            Catch ex As Exception

                Dim msg = String.Format("No se pudo crear la tabla de XML de importación de Comprobantes fiscales porque: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Shared Function GetImportCFDXMLTableByUUID(ByVal uuid As String) As DataTable
            Try
                ' Quotes are escaped the same way as in GetImportCFDtable. The method reads
                ' LORVAVEX.EVRERA.GLOBAL.CONFIG directly, so it needs that configuration to be
                ' loaded, and any error in reading it ends in the Catch below.
                Dim res As DataTable = SqlHelper.ExecuteDatatable(String.Format(p.a(917423310), If(uuid, "").Replace("'", "''")), LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                Return res
            Catch ex As Exception
                Dim msg1 = String.Format("No pudo obtener la tabla de XML de importación de Comprobantes fiscales por UUID porque: {0}", ex.Message)
                Console.WriteLine(msg1)
                Throw New Exception(msg1)
            End Try
        End Function

#End Region

    End Class

End Namespace
