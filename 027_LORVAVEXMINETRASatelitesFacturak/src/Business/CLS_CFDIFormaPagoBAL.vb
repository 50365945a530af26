' Serves the SAT payment-method catalog. ExisteEnCatalogo checks keys against a per-instance table
' cached from the data-access object. GetTemplateFieldCollection and GetBookStructure describe
' five fields for the eBook framework. VerifyData always imports the workbook embedded in the
' project resources. GetData tries a download first and falls back to that embedded copy.
' GetOrCreateFormaPagoAyuda goes through every series' book and links the payment-method field of
' its template to the help id stored in the data layer.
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
''' catalogoFormaPago 
''' </summary>
''' <remarks>
''' Nombre: CFDIFormaPago
''' Descripción: Cátalogo de Claves de Formas de pago SAT, contiene
''' un codigo y su descripción
''' Presenta acciones de búsqueda de formas de pago, obtención y modificación 
'''de los datos de los registros.
'''Tabla Coresponciente: CFDI_FormaPago
'''</remarks>
Public Class CLS_CFDIFormaPagoBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const CONST_CFDI_FOLDER As String = "CONST_CFDI_FOLDER"

#Region "Declaraciones"

    ''' <summary>Version de la Classe</summary>
    ''' <remarks></remarks>
    Public Const m_Version As String = "4.4.5.9"

    ''' <summary>
    ''' The same text is repeated as a literal for bookInfo.Name and HeaderTableName in
    ''' GetBookStructure, which do not read this constant.
    ''' </summary>
    Public Const m_BookName As String = "CFDIFormaPago"
    ''' <summary>
    ''' Objeto de Acceso a Datos
    ''' </summary>
    ''' <remarks></remarks>
    Private c_CFDIFormaPagoDAL As CLS_CFDIFormaPagoDAL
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
        ' Each instance gets its own data-access object, which the catalog cache and VerifyData
        ' depend on.
        c_CFDIFormaPagoDAL = New CLS_CFDIFormaPagoDAL
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Indica si el CFDIFormaPago se encuentra en el catalogo
    ''' </summary>
    ''' <param name="ClaveFormaPago">Clave del forma de pago SAT</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExisteEnCatalogo(ClaveFormaPago As String) As Boolean
        ' Loads the catalog on first use and again whenever the cached table is empty; a populated
        ' cache is kept unchanged for the life of the instance.
        If m_Catalogo Is Nothing OrElse m_Catalogo.Rows.Count <= 0 Then
            m_Catalogo = c_CFDIFormaPagoDAL.GetCatalogo
        End If
        ' A null key becomes empty, and doubling quotes keeps the key inside the filter literal;
        ' for example A'B is searched as Clave = 'A''B'.
        Dim claveFiltro As String = If(ClaveFormaPago, String.Empty).Replace("'", "''")
        ' Exact match on the whole Clave value among current rows, with deleted rows excluded.
        Dim rowss() As DataRow = m_Catalogo.Select(String.Format("Clave = '{0}'", claveFiltro), String.Empty, DataViewRowState.CurrentRows)
        ' Present when one or more rows match, so duplicate keys still return True.
        If rowss IsNot Nothing AndAlso rowss.Length > 0 Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Metodos generacion"
    ''' <summary>
    ''' Obtiene las filas de plantilla para mantenimientos de CFDIFormaPague
    ''' </summary>
    ''' <returns>Enumerado con los campos</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        ' Any error is rethrown as a plain Exception with only the original message.
        Try
            Dim fieldCollection As New CLS_Template_Field_Collection

            Dim fieldColumn As New CLS_Template_Fields
            Dim field As New CLS_Template_Fields

            ' Clave alone uses the abbreviated string type and length 50. The others are plain
            ' strings of length 100 or 500, all with TabIndex 5, placed at Y = 5, 25, 45, 125,
            ' 185.
            field.Coord_X = 5
            field.Coord_Y = 5
            field.Description = "Clave"
            field.FieldName = "Clave"
            field.FieldType = CLS_Template_Fields.TYPE_AbreviatedString
            field.Hide = False
            field.Length = 50
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 5
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            ' Reassigning to a new instance before each field keeps every collection entry a
            ' separate object.
            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 25
            field.Description = "Descripcion"
            field.FieldName = "Descripcion"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 100
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 5
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 45
            field.Description = "ActualizadoEnSAT"
            field.FieldName = "ActualizadoEnSAT"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 5
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 125
            field.Description = "ClaveFiscal"
            field.FieldName = "ClaveFiscal"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 5
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            field = New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 185
            field.Description = "ClaveFidu"
            field.FieldName = "ClaveFidu"
            field.FieldType = CLS_Template_Fields.TYPE_String
            field.Hide = False
            field.Length = 500
            field.Letter = String.Empty
            field.Read_Only = False
            field.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
            field.TabIndex = 5
            field.Width = 112
            field.ActualizaChecka = True
            fieldCollection.Add(field)

            Return fieldCollection
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Crea la estructur de la tabla de BD CFDIFormaPagoBAL
    ''' </summary>
    ''' <returns>Estructura del libro</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        ' Builds a Template-kind structure for the given assembly from book metadata and the field
        ' collection. Failures are wrapped with the original as inner exception.
        Try
            Dim bookInfo As New CLS_BookInfo
            bookInfo.Description = "Formas de pago Comprimidas"
            bookInfo.IsForModule = True
            bookInfo.Name = "CFDIFormaPago"
            bookInfo.HeaderTableName = "CFDIFormaPago"

            Dim template As New CLS_Template
            ' The template description follows HeaderTableName, so the two cannot drift apart.
            template.Description = bookInfo.HeaderTableName
            template.Fields = GetTemplateFieldCollection()
            template.Version = "3.4"
            Return New CLS_BookStructure(AssemblyName, bookInfo, ECLS_BookStructure_Kind.Template, template)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al generar la Estructura: [{0}]", ex.Message), ex)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' No download is attempted: the workbook always comes from the embedded resource, so it only
    ''' changes when that resource is rebuilt.
    ''' </summary>
    Public Function VerifyData() As Boolean

        Dim objDataSet As DataSet = Nothing
        Dim strFilename As String

        'Formas de Pago
        strFilename = Path.Combine(Environment.CurrentDirectory, "CFDIFormaPago.xlsx")
        ' The resource is written to disk first because the Excel reader takes a file path rather
        ' than bytes.
        CLS_FileAccess.WriteFile(strFilename, My.Resources.CFDIFormaPago)
        objDataSet = CLS_Excel.GetExcelDataXLSX(strFilename)

        ' The temporary file is removed only after the workbook has been read into memory; an
        ' exception from the reader leaves it on disk.
        If File.Exists(strFilename) Then
            File.Delete(strFilename)
        End If

        Dim dtImportar As DataTable
        ' Only a non-empty first table reaches the DAL. Otherwise the function ends without a
        ' Return and yields the Boolean default False.
        If objDataSet IsNot Nothing AndAlso objDataSet.Tables.Count > 0 AndAlso objDataSet.Tables(0) IsNot Nothing AndAlso objDataSet.Tables(0).Rows.Count > 0 Then
            dtImportar = objDataSet.Tables(0)
            c_CFDIFormaPagoDAL.VerifyData(dtImportar)
            Return True
        End If

    End Function

    Public Function GetData() As DataTable
        Dim FileName As String = "CFDIFormaPago.xlsx"
        Dim strFilenameCFDIFormaPago As String = Path.Combine(Environment.CurrentDirectory, FileName)


        Dim strFileURL1 As String = String.Format("http://catalogs.example/smartweb/ftpdownload2.aspx?Path=/cfdi/{0}&filename={1}", CONST_CFDI_FOLDER, FileName)
        Dim WebClient As New System.Net.WebClient
        ' Set to True only after DownloadFile completes without throwing, so it tells the code
        ' below whether the embedded fallback is needed.
        Dim dowonload As Boolean = False
        Try
            ' Any download error is caught and ignored; the client is disposed in Finally on both
            ' paths.
            WebClient.DownloadFile(New Uri(strFileURL1), strFilenameCFDIFormaPago)
            dowonload = True
        Catch ex As Exception

        Finally
            WebClient.Dispose()
        End Try
        ' After a failed download the embedded workbook is written to the same path, so callers
        ' always get data when the resource is readable.
        If dowonload = False Then
            CLS_FileAccess.WriteFile(strFilenameCFDIFormaPago, My.Resources.CFDIFormaPago)
        End If

        ' Reading comes before the delete; the first table of the workbook is the result.
        Dim dsExcel As DataSet = CLS_Excel.GetExcelDataXLSX(strFilenameCFDIFormaPago)
        If File.Exists(strFilenameCFDIFormaPago) Then
            File.Delete(strFilenameCFDIFormaPago)
        End If
        Return dsExcel.Tables(0)
    End Function

    ''' <summary>
    ''' Método para obtener el Id del registro a colocar el valor del Help
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetOrCreateFormaPagoAyuda()

        ' One book accessor serves lookups for every series in the loop.
        Dim oBook As New CLS_Book

        Dim serieBAL As New CLS_SerieBAL
        For Each serieInfo As CLS_SerieInfo In serieBAL.GetSeries()

            ' Series whose book cannot be found are skipped, so no template is touched for them.
            Dim bookInfo As CLS_BookInfo = oBook.GetBook(serieInfo.BookId)
            If bookInfo Is Nothing Then Continue For

            Dim ofieldFacturaColumn As New CLS_Template_Fields

            Dim formaPagoHelpId As Integer = 0

            Dim formaPagoDal As New CLS_CFDIFormaPagoDAL
            ' The help id is fetched again for every series. A value of zero or less leaves every
            ' field unchanged.
            formaPagoHelpId = formaPagoDal.GetFormaPagoHelp

            Try
                If formaPagoHelpId > 0 Then

                    ofieldFacturaColumn.FieldName = "FormaPago"
                    ofieldFacturaColumn.SectionType = CLS_Template_Fields.SECTION_Edit_or_Filter
                    ofieldFacturaColumn.TemplateId = bookInfo.TemplateId

                    ' The search key is field name FormaPago in the edit/filter section of the
                    ' template of this series' book.
                    Dim oFacturaColumns As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(ofieldFacturaColumn)

                    If oFacturaColumns IsNot Nothing AndAlso oFacturaColumns.Count > 0 Then
                        ' Only the first match is updated, and it is marked mandatory, its default
                        ' is cleared, the help id is attached and it is saved right away.
                        ofieldFacturaColumn = oFacturaColumns(0)
                        ofieldFacturaColumn.isMandatory = True
                        ofieldFacturaColumn.DefaultValue = String.Empty
                        ofieldFacturaColumn.HelpId = formaPagoHelpId
                        ofieldFacturaColumn.Save()
                    End If

                End If

            Catch ex As Exception
                ' Throw ex rethrows the same exception but restarts its stack trace here. The
                ' first failure ends the loop, while templates already saved for earlier series
                ' keep their changes.
                Throw ex
            End Try
        Next

    End Sub

End Class
End Namespace
