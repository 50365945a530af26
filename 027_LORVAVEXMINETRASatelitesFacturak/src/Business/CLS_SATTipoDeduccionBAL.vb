' Serves the SATTipoDeduccion catalog book: checking keys against the stored catalog, describing
' the book's three fields and structure, and loading the bundled workbook into the data layer. The
' constructor creates the CLS_SATTipoDeduccionDAL used by every data access. ExisteEnCatalogo
' keeps the fetched catalog in CatalogoActual and reuses it while it has rows. GetBookStructure
' builds a version 1.0.6 template from GetTemplateFieldCollection. VerifyData reads
' ExcelTemplates.SATTipoDeduccion through a temporary file and does not use the cache.
Imports CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Consts
Imports LORVAVEX.MINETRA.CoreFoundation.eDocument
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Business
    Public Class CLS_SATTipoDeduccionBAL
        Public Const m_Version As String = "4.4.6.1"
        ''' <summary>
        ''' GetBookStructure writes this same text as separate literals for Name, HeaderTableName
        ''' and the template Description, so all of them must change together.
        ''' </summary>
        Public Const m_BookName As String = "SATTipoDeduccion" 'Nombre del Libro

        Dim m_DAL As CLS_SATTipoDeduccionDAL

        ''' <summary>
        ''' Catalog cache for this instance. It is fetched from m_DAL when it is Nothing or has zero
        ''' rows, so an empty catalog is requested again on every lookup.
        ''' </summary>
        Dim CatalogoActual As DataTable

        Sub New()
            m_DAL = New CLS_SATTipoDeduccionDAL
        End Sub

        ''' <summary>
        ''' Returns True when at least one current, non-deleted row has Clave equal to the key and a
        ''' Descripcion other than the literal text Clave. Matching follows the loaded table's
        ''' CaseSensitive setting.
        ''' </summary>
        Public Function ExisteEnCatalogo(ClaveTipoDeduccion As String) As Boolean
            'Obtenemos el catalogo de libros
            If CatalogoActual Is Nothing OrElse CatalogoActual.Rows.Count <= 0 Then
                CatalogoActual = m_DAL.GetCatalogo()
            End If

            ' Quotes in the key are doubled so it cannot end the filter literal early: the key 0'7
            ' gives Clave = '0''7' AND Descripcion <> 'Clave'.
            Dim FilasResultado() = CatalogoActual.Select(String.Format("Clave = '{0}' AND Descripcion <> '{1}'", Replace(ClaveTipoDeduccion, "'", "''"), "Clave"), String.Empty, DataViewRowState.CurrentRows)

            'Verificamos si encontro filas
            Return Not (FilasResultado Is Nothing) AndAlso (FilasResultado.Length > 0)
        End Function

#Region "FUNCIONES PARA LA ESTRUCTURA DEL LIBRO"

        ''' <summary>
        ''' Builds a new collection on each call in the order Clave, Descripcion,
        ''' AplicacionEmpleador. Derived classes may override it, which changes what
        ''' GetBookStructure uses. Errors are rethrown as a plain Exception holding only the
        ''' message.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim olstTemplateFields As New CLS_Template_Field_Collection
                Dim objTemplateField As New CLS_Template_Fields

                '###################################################################

                objTemplateField = New CLS_Template_Fields

                With objTemplateField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Clave"
                    .FieldName = "Clave"
                    .FieldType = FieldTypeConst.FieldTypeText
                    .Hide = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                    olstTemplateFields.Add(objTemplateField)
                End With

                '###################################################################

                objTemplateField = New CLS_Template_Fields

                With objTemplateField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Descripcion"
                    .FieldName = "Descripcion"
                    .FieldType = FieldTypeConst.FieldTypeText
                    .Hide = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    .Width = 112
                    olstTemplateFields.Add(objTemplateField)
                End With

                '###################################################################

                objTemplateField = New CLS_Template_Fields

                ' AplicacionEmpleador is the one numeric field, placed below Descripcion at
                ' Coord_Y 45 and TabIndex 15, so the three fields step down by 20 and tab by 5.
                With objTemplateField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "AplicacionEmpleador"
                    .FieldName = "AplicacionEmpleador"
                    .FieldType = FieldTypeConst.FieldTypeNumeric
                    .Hide = False
                    .Length = 10
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 112
                    olstTemplateFields.Add(objTemplateField)
                End With

                Return olstTemplateFields

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Wraps the book info and template into a CLS_BookStructure for the given assembly name.
        ''' Failures are rethrown with a GetBookStructure prefix and keep the original as the inner
        ''' exception.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim ObjStruct As CLS_BookStructure = Nothing

            Try
                Dim objBookInfo As New CLS_BookInfo

                With objBookInfo
                    .Description = "Catalogo de tipo deduccion"
                    .IsForModule = True
                    .Name = "SATTipoDeduccion"
                    .HeaderTableName = "SATTipoDeduccion"
                End With

                'Creamos la plantilla para el libro
                Dim objTemplate As New CLS_Template

                With objTemplate
                    .Description = "SATTipoDeduccion"
                    .Fields = GetTemplateFieldCollection()
                    ' This template version stands apart from m_Version.
                    .Version = "1.0.6"
                End With

                'Instanciamos el informe con los datos
                ObjStruct = New CLS_BookStructure(AssemblyName, objBookInfo, "Facturak", objTemplate)

            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
            End Try

            Return ObjStruct
        End Function
#End Region

        ''' <summary>
        ''' Writes the bundled workbook to a file in the current working directory named by
        ''' CatalogosArchivosConst.TipoDeduccion, reads it as an XLSX DataSet and deletes it. A
        ''' first table with rows goes to m_DAL.VerifyData and the function returns True. Otherwise
        ''' execution reaches End Function and returns False, the Boolean default.
        ''' </summary>
        Public Function VerifyData() As Boolean
            'Escribimos archivo temporal
            Dim TempFileName As String = IO.Path.Combine(System.Environment.CurrentDirectory, CatalogosArchivosConst.TipoDeduccion)
            CLS_FileAccess.WriteFile(TempFileName, ExcelTemplates.SATTipoDeduccion)

            'Creamos el dataset
            Dim _ds As DataSet = CLS_Excel.GetExcelDataXLSX(TempFileName)

            'Borramos el archivo temporal
            If IO.File.Exists(TempFileName) Then
                ' The DataSet holds its rows in memory, so the file can be removed before they are
                ' used.
                IO.File.Delete(TempFileName)
            End If

            'Obtenemos la tabla de datos
            If Not (_ds Is Nothing) AndAlso _ds.Tables.Count > 0 Then
                If Not (_ds.Tables(0) Is Nothing) AndAlso _ds.Tables(0).Rows.Count > 0 Then
                    Dim dt As DataTable = _ds.Tables(0)

                    m_DAL.VerifyData(dt)
                    Return True

                End If
            End If

        End Function
    End Class
End Namespace
