' Keeps the CFDIClaveProdServ catalog. It checks whether a key exists, describes the catalog as an
' eBook book with its template fields, fetches the catalog spreadsheet and reloads the database
' table from it, and attaches a help lookup to CLAVEPRODSERV fields in book templates. Key lookups
' go through the DAL's GetCatalogo and are cached in TablaCatalogo for the life of the instance.
' Each spreadsheet method downloads claveprodserv.xlsx into the working directory, reads its first
' sheet and deletes the file before using the rows. The two-argument VerifyData does its whole
' reload inside one SQL transaction.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer


Namespace Business

    Public Class CLS_CFDIClaveProdServBAL
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const gc_urlSrvDatosMinetra As String = "gc_urlSrvDatosMinetra"

        Public Const m_Version As String = "4.4.6.0" 'Version actual de traking - @[VERSION_MINETRA] se busca para actualizar la versión sin tener que estar haciendo este log manualmente
        Public Const m_BookName As String = "CFDIClaveProdServ"

        Private dal As DataLayer.CLS_CFDIClaveProdServDAL
        ''' <summary>
        ''' Catalog cache filled lazily by ExisteEnCatalogo. It stays Nothing until the first lookup
        ''' and is reloaded only while it is Nothing or has no rows.
        ''' </summary>
        Private TablaCatalogo As DataTable

        Public Sub New()
            dal = New DataLayer.CLS_CFDIClaveProdServDAL()
        End Sub

        Public Function ExisteEnCatalogo(ClaveClaveProdServ As String) As Boolean
            ' An empty cached table counts as missing, so an empty catalog is queried again on
            ' every call.
            If TablaCatalogo Is Nothing OrElse TablaCatalogo.Rows.Count <= 0 Then
                TablaCatalogo = dal.GetCatalogo()
            End If
            ' The key is placed between single quotes in a DataTable filter, so "0101" gives Clave
            ' = '0101' AND Nombre is not null. A row whose Nombre is null never counts as present.
            Dim Filas As DataRow() = TablaCatalogo.Select($"Clave = '{ClaveClaveProdServ}' AND Nombre is not null", String.Empty, DataViewRowState.CurrentRows)

            Return (Filas IsNot Nothing AndAlso Filas.Length > 0)
        End Function


#Region "Book Structure"

        ''' <summary>
        ''' Builds three header-section ("E") fields: Clave, Nombre and IVATrasladado. They sit in
        ''' one column at X 5 and are stacked 20 units apart (Y 5, 25, 45). Any failure is rethrown
        ''' as a plain Exception that carries only the message.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim Result As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection()
                Dim Field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 5
                Field.Coord_Y = 5
                Field.Description = "Clave"
                Field.FieldName = "Clave"
                Field.FieldType = "CHARACTER"
                Field.Hide = False
                Field.Length = 50
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 5
                Field.Width = 112
                Field.ActualizaChecka = True

                Result.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 5
                Field.Coord_Y = 25
                Field.Description = "Nombre"
                Field.FieldName = "Nombre"
                Field.FieldType = "VARCHAR"
                Field.Hide = False
                Field.Length = 500
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 10
                Field.Width = 112
                Field.ActualizaChecka = True

                Result.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 5
                Field.Coord_Y = 45
                Field.Description = "IVATrasladado"
                Field.FieldName = "IVATrasladado"
                Field.FieldType = "VARCHAR"
                Field.Hide = False
                Field.Length = 500
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 10
                Field.Width = 112
                Field.ActualizaChecka = True

                Result.Add(Field)

                Return Result
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Describes the catalog book to the eBook framework. Name and HeaderTableName both equal
        ''' m_BookName, and the template version is the same value as m_Version. Errors are wrapped,
        ''' and the original exception is kept as the inner exception.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim Result As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
                With BookInfo
                    .Description = "Claves del Sat Productos y Servicios"
                    .IsForModule = True
                    .Name = "CFDIClaveProdServ"
                    .HeaderTableName = "CFDIClaveProdServ"
                End With
                Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template()
                With Template
                    .Description = "CFDIClaveProdServ"
                    .Fields = GetTemplateFieldCollection()
                    .Version = "4.4.6.0"
                End With
                Result = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, "[VERSION_MINETRA]", Template)
            Catch ex As Exception
                Throw New Exception($"Error inesperado. Detalle: {ex.Message}", ex)
            End Try

            Return Result
        End Function

