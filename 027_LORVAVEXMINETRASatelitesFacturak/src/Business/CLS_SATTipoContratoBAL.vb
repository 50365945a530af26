' Handles the SATTipoContrato catalog book: key lookups against the stored catalog, the book's
' field and structure description, and loading the bundled workbook into the data layer. Every
' data access goes through the CLS_SATTipoContratoDAL built in the constructor. ExisteEnCatalogo
' fetches the catalog into CatalogoActual on first use and reuses it while it has rows.
' GetBookStructure takes its two fields from GetTemplateFieldCollection. VerifyData reads
' ExcelTemplates.SATTipoContrato through a temporary file and does not touch the cache.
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
    Public Class CLS_SATTipoContratoBAL
        Public Const m_Version As String = "4.4.5.8"
        ''' <summary>
        ''' GetBookStructure repeats this text as literals for Name, HeaderTableName and the
        ''' template Description instead of reading the constant.
        ''' </summary>
        Public Const m_BookName As String = "SATTipoContrato" 'Nombre del Libro

        Dim m_DAL As CLS_SATTipoContratoDAL

        ''' <summary>
        ''' Catalog table shared by lookups on this instance; reloaded whenever it is Nothing or
        ''' empty.
        ''' </summary>
        Dim CatalogoActual As DataTable

        Sub New()
            m_DAL = New CLS_SATTipoContratoDAL
        End Sub

        ''' <summary>
        ''' True when some current row has Clave equal to the key and a Descripcion other than the
        ''' literal text Clave. Rows marked deleted are not searched.
        ''' </summary>
        Public Function ExisteEnCatalogo(ClaveTipoContrato As String) As Boolean
            'Obtenemos el catalogo de libros
            If CatalogoActual Is Nothing OrElse CatalogoActual.Rows.Count <= 0 Then
                CatalogoActual = m_DAL.GetCatalogo()
            End If

            ' The key's quotes are doubled before formatting: O'1 becomes Clave = 'O''1' AND
            ' Descripcion <> 'Clave'.
            Dim FilasResultado() = CatalogoActual.Select(String.Format("Clave = '{0}' AND Descripcion <> '{1}'", Replace(ClaveTipoContrato, "'", "''"), "Clave"), String.Empty, DataViewRowState.CurrentRows)

            'Verificamos si encontro filas
            Return Not (FilasResultado Is Nothing) AndAlso (FilasResultado.Length > 0)
        End Function

#Region "FUNCIONES PARA LA ESTRUCTURA DEL LIBRO"

        ''' <summary>
        ''' Creates a fresh collection holding Clave (length 50) and Descripcion (length 100) on
        ''' every call. Errors come back as a plain Exception carrying only the message.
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
                    .Length = 100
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
        ''' Packs the book info and a version 1.0.0 template into a CLS_BookStructure. Failures are
        ''' rethrown with a GetBookStructure prefix and the original as the inner exception.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim ObjStruct As CLS_BookStructure = Nothing

            Try
                Dim objBookInfo As New CLS_BookInfo

                With objBookInfo
                    .Description = "Catalogo de tipo contrato"
                    .IsForModule = True
                    .Name = "SATTipoContrato"
                    .HeaderTableName = "SATTipoContrato"
                End With

                'Creamos la plantilla para el libro
                Dim objTemplate As New CLS_Template

                With objTemplate
                    .Description = "SATTipoContrato"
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
        ''' Writes the bundled workbook to disk, reads it as an XLSX DataSet, deletes the file and,
        ''' when the first table has rows, passes it to m_DAL.VerifyData and returns True. When no
        ''' table or no rows are found, control reaches the end of the function, which returns
        ''' False, the Boolean default.
        ''' </summary>
        Public Function VerifyData() As Boolean
            'Escribimos archivo temporal
            Dim TempFileName As String = IO.Path.Combine(System.Environment.CurrentDirectory, CatalogosArchivosConst.ContratoNomina)
            ' The file name comes from CatalogosArchivosConst.ContratoNomina while the contents
            ' come from ExcelTemplates.SATTipoContrato. The file is placed in the current working
            ' directory.
            CLS_FileAccess.WriteFile(TempFileName, ExcelTemplates.SATTipoContrato)

            'Creamos el dataset
            Dim _ds As DataSet = CLS_Excel.GetExcelDataXLSX(TempFileName)

            'Borramos el archivo temporal
            If IO.File.Exists(TempFileName) Then
                ' The rows already sit in the DataSet, so removing the file first is safe for what
                ' follows.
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
