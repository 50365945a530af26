' Reads and reloads a list of RFCs, each with a numeric Tipo, stored in the header table of the
' Listanegra book. Every method resolves the physical table name through
' CLS_MAESTRA.GetHeaderTableName on each call rather than caching it. Reads run on the instance
' ConnectionString, while the bulk copy, the copy from the book's "_b" table and the truncate run
' on CONFIG.SystemConnectionString. Neither loader empties the table first, so replacing the list
' takes TruncateLista followed by BulkIns or UpdateBulk.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer

    Public Class CLS_ListanegraDAO
        Inherits CLS_BaseDataObject

        Public Const BookName As String = "Listanegra"

        ''' <summary>
        ''' Returns the Tipo of the first row whose RFC matches, or 0 when there is none; callers
        ''' can therefore treat 0 as "not listed".
        ''' </summary>
        Public Function ExistsRFC(RFC As String) As Integer
            Try
                Dim DT_Resultado As DataTable
                Dim TipoLista As Integer
                Dim HeaderTableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

                DT_Resultado = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE RFC='{1}'", HeaderTableName, Funciones.sqlEscape(RFC)), ConnectionString)
                If DT_Resultado IsNot Nothing AndAlso DT_Resultado.Rows.Count > 0 Then
                    TipoLista = DT_Resultado.Rows(0)("Tipo")
                Else
                    TipoLista = 0
                End If
                Return TipoLista
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' A TipoLista of 0 or less returns every row; a positive value keeps only rows of that
        ''' Tipo. An empty result gives an empty list, not Nothing.
        ''' </summary>
        Public Function GetListanegra(TipoLista As Integer) As List(Of CLS_ListanegraInfo)

            Try

                Dim DT_Resultado As DataTable
                Dim StrSQL As String

                Dim ListaRFC As New List(Of CLS_ListanegraInfo)
                Dim HeaderTableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)

                StrSQL = String.Format("SELECT * FROM {0}", HeaderTableName)

                If TipoLista > 0 Then
                    StrSQL &= String.Format(" WHERE {0}={1}", "Tipo", TipoLista)
                End If

                DT_Resultado = SqlHelper.ExecuteDatatable(StrSQL, ConnectionString)
                If DT_Resultado IsNot Nothing AndAlso DT_Resultado.Rows.Count > 0 Then
                    ListaRFC = FillListarRFC(DT_Resultado)
                End If

                Return ListaRFC

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Copies each row into a CLS_ListanegraInfo, turning database nulls into 0 for Id and Tipo
        ''' and into an empty string for Nombre and RFC.
        ''' </summary>
        Private Function FillListarRFC(oDataTable As DataTable) As List(Of CLS_ListanegraInfo)
            Try

                Dim ListaRFC As New List(Of CLS_ListanegraInfo)
                Dim objListadora As CLS_ListanegraInfo

                For Each objRow As DataRow In oDataTable.Rows
                    objListadora = New CLS_ListanegraInfo
                    objListadora.Id = IIf(Not IsDBNull(objRow("Id")), objRow("Id"), 0)
                    objListadora.Nombre = IIf(Not IsDBNull(objRow("Nombre")), objRow("Nombre"), String.Empty)
                    objListadora.RFC = IIf(Not IsDBNull(objRow("RFC")), objRow("RFC"), String.Empty)
                    objListadora.Tipo = IIf(Not IsDBNull(objRow("Tipo")), objRow("Tipo"), 0)
                    ListaRFC.Add(objListadora)
                Next

                Return ListaRFC

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Appends the rows of dt to the header table; SqlBulkCopy maps columns by position unless
        ''' mappings are set, so dt must follow the table's column order.
        ''' </summary>
        Public Sub BulkIns(dt As DataTable)

            Dim HeaderTableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim tableName = HeaderTableName

            Using oBulkCopy As New SqlBulkCopy(CONFIG.SystemConnectionString)
                oBulkCopy.DestinationTableName = tableName
                oBulkCopy.WriteToServer(dt)
                oBulkCopy.Close()
            End Using

        End Sub

        ''' <summary>
        ''' Copies all rows from the book's "_b" table into the header table; for a header table T
        ''' and book Id 7 the source is T_b7. SELECT * requires both tables to have matching column
        ''' order and count.
        ''' </summary>
        Public Sub UpdateBulk()

            Dim HeaderTableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim tableName = HeaderTableName
            ' The book Id is looked up by the same book name used for the header table.
            Dim bookId As String = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(BookName).Id

            Using cn As New SqlConnection()
            cn.ConnectionString = CONFIG.SystemConnectionString

            cn.Open()
            Dim strSQL As String = "INSERT INTO " & tableName & " SELECT * FROM " & tableName & "_b" & bookId

            Dim comandInsert As New SqlCommand(strSQL, cn)
            Dim filasInsertadas As Integer = comandInsert.ExecuteNonQuery()

            cn.Close()
            End Using

        End Sub

        ''' <summary>
        ''' Empties the header table in one statement; the reads above return nothing until a loader
        ''' runs again.
        ''' </summary>
        Public Sub TruncateLista()

            Dim HeaderTableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim tableName = HeaderTableName

            Dim strSQL As String = "TRUNCATE TABLE " & tableName
            Using cn As New SqlConnection()
            cn.ConnectionString = CONFIG.SystemConnectionString

            cn.Open()

            Dim command As New SqlCommand(strSQL, cn)
            Dim filas As Integer = command.ExecuteNonQuery()

            cn.Close()
            End Using

        End Sub

    End Class

End Namespace
