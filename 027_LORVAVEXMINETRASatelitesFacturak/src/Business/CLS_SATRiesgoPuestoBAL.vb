' Serves the SATRiesgoPuesto catalog book in three ways: key lookups against the stored catalog,
' the book's field and structure description, and loading the bundled workbook into the data
' layer. The constructor creates the CLS_SATRiesgoPuestoDAL that every data access uses.
' ExisteEnCatalogo fills CatalogoActual on demand and reuses it while it has rows.
' GetBookStructure wraps the two fields from GetTemplateFieldCollection into a CLS_BookStructure.
' VerifyData works without the cache and reads the workbook through a temporary file.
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
    Public Class CLS_SATRiesgoPuestoBAL
        Public Const m_Version As String = "4.4.5.8"
        ''' <summary>
        ''' Matches the Name, HeaderTableName and template Description literals in GetBookStructure,
        ''' which are written out rather than taken from this constant.
        ''' </summary>
        Public Const m_BookName As String = "SATRiesgoPuesto" 'Nombre del Libro

        Dim m_DAL As CLS_SATRiesgoPuestoDAL

        ''' <summary>
        ''' Lazily loaded catalog table, refetched from m_DAL whenever it is Nothing or has no rows.
        ''' </summary>
        Dim CatalogoActual As DataTable

        Sub New()
            m_DAL = New CLS_SATRiesgoPuestoDAL
        End Sub

        ''' <summary>
        ''' True only if a current, non-deleted row has Clave equal to the key and a Descripcion
        ''' that is not the literal text Clave.
        ''' </summary>
        Public Function ExisteEnCatalogo(ClaveRiesgoPuesto As String) As Boolean
            'Obtenemos el catalogo de libros
            If CatalogoActual Is Nothing OrElse CatalogoActual.Rows.Count <= 0 Then
                CatalogoActual = m_DAL.GetCatalogo()
            End If

            ' Doubling single quotes keeps the key inside the filter literal: the key 1'2 becomes
            ' Clave = '1''2' AND Descripcion <> 'Clave'.
            Dim FilasResultado() = CatalogoActual.Select(String.Format("Clave = '{0}' AND Descripcion <> '{1}'", Replace(ClaveRiesgoPuesto, "'", "''"), "Clave"), String.Empty, DataViewRowState.CurrentRows)

            'Verificamos si encontro filas
            Return Not (FilasResultado Is Nothing) AndAlso (FilasResultado.Length > 0)
        End Function

#Region "FUNCIONES PARA LA ESTRUCTURA DEL LIBRO"

        ''' <summary>
        ''' Returns a new two-field collection, Clave then Descripcion, on each call. Any error is
        ''' rethrown as a plain Exception with only its message.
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
                    ' Descripcion allows 600 characters here, against 50 for Clave.
                    .Length = 600
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    .Width = 112
                    olstTemplateFields.Add(objTemplateField)
                End With

                Return olstTemplateFields

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Builds the book info and a version 1.0.0 template, then constructs the
        ''' CLS_BookStructure. An error is rethrown prefixed with GetBookStructure and keeps the
        ''' original as the inner exception.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim ObjStruct As CLS_BookStructure = Nothing

            Try
                Dim objBookInfo As New CLS_BookInfo

                With objBookInfo
                    .Description = "Catalogo de riesgo puesto"
                    .IsForModule = True
                    .Name = "SATRiesgoPuesto"
                    .HeaderTableName = "SATRiesgoPuesto"
                End With

                'Creamos la plantilla para el libro
                Dim objTemplate As New CLS_Template

                With objTemplate
                    .Description = "SATRiesgoPuesto"
                    .Fields = GetTemplateFieldCollection()
                    .Version = "1.0.0"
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
        ''' Writes ExcelTemplates.SATRiesgoPuesto to a file in the current working directory named
        ''' by CatalogosArchivosConst.RiesgoPuesto, then reads it as an XLSX DataSet and deletes it.
        ''' Only a first table with at least one row reaches m_DAL.VerifyData and returns True. Any
        ''' other result returns False without touching the data layer.
        ''' </summary>
        Public Function VerifyData() As Boolean
            'Escribimos archivo temporal
            Dim TempFileName As String = IO.Path.Combine(System.Environment.CurrentDirectory, CatalogosArchivosConst.RiesgoPuesto)
            CLS_FileAccess.WriteFile(TempFileName, ExcelTemplates.SATRiesgoPuesto)

            'Creamos el dataset
            Dim _ds As DataSet = CLS_Excel.GetExcelDataXLSX(TempFileName)

            'Borramos el archivo temporal
            If IO.File.Exists(TempFileName) Then
                ' The DataSet is already in memory, so the file can go before its rows are used.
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

            Return False
        End Function
    End Class
End Namespace
