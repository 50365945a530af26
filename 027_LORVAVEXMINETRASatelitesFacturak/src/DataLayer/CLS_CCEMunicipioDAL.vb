' Mirrors CFDI_Municipio into the local cceMunicipio catalog, returns the catalog for display, and
' ensures a help description exists for it. The connection string is read from the global config
' at construction and can be replaced through ConnectionString before the methods run. VerifyData
' gathers all its statements into one batch sent by a single ExecuteNonQuery. GetCCEMunicipioHelp
' reuses or creates the help entry keyed on $CCEMunicipio.
Imports System.Text
Imports LORVAVEX.EVRERA

'INICIO
Namespace DataLayer
    ''' <summary>29 Municipio</summary>
    Public Class CLS_CCEMunicipioDAL
        ''' <summary>
        ''' Fixed to CCEMunicipio and reused as the table name, the Field2 value of new rows and the
        ''' base of the help description.
        ''' </summary>
        Private m_BookName As String
        Private m_ConnectionString As String

        Public Sub New()
            Me.m_BookName = "CCEMunicipio"
            ' If no config or an empty system connection string is found, ConnectionString is left
            ' Nothing.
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
        ''' Reads three columns per input row: the key, then two texts stored in history. This
        ''' catalog keeps its event mark in Field4 rather than Field5, so the cleanup filters test
        ''' Field4 against 'd'.
        ''' </summary>
        Public Function VerifyData(TablaMunicipio As DataTable) As Boolean
            Dim sqlStr As New StringBuilder
            If TablaMunicipio IsNot Nothing Then
                If TablaMunicipio.Rows.Count > 0 Then
                    For Each r As DataRow In TablaMunicipio.Rows
                        ' The existence test requires the key in both tables, so the guarded
                        ' INSERT on the next line adds a row only when CFDI_Municipio has the Id
                        ' and cceMunicipio does not.
                        sqlStr.AppendLine(String.Format("if not EXISTS(SELECT Contabilidad.Field1 FROM cceMunicipio as Contabilidad, CFDI_Municipio as CfdiM WHERE Contabilidad.Field1='{0}' AND CfdiM.Id='{0}')", r(0).ToString.Replace("'", "''"), Me.m_BookName))
                        ' Field4 receives 'i', Field2 the book name, Field5 Nombre, Field7
                        ' Descripcion and Field3 an empty string.
                        sqlStr.AppendLine(String.Format("INSERT INTO cceMunicipio(Field1, Date1, Date2, Field4, Field2, Field5, Field7, Field3) SELECT Id, getdate(), getdate(), 'i', '{0}', Nombre, Descripcion,''  FROM CFDI_Municipio WHERE Id='{1}'", Me.m_BookName, r(0).ToString.Replace("'", "''")))
                        ' History Field1, Field2 and Field3 take columns 0, 1 and 2 of the input
                        ' row; for example, row (001, A, B) logs 001, A, B. Event copies the
                        ' catalog's Field4, and this runs for every input row.
                        sqlStr.AppendLine(String.Format("INSERT INTO cceMunicipio_His(Account, Date1, Date2, Event, User_Id, Field1, Field2, Field3, Field4, Field5, Field6, Field7) SELECT Field1, getdate(), getdate(), Field4, '{0}', '{1}' as Field1, '{2}' as Field2, '{3}' as Field3, Field5, Field6, Field7, Field8 FROM  cceMunicipio WHERE Field1='{1}'", (PROCNASA.GLOBAL.gUsuario.Iniciales & "").Replace("'", "''"), r(0).ToString.Replace("'", "''"), r(1).ToString.Replace("'", "''"), r(2).ToString.Replace("'", "''")))
                    Next
                    ' Removes catalog rows whose Field1 matches no Id in CFDI_Municipio.
                    sqlStr.AppendLine(String.Format("DELETE FROM cceMunicipio WHERE account in(SELECT Account FROM cceMunicipio as a LEFT JOIN CFDI_Municipio as b On a.Field1=b.Id WHERE b.Id is null)", Me.m_BookName))
                    ' Deletes catalog rows referenced as Account_Item by item rows whose parent
                    ' Account is missing, except those marked 'd' in Field4.
                    sqlStr.AppendLine("DELETE FROM cceMunicipio WHERE Account in(SELECT Account_Item FROM cceMunicipio_Item as a LEFT JOIN cceMunicipio as b On a.Account=b.Account WHERE b.Account is null) AND (Field4 <> 'd')")
                    ' The item history copy must come before the item delete on the next line.
                    ' User_Id here holds the book name instead of the user's initials.
                    sqlStr.AppendLine(String.Format("INSERT INTO cceMunicipio_Item_His(Account_Item, Date1, Date2, User_Id, Field1, Field2, Field3, Field4, Field5, Field6, Field7) SELECT a.Account_Item, getdate(), getdate(), '{0}', a.Field1, a.Field2, a.Field3, a.Field4, a.Field5, a.Field6, a.Field7 FROM cceMunicipio_Item as a LEFT JOIN cceMunicipio as b On a.Account=b.Account WHERE b.Account is null AND (a.Field4 <> 'd')", Me.m_BookName))
                    sqlStr.AppendLine(String.Format("DELETE FROM cceMunicipio_Item WHERE Account in(SELECT Account_Item FROM cceMunicipio_Item as a LEFT JOIN cceMunicipio as b On a.Account=b.Account WHERE b.Account is null)", Me.m_BookName))
                End If
            End If
            DataAccess.SqlHelper.ExecuteNonQuery(sqlStr.ToString, Me.ConnectionString)
            Return True
        End Function
        Public Function GetCatalogo() As DataTable
            Dim strSql As String = "select *,'{1}' from [{0}]"
            ' The caption column carries the long description, which is also used as Field1 and
            ' Header1 of the help entry.
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format(strSql, Me.m_BookName, "Municipios y delegaciones que pertenecen a las entidades federativas de México"), Me.ConnectionString)
        End Function
        ''' <summary>
        ''' Gives 0 when the book id is not positive. Otherwise it returns the first help entry
        ''' whose Description is $CCEMunicipio. If there is none, it creates one with Code
        ''' $$CCEMunicipio and three columns (caption, Nombre, Descripcion).
        ''' </summary>
        Public Function GetCCEMunicipioHelp() As Integer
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
                    tf.Field1 = "Municipios y delegaciones que pertenecen a las entidades federativas de México"
                    tf.Field2 = "Nombre"
                    tf.Field3 = "Descripcion"
                    tf.Code = String.Concat("$", DescriptionCode)
                    tf.Header1 = "Municipios y delegaciones que pertenecen a las entidades federativas de México"
                    tf.Header2 = "Nombre"
                    tf.Header3 = "Descripcion"
                    ' The table name comes from the master lookup for the book name, not from the
                    ' book name directly.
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