#End Region


        ''' <summary>
        ''' Downloads and reads the spreadsheet. When its first table has rows, it hands them to the
        ''' DAL's VerifyData and returns True. With no usable rows the function ends without a
        ''' Return, so Visual Basic returns the default False.
        ''' </summary>
        Public Function VerifyData() As Boolean
            Dim FileName As String = "claveprodserv.xlsx"
            Dim pathDatabase As String = IO.Path.Combine(Environment.CurrentDirectory, FileName)
            Dim urlData As String = $"{gc_urlSrvDatosMinetra}/{FileName}"
            ' Descarga de nueva base de datos.
            Dim web As New Net.WebClient()
            ' A failed download is swallowed, so the spreadsheet reader then gets whatever is at
            ' pathDatabase, if anything.
            Try
                web.DownloadFile(New Uri(urlData), pathDatabase)
            Catch : End Try

            Dim ds As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(pathDatabase)

            ' The file is removed once it has been read, so every call downloads it again.
            If IO.File.Exists(pathDatabase) Then
                IO.File.Delete(pathDatabase)
            End If

            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim Tabla As DataTable = ds.Tables(0)
                dal.VerifyData(Tabla)
                Return True
            End If


        End Function

        ''' <summary>
        ''' Uses the same download, read and delete steps as VerifyData but returns the first table
        ''' unchecked. This needs the reader to yield a DataSet with at least one table.
        ''' </summary>
        Public Function GetData() As DataTable

            Dim FileName As String = "claveprodserv.xlsx"
            Dim pathDatabase As String = IO.Path.Combine(Environment.CurrentDirectory, FileName)
            Dim urlData As String = $"{gc_urlSrvDatosMinetra}/{FileName}"
            ' Descarga de nueva base de datos.
            Dim web As New Net.WebClient()
            Try
                web.DownloadFile(New Uri(urlData), pathDatabase)
            Catch : End Try

            Dim ds As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(pathDatabase)

            If IO.File.Exists(pathDatabase) Then
                IO.File.Delete(pathDatabase)
            End If

            Return ds.Tables(0)
        End Function


        ''' <summary>
        ''' Uses the same download, read and delete steps. It returns the first table only when that
        ''' table has rows, and Nothing otherwise.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim Result As DataTable = Nothing
            Dim FileName As String = "claveprodserv.xlsx"
            Dim pathDatabase As String = IO.Path.Combine(Environment.CurrentDirectory, FileName)
            Dim urlData As String = $"{gc_urlSrvDatosMinetra}/{FileName}"
            ' Descarga de nueva base de datos.
            Dim web As New Net.WebClient()
            Try
                web.DownloadFile(New Uri(urlData), pathDatabase)
            Catch : End Try

            Dim ds As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(pathDatabase)

            If IO.File.Exists(pathDatabase) Then
                IO.File.Delete(pathDatabase)
            End If

            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                Result = ds.Tables(0)
            End If


            Return Result
        End Function

        ''' <summary>
        ''' Attaches the catalog help to the header CLAVEPRODSERV field of the CFDI book's template.
        ''' If the book is missing, the DAL's help id is not positive, or no matching field is
        ''' found, nothing is saved or created.
        ''' </summary>
        Public Sub GetOrCreateClaveProdServAyuda()
            Dim bookInfo As CLS_BookInfo = (New CLS_Book).GetBook(CLS_SerieInfo.CFDI)
            If (bookInfo IsNot Nothing) Then
                ' tf first acts as a search pattern: the FieldName, SectionType and TemplateId set
                ' below are the criteria for FindBy. tf is then replaced by the first field found,
                ' which is the only one updated.
                Dim tf As New CLS_Template_Fields()
                Dim dal = New DataLayer.CLS_CFDIClaveProdServDAL()
                Dim helpID As Integer = 0
                helpID = dal.GetClaveProdServHelp()
                Try
                    If (helpID > 0) Then
                        With tf
                            .FieldName = "CLAVEPRODSERV"
                            .SectionType = "E"
                            .TemplateId = bookInfo.TemplateId
                            Dim bookPdt As New CLS_ProductBAL
                            Dim colFields As CLS_Template_Field_Collection = tf.FindBy(tf)
                            If (colFields IsNot Nothing AndAlso colFields.Count > 0) Then
                                tf = colFields(0)
                                tf.HelpId = helpID
                                tf.Read_Only = False
                                tf.Save()
                            End If
                        End With
                    End If
                Catch ex As Exception
                    Throw ex
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Detail-section counterpart applied to the book of every series. For each book that
        ''' exists, the "D" CLAVEPRODSERV field gets the help id and is bound to CLAVEPRODSERV
        ''' through the product book's binding table. It is also made editable, definitive,
        ''' mandatory and visible. The help id is fetched again for each series.
        ''' </summary>
        Public Sub GetOrCreateClaveProdServAyudaDET()
            Dim bookBL = New CLS_Book
            Dim serieBal = New BusinessLayer.CLS_SerieBAL
            For Each serie As CLS_SerieInfo In serieBal.GetSeries
                Dim bookInfo As CLS_BookInfo = bookBL.GetBook(serie.BookId)
                If bookInfo Is Nothing Then Continue For
                Dim tf As New CLS_Template_Fields()
                Dim dal = New DataLayer.CLS_CFDIClaveProdServDAL()
                Dim heplID As Integer = 0
                heplID = dal.GetClaveProdServHelp()
                Try
                    If (heplID > 0) Then
                        With tf
                            .FieldName = "CLAVEPRODSERV"
                            .SectionType = "D"
                            .TemplateId = bookInfo.TemplateId
                            Dim colFields As CLS_Template_Field_Collection = tf.FindBy(tf)
                            Dim bookPdt As New CLS_ProductBAL
                            If (colFields IsNot Nothing AndAlso colFields.Count > 0) Then
                                tf = colFields(0)
                                tf.HelpId = heplID
                                tf.BindingField = "CLAVEPRODSERV"
                                ' BindingField must already be set here, because its value is the
                                ' argument used to look up the binding table.
                                tf.BindingTable = bookPdt.GetBindingTable(tf.BindingField)
                                tf.Read_Only = False
                                tf.Definitive = True
                                tf.isMandatory = True
                                tf.Hide = False
                                tf.Save()
                            End If
                        End With
                    End If
                Catch ex As Exception
                    Throw ex
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Replaces the whole catalog table with the given rows. Returns True when the load
        ''' committed and False when it rolled back.
        ''' </summary>
        Public Function VerifyData(TablaClaveProdServ As DataTable, splashscreen As DevExpress.XtraSplashScreen.SplashScreenManager) As Boolean
            ' Every statement below runs on this connection within one transaction. A failure
            ' anywhere also undoes the TRUNCATE, so the table keeps its previous rows.
            Using bdConnection As SqlConnection = New SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                bdConnection.Open()
                Dim bdTransaction As SqlTransaction = bdConnection.BeginTransaction()
                Try

                    ' splashscreen is used without a check, so callers must pass a live
                    ' SplashScreenManager.
                    splashscreen.SetWaitFormDescription($"Iniciando limpieza del catálogo {m_BookName}")
                    Dim sql As New SqlCommand($"TRUNCATE TABLE [dbo].[{m_BookName}]", bdConnection, bdTransaction)
                    sql.CommandTimeout = 999
                    sql.ExecuteNonQuery()

                    Dim stmt As New Text.StringBuilder()

                    ' Counting starts at 1, so the first insert shows "Ingresando registro 1".
                    Dim lineCounter As Integer = 1
                    ' One command is reused for every row. Its text is rebuilt and its parameters
                    ' are cleared on each pass, so no value from the previous row carries over.
                    Using cmd As New SqlCommand(stmt.ToString(), bdConnection, bdTransaction)
                        For Each row As DataRow In TablaClaveProdServ.Rows

                            splashscreen.SetWaitFormDescription($"Ingresando registro {lineCounter} de {m_BookName} de {TablaClaveProdServ.Rows.Count}")
                            stmt.Clear()
                            stmt.AppendLine($"INSERT INTO [dbo].[{m_BookName}] ([POLIUsuario], Clave, Nombre, IVATrasladado)")
                            ' IVATrasladado is always stored as 1 and POLIUsuario as the current
                            ' user's initials. Only the first two spreadsheet columns are read, as
                            ' Clave and Nombre.
                            stmt.AppendLine("VALUES (@Usuario, @Clave, @Nombre, 1)")
                            cmd.CommandText = stmt.ToString()
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@Usuario", String.Format("{0}", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales))
                            cmd.Parameters.AddWithValue("@Clave", row(0).ToString())
                            cmd.Parameters.AddWithValue("@Nombre", row(1).ToString())
                            cmd.ExecuteNonQuery()

                            lineCounter += 1
                        Next
                    End Using

                    stmt.Clear()
                    ' Fila runs from 1 to the row count, so HELPID is set on every row whose
                    ' Numerador lies in that range. With Numerador values 1, 2, 3, all three rows
                    ' are set; with 2, 5, 7, only the row numbered 2 is. If the VHELPS subquery
                    ' returns more than one row, the statement fails and the whole load rolls
                    ' back.
                    stmt.AppendLine($"update {m_BookName} set HELPID = (select HELPID from VHELPS where STRFIELDNAME = 'Clave' and STRTABLENAME = '{m_BookName}')")
                    stmt.AppendLine("FROM(SELECT ROW_NUMBER() OVER (ORDER BY Numerador) AS Fila")
                    stmt.AppendLine($"FROM {m_BookName}) {m_BookName}_R ")
                    stmt.AppendLine($"WHERE {m_BookName}.Numerador = {m_BookName}_R.Fila")
                    Using cmdFin As New SqlCommand(stmt.ToString(), bdConnection, bdTransaction)
                        cmdFin.ExecuteNonQuery()
                    End Using

                    bdTransaction.Commit()
                Catch
                    bdTransaction.Rollback()
                    Return False
                Finally
                    If (bdConnection.State = ConnectionState.Open) Then
                        bdConnection.Close()
                    End If
                End Try
            End Using

            Return True
        End Function

    End Class

End Namespace
