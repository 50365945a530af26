' Keeps the CFDIMoneda table in step with rows supplied by the caller, and reads it back in two
' forms. The constructor seeds ConnectionString from the global configuration. VerifyData,
' GetCatalogo and the CLS_Conf_Bloq and CLS_MAESTRA helpers created inside the methods all take
' that one string, so any change to it must come before the calls. VerifyData sends all of its SQL
' in one batch. GetCatalogo returns the raw table, GetMonedas maps the header table that
' CLS_MAESTRA reports into entity objects, and GetMonedaHelp finds or registers a help entry tied
' to the table's book id.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Partial Public Class CLS_CFDIMonedaDAL
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Base name for every statement; the staging table is this name with "new" appended, so a
        ''' change here retargets both tables.
        ''' </summary>
        Private tableName As String = "CFDIMoneda"

        ''' <summary>
        ''' When the configuration is missing or its string is empty, ConnectionString stays Nothing
        ''' and must be assigned before any query method is used.
        ''' </summary>
        Public Sub New()
            If Not [GLOBAL].CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                End If
            End If
        End Sub

        Private ConnStr As String
        Public Property ConnectionString() As String
            Get
                Return ConnStr
            End Get
            Set(ByVal value As String)
                ConnStr = value
            End Set
        End Property

        ''' <summary>
        ''' Each row adds a staging insert keyed on column 0 and a sync procedure call that also
        ''' passes column 1, with single quotes doubled so that a'b becomes a''b inside its literal.
        ''' After the loop, the staging rows are copied into the main table, staging is emptied,
        ''' logging runs and both tables are reseeded, in that order. A null or empty table leaves
        ''' the builder empty, but that empty text is still sent, and True comes back whenever no
        ''' exception escapes.
        ''' </summary>
        Public Function VerifyData(ByVal TablaMoneda As DataTable) As Boolean
            Dim query As New StringBuilder

            If (Not TablaMoneda Is Nothing) AndAlso (TablaMoneda.Rows.Count > 0) Then
                For Each row As DataRow In TablaMoneda.Rows
                    query.AppendLine(String.Format("INSERT INTO {0}new (IdMoneda, Descripcion) VALUES (@{0}{1}@)", tableName, row(0).ToString.Replace("'", "''")))
                    query.AppendLine(String.Format("EXEC dbo.sp_cfdi_sincronizar_monedas '{0}', '{1}', @{1}, '{2}'", [GLOBAL].gUsuario.Iniciales.Replace("'", "''"), row(0).ToString.Replace("'", "''"), row(1).ToString.Replace("'", "''")))
                Next

                query.AppendLine(String.Format("INSERT INTO {0} (IdMoneda, Descripcion) SELECT IdMoneda, Descripcion FROM {0}new", tableName))
                query.AppendLine(String.Format("DELETE FROM {0}new", tableName))
                query.AppendLine("EXEC dbo.LogIt")
                query.AppendLine(String.Format("EXEC Reseed {0}", tableName))
                query.AppendLine(String.Format("EXEC Reseed {0}New", tableName))
            End If

            DataAccess.SqlHelper.ExecuteNonQuery(query.ToString(), Me.ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' NOLOCK reads without waiting on other sessions' locks, so rows from uncommitted work may
        ''' appear; output is ordered by IdMoneda.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT IdMoneda, Descripcion, Decimales FROM {0} WITH(NOLOCK) ORDER BY {1}", tableName, "IdMoneda"), Me.ConnectionString)
        End Function

        ''' <summary>
        ''' A book id of 0 or less makes the Try block fall through, so the function returns the
        ''' Integer default 0. Otherwise the search description is "CFDIMoneda" joined with
        ''' tableName, giving "CFDIMonedaCFDIMoneda", and the first match's Id is returned. With no
        ''' match, the same filter is filled in and inserted through the CLS_TAB_EST view of the
        ''' help object, and Insert's result is returned; for BookId 7 the code becomes "CFDIMONE7".
        ''' </summary>
        Public Function GetMonedaHelp() As Integer
            Try
                Dim ConfBloqDAL As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
                ConfBloqDAL.ConnectionString = Me.ConnectionString

                Dim BookId As Integer = ConfBloqDAL.GetBookId(tableName)
                Dim desc As String = "CFDIMoneda" & tableName

                If BookId > 0 Then
                    Dim HelpDAL As New CoreFoundation.eBook.DataLayer.CLS_HELP
                    Dim tabEstFilter As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    tabEstFilter.Description = desc

                    Dim ResultHelp As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = HelpDAL.FindBy(tabEstFilter)

                    If ResultHelp IsNot Nothing Then
                        If ResultHelp.Count > 0 Then
                            Return ResultHelp(0).Id
                        End If
                    End If

                    Dim MaeDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    MaeDAL.ConnectionString = Me.ConnectionString

                    'HELP
                    tabEstFilter.Field1 = "IdMoneda"
                    tabEstFilter.Field2 = "Descripcion"
                    tabEstFilter.Code = "CFDIMONE" & BookId
                    tabEstFilter.Header1 = "IdMoneda"
                    tabEstFilter.Header2 = "Descripcion"
                    ' The help entry points at the same header table that GetMonedas reads from.
                    tabEstFilter.TableName = MaeDAL.GetHeaderTableName(tableName)

                    Return DirectCast(HelpDAL, CoreFoundation.eBook.DataLayer.CLS_TAB_EST).Insert(tabEstFilter)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' An empty header table name, a null DataTable or zero rows all yield an empty list rather
        ''' than Nothing; the query runs through the inherited ExecuteDatatable rather than
        ''' SqlHelper.
        ''' </summary>
        Public Function GetMonedas() As List(Of EntityObjects.CLS_CFDIMonedaInfo)
            Dim Datos As New DataTable
            Dim ListaMonedas As New List(Of EntityObjects.CLS_CFDIMonedaInfo)

            Try
                Dim maeDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                maeDAL.ConnectionString = Me.ConnectionString
                Dim tablaMaestra As String = maeDAL.GetHeaderTableName(tableName)

                If Not String.IsNullOrEmpty(tablaMaestra) Then
                    Dim qryMon As String = String.Format("SELECT IdMoneda, Descripcion, Decimales FROM {0}", tablaMaestra)

                    Datos = Me.ExecuteDatatable(qryMon, Nothing, Nothing)

                    If Not Datos Is Nothing Then
                        If Datos.Rows.Count > 0 Then
                            For Each row As DataRow In Datos.Rows
                                ListaMonedas.Add(LoadDataObject(row))
                            Next
                        End If
                    End If
                End If

                Return ListaMonedas
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' CStr on a DBNull IdMoneda or Decimales throws InvalidCastException, while a DBNull
        ''' Descripcion becomes an empty string through ToString; a null row returns Nothing.
        ''' </summary>
        Private Function LoadDataObject(ByVal row As DataRow) As EntityObjects.CLS_CFDIMonedaInfo
            Dim info As EntityObjects.CLS_CFDIMonedaInfo = Nothing

            If Not row Is Nothing Then
                info = New EntityObjects.CLS_CFDIMonedaInfo
                info.Clave = CStr(row("IdMoneda"))
                info.Descripcion = row("Descripcion").ToString
                info.Decimales = CStr(row("Decimales"))
            End If

            Return info
        End Function
    End Class
End Namespace
