' Synchronizes the CFDIPais table from caller rows and reads it back. The constructor seeds
' ConnectionString from the global configuration; VerifyData, GetCatalogo and the CLS_Conf_Bloq
' and CLS_MAESTRA helpers in GetPaisHelp all use it. GetPaisHelp finds or registers a help entry
' bound to the table's book id.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDIPaisDAL
        Private tableName As String = "CFDIPais"

        ''' <summary>
        ''' ConnectionString stays Nothing when the configuration or its string is missing, and must
        ''' then be set by the caller.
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
        ''' Column 0 is passed as is, and columns 1 to 4 have single quotes doubled before going to
        ''' the sync procedure. After the loop, staging is copied into the main table across five
        ''' columns, then emptied, logged and reseeded. An empty or null DataTable still sends the
        ''' empty script, and True is returned whenever no exception occurs.
        ''' </summary>
        Public Function VerifyData(ByVal TablaPais As DataTable) As Boolean
            Dim query As New StringBuilder

            If (Not TablaPais Is Nothing) AndAlso (TablaPais.Rows.Count > 0) Then
                For Each row As DataRow In TablaPais.Rows
                    query.AppendLine(String.Format("INSERT INTO {0}new (IdPais, Descripcion, Formato, ValidadorReg, ValidadorID) VALUES (@{0}{1}@)", tableName, row(0)))
                    query.AppendLine(String.Format("EXEC dbo.sp_cfdi_sincronizar_paises '{0}', '{1}', @{1}, '{2}', '{3}', '{4}', '{5}'", [GLOBAL].gUsuario.Iniciales, row(0), row(1).ToString.Replace("'", "''"), row(2).ToString.Replace("'", "''"), row(3).ToString.Replace("'", "''"), row(4).ToString.Replace("'", "''")))
                Next

                query.AppendLine(String.Format("INSERT INTO {0} (IdPais, Descripcion, Formato, ValidadorReg, ValidadorID) SELECT IdPais, Descripcion, Formato, ValidadorReg, ValidadorID FROM {0}new", tableName))
                query.AppendLine(String.Format("DELETE FROM {0}new", tableName))
                query.AppendLine("EXEC dbo.LogIt")
                query.AppendLine(String.Format("EXEC Reseed {0}", tableName))
                query.AppendLine(String.Format("EXEC Reseed {0}New", tableName))
            End If

            DataAccess.SqlHelper.ExecuteNonQuery(query.ToString(), Me.ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Rows are read with NOLOCK and sorted by IdPais.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT IdPais, Descripcion, Formato, ValidadorReg, ValidadorID FROM {0} WITH(NOLOCK) ORDER BY {1}", tableName, "IdPais"), Me.ConnectionString)
        End Function

        ''' <summary>
        ''' For a book id of 0 or less the Try block falls through, and the Integer default 0 is
        ''' returned. Otherwise the lookup description is "CFDIPaisCFDIPais", and the first match's
        ''' Id wins. With no match, the filter is completed and inserted through CLS_TAB_EST,
        ''' returning Insert's result; BookId 3 gives the code "CFDIPAIS3".
        ''' </summary>
        Public Function GetPaisHelp() As Integer
            Try
                Dim ConfBloqDAL As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
                ConfBloqDAL.ConnectionString = Me.ConnectionString

                Dim BookId As Integer = ConfBloqDAL.GetBookId(tableName)
                Dim desc As String = "CFDIPais" & tableName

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
                    tabEstFilter.Field1 = "IdPais"
                    tabEstFilter.Field2 = "Descripcion"
                    tabEstFilter.Code = "CFDIPAIS" & BookId
                    tabEstFilter.Header1 = "IdPais"
                    tabEstFilter.Header2 = "Descripcion"
                    ' The help entry points at the header table that CLS_MAESTRA maps to CFDIPais.
                    tabEstFilter.TableName = MaeDAL.GetHeaderTableName(tableName)

                    Return DirectCast(HelpDAL, CoreFoundation.eBook.DataLayer.CLS_TAB_EST).Insert(tabEstFilter)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
    End Class
End Namespace
