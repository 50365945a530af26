' Loads ClaveU keys and descriptions from CFDI_Aduana into the cceUnidadAduana catalog, deletes
' entries no longer present in the source, returns the catalog, and registers its help
' description. ConnectionString is filled from the global config when available and is shared by
' all three operations. VerifyData accumulates every statement and executes them together in one
' call. GetCCEUnidadAduanaHelp returns an existing help id or inserts a new entry.
Imports System.Text
Imports LORVAVEX.EVRERA

'INICIO
Namespace DataLayer
    ''' <summary>41 Unidad de aduana</summary>
    Public Class CLS_CCEUnidadAduanaDAL
        ''' <summary>
        ''' CCEUnidadAduana, used as the table name, the Field2 value of new rows and the base of
        ''' the help code.
        ''' </summary>
        Private m_BookName As String
        Private m_ConnectionString As String

        Public Sub New()
            Me.m_BookName = "CCEUnidadAduana"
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
        ''' Column 0 of each input row is the ClaveU key and column 1 a text for history. The event
        ''' mark lives in Field5, which the orphan filters test against 'd'.
        ''' </summary>
        Public Function VerifyData(TablaUnidad As DataTable) As Boolean
            Dim sqlStr As New StringBuilder
            If TablaUnidad IsNot Nothing Then
                If TablaUnidad.Rows.Count > 0 Then
                    For Each r As DataRow In TablaUnidad.Rows
                        ' EXISTS is true only when both tables hold the key, so the next INSERT
                        ' runs only for keys present in CFDI_Aduana yet absent from the catalog.
                        sqlStr.AppendLine(String.Format("if not EXISTS(SELECT Contabilidad.Field1 FROM cceUnidadAduana as Contabilidad, CFDI_Aduana as CfdiA WHERE Contabilidad.Field1='{0}' AND CfdiA.ClaveU='{0}')", r(0).ToString.Replace("'", "''"), Me.m_BookName))
                        ' This insert fills only Field1, the two dates, Field5 ('i'), Field2 (book
                        ' name) and Field3 (Descripcion).
                        sqlStr.AppendLine(String.Format("INSERT INTO cceUnidadAduana(Field1, Date1, Date2, Field5, Field2, Field3) SELECT ClaveU, getdate(), getdate(), 'i', '{0}', Descripcion FROM CFDI_Aduana WHERE ClaveU='{1}'", Me.m_BookName, r(0).ToString.Replace("'", "''")))
                        ' Logged for every input row; Event copies Field5. For example, row (A1,
                        ' X) logs Field1 and Field2 as A1 and Field3 as X.
                        sqlStr.AppendLine(String.Format("INSERT INTO cceUnidadAduana_His(Account, Date1, Date2, Event, User_Id, Field1, Field2, Field3, Field4, Field5, Field6, Field7) SELECT Field1, getdate(), getdate(), Field5, '{0}', Field1, '{1}' as Field2, '{2}' as Field3, Field4, Field5, Field6, Field7 FROM  cceUnidadAduana WHERE Field1='{1}'", (PROCNASA.GLOBAL.gUsuario.Iniciales & "").Replace("'", "''"), r(0).ToString.Replace("'", "''"), r(1).ToString.Replace("'", "''")))
                    Next
                    ' Catalog rows with no ClaveU match in CFDI_Aduana are deleted without a
                    ' history copy.
                    sqlStr.AppendLine(String.Format("DELETE FROM cceUnidadAduana WHERE account in(SELECT Account FROM cceUnidadAduana as a LEFT JOIN CFDI_Aduana as b On a.Field1=b.ClaveU WHERE b.ClaveU is null)", Me.m_BookName))
                    ' Catalog rows referenced as Account_Item by item rows lacking a parent are
                    ' deleted unless their Field5 is 'd'.
                    sqlStr.AppendLine("DELETE FROM cceUnidadAduana WHERE Account in(SELECT Account_Item FROM cceUnidadAduana_Item as a LEFT JOIN cceUnidadAduana as b On a.Account=b.Account WHERE b.Account is null) AND (Field5 <> 'd')")
                    ' Orphaned items are copied to item history first, with the book name as
                    ' User_Id; the next statement then deletes them.
                    sqlStr.AppendLine(String.Format("INSERT INTO cceUnidadAduana_Item_His(Account_Item, Date1, Date2, User_Id, Field1, Field2, Field3, Field4, Field5, Field6, Field7) SELECT a.Account_Item, getdate(), getdate(), '{0}', a.Field1, a.Field2, a.Field3, a.Field4, a.Field5, a.Field6, a.Field7 FROM cceUnidadAduana_Item as a LEFT JOIN cceUnidadAduana as b On a.Account=b.Account WHERE b.Account is null AND (a.Field5 <> 'd')", Me.m_BookName))
                    sqlStr.AppendLine(String.Format("DELETE FROM cceUnidadAduana_Item WHERE Account in(SELECT Account_Item FROM cceUnidadAduana_Item as a LEFT JOIN cceUnidadAduana as b On a.Account=b.Account WHERE b.Account is null)", Me.m_BookName))
                End If
            End If
            DataAccess.SqlHelper.ExecuteNonQuery(sqlStr.ToString, Me.ConnectionString)
            Return True
        End Function
        Public Function GetCatalogo() As DataTable
            Dim strSql As String = "select *,'{1}' from [{0}]"
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format(strSql, Me.m_BookName, "Unidad de aduana"), Me.ConnectionString)
        End Function
        ''' <summary>
        ''' Returns 0 when the configuration lookup yields no positive book id. Otherwise it reuses
        ''' the first help entry with Description $CCEUnidadAduana, or inserts one with Code
        ''' $$CCEUnidadAduana and two columns.
        ''' </summary>
        Public Function GetCCEUnidadAduanaHelp() As Integer
            Try
                '
                '  Revizamos la existencia de la tabla y sino la cambiamos de estado y la creamos
                '
                Dim bookId As Integer
                Dim cnf = New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
                cnf.ConnectionString = Me.ConnectionString
                bookId = cnf.GetBookId(Me.m_BookName)
                '
                '  tabla de auxliar de sat carta porte
                '
                Dim descriptionId As Integer = 0
                Dim DescriptionCode As String = String.Concat("$", Me.m_BookName)
                If bookId > 0 Then
                    Dim hC As New CoreFoundation.eBook.DataLayer.CLS_HELP
                    Dim tf As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    tf.Description = DescriptionCode
                    Dim lr As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = hC.FindBy(tf)
                    If lr IsNot Nothing Then
                        If lr.Count > 0 Then
                            descriptionId = lr(0).Id
                            Return descriptionId
                        End If
                    End If
                    Dim ma As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    ma.ConnectionString = Me.ConnectionString
                    tf.Field1 = "Unidad de aduana"
                    tf.Field2 = "Descripcion"
                    tf.Code = String.Concat("$", DescriptionCode)
                    tf.Header1 = "Unidad de aduana"
                    tf.Header2 = "Descripcion"
                    ' The header table name is resolved through the master lookup for this book
                    ' name.
                    tf.TableName = ma.GetHeaderTableName(Me.m_BookName)
                    descriptionId = hC.Insert(tf)
                End If
                Return descriptionId
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
'FIN
