' Serves the CCELocalidad_cat catalog of localities. GetCatalogo returns every row, VerifyData
' marks listed localities with a Cat code prefix and logs them, and GetCCELocalidadHelp supplies
' the help Id for the catalog. Besides the table name, the only state is ConnectionString, which
' is filled from [GLOBAL].CONFIG when that is set. VerifyData collects all statements in a
' StringBuilder and sends them in a single SqlHelper call.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace DataLayer

''' <summary>
''' Clase de acceso a datos para la tabla CCELocalidad_cat
''' </summary>
''' <remarks>
''' Clase de acceso a datos para la tabla CCELocalidad_cat
''' </remarks>
Public Class CLS_CCELocalidadDAL

    ''' <summary>
    ''' Used as the table name in all SQL here, and as the Code searched in CONF_BLOQ and by
    ''' GetBookId.
    ''' </summary>
    Private BookName As String = "CCELocalidad_cat"
    Private _ConnectionString As String

    Public Sub New()

        If Not [GLOBAL].CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End If

    End Sub

    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property

    Public Function VerifyData(ByVal TablaLocalidad As DataTable) As Boolean

        Dim sbSql As New System.Text.StringBuilder

        ' With no rows, no statement is added, yet the empty text is still sent on.
        If Not TablaLocalidad Is Nothing AndAlso TablaLocalidad.Rows.Count > 0 Then
            For Each row As DataRow In TablaLocalidad.Rows

                ' Must precede the Code update below, which renames the row; code 001 ends as
                ' Description 001 and Code Cat 001.
                sbSql.AppendLine(String.Format("update {0} set [Description] = '{1}' where Code = '{1}'", BookName, SqlText(row(0))))
                sbSql.AppendLine(String.Format("update {0} set [Code] = 'Cat ' + [Code] where Code = '{1}'", BookName, SqlText(row(0))))
                ' Logs input columns 0 to 2 with the user's initials and the server clock.
                sbSql.AppendLine(String.Format("insert into set_history (USR, FECHA_CAMBIO, CVE_CP, CVE_COLONIA, NOMBRE_COLONIA) values ('{0}', getdate(), '{1}', '{2}', '{3}')", SqlText([GLOBAL].gUsuario.Iniciales), SqlText(row(0)), SqlText(row(1)), SqlText(row(2))))

            Next

            ' SqlText leaves BookName unchanged because it contains no quotes; the self-named
            ' catalog row is marked last.
            sbSql.AppendLine(String.Format("update {0} set [Description] = '{1}' where Code = '{1}'", BookName, SqlText(BookName)))
            sbSql.AppendLine(String.Format("update {0} set [Code] = 'Cat ' + [Code] where Code = '{1}'", BookName, SqlText(BookName)))
            sbSql.AppendLine(String.Format("update CONF_BLOQ set Code = 'Cat ' + [Code] where Code = '{1}'", BookName, SqlText(BookName)))
            ' Depends on the preceding CONF_BLOQ update and matches Cat CCELocalidad_cat.
            sbSql.AppendLine(String.Format("update CONF_BLOQ set [Description] = 'Cat ' + [Description] where Code = 'Cat {0}'", BookName))

        End If

        SqlHelper.ExecuteNonQuery(sbSql.ToString, Me.ConnectionString)

        ' True is returned regardless of how many rows changed.
        Return True

    End Function

    ''' <summary>
    ''' Doubles single quotes for SQL literals, so O'Neil becomes O''Neil; Nothing or DBNull gives
    ''' an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Obtiene el catalogo completo.
    ''' </summary>
    ''' <remarks>
    ''' Obtiene el catalogo completo.
    ''' </remarks>
    Public Function GetCatalogo() As DataTable
        Dim sqlCatalogo As String = "select *, '{1}' as [Description] from {0}"
        ' [LOCALIDAD] is quoted, so Description is that fixed text on every row.
        Return SqlHelper.ExecuteDatatable(String.Format(sqlCatalogo, BookName, "[LOCALIDAD]"), Me.ConnectionString)

    End Function

    ''' <summary>
    ''' Returns 0 when GetBookId gives 0 or less; otherwise returns an existing or new help Id.
    ''' </summary>
    Public Function GetCCELocalidadHelp() As Integer
        Try

            Dim oBQ_Conf As New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
            Dim bookId As Integer = oBQ_Conf.GetBookId(BookName)

            Dim tpfrms As String = "Cat " & BookName

            If bookId > 0 Then

                Dim oBQ_HELP As New CLS_HELP
                Dim oHELP_Info As New CLS_TabEstInfo

                oHELP_Info.Description = tpfrms
                ' Entries are matched only by the Description Cat CCELocalidad_cat, and the first
                ' result is taken.
                Dim oHelps As List(Of CLS_TabEstInfo) = oBQ_HELP.FindBy(oHELP_Info)

                If Not oHelps Is Nothing Then
                    If oHelps.Count > 0 Then
                        Return oHelps(0).Id
                    End If
                End If

                Dim oBQM As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

                oHELP_Info.Field1 = "[LOCALIDAD]"
                ' Unlike Field1 and Field3, NOMBRE_LOC is a bare column name without brackets.
                oHELP_Info.Field2 = "NOMBRE_LOC"
                oHELP_Info.Field3 = "Description"
                ' Code comes out as Cat Cat CCELocalidad_cat.
                oHELP_Info.Code = "Cat " & tpfrms

                oHELP_Info.Header1 = "[LOCALIDAD]"
                oHELP_Info.Header2 = "NOMBRE_LOC"
                oHELP_Info.Header3 = "Description"

                oHELP_Info.TableName = oBQM.GetHeaderTableName(BookName)

                Return oBQ_HELP.Insert(oHELP_Info)

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function


End Class
End Namespace
