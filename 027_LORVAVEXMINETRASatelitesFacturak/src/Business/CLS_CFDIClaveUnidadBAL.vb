' Keeps the CFDIClaveUnidad catalog. It checks keys and looks up their description from a cached
' copy of the catalog, describes the catalog as an eBook book, loads the catalog spreadsheet, and
' attaches a help lookup to CLAVEUNIDAD fields. Lookups go through the DAL's GetCatalogo and are
' cached in TablaCatalogo, which is reloaded only while it is missing or empty. VerifyData writes
' the spreadsheet from the embedded claveunidad resource, while GetData downloads it and falls
' back to that resource. Both delete the file after reading its first sheet.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer


Namespace Business

    Public Class CLS_CFDIClaveUnidadBAL
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const gc_urlSrvDatosMinetra As String = "gc_urlSrvDatosMinetra"

        Public Const m_Version As String = "4.4.6.0" 'Version actual de traking - @[VERSION_MINETRA] se busca para actualizar la versión sin tener que estar haciendo este log manualmente
        Public Const m_BookName As String = "CFDIClaveUnidad"

        Private dal As DataLayer.CLS_CFDIClaveUnidadDAL
        ''' <summary>
        ''' Catalog cache shared by ExisteEnCatalogo and GetNombre; whichever of them is called
        ''' first loads it.
        ''' </summary>
        Private TablaCatalogo As DataTable

        Public Sub New()
            dal = New DataLayer.CLS_CFDIClaveUnidadDAL()
        End Sub

        Public Function ExisteEnCatalogo(ClaveClaveUnidad As String) As Boolean
            If TablaCatalogo Is Nothing OrElse TablaCatalogo.Rows.Count <= 0 Then
                TablaCatalogo = dal.GetCatalogo()
            End If
            ' The key goes between single quotes in the filter, so "XYZ" gives Clave = 'XYZ' AND
            ' Nombre is not null. A key whose Nombre is null reads as absent.
            Dim Filas As DataRow() = TablaCatalogo.Select($"Clave = '{ClaveClaveUnidad}' AND Nombre is not null", String.Empty, DataViewRowState.CurrentRows)

            Return (Filas IsNot Nothing AndAlso Filas.Length > 0)
        End Function

        ''' <summary>
        ''' Returns the Descripcion of the first matching row. It returns an empty string when no
        ''' row matches or that Descripcion is null. The match still requires a non-null Nombre, so
        ''' a row that has a description but no Nombre also yields an empty string.
        ''' </summary>
        Public Function GetNombre(ClaveUnidad As String) As String

            If TablaCatalogo Is Nothing OrElse TablaCatalogo.Rows.Count <= 0 Then
                TablaCatalogo = dal.GetCatalogo()
            End If


            Dim Filas As DataRow() = TablaCatalogo.Select($"Clave = '{ClaveUnidad}' AND Nombre is not null", String.Empty, DataViewRowState.CurrentRows)

            ' The row value comes back as Object and is converted to String on return.
            Return If(Filas.Length = 0 OrElse IsDBNull(Filas(0)("Descripcion")), String.Empty, Filas(0)("Descripcion"))
        End Function


#Region "Book Structure"

        ''' <summary>
        ''' Builds four header ("E") fields: Clave, Descripcion, Nombre and Simbolo, all at X 5.
        ''' They sit at Y 5, 25 and 45, then 105, which leaves a gap after Nombre. Nombre allows
        ''' 4000 characters, against 500 for the other text fields. Failures are rethrown as a plain
        ''' Exception with only the message.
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
                Field.Description = "Descripcion"
                Field.FieldName = "Descripcion"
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
                Field.Description = "Nombre"
                Field.FieldName = "Nombre"
                Field.FieldType = "VARCHAR"
                Field.Hide = False
                Field.Length = 4000
                Field.Letter = String.Empty
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 10
                Field.Width = 112
                Field.ActualizaChecka = True

                Result.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 5
                Field.Coord_Y = 105
                Field.Description = "Simbolo"
                Field.FieldName = "Simbolo"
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
        ''' Name and HeaderTableName both equal m_BookName, and the template version matches
        ''' m_Version. Errors are wrapped, and the original exception is kept as the inner
        ''' exception.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim Result As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
                With BookInfo
                    .Description = "Claves del Sat Unidades"
                    .IsForModule = True
                    .Name = "CFDIClaveUnidad"
                    .HeaderTableName = "CFDIClaveUnidad"
                End With
                Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template()
                With Template
                    .Description = "CFDIClaveUnidad"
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
        ''' Reads the catalog from the embedded claveunidad resource rather than downloading it. It
        ''' writes the resource to the working directory, parses the first sheet, deletes the file
        ''' and passes non-empty rows to the DAL's VerifyData. When the sheet yields no rows it
        ''' returns False.
        ''' </summary>
        Public Function VerifyData() As Boolean
            Dim pathExcel As String = IO.Path.Combine(Environment.CurrentDirectory, "claveunidad.xlsx")
            PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(pathExcel, My.Resources.claveunidad)
            Dim ds As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(pathExcel)
            If IO.File.Exists(pathExcel) Then
                IO.File.Delete(pathExcel)
            End If
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim Tabla As DataTable = ds.Tables(0)
                dal.VerifyData(Tabla)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Tries a fresh download first. IsDown is set only after DownloadFile returns, so any
        ''' download failure leads to the embedded copy being written to the same path instead. The
        ''' first table is returned without checks.
        ''' </summary>
        Public Function GetData() As DataTable
            Dim pathExcel As String
            Dim FileName As String = "claveunidad.xlsx"
            pathExcel = IO.Path.Combine(Environment.CurrentDirectory, FileName)
            Dim urlData As String = $"{gc_urlSrvDatosMinetra}/{FileName}"
            ' Descarga de nueva base de datos.
            Dim web As New Net.WebClient()
            Dim IsDown As Boolean = False
            Try
                web.DownloadFile(New Uri(urlData), pathExcel)
                IsDown = True
            Catch : End Try
            ' The client is disposed whether or not the download worked, since the Catch swallows
            ' every error.
            web.Dispose()
            If Not IsDown Then
                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(pathExcel, My.Resources.claveunidad)
            End If
            Dim ds As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(pathExcel)
            If IO.File.Exists(pathExcel) Then
                IO.File.Delete(pathExcel)
            End If
            Return ds.Tables(0)
        End Function

        ''' <summary>
        ''' Header-section counterpart for CLAVEUNIDAD on the CFDI book. It needs a positive help id
        ''' from the DAL and a matching "E" field. The first match gets the help id, is made
        ''' editable and is saved; otherwise nothing is saved.
        ''' </summary>
        Public Sub GetOrCreateClaveUnidadAyuda()
            Dim bookInfo As CLS_BookInfo = (New CLS_Book).GetBook(CLS_SerieInfo.CFDI)
            If (bookInfo IsNot Nothing) Then
                Dim tf As New CLS_Template_Fields()
                Dim dal = New DataLayer.CLS_CFDIClaveUnidadDAL()
                Dim helpID As Integer = 0
                helpID = dal.GetClaveUnidadHelp()
                Try
                    If (helpID > 0) Then
                        With tf
                            .FieldName = "CLAVEUNIDAD"
                            .SectionType = "E"
                            .TemplateId = bookInfo.TemplateId
                            ' tf, with the three criteria set above, is the pattern FindBy
                            ' searches with.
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
        ''' For every series, finds its book. When the DAL's help id is positive and the book
        ''' exists, the first "D" CLAVEUNIDAD field gets the help id and is bound to CLAVEUNIDAD
        ''' through the product book's binding table. It is then made editable, definitive,
        ''' mandatory and visible before saving. A missing book is checked only after the help id
        ''' has been fetched for that series.
        ''' </summary>
        Public Sub GetOrCreateClaveUnidadAyudaDET()
            Dim bookBL = New CLS_Book
            Dim serieBal = New BusinessLayer.CLS_SerieBAL
            For Each serie As CLS_SerieInfo In serieBal.GetSeries
                Dim bookInfo As CLS_BookInfo = bookBL.GetBook(serie.BookId)
                Dim tf As New CLS_Template_Fields()
                Dim dal = New DataLayer.CLS_CFDIClaveUnidadDAL()
                Dim heplID As Integer = 0
                heplID = dal.GetClaveUnidadHelp()
                Try
                    If (heplID > 0 AndAlso bookInfo IsNot Nothing) Then
                        With tf
                            .FieldName = "CLAVEUNIDAD"
                            .SectionType = "D"
                            .TemplateId = bookInfo.TemplateId
                            Dim colFields As CLS_Template_Field_Collection = tf.FindBy(tf)
                            Dim bookPdt As New CLS_ProductBAL
                            If (colFields IsNot Nothing AndAlso colFields.Count > 0) Then
                                tf = colFields(0)
                                tf.HelpId = heplID
                                tf.BindingField = "CLAVEUNIDAD"
                                ' BindingField is set first because its value selects the binding
                                ' table.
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

    End Class

End Namespace
