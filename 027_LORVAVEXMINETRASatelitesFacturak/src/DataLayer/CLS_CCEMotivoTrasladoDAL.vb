' Synchronizes the local cceMotivoTraslado catalog with the CFDI_Motivo_Traslado source table,
' reads the catalog back, and registers a help description for it. The constructor copies the
' shared system connection string into ConnectionString, which every query method passes on to the
' data helpers. A caller targeting another database must therefore set the property after
' construction and before any call. VerifyData builds one SQL batch in a StringBuilder and sends
' it in a single ExecuteNonQuery. GetCCEMotivoTrasladoHelp looks up or creates a help entry keyed
' on the book name.
Imports System.Text
Imports LORVAVEX.EVRERA

'INICIO
Namespace DataLayer
    ''' <summary>09 Motivo de traslado</summary>
    Public Class CLS_CCEMotivoTrasladoDAL
        ''' <summary>
        ''' Set once in the constructor. It is the table name in GetCatalogo, the value written to
        ''' Field2 of inserted rows, and the base of the help description code.
        ''' </summary>
        Private m_BookName As String
        Private m_ConnectionString As String

        Public Sub New()
            Me.m_BookName = "CCEMotivoTraslado"
            ' When the global config is missing or its connection string is empty,
            ' ConnectionString stays Nothing and must be assigned before any query runs.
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
        ''' Column 0 of each input row is the motive key and column 1 is a text copied into history.
        ''' On null or empty input no statement is built, yet the empty batch is still sent. The
        ''' result is always True, so failures show only as exceptions from the helper.
        ''' </summary>
        Public Function VerifyData(TablaMotivo As DataTable) As Boolean
            Dim sqlStr As New StringBuilder
            If TablaMotivo IsNot Nothing Then
                If TablaMotivo.Rows.Count > 0 Then
                    For Each r As DataRow In TablaMotivo.Rows
                        ' IF NOT EXISTS governs only the INSERT on the next line. Both tables are
                        ' filtered on the same key, so that insert adds a row only when the source
                        ' has the key and the catalog lacks it. Quotes are doubled, so a key O'1
                        ' becomes 'O''1'.
                        sqlStr.AppendLine(String.Format("if not EXISTS(SELECT Contabilidad.Field1 FROM cceMotivoTraslado as Contabilidad,CFDI_Motivo_Traslado as CfdiMT WHERE Contabilidad.Field1='{0}' AND CfdiMT.Id_Motivo_Traslado='{0}')", r(0).ToString.Replace("'", "''"), Me.m_BookName))
                        ' New rows get getdate() for both dates, 'i' in Field5, the book name in
                        ' Field2, and Motivo_Traslado and Descripcion in Field3 and Field4.
                        sqlStr.AppendLine(String.Format("INSERT INTO cceMotivoTraslado(Field1,Date1,Date2,Field5,Field2,Field3,Field4,Field6,Field7) SELECT Id_Motivo_Traslado,getdate(),getdate(),'i','{0}',Motivo_Traslado,Descripcion,'o',''  FROM CFDI_Motivo_Traslado WHERE Id_Motivo_Traslado='{1}'", Me.m_BookName, r(0).ToString.Replace("'", "''")))
                        ' Runs for every input row, whether or not a row was inserted. It logs the
                        ' user's initials as User_Id, the key as Field2 and column 1 as Field3;
                        ' the & "" turns Nothing initials into an empty string.
                        sqlStr.AppendLine(String.Format("INSERT INTO cceMotivoTraslado_His(Account,Date1,Date2,Event,User_Id,Field1,Field2,Field3,Field4,Field5,Field6,Field7) SELECT Field1,getdate(),getdate(),Field5,'{0}',Field1,'{1}' as Field2,'{2}' as Field3,Field4 as Field4,Field5 as Field5,Field6 as Field6,Field7 as Field7 FROM  cceMotivoTraslado WHERE Field1='{1}'", (PROCNASA.GLOBAL.gUsuario.Iniciales & "").Replace("'", "''"), r(0).ToString.Replace("'", "''"), r(1).ToString.Replace("'", "''")))
                    Next
                    ' Drops catalog rows whose Field1 no longer exists in CFDI_Motivo_Traslado; no
                    ' history copy is made.
                    sqlStr.AppendLine(String.Format("DELETE FROM cceMotivoTraslado WHERE account in(SELECT Account FROM cceMotivoTraslado as a LEFT JOIN CFDI_Motivo_Traslado as b On a.Field1=b.Id_Motivo_Traslado WHERE b.Id_Motivo_Traslado is null)", Me.m_BookName))
                    sqlStr.AppendLine("DELETE FROM cceMotivoTraslado WHERE Account in(SELECT Account_Item FROM cceMotivoTraslado_Item as a LEFT JOIN cceMotivoTraslado as b On a.Account=b.Account WHERE b.Account is null) AND (Field5 <> 'd')")
                    ' Copies orphaned item rows (parent Account missing, Field5 not 'd') into item
                    ' history, with the book name as User_Id. This must run before the next
                    ' statement, which deletes them.
                    sqlStr.AppendLine(String.Format("INSERT INTO cceMotivoTraslado_Item_His(Account_Item,Date1,Date2,User_Id,Field1,Field2,Field3,Field4,Field5,Field6,Field7) SELECT a.Account_Item,getdate(),getdate(),'{0}',a.Field1,a.Field2,a.Field3,a.Field4,a.Field5,a.Field6,a.Field7 FROM cceMotivoTraslado_Item as a LEFT JOIN cceMotivoTraslado as b On a.Account=b.Account WHERE b.Account is null AND (a.Field5 <> 'd')", Me.m_BookName))
                    sqlStr.AppendLine(String.Format("DELETE FROM cceMotivoTraslado_Item WHERE Account in(SELECT Account_Item FROM cceMotivoTraslado_Item as a LEFT JOIN cceMotivoTraslado as b On a.Account=b.Account WHERE b.Account is null)", Me.m_BookName))
                End If
            End If
            DataAccess.SqlHelper.ExecuteNonQuery(sqlStr.ToString, Me.ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Returns all catalog columns plus one constant caption column, e.g. select *,'Motivo de
        ''' traslado' from [CCEMotivoTraslado].
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim strSql As String = "select *,'{1}' from [{0}]"
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format(strSql, Me.m_BookName, "Motivo de traslado"), Me.ConnectionString)
        End Function
        ''' <summary>
        ''' Returns 0 without touching help data when the book id is not positive. Otherwise it
        ''' searches by Description $CCEMotivoTraslado and returns the first match's Id. If there is
        ''' no match, it inserts an entry with Code $$CCEMotivoTraslado, caption, headers and the
        ''' master header table name, and returns the id from Insert.
        ''' </summary>
        Public Function GetCCEMotivoTrasladoHelp() As Integer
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
                    tf.Field1 = "Motivo de traslado"
                    tf.Field2 = "Descripcion"
                    tf.Code = String.Concat("$", DescriptionCode)
                    tf.Header1 = "Motivo de traslado"
                    tf.Header2 = "Descripcion"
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
