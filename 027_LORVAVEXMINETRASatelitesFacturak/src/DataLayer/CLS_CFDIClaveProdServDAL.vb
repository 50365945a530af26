' Tags the CFDIClaveProdServ table with a BookName design property, prunes unmatched header and
' item rows, returns the catalog, and registers a help description. The book name is a public
' constant, so the constructor only loads the connection string from the global config. VerifyData
' sends all its statements as one batch. GetClaveProdServHelp finds its help entry by a fixed
' description text rather than by the book name.
Imports System.Text
Imports LORVAVEX.EVRERA

'INICIO
Namespace DataLayer
    ''' <summary>Datos de clave de producto o servicio.</summary>
    Public Class CLS_CFDIClaveProdServDAL
        ''' <summary>
        ''' A constant rather than a field set in the constructor, so it is available without an
        ''' instance.
        ''' </summary>
        Public Const m_BookName As String = "CFDIClaveProdServ"
        Private m_ConnectionString As String

        Public Sub New()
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
        ''' Nothing is built unless the table has at least one row. Columns 0 and 1 of each row are
        ''' read in the loop, and the method returns True whenever no exception is thrown.
        ''' </summary>
        Public Function VerifyData(TablaClaveProdServ As DataTable) As Boolean
            Dim sqlStr As New StringBuilder
            If TablaClaveProdServ IsNot Nothing Then
                If TablaClaveProdServ.Rows.Count > 0 Then
                    ' Removes every dtproperties row for the object named CFDIClaveProdServ in
                    ' sysobjects, so the following insert leaves a single BookName tag instead of
                    ' accumulating copies.
                    sqlStr.AppendLine(String.Format("delete from [dtproperties] where objectid in(select id from sysobjects where name='{0}')", m_BookName))
                    ' Tags the table with a BookName property, object type 't'. This runs once
                    ' per call.
                    sqlStr.AppendLine(String.Format("insert into [dtproperties](ObjectID,objectType,Property,Value) select id,'t','BookName','{0}' FROM sysobjects WHERE name='{0}'", m_BookName))
                    For Each r As DataRow In TablaClaveProdServ.Rows
                        sqlStr.AppendLine(String.Format("INSERT INTO cceMotivoTraslado_His(Account,Date1,Date2,Event,User_Id,Field1,Field2,Field3,Field4,Field5,Field6,Field7) SELECT Field1,getdate(),getdate(),Field5,'{0}','{1}' as Field2,'{2}' as Field3,Field4 as Field4,Field5 as Field5,Field6 as Field6,Field7 as Field7 FROM  cceMotivoTraslado WHERE Field1='{1}'", (PROCNASA.GLOBAL.gUsuario.Iniciales & "").Replace("'", "''"), r(0).ToString.Replace("'", "''"), r(1).ToString.Replace("'", "''")))
                    Next
                    sqlStr.AppendLine(String.Format("delete from [{0}Item] WHERE [Account_Item] in(Select Account_Item FROM [{0}] as a LEFT JOIN [{0}Item] as b On a.Account=b.Account WHERE b.Account is null)", m_BookName))
                    sqlStr.AppendLine("DELETE FROM cceMotivoTraslado WHERE Account in(SELECT Account_Item FROM cceMotivoTraslado_Item as a LEFT JOIN cceMotivoTraslado as b On a.Account=b.Account WHERE b.Account is null) AND (Field5 <> 'd')")
                    ' Deletes CFDIClaveProdServ header rows that have no row with the same Account
                    ' in CFDIClaveProdServItem, a table name formed without an underscore.
                    sqlStr.AppendLine(String.Format("delete from [{0}] WHERE [Account] in(Select a.Account FROM [{0}] as a LEFT JOIN [{0}Item] as b On a.Account=b.Account WHERE b.Account is null)", m_BookName))
                    sqlStr.AppendLine(String.Format("DELETE FROM cceMotivoTraslado_Item WHERE Account in(SELECT Account_Item FROM cceMotivoTraslado_Item as a LEFT JOIN cceMotivoTraslado as b On a.Account=b.Account WHERE b.Account is null)", m_BookName))
                End If
            End If
            DataAccess.SqlHelper.ExecuteNonQuery(sqlStr.ToString, Me.ConnectionString)
            Return True
        End Function
        Public Function GetCatalogo() As DataTable
            Dim strSql As String = "select *,'{1}' from [{0}]"
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format(strSql, m_BookName, "Datos de clave de producto o servicio."), Me.ConnectionString)
        End Function
        ''' <summary>
        ''' Returns 0 when the book id for CFDIClaveProdServ is not positive. Otherwise it searches
        ''' by the fixed description text below. A new entry's Code is $ followed by the book id, so
        ''' book id 12 gives $12.
        ''' </summary>
        Public Function GetClaveProdServHelp() As Integer
            Try
                '
                '  Revizamos la existencia de la tabla y sino la cambiamos de estado y la creamos
                '
                Dim bookId As Integer
                Dim cnf = New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
                cnf.ConnectionString = Me.ConnectionString
                bookId = cnf.GetBookId(m_BookName)
                '
                '  tabla de auxliar de sat carta porte
                '
                Dim descriptionId As Integer = 0
                ' This text, not the book name, is what FindBy matches on, so changing it makes an
                ' existing entry unfindable and a new one gets inserted.
                Dim Description As String = "Producto o servicio que se presentará en el comprobante."
                If bookId > 0 Then
                    Dim hC As New CoreFoundation.eBook.DataLayer.CLS_HELP
                    Dim tf As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    tf.Description = Description
                    Dim lr As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = hC.FindBy(tf)
                    If lr IsNot Nothing Then
                        If lr.Count > 0 Then
                            descriptionId = lr(0).Id
                            Return descriptionId
                        End If
                    End If
                    Dim ma As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    ma.ConnectionString = Me.ConnectionString
                    tf.Field1 = "Datos de clave de producto o servicio."
                    ' The three columns are caption, ClaveUnidad and Descripcion, repeated as
                    ' Header1 to Header3.
                    tf.Field2 = "ClaveUnidad"
                    tf.Field3 = "Descripcion"
                    tf.Code = String.Concat("$", CStr(bookId))
                    tf.Header1 = "Datos de clave de producto o servicio."
                    tf.Header2 = "ClaveUnidad"
                    tf.Header3 = "Descripcion"
                    ' The header table name comes from the master lookup for the book name.
                    tf.TableName = ma.GetHeaderTableName(m_BookName)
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
