' Serves the version-2 postal-code catalog. ExisteEnCatalogo answers whether a key is in the
' catalog, using a table it caches from the data-access object created in the constructor.
' GetTemplateFieldCollection lists five editable text fields. GetBookStructure wraps those fields
' with book metadata for the eBook framework. GetData downloads an xlsx workbook into the current
' directory, loads it, deletes the file and returns the first table. VerifyData runs GetData and
' passes a copy of the result to the data-access object.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.CFDI.v40.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.CFDI.v40.BusinessLayer.CLS_XMLCFDI
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Transactions

Namespace Business
''' <summary>
''' Implementa la logica de negocio para la clase del 
''' catalogo de CFDICodigoPostal
''' </summary>
''' <remarks>
''' Nombre: CFDICodigoPostal
''' Descripción: Acceso a datos para el control de  Codigos Postales
''' usados en CFDI 3.2, ya desde la migracion de NEO los
'''  registros son auténticos del SAT
'''Tabla Coresponciente: CFDI_CodigoPostal
'''</remarks>
Public Class CLS_CFDICodigoPostal2BAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const CONST_CFDI_FOLDER As String = "CONST_CFDI_FOLDER"

#Region "Declaraciones"

    ''' <summary>Version de la Classe</summary>
    ''' <remarks></remarks>
    Public Const m_Version As String = "4.4.6.0"

    ''' <summary>
    ''' Matches the literal used for bookInfo.Name in GetBookStructure, but that method does not
    ''' read this constant, so a rename has to change both places.
    ''' </summary>
    Public Const m_BookName As String = "CFDICodigoPostal2"
    ''' <summary>
    ''' Objeto de Acceso a Datos
    ''' </summary>
    ''' <remarks></remarks>
    Private c_CFDICodigoPostal2DAL As CLS_CFDICodigoPostal2DAL
    ''' <summary>
    ''' Valor del catalogo.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Catalogo As DataTable
#End Region

#Region "Constructores"

    ''' <summary>
    ''' Constructor predeterminado de la clase
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Each instance owns its own data-access object, and ExisteEnCatalogo and VerifyData both
        ' go through it; the catalog cache below is per instance as well.
        c_CFDICodigoPostal2DAL = New CLS_CFDICodigoPostal2DAL
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Indica si el CFDICodigoPostal se encuentra en el catalogo
    ''' </summary>
    ''' <param name="ClaveCodigoPostal2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExisteEnCatalogo(ClaveCodigoPostal2 As String) As Boolean
        ' The catalog is loaded lazily and reloaded whenever the cached table is missing or has no
        ' rows. An empty catalog in storage therefore triggers a new query on every call, while a
        ' non-empty one is read once and kept for the life of the instance.
        If m_Catalogo Is Nothing OrElse m_Catalogo.Rows.Count <= 0 Then
            m_Catalogo = c_CFDICodigoPostal2DAL.GetCatalogo
        End If
        ' Nothing becomes an empty string, and single quotes are doubled because the key is
        ' embedded in a DataTable.Select filter literal; for example O'1 becomes O''1, giving the
        ' filter Clave = 'O''1'.
        Dim claveFiltro As String = If(ClaveCodigoPostal2, String.Empty).Replace("'", "''")
        ' An empty sort and CurrentRows return the matching rows that are not deleted; the
        ' comparison is against the whole Clave value, so 01000 and 1000 are different keys.
        Dim rowss() As DataRow = m_Catalogo.Select(String.Format("Clave = '{0}'", claveFiltro), String.Empty, DataViewRowState.CurrentRows)
        ' Any number of matching rows from one upward counts as present, so duplicate keys in the
        ' catalog still yield True.
        If rowss IsNot Nothing AndAlso rowss.Length > 0 Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Metodos generacion"
    ''' <summary>
    ''' Obtiene las filas de plantilla para mantenimientos de CFDICodigoPostalBAL
    ''' </summary>
    ''' <returns>Enumerado con los campos</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        ' Any failure while building the collection is rethrown as a plain Exception that carries
        ' only the message, so callers do not get the original exception type or inner exception.
        Try
            Dim fieldCollection As New CLS_Template_Field_Collection

            Dim fieldColumn As New CLS_Template_Fields
            Dim field As New CLS_Template_Fields

            ' Fields are stacked at X=5 with Y rising 5, 25, 45, 105, 125. Clave comes first with
            ' TabIndex 5 and length 50; the other four share TabIndex 10 and length 500.
            field.Coord_X = 5
            field.Coord_Y = 5
            field.Description = "Clave"
            field.FieldName = "Clave"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 50
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 5
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            ' Assigning a new instance before each field makes every entry in the collection a
            ' separate object rather than the same reference edited again.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 25
            field.Description = "c_Estado"
            field.FieldName = "c_Estado"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 10
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 45
            field.Description = "c_Municipio"
            field.FieldName = "c_Municipio"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 10
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 105
            field.Description = "c_Localidad"
            field.FieldName = "c_Localidad"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 10
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 125
            field.Description = "Descripcion"
            field.FieldName = "Descripcion"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 10
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            Return fieldCollection
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Crea la estructur de la tabla de BD CFDICodigoPostalBAL
    ''' </summary>
    ''' <returns>Estructura del libro</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        ' The structure is built from book metadata plus a template, and is tagged with the
        ' caller's assembly name and the Template kind. Errors are wrapped with a context message
        ' that keeps the original as the inner exception.
        Try
            Dim bookInfo As New CLS_BookInfo
            bookInfo.Description = "Códigos Postales CFDI 2.0"
            bookInfo.IsForModule = True
            bookInfo.Name = "CFDICodigoPostal2"
            bookInfo.HeaderTableName = "CFDICodigoPostal2"

            Dim template As New CLS_Template
            template.Description = "CFDICodigoPostal2"
            ' This calls the overridable field method, so a subclass that changes the fields also
            ' changes the structure built here.
            template.Fields = GetTemplateFieldCollection()
            template.Version = "3.4"
            Return New CLS_BookStructure(AssemblyName, bookInfo, ECLS_BookStructure_Kind.Template, template)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al generar la Estructura: [{0}]", ex.Message), ex)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' The data comes from GetData, so a failed download surfaces here as an exception instead of a
    ''' False result.
    ''' </summary>
    Public Function VerifyData() As Boolean
        Dim dsExcel As New DataSet
        ' The table is copied because the one returned by GetData still belongs to its own
        ' DataSet, and a DataTable cannot be added to a second DataSet.
        dsExcel.Tables.Add(GetData().Copy())

        ' Only a non-empty table reaches the data-access object. Otherwise the function ends
        ' without a Return statement and yields False, the Boolean default.
        If dsExcel IsNot Nothing AndAlso dsExcel.Tables.Count > 0 AndAlso dsExcel.Tables(0) IsNot Nothing AndAlso dsExcel.Tables(0).Rows.Count > 0 Then
            Dim dtImportar As DataTable = dsExcel.Tables(0)
            c_CFDICodigoPostal2DAL.VerifyData(dtImportar)
            Return True
        End If

    End Function

    Public Function GetData() As DataTable
        Dim FileName As String = "CFDICodigoPostal2.xlsx"
        ' The path is fixed at call time from the process's current directory, and DownloadFile
        ' overwrites any existing file with the same name.
        Dim strFilenameCodigoPostal2 As String = Path.Combine(Environment.CurrentDirectory, FileName)


        ' The folder constant and the file name are inserted into the query string as given.
        Dim strFileURL1 As String = String.Format("http://catalogs.example/smartweb/ftpdownload2.aspx?Path=/cfdi/{0}&filename={1}", CONST_CFDI_FOLDER, FileName)
        Dim WebClient As New System.Net.WebClient
        Try
            ' A download error is rewrapped with a message and the original exception as inner
            ' exception, so no read is attempted afterwards.
            WebClient.DownloadFile(New Uri(strFileURL1), strFilenameCodigoPostal2)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al descargar el catalogo: [{0}]", ex.Message), ex)
        End Try

        ' The workbook is read before the file is deleted. If the read throws, the delete never
        ' runs and the file stays on disk.
        Dim dsExcel As DataSet = CLS_Excel.GetExcelDataXLSX(strFilenameCodigoPostal2)
        If File.Exists(strFilenameCodigoPostal2) Then
            File.Delete(strFilenameCodigoPostal2)
        End If
        ' Only the first table of the DataSet returned by the Excel reader is used; any other
        ' sheets are dropped.
        Return dsExcel.Tables(0)
    End Function

End Class
End Namespace
