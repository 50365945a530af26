' Keeps the CFDIAduana catalog aligned with CFDI_Aduana and returns it for display; unlike the
' neighbouring catalogs it has no help-registration method. The constructor takes the system
' connection string from the global config. VerifyData composes one SQL batch executed by a single
' call.
Imports System.Text
Imports LORVAVEX.EVRERA

'INICIO
Namespace DataLayer
    ''' <summary>Aduana utilizada para el traslado de los bienes o mercancias.</summary>
    Public Class CLS_CFDIAduanaDAL
        ''' <summary>
        ''' CFDIAduana is formatted into the cleanup statements as {0}, so their table names follow
        ''' this value.
        ''' </summary>
        Private m_BookName As String
        Private m_ConnectionString As String

        Public Sub New()
            Me.m_BookName = "CFDIAduana"
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub

        Public Property ConnectionString() As String
            Get
                Return Me.m_ConnectionString
            End Get
            Set(ByVal value As String)
                Me.m_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Column 0 of each row is the ClaveU key. Catalog rows whose key vanished from the source
        ''' are logged to history before being deleted.
        ''' </summary>
        Public Function VerifyData(TablaAduana As DataTable) As Boolean
            Dim sqlStr As New StringBuilder
            If TablaAduana IsNot Nothing Then
                If TablaAduana.Rows.Count > 0 Then
                    For Each r As DataRow In TablaAduana.Rows
                        ' This test looks only at the catalog, so the INSERT below runs whenever
                        ' the key is missing locally. It adds a row only if CFDI_Aduana also has
                        ' that key.
                        sqlStr.AppendLine(String.Format("if not EXISTS(SELECT Contabilidad.Field1 FROM CFDIAduana as Contabilidad WHERE Contabilidad.Field1='{0}')", r(0).ToString.Replace("'", "''"), Me.m_BookName))
                        ' Event mark 'i' goes to Field4, the book name to Field2 and
                        ' UnidadesTraslado to Field5.
                        sqlStr.AppendLine(String.Format("INSERT INTO CFDIAduana(Field1, Date1, Date2, Field4, Field2, Field5) SELECT ClaveU, getdate(), getdate(), 'i', '{0}', UnidadesTraslado FROM CFDI_Aduana WHERE ClaveU='{1}'", Me.m_BookName, r(0).ToString.Replace("'", "''")))
                        ' History Field1 gets the key and Field2 the catalog's Field5. History
                        ' Field3 to Field7 take catalog Field6 to Field10.
                        sqlStr.AppendLine(String.Format("INSERT INTO CFDIAduana_His(Account, Date1, Date2, Event, User_Id, Field1, Field2, Field3, Field4, Field5, Field6, Field7) SELECT Field1, getdate(), getdate(), Field4, '{0}', '{1}' as Field2, Field5 as Field3, Field6, Field7, Field8, Field9, Field10 FROM  CFDIAduana WHERE Field1='{1}'", (PROCNASA.GLOBAL.gUsuario.Iniciales & "").Replace("'", "''"), r(0).ToString.Replace("'", "''"), r(1).ToString.Replace("'", "''")))
                    Next
                    ' Must run before the delete on the next line, which removes the same
                    ' unmatched rows. User_Id holds the book name.
                    sqlStr.AppendLine(String.Format("INSERT INTO CFDIAduana_His(Account, Date1, Date2, Event, User_Id, Field1, Field2, Field3, Field4, Field5, Field6, Field7) SELECT a.Account, getdate(), getdate(), Field4, '{0}', Field1, Field2, Field3, Field4, Field5, Field6, Field7 FROM  CFDIAduana as a LEFT JOIN CFDI_Aduana as b On a.Field1=b.ClaveU WHERE b.ClaveU is null", Me.m_BookName))
                    sqlStr.AppendLine(String.Format("DELETE FROM CFDIAduana WHERE account in(SELECT Account FROM CFDIAduana as a LEFT JOIN CFDI_Aduana as b On a.Field1=b.ClaveU WHERE b.ClaveU is null)", Me.m_BookName))
                    ' Expands to statements against CFDIAduana and CFDIAduana_Item, sparing rows
                    ' whose Field4 is 'd'.
                    sqlStr.AppendLine(String.Format("DELETE FROM {0} WHERE Account in(SELECT Account_Item FROM {0}_Item as a LEFT JOIN {0} as b On a.Account=b.Account WHERE b.Account is null) AND (Field4 <> 'd')", Me.m_BookName))
                    sqlStr.AppendLine(String.Format("DELETE FROM {0}_Item WHERE Account in(SELECT Account_Item FROM {0}_Item as a LEFT JOIN {0} as b On a.Account=b.Account WHERE b.Account is null)", Me.m_BookName))
                End If
            End If
            ' An empty batch is sent when the input table is null or has no rows.
            DataAccess.SqlHelper.ExecuteNonQuery(sqlStr.ToString, Me.ConnectionString)
            Return True
        End Function
        Public Function GetCatalogo() As DataTable
            Dim strSql As String = "select *,'{1}' from [{0}]"
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format(strSql, Me.m_BookName, "Aduana utilizada para el traslado de los bienes o mercancias."), Me.ConnectionString)
        End Function

    End Class
End Namespace
'FIN
