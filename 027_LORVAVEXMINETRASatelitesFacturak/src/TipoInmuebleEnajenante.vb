' Defines and seeds a two-column lookup book of property types. GetTemplateFieldCollection builds
' the two text fields, and GetBookStructure packs them with book info and a fixed version for a
' given assembly. FillHelpBook writes five fixed rows into the book's header table, but only when
' that table is empty. GetorCreateHelp finds or registers a help catalog bound to the same table.
' The strings "Id Inmueble" and "Tipo Inmueble" are used as field names, row column keys and help
' fields and headers, so renaming one without the others breaks the DataRow column lookups.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports Eb = LORVAVEX.MINETRA.CoreFoundation.eBook
Public Class TipoInmuebleEnajenante
    ''' <summary>
    ''' Version string stamped on the template in GetBookStructure.
    ''' </summary>
    Private _BookVersion As String = "2010.v.1.01"
    ''' <summary>
    ''' Public and writable; this is the book name, description, template description and the key
    ''' used to open the dataset and look up the book, so changing it redirects all four methods.
    ''' </summary>
    Public m_BookName As String = "TipoInmuebleEnajenante"

    ''' <summary>
    ''' Both fields are text, section "E", length 100 and width 112. They are stacked at X 5, Y 25
    ''' and Y 45, with tab order 1 then 2; only the first is mandatory.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim cl_field As CLS_Template_Fields
        Try
            Dim cl_fields As New CLS_Template_Field_Collection
            Dim fields As New CLS_Template_Fields
            cl_field = New CLS_Template_Fields
            cl_field.Coord_X = 5
            cl_field.Coord_Y = 25
            cl_field.Description = "Id Inmueble"
            cl_field.FieldName = "Id Inmueble"
            cl_field.FieldType = "TEXTO"
            cl_field.Hide = False
            cl_field.Length = 100
            cl_field.isMandatory = True
            cl_field.Letter = String.Empty
            cl_field.Read_Only = False
            cl_field.SectionType = "E"c
            cl_field.TabIndex = 1
            cl_field.Width = 112
            cl_fields.Add(cl_field)

            cl_field = New CLS_Template_Fields
            cl_field.Coord_X = 5
            cl_field.Coord_Y = 45
            cl_field.Description = "Tipo Inmueble"
            cl_field.FieldName = "Tipo Inmueble"
            cl_field.FieldType = "TEXTO"
            cl_field.Hide = False
            cl_field.Length = 100
            cl_field.isMandatory = False
            cl_field.Letter = String.Empty
            cl_field.Read_Only = False
            cl_field.SectionType = "E"c
            cl_field.TabIndex = 2
            cl_field.Width = 112
            cl_fields.Add(cl_field)
            Return cl_fields
        Catch ex As Exception
            ' A failure here becomes a plain Exception that carries only the original message; the
            ' original exception is not attached as an inner exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Combines the book info, the template and the caller's assembly name into one structure; the
    ''' book is marked as belonging to a module.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim objBook As Eb.EntityObjects.CLS_BookInfo
            Dim objTemplate As Eb.BusinessLayer.CLS_Template
            Dim st As New CLS_BookStructure

            objBook = New Eb.EntityObjects.CLS_BookInfo
            objBook.Description = m_BookName
            objBook.IsForModule = True
            objBook.Name = m_BookName
            objTemplate = New Eb.BusinessLayer.CLS_Template
            objTemplate.Description = m_BookName
            ' Taking the fields from GetTemplateFieldCollection keeps the template columns the
            ' same as the column keys FillHelpBook writes.
            objTemplate.Fields = GetTemplateFieldCollection()
            objTemplate.Version = _BookVersion
            Return New CLS_BookStructure(AssemblyName, objBook, m_BookName, objTemplate)

        Catch ex As Exception
            ' Unlike GetTemplateFieldCollection, this wrap keeps the original exception as the
            ' inner exception.
            Throw New Exception(String.Format("Error when generating the  : {0}", ex.Message), ex)
        End Try

    End Function


    ''' <summary>
    ''' Returns True only when it has just added and saved the seed rows; it returns False when
    ''' HeaderTable is Nothing or already holds rows.
    ''' </summary>
    Public Function FillHelpBook() As Boolean
        Dim objBDS = New Eb.BusinessLayer.CLS_BookDataset(m_BookName)
        If objBDS IsNot Nothing Then
            ' The empty-table check makes seeding happen once; later calls on a filled table add
            ' nothing and return False.
            If objBDS.HeaderTable IsNot Nothing AndAlso objBDS.HeaderTable.Rows.Count = 0 Then
                ' Each entry has three semicolon-separated parts; only the first two are stored.
                Dim RegistrosHeader() As String = {".  ANEXO  .  Tipos de Inmuebles de las Enajenaciones;B01;BEASTIENAJ    ", ".  CUENTAS MICTAREGEN  .  Registro Barra Catálogo Cuentas MicTaRegEn;B02;BECCT-CAT-B     ", ".  OTROS DEDUCIBLES  .  Registro Barra Catálogo Otros Deducibles;B03;BEEOTRDED-CAT", ".  OTROS INGRESOS  .  Registro Barra Catálogo Otros Ingresos;B04;BEEOTRING-CAT  ", ". Registro Barra Catálogo Predominante;B05;BEPRE-CAT     "}
                Dim IRegistroHeader As String()
                For Each registro In RegistrosHeader
                    Dim dr As DataRow = objBDS.HeaderTable.NewRow
                    ' For example, ". Registro Barra Catálogo Predominante;B05;BEPRE-CAT     "
                    ' splits into three parts: part 0 goes to "Id Inmueble", "B05" goes to "Tipo
                    ' Inmueble", and the padded third part is dropped.
                    IRegistroHeader = registro.Split(";"c)
                    dr.Item("Id Inmueble") = IRegistroHeader(0)
                    dr.Item("Tipo Inmueble") = IRegistroHeader(1)
                    objBDS.HeaderTable.Rows.Add(dr)
                Next
                ' Persists the rows added to the dataset in the loop above.
                objBDS.Update()
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the Id of an existing help catalog, the Id from saving a new one, or 0 when the book
    ''' is not found or its Id is not positive.
    ''' </summary>
    Public Function GetorCreateHelp() As Integer

        Try
            Dim cl_tabest As Eb.EntityObjects.CLS_TabEstInfo
            Dim objbk = (New Eb.BusinessLayer.CLS_Book).GetBook(m_BookName)
            Dim objbookinfo As Eb.EntityObjects.CLS_BookInfo = objbk
            Dim id = 0
            If objbookinfo IsNot Nothing Then
                'Buscamos el catalogo de ayuda
                If objbookinfo.Id > 0 Then
                    Dim ObjHelp As New Eb.BusinessLayer.CLS_HELP
                    cl_tabest = New Eb.EntityObjects.CLS_TabEstInfo
                    cl_tabest.Description = "Ayuda TipoInmuebleEnajenante"
                    ' Matches on Description only; if several catalogs match, the first one in the
                    ' list is used.
                    Dim list = ObjHelp.FindBy(cl_tabest)
                    If list IsNot Nothing Then
                        If list.Count > 0 Then
                            id = list.Item(0).Id
                            Return id
                        End If
                    End If
                    'No hay ayuda...entonces creamos la ayuda
                    cl_tabest.Field1 = "Id Inmueble"
                    cl_tabest.Field2 = "Tipo Inmueble"
                    ' The code is built from the book's Id; for example, a book with Id 42 gets
                    ' "HLP_42".
                    cl_tabest.Code = "HLP_" + objbookinfo.Id.ToString()
                    cl_tabest.Header1 = "Id Inmueble"
                    cl_tabest.Header2 = "Tipo Inmueble"
                    ' Binding the help to the header table makes it show the rows FillHelpBook
                    ' seeds.
                    cl_tabest.TableName = objbookinfo.HeaderTableName
                    id = ObjHelp.Save(cl_tabest)
                End If
            End If
            Return id
        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
