' Loads an embedded CSV of field equivalences and stores it as header records, each with a list of
' detail rows, through the data-layer object created in the constructor. The import path runs
' ImportarCSV, then ImportarCSVsABookDeEquivalencias, which parses the text with LeerCSVaDT. For
' every product in the file it first calls DeleteHeaderTable and DeleteDetailTable on each stored
' record of that product, and only then builds and saves the new records. GetBookStructure and
' GetTemplateFieldCollection separately describe the same fields as an eBook template, split into
' header (E) and detail (D) sections.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Importacion
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Importacion

Namespace BusinessLayer.Importacion
    Public Class CLS_FieldsImport_BAL
        Public Const Version As String = "1.0.0.0"
        Public Const BookName As String = "gFieldsImport"

#Region "Atributos"

        ''' <summary>
        ''' Created once in the constructor and used by every data call. ConnectionString reads and
        ''' writes this object's property, so the business layer keeps no copy of its own.
        ''' </summary>
        Private FieldsImportDAL As CLS_FieldsImport_DAL

#End Region

#Region "Propiedades"

        Public Property ConnectionString As String
            Get
                Return FieldsImportDAL.ConnectionString
            End Get
            Set(value As String)
                FieldsImportDAL.ConnectionString = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The argument goes to the data layer unchanged. Setting ConnectionString later replaces
        ''' it there.
        ''' </summary>
        Sub New(Optional ConnectionString As String = "")
            FieldsImportDAL = New CLS_FieldsImport_DAL(ConnectionString)
        End Sub

        Public Function GetEntityObject(Id As Integer) As CLS_FieldsImport_Info
            Try
                Return FieldsImportDAL.GetEntityObject(Id)
            Catch ex As Exception
                ' Callers receive a plain Exception that carries only the original message, not
                ' its type or stack.
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function Save(FieldsImportInfo As CLS_FieldsImport_Info) As Integer
            Try
                ' A Nothing argument returns 0 without reaching the data layer.
                If FieldsImportInfo Is Nothing Then Return 0

                ' An ID of 0 selects Insert and any other ID selects Update. The result is
                ' whatever the data layer returns.
                If FieldsImportInfo.ID = 0 Then
                    Return FieldsImportDAL.Insert(FieldsImportInfo)
                Else
                    Return FieldsImportDAL.Update(FieldsImportInfo)
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Plain pass-through with no Try block, so data-layer exceptions reach the caller
        ''' unchanged.
        ''' </summary>
        Public Function DeleteHeaderTable(Id As Integer) As Integer
            Return FieldsImportDAL.DeleteHeaderTable(Id)
        End Function

        Public Function DeleteDetailTable(Id As Integer) As Integer
            Return FieldsImportDAL.DeleteDetailTable(Id)
        End Function

        Public Function GetFieldsByProduct(productName As String) As List(Of CLS_FieldsImport_Info)
            Return FieldsImportDAL.GetFieldsByProduct(productName)
        End Function

        Private Function LeerCSVaDT(FileContent As String) As DataTable
            Dim I As Integer

            Try
                Dim DT As New DataTable("Equivalencias")

                Dim rows As String() = FileContent.Replace(ControlChars.Cr, String.Empty).Split(ControlChars.Lf)
                Dim cols As String() = rows(0).Split(","c)

                For Each col As String In cols
                    DT.Columns.Add(New DataColumn() With {.ColumnName = col, .DataType = GetType(String)})
                Next

                For I = 1 To rows.Length - 2
                    ' A plain comma split with no quote handling, so a comma inside a value shifts
                    ' every later field.
                    Dim dataFields As String() = rows(I).Split(","c)
                    Dim dr As DataRow = DT.NewRow
                    ' Only the first seven fields are copied, by position. A line with fewer than
                    ' seven fields, or a header with fewer than seven columns, throws, and the
                    ' Catch reports the row index I.
                    dr.Item(0) = dataFields(0)
                    dr.Item(1) = dataFields(1)
                    dr.Item(2) = dataFields(2)
                    dr.Item(3) = dataFields(3)
                    dr.Item(4) = dataFields(4)
                    dr.Item(5) = dataFields(5)
                    dr.Item(6) = dataFields(6)
                    DT.Rows.Add(dr)
                Next

                Return DT
            Catch ex As Exception
                Throw New Exception(String.Format("Error En El Indice {0}", I))
            End Try
        End Function

        Private Sub ImportarCSVsABookDeEquivalencias(File As String)
            Dim FieldsImportInfo As CLS_FieldsImport_Info
            Dim FieldsImportDetailInfo As CLS_FieldsImportDetail_Info
            Dim Maestra As eBOOK.DataLayer.CLS_MAESTRA

            Dim DTData As DataTable
            Dim DTProductoDistinct As DataTable
            Dim DTDataDistinct As DataTable

            Try
                Maestra = New eBOOK.DataLayer.CLS_MAESTRA
                DTData = LeerCSVaDT(File)

                ' ToTable(True, ...) keeps distinct value combinations. The names Producto,
                ' BookOrigen, BookDestino, CampoOrigen, CampoDestino, TipoCampo and Parametro must
                ' appear exactly in the CSV header, or these lookups throw.
                DTProductoDistinct = DTData.DefaultView.ToTable(True, "Producto")
                DTDataDistinct = DTData.DefaultView.ToTable(True, "Producto", "BookOrigen", "BookDestino")

                ' All deletions finish before the insert loop below, so records saved later in
                ' this same call are not deleted again.
                If DTProductoDistinct IsNot Nothing AndAlso DTProductoDistinct.Rows.Count > 0 Then
                    For Each protr As DataRow In DTProductoDistinct.Rows
                        Dim FieldsImportCollection As List(Of CLS_FieldsImport_Info)
                        Dim DeleteHeaderTablR As Integer
                        Dim DeleteDetailTablR As Integer

                        FieldsImportCollection = GetFieldsByProduct(protr("Producto").ToString())

                        If FieldsImportCollection IsNot Nothing AndAlso FieldsImportCollection.Count > 0 Then
                            For Each FieldsImportInfo In FieldsImportCollection
                                DeleteHeaderTablR = DeleteHeaderTable(FieldsImportInfo.ID)
                                DeleteDetailTablR = DeleteDetailTable(FieldsImportInfo.ID)
                            Next
                        End If
                    Next
                End If

                ' One header record is built per distinct Producto/BookOrigen/BookDestino
                ' combination.
                For I As Integer = 0 To DTDataDistinct.Rows.Count - 1
                    Dim HeaderRow As DataRow = DTDataDistinct.Rows(I)

                    FieldsImportInfo = New CLS_FieldsImport_Info
                    FieldsImportInfo.Producto = HeaderRow.Item("Producto").ToString()
                    FieldsImportInfo.BookOrigen = HeaderRow.Item("BookOrigen").ToString()
                    FieldsImportInfo.BookDestino = HeaderRow.Item("BookDestino").ToString()

                    ' An origin name containing "DET", in any case, maps BookDestino to its detail
                    ' table name through Maestra. Any other origin name maps it to the header
                    ' table name.
                    If HeaderRow.Item("BookOrigen").ToString().ToUpper().Contains("DET") Then
                        FieldsImportInfo.BookDestinoInterno = Maestra.GetDetailTableName(HeaderRow.Item("BookDestino").ToString())
                    Else
                        FieldsImportInfo.BookDestinoInterno = Maestra.GetHeaderTableName(HeaderRow.Item("BookDestino").ToString())
                    End If

                    FieldsImportInfo.Detalle = New List(Of CLS_FieldsImportDetail_Info)

                    ' The rows of this product and origin book join this header. Single quotes are
                    ' doubled so the values fit the DataTable filter expression.
                    Dim Registros() As DataRow = DTData.Select(String.Format("Producto = '{0}' AND BookOrigen = '{1}'", HeaderRow.Item("Producto").ToString().Replace("'", "''"), HeaderRow.Item("BookOrigen").ToString().Replace("'", "''")))

                    ' The filter above uses only Producto and BookOrigen. If one product and
                    ' origin pair appears with two destinations, both headers receive every row of
                    ' that pair.
                    For Each Rw As DataRow In Registros
                        FieldsImportDetailInfo = New CLS_FieldsImportDetail_Info
                        FieldsImportDetailInfo.CampoOrigen = Rw("CampoOrigen").ToString()
                        FieldsImportDetailInfo.CampoDestino = Rw("CampoDestino").ToString()
                        FieldsImportDetailInfo.TipoCampo = Rw("TipoCampo").ToString()
                        FieldsImportDetailInfo.Parametro = Rw("Parametro").ToString()
                        FieldsImportInfo.Detalle.Add(FieldsImportDetailInfo)
                    Next

                    ' The result of Save is not used. Each header is written together with its
                    ' Detalle list.
                    Save(FieldsImportInfo)
                Next
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the embedded resource EquivalenciasGuardata as text and imports it.
        ''' </summary>
        Public Sub ImportarCSV()
            Dim File As String

            File = My.Resources.EquivalenciasGuardata

            ImportarCSVsABookDeEquivalencias(File)
        End Sub

        ''' <summary>
        ''' The book and its template both take BookName as their name. The template version comes
        ''' from the Version constant, and its fields come from GetTemplateFieldCollection.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
            Dim datosBook As eBook.EntityObjects.CLS_BookInfo
            Dim templateB As eBook.BusinessLayer.CLS_Template

            Try
                datosBook = New eBook.EntityObjects.CLS_BookInfo() With {.Description = "Campos necesarios para el proceso de importacion",
                    .IsForModule = True,
                    .Name = BookName
                }

                templateB = New eBook.BusinessLayer.CLS_Template(BookName) With {.Description = BookName,
                    .Fields = GetTemplateFieldCollection(),
                    .Version = Version
                }

                Return New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, datosBook, "Campos necesarios para el proceso de importacion", templateB)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure:  {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Each string holds 15 comma-separated positions: X, Y, field name, description, type,
        ''' width, length, mandatory, base field, hide, multiline, read-only, email, default value
        ''' and section. The loop below reads them by index, so order and count must stay fixed.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim Lista As eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim CSV As List(Of String)
            Dim Campos As eBOOK.BusinessLayer.CLS_Template_Fields
            Dim Col As Integer, Inc As Integer
            Lista = New eBOOK.BusinessLayer.CLS_Template_Field_Collection
            CSV = New List(Of String)

            'Cada Campo del Libro Tiene que Ir en Orden Numerico Acendente, si un campo 5 viene antes que uno numero 2,
            'El trial considera que el campo 5 ya fue creado.
            '-----------------------------------------------------------------------------------------------------------------
            CSV.Add(String.Format("{0},{1},{2},Producto,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 20, "Producto", 112, 100))
            '-----------------------------------------------------------------------------------------------------------------
            CSV.Add(String.Format("{0},{1},{2},BookOrigen,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 40, "BookOrigen", 112, 100))
            ' Y grows by 20 per field, from 20 for Producto to 160 for Parametro, and X is 0 for
            ' all.
            CSV.Add(String.Format("{0},{1},{2},BookDestino,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 60, "BookDestino", 112, 100))
            CSV.Add(String.Format("{0},{1},{2},BookDestinoInterno,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 80, "BookDestinoInterno", 112, 100))
            CSV.Add(String.Format("{0},{1},{2},CampoOrigen,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 100, "CampoOrigen", 112, 100))
            ' Every field has width 112. Length is 100 for the first five fields and 50 for the
            ' last three.
            CSV.Add(String.Format("{0},{1},{2},CampoDestino,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 120, "CampoDestino", 112, 50))
            CSV.Add(String.Format("{0},{1},{2},TipoCampo,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 140, "TipoCampo", 112, 50))
            CSV.Add(String.Format("{0},{1},{2},Parametro,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 160, "Parametro", 112, 50))


            '---------------------------------------------------------------
            Col = 0 : Inc = 5
            '---------------------------------------------------------------

            For Each Cmp As String In CSV
                Campos = New eBOOK.BusinessLayer.CLS_Template_Fields
                Dim CmpN() As String = Cmp.Split(","c)

                ' Col is increased before it is assigned, so TabIndex runs 5, 10, … up to 40 for
                ' the eighth field.
                Col += Inc
                Campos.Coord_X = Convert.ToInt32(CmpN(0))
                Campos.Coord_Y = Convert.ToInt32(CmpN(1))
                Campos.TabIndex = Col
                Campos.FieldName = CmpN(2)
                Campos.Description = CmpN(3)

                ' A type outside these cases leaves FieldType unset. Every field here uses
                ' "Texto".
                Select Case CmpN(4) 'Tipo de Campo
                    Case "Texto"
                        Campos.FieldType = "TEXTO"
                    Case "Clave"
                        Campos.FieldType = "CLAVE"
                    Case "Numero"
                        Campos.FieldType = "NUMERO"
                        Campos.Letter = ""
                    Case "Fecha"
                        Campos.FieldType = "FECHA"
                    Case "Archivo"
                        Campos.FieldType = "ARCHIVO"
                    Case "SINO"
                        Campos.FieldType = "SINO"
                End Select

                Campos.Width = Convert.ToInt32(CmpN(5))
                ' A value of "0" in the length or base-field position leaves that property unset.
                If CmpN(6) <> "0" Then Campos.Length = Convert.ToInt32(CmpN(6))
                ' Only the exact text "Si" yields True. "No" and any other value yield False.
                Campos.isMandatory = CmpN(7) = "Si"
                If CmpN(8) <> "0" Then Campos.BaseField = Convert.ToInt32(CmpN(8))
                Campos.Hide = CmpN(9) = "Si"
                Campos.MultiLine = CmpN(10) = "Si"
                Campos.Read_Only = CmpN(11) = "Si"
                Campos.IsEmail = CmpN(12) = "Si"
                ' Position 13 is empty between two commas in every string, so DefaultValue
                ' receives an empty string.
                Campos.DefaultValue = CmpN(13)

                ' E marks the four header fields (Producto through BookDestinoInterno) and D marks
                ' the four detail fields (CampoOrigen through Parametro). Any other letter leaves
                ' both SectionType and ActualizaChecka unset.
                If CmpN(14) = "E" Then
                    Campos.SectionType = "E"c
                    Campos.ActualizaChecka = True
                ElseIf CmpN(14) = "D" Then
                    Campos.SectionType = "D"c
                    Campos.ActualizaChecka = True
                End If

                Lista.Add(Campos)
            Next
            Return Lista
        End Function
    End Class
End Namespace
