' Describes three catalog books (colonias, estados and fracciones arancelarias) and loads their
' rows. Each class follows the same shape. GetBookStructure builds the book header and template,
' taking its field list from GetTemplateFieldCollection. ExisteEnCatalogo answers key lookups
' against a catalog table that is fetched once from the class's DAL and kept per instance.
' VerifyData and GetData read the first sheet of a spreadsheet file into a DataTable. The file
' comes from a download, from a bundled resource, or from a download with the resource as
' fallback. VerifyData then hands that table to the DAL.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Business

#Region "CLASE A TRABAJAR"

#Region "Clase CLS_CCEColoniaBAL"

''' <summary>
''' Business side of the colony catalog book. One instance owns one DAL and one cached catalog
''' table, so lookups made through the same instance reuse the first load.
''' </summary>
Public Class CLS_CCEColoniaBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const NASAMINETRA As String = "NASAMINETRA"
    ''' <summary>
    ''' Every field built in GetTemplateFieldCollection is placed in this section, so all fields of
    ''' this book share one section.
    ''' </summary>
    Private Const SECCION_ENCABEZADO As String = "SECCION_ENCABEZADO"

#Region "CONSTANTES"
    ''' <summary>
    ''' Stamped on the template in GetBookStructure as its version.
    ''' </summary>
    Public Const m_Version = "4.4.5.9"
    ''' <summary>
    ''' Used as the book name, its header table name and the template description, so these three
    ''' always match.
    ''' </summary>
    Public Const m_BookName = "CCEColonia"
#End Region

    ''' <summary>
    ''' Created in the constructor and never replaced. Catalog reads, data verification and lookups
    ''' all go through this one instance.
    ''' </summary>
    Dim _dal As CLS_CCEColoniaDAL
    ''' <summary>
    ''' Lazily filled by ExisteEnCatalogo and never cleared here, so later changes to the catalog
    ''' are not seen by the same instance once it holds rows.
    ''' </summary>
    Dim _dtCatColoniasACCE As DataTable

    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    Public Sub New()
        _dal = New CLS_CCEColoniaDAL()
    End Sub

    ''' <summary>
    ''' FUNCION QUE DEVUELVE SI EL CODIGO SE ENCUENTRA EN EL CATALOGO DEL SAT ACTUAL
    ''' </summary>
    Function ExisteEnCatalogo(ClaveColonia As String) As Boolean
        ' The catalog is reloaded both when it was never loaded and when it came back with zero
        ' rows, so an empty catalog triggers a DAL call on every lookup.
        If _dtCatColoniasACCE Is Nothing OrElse _dtCatColoniasACCE.Rows.Count <= 0 Then

            'obtenemos el catalogo'
            _dtCatColoniasACCE = _dal.GetCatalogo

        End If

        ' Builds a filter on column Clave with single quotes doubled, so a Nothing key becomes the
        ' empty string. For example, O'B becomes Clave='O''B'. Only current rows are searched, so
        ' deleted rows in the cached table never match.
        Dim _drSel As DataRow() = _dtCatColoniasACCE.Select(String.Format("{1}='{0}'", If(ClaveColonia, String.Empty).Replace("'", "''"), "Clave"), "", DataViewRowState.CurrentRows)

        ' True when at least one row has the given key; duplicates in the catalog still give True.
        Return _drSel IsNot Nothing AndAlso _drSel.Length > 0
    End Function

#Region "ESTRUCTURA DEL BOOK"

    ''' <summary>
    ''' GENERADOR DE CAMPOS DEL BOOK
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            ' The fields are added in order Clave, Descripcion, cColonia; that order is the order
            ' of the returned collection.
            Dim _Fields As New CLS_Template_Field_Collection
            Dim _Field As New CLS_Template_Fields

            'primer campo'
            _Field = New CLS_Template_Fields
            _Field.Coord_X = 5
            _Field.Coord_Y = 5
            _Field.Description = "Clave"
            _Field.FieldName = "Clave"
            ' Only the key field is typed as a catalog; the other two are long text.
            _Field.FieldType = eFIELD_TYPE.Catalogo
            _Field.Hide = False
            ' The key allows 50 characters while the two text fields allow 500.
            _Field.Length = 50
            _Field.Letter = String.Empty
            _Field.Read_Only = False
            _Field.SectionType = SECCION_ENCABEZADO
            _Field.TabIndex = 5
            _Field.Width = 112
            _Field.ActualizaChecka = True
            _Fields.Add(_Field)

            'segundo campo'
            Dim _Field2 As New CLS_Template_Fields
            _Field2.Coord_X = 5
            _Field2.Coord_Y = 25
            _Field2.Description = "Descripcion"
            _Field2.FieldName = "Descripcion"
            _Field2.FieldType = eFIELD_TYPE.LargeText2
            _Field2.Hide = False
            _Field2.Length = 500
            _Field2.Letter = String.Empty
            _Field2.Read_Only = False
            _Field2.SectionType = SECCION_ENCABEZADO
            _Field2.TabIndex = 10
            _Field2.Width = 112
            _Field2.ActualizaChecka = True
            _Fields.Add(_Field2)

            'tercer campo'
            Dim _Field3 As New CLS_Template_Fields
            _Field3.Coord_X = 5
            _Field3.Coord_Y = 25
            _Field3.Description = "cColonia"
            _Field3.FieldName = "cColonia"
            _Field3.FieldType = eFIELD_TYPE.LargeText2
            _Field3.Hide = False
            _Field3.Length = 500
            _Field3.Letter = String.Empty
            _Field3.Read_Only = False
            _Field3.SectionType = SECCION_ENCABEZADO
            _Field3.TabIndex = 10
            _Field3.Width = 112
            _Field3.ActualizaChecka = True
            _Fields.Add(_Field3)

            ' The collection is returned freshly built on every call; nothing is cached.
            Return _Fields
        Catch ex As Exception
            ' Only the message text is carried into the new exception. GetBookStructure then wraps
            ' it again with its own prefix.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Funcion que construye el diseño de la tabla necesario
    ''' </summary>
    ''' <param name="AssemblyName">Nombre del ensamblado donde esta esta funcion</param>
    Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' Assembles the book description and its template from the constants of this class. The
        ' field list comes from GetTemplateFieldCollection, so an override of that method changes
        ' the structure built here.
        Dim _bookInfo As CLS_BookInfo
        Dim _BookTemplate As CLS_Template
        Dim _structure As CLS_BookStructure = Nothing

        Try
            _bookInfo = New CLS_BookInfo
            ' Book description is left empty; the template description carries the book name
            ' instead.
            _bookInfo.Description = ""
            _bookInfo.IsForModule = True
            _bookInfo.Name = m_BookName
            _bookInfo.HeaderTableName = m_BookName

            _BookTemplate = New CLS_Template
            _BookTemplate.Description = m_BookName
            _BookTemplate.Fields = GetTemplateFieldCollection()
            _BookTemplate.Version = m_Version

            ' The caller's assembly name, the book info, the NASAMINETRA constant and the template
            ' are passed in that order.
            _structure = New CLS_BookStructure(AssemblyName, _bookInfo, NASAMINETRA, _BookTemplate)
        Catch ex As Exception
            ' Any failure, including one from GetTemplateFieldCollection, surfaces with this
            ' prefix and the original exception as inner exception.
            Throw New Exception(String.Format("Error al obtener estructura. Descripcion: {0}", ex.Message), ex)
        End Try


        ' Only reached when construction succeeded, so callers get either a structure or an
        ' exception.
        Return _structure
    End Function

#End Region

#Region "FUNCIONES PARA ACTUALZAR"

    ''' <summary>
    ''' FUNCION QUE VERIFICA LOS DATOS DEL LIBRO
    ''' </summary>
    Public Function VerifyData() As Boolean
        'definimos la version del libro'
        Dim _fileName As String = "CatCCE_2.0.xlsx"
        ' The temporary file lives in the process working directory under a fixed name, so two
        ' calls running at once would share the same path.
        Dim _tempPathFile As String = IO.Path.Combine(Environment.CurrentDirectory, _fileName)

        'AUXILIAR
        Dim fileURL As String = String.Format("{0}/public/files/Facturak/CFDI/CatalogosCCE/{1}", "https://www.facturas.example", _fileName)
        ' The download is attempted with a plain WebClient; any failure is swallowed by the empty
        ' Catch, and the code goes on to read whatever is at the path.
        Dim _webClient As New System.Net.WebClient

        'intentamos descargarlo'
        Try
            'descargamos el archivo'
            _webClient.DownloadFile(New Uri(fileURL), _tempPathFile)

        Catch

        End Try

        'obtenemos los datos del excel'
        Dim _dsExcel = CLS_Excel.GetExcelDataXLSX(_tempPathFile)

        'borramos el archivo temporal'
        If IO.File.Exists(_tempPathFile) Then
            ' The temporary file is removed after reading, so each call downloads again.
            IO.File.Delete(_tempPathFile)
        End If

        ' Verification runs only when the spreadsheet yielded a first table with at least one row.
        If _dsExcel IsNot Nothing AndAlso _dsExcel.Tables.Count > 0 AndAlso _dsExcel.Tables(0) IsNot Nothing AndAlso _dsExcel.Tables(0).Rows.Count > 0 Then
            'obtenemos la data table'
            Dim dt As DataTable = _dsExcel.Tables(0)

            'verificamos'
            _dal.VerifyData(dt)
            ' When the guard fails, the function ends without Return, and Visual Basic then yields
            ' False; so False means no rows were read and the DAL was not called.
            Return True

        End If


    End Function

    ''' <summary>
    ''' FUNCION QUE OBTIENE LOS DATOS A CARGAR ACTUALMENTE
    ''' </summary>
    Public Function GetData() As DataTable
        'definimos la version del libro'
        Dim _fileName As String = "CatCCE_2.0.xlsx"
        ' Same file name and path as VerifyData, so calling both at once would race on one file.
        Dim _tempPathFile As String = IO.Path.Combine(Environment.CurrentDirectory, _fileName)

        'AUXILIAR
        Dim fileURL As String = String.Format("{0}/public/files/Facturak/CFDI/CatalogosCCE/{1}", "https://www.facturas.example", _fileName)
        ' Unlike the other two classes, there is no bundled resource to fall back on here; a
        ' failed download leaves only what was already at the path.
        Dim _webClient As New System.Net.WebClient

        'intentamos descargarlo'
        Try
            'descargamos el archivo'
            _webClient.DownloadFile(New Uri(fileURL), _tempPathFile)

        Catch

        End Try

        'obtenemos la informacion actual'
        Dim _dsExcel = CLS_Excel.GetExcelDataXLSX(_tempPathFile)
        'borramos el archivo temporal'
        If IO.File.Exists(_tempPathFile) Then
            ' Deleting before returning means the returned table is the only copy of the data.
            IO.File.Delete(_tempPathFile)
        End If

        'retornamos el primer elemento'
        Return _dsExcel.Tables(0)
    End Function

#End Region

    ''' <summary>
    ''' Looks up the book named by CLS_ComercioExteriorBAL.BookName, not this class's own book name,
    ''' and only when that book exists asks the DAL for the colony help. The result of the DAL call
    ''' is not kept.
    ''' </summary>
    Public Sub GetOrCreateCCEColoniaAyuda()
        Dim _mBook As New CLS_Book
        Dim _bookExiste As Boolean = _mBook.GetBook(CLS_ComercioExteriorBAL.BookName) IsNot Nothing
        If _bookExiste Then
            Dim _CLS_Template_Fields As New CLS_Template_Fields
            Dim _helpDAL As New CLS_CCEColoniaDAL
            _helpDAL.GetCCEColoniaHelp()
        End If
    End Sub

End Class

#End Region

#Region "Clase CLS_CCEEstadoBAL"

''' <summary>
''' Business side of the state catalog book; same pattern as the colony class, but its data comes
''' from a bundled resource, with a download tried first in GetData.
''' </summary>
Public Class CLS_CCEEstadoBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const NASAMINETRA As String = "NASAMINETRA"
    Private Const SECCION_ENCABEZADO As String = "SECCION_ENCABEZADO"

#Region "CONSTANTES"
    Public Const m_Version = "4.4.5.9"
    ''' <summary>
    ''' Book name for states, reused as header table name and template description.
    ''' </summary>
    Public Const m_BookName = "CCEEstado"
#End Region

    Dim _dal As CLS_CCEEstadoDAL
    ''' <summary>
    ''' Per-instance cache of the state catalog, filled on first lookup by ExisteEnCatalogo.
    ''' </summary>
    Dim _dtCatEstadosACCE As DataTable

    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    Public Sub New()
        _dal = New CLS_CCEEstadoDAL()
    End Sub

    ''' <summary>
    ''' FUNCION QUE DEVUELVE SI EL CODIGO SE ENCUENTRA EN EL CATALOGO DEL SAT ACTUAL
    ''' </summary>
    Function ExisteEnCatalogo(ClaveEstado As String) As Boolean
        ' Reloads when the cache is missing or empty, as in the colony class.
        If _dtCatEstadosACCE Is Nothing OrElse _dtCatEstadosACCE.Rows.Count <= 0 Then

            'obtenemos el catalogo'
            _dtCatEstadosACCE = _dal.GetCatalogo

        End If

        ' The key's quotes are doubled and Nothing becomes the empty string before filtering on
        ' Clave among current rows.
        Dim _drSel As DataRow() = _dtCatEstadosACCE.Select(String.Format("{1}='{0}'", If(ClaveEstado, String.Empty).Replace("'", "''"), "Clave"), "", DataViewRowState.CurrentRows)

        Return _drSel IsNot Nothing AndAlso _drSel.Length > 0
    End Function

#Region "ESTRUCTURA DEL BOOK"

    ''' <summary>
    ''' GENERADOR DE CAMPOS DEL BOOK
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            ' Fields are Clave, cPais and Descripcion, in that order.
            Dim _Fields As New CLS_Template_Field_Collection
            Dim _Field As New CLS_Template_Fields

            'primer campo'
            _Field = New CLS_Template_Fields
            _Field.Coord_X = 5
            _Field.Coord_Y = 5
            _Field.Description = "Clave"
            _Field.FieldName = "Clave"
            _Field.FieldType = eFIELD_TYPE.Catalogo
            _Field.Hide = False
            ' The key allows 50 characters; the two text fields allow 500.
            _Field.Length = 50
            _Field.Letter = String.Empty
            _Field.Read_Only = False
            _Field.SectionType = SECCION_ENCABEZADO
            _Field.TabIndex = 5
            _Field.Width = 112
            _Field.ActualizaChecka = True
            _Fields.Add(_Field)

            'segundo campo'
            Dim _Field2 As New CLS_Template_Fields
            _Field2.Coord_X = 5
            _Field2.Coord_Y = 25
            _Field2.Description = "cPais"
            _Field2.FieldName = "cPais"
            _Field2.FieldType = eFIELD_TYPE.LargeText2
            _Field2.Hide = False
            _Field2.Length = 500
            _Field2.Letter = String.Empty
            _Field2.Read_Only = False
            _Field2.SectionType = SECCION_ENCABEZADO
            _Field2.TabIndex = 10
            _Field2.Width = 112
            _Field2.ActualizaChecka = True
            _Fields.Add(_Field2)

            'tercer campo'
            Dim _Field3 As New CLS_Template_Fields
            _Field3.Coord_X = 5
            _Field3.Coord_Y = 25
            _Field3.Description = "Descripcion"
            _Field3.FieldName = "Descripcion"
            _Field3.FieldType = eFIELD_TYPE.LargeText2
            _Field3.Hide = False
            _Field3.Length = 500
            _Field3.Letter = String.Empty
            _Field3.Read_Only = False
            _Field3.SectionType = SECCION_ENCABEZADO
            _Field3.TabIndex = 10
            _Field3.Width = 112
            _Field3.ActualizaChecka = True
            _Fields.Add(_Field3)

            Return _Fields
        Catch ex As Exception
            ' Rethrows with the message only; GetBookStructure adds its prefix and keeps this
            ' exception as inner exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Funcion que construye el diseño de la tabla necesario
    ''' </summary>
    ''' <param name="AssemblyName">Nombre del ensamblado donde esta esta funcion</param>
    Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' Same assembly as in the colony class; the differences are the book name and the field
        ' list returned by GetTemplateFieldCollection.
        Dim _bookInfo As CLS_BookInfo
        Dim _BookTemplate As CLS_Template
        Dim _structure As CLS_BookStructure = Nothing

        Try
            _bookInfo = New CLS_BookInfo
            _bookInfo.Description = ""
            _bookInfo.IsForModule = True
            _bookInfo.Name = m_BookName
            _bookInfo.HeaderTableName = m_BookName

            _BookTemplate = New CLS_Template
            _BookTemplate.Description = m_BookName
            _BookTemplate.Fields = GetTemplateFieldCollection()
            _BookTemplate.Version = m_Version

            _structure = New CLS_BookStructure(AssemblyName, _bookInfo, NASAMINETRA, _BookTemplate)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener estructura. Descripcion: {0}", ex.Message), ex)
        End Try


        Return _structure
    End Function

#End Region

#Region "FUNCIONES PARA ACTUALZAR"

    ''' <summary>
    ''' FUNCION QUE VERIFICA LOS DATOS DEL LIBRO
    ''' </summary>
    Public Function VerifyData() As Boolean
        ' VerifyData here never downloads. It always writes the bundled CCEEstado resource to the
        ' temporary path and reads that.
        Dim _tempPathFile As String = IO.Path.Combine(Environment.CurrentDirectory, "tmp_CatCCE_Estado.xml")
        CLS_FileAccess.WriteFile(_tempPathFile, My.Resources.CCEEstado)

        'obtenemos la informacion actual'
        Dim _dsExcel = CLS_Excel.GetExcelDataXLSX(_tempPathFile)
        'borramos el xml temporal'
        If IO.File.Exists(_tempPathFile) Then
            ' The temporary copy of the resource is deleted right after reading.
            IO.File.Delete(_tempPathFile)
        End If

        ' Returns True only after handing a non-empty first table to the DAL; otherwise it falls
        ' off the end and yields False.
        If _dsExcel IsNot Nothing AndAlso _dsExcel.Tables.Count > 0 AndAlso _dsExcel.Tables(0) IsNot Nothing AndAlso _dsExcel.Tables(0).Rows.Count > 0 Then
            'obtenemos la data table'
            Dim dt As DataTable = _dsExcel.Tables(0)

            'verificamos'
            _dal.VerifyData(dt)
            Return True

        End If


    End Function

    ''' <summary>
    ''' FUNCION QUE OBTIENE LOS DATOS A CARGAR ACTUALMENTE
    ''' </summary>
    Public Function GetData() As DataTable
        'definimos la version del libro'
        Dim _fileName As String = "tmp_CatCCE_Estado.xml"
        ' Uses the same temporary name as VerifyData, so the two share one file path in the
        ' working directory.
        Dim _tempPathFile As String = IO.Path.Combine(Environment.CurrentDirectory, _fileName)

        'AUXILIAR
        Dim fileURL As String = String.Format("{0}/public/files/Facturak/CFDI/CatalogosCCE/{1}", "https://www.facturas.example", _fileName)
        Dim _webClient As New System.Net.WebClient
        ' Set only after DownloadFile returns without throwing; it picks between the downloaded
        ' file and the bundled resource.
        Dim _auxBoolean As Boolean = False

        'intentamos descargarlo'
        Try
            'descargamos el archivo'

            _webClient.DownloadFile(New Uri(fileURL), _tempPathFile)
            _auxBoolean = True
        Catch

        End Try

        If Not _auxBoolean Then
            ' A failed download is replaced by the bundled resource, so GetData has local data to
            ' read even when offline.
            CLS_FileAccess.WriteFile(_tempPathFile, My.Resources.CCEEstado)
        End If

        'obtenemos la informacion actual'
        Dim _dsExcel = CLS_Excel.GetExcelDataXLSX(_tempPathFile)
        'borramos el xml temporal'
        If IO.File.Exists(_tempPathFile) Then
            ' The file is removed whether it came from the download or from the resource.
            IO.File.Delete(_tempPathFile)
        End If

        'retornamos el primer elemento'
        Return _dsExcel.Tables(0)
    End Function

#End Region

    ''' <summary>
    ''' Checks for the comercio exterior book, then calls the DAL's state help method; nothing is
    ''' returned to the caller.
    ''' </summary>
    Public Sub GetOrCreateCCEEstadoAyuda()
        Dim _mBook As New CLS_Book
        Dim _bookExiste As Boolean = _mBook.GetBook(CLS_ComercioExteriorBAL.BookName) IsNot Nothing
        If _bookExiste Then
            Dim _CLS_Template_Fields As New CLS_Template_Fields
            Dim _helpDAL As New CLS_CCEEstadoDAL
            _helpDAL.GetCCEEstadoHelp()
        End If
    End Sub

End Class

#End Region

#Region "Clase CLS_CCEFraccionArancelariaBAL"

''' <summary>
''' Business side of the tariff fraction catalog book. It keeps the same lookup, structure and
''' loading pattern with a longer field list, and uses a bundled resource as in the state class.
''' </summary>
Public Class CLS_CCEFraccionArancelariaBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const NASAMINETRA As String = "NASAMINETRA"
    Private Const SECCION_ENCABEZADO As String = "SECCION_ENCABEZADO"

#Region "CONSTANTES"
    Public Const m_Version = "4.4.5.9"
    ''' <summary>
    ''' Book name for tariff fractions, reused as header table name and template description.
    ''' </summary>
    Public Const m_BookName = "CCEFraccionArancelaria"
#End Region

    Dim _dal As CLS_CCEFraccionArancelariaDAL
    ''' <summary>
    ''' Despite its name, this caches the tariff fraction catalog returned by this class's DAL, per
    ''' instance.
    ''' </summary>
    Dim _dtCatColoniasACCE As DataTable

    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    Public Sub New()
        _dal = New CLS_CCEFraccionArancelariaDAL()
    End Sub

    ''' <summary>
    ''' FUNCION QUE DEVUELVE SI EL CODIGO SE ENCUENTRA EN EL CATALOGO DEL SAT ACTUAL
    ''' </summary>
    Function ExisteEnCatalogo(ClaveFraccion As String) As Boolean
        ' Reloads when never loaded or when empty, so an empty catalog is fetched again on every
        ' lookup.
        If _dtCatColoniasACCE Is Nothing OrElse _dtCatColoniasACCE.Rows.Count <= 0 Then

            'obtenemos el catalogo'
            _dtCatColoniasACCE = _dal.GetCatalogo()

        End If

        ' Example: a key 01'02 becomes the filter Clave='01''02'; a Nothing key becomes Clave=''.
        Dim _drSel As DataRow() = _dtCatColoniasACCE.Select(String.Format("{1}='{0}'", If(ClaveFraccion, String.Empty).Replace("'", "''"), "Clave"), "", DataViewRowState.CurrentRows)

        Return _drSel IsNot Nothing AndAlso _drSel.Length > 0
    End Function

#Region "ESTRUCTURA DEL BOOK"

    ''' <summary>
    ''' GENERADOR DE CAMPOS DEL BOOK
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            ' Eight fields in order: Clave, Descripcion, DividendoDivisor, ESN, NOM, cNICO, cUMT,
            ' FIN.
            Dim _Fields As New CLS_Template_Field_Collection
            Dim _Field As New CLS_Template_Fields

            'primer campo'
            _Field = New CLS_Template_Fields
            _Field.Coord_X = 5
            _Field.Coord_Y = 5
            _Field.Description = "Clave"
            _Field.FieldName = "Clave"
            _Field.FieldType = eFIELD_TYPE.Catalogo
            _Field.Hide = False
            ' Here the key allows 500 characters, ten times the 50 used by the other two books.
            _Field.Length = 500
            _Field.Letter = String.Empty
            _Field.Read_Only = False
            _Field.SectionType = SECCION_ENCABEZADO
            _Field.TabIndex = 5
            _Field.Width = 112
            _Field.ActualizaChecka = True
            _Fields.Add(_Field)

            'segundo campo'
            Dim _Field2 As New CLS_Template_Fields
            _Field2.Coord_X = 5
            _Field2.Coord_Y = 25
            _Field2.Description = "Descripcion"
            _Field2.FieldName = "Descripcion"
            _Field2.FieldType = eFIELD_TYPE.LargeText2
            _Field2.Hide = False
            ' Description allows 5000 characters, the largest length set in this document.
            _Field2.Length = 5000
            _Field2.Letter = String.Empty
            _Field2.Read_Only = False
            _Field2.SectionType = SECCION_ENCABEZADO
            _Field2.TabIndex = 10
            _Field2.Width = 112
            _Field2.ActualizaChecka = True
            _Fields.Add(_Field2)

            'tercer campo'
            Dim _Field3 As New CLS_Template_Fields
            _Field3.Coord_X = 5
            _Field3.Coord_Y = 25
            ' This field and the five after it share one layout: long text, 500 characters,
            ' position 5,25 and tab index 10.
            _Field3.Description = "DividendoDivisor"
            _Field3.FieldName = "DividendoDivisor"
            _Field3.FieldType = eFIELD_TYPE.LargeText2
            _Field3.Hide = False
            _Field3.Length = 500
            _Field3.Letter = String.Empty
            _Field3.Read_Only = False
            _Field3.SectionType = SECCION_ENCABEZADO
            _Field3.TabIndex = 10
            _Field3.Width = 112
            _Field3.ActualizaChecka = True
            _Fields.Add(_Field3)

            'tercer campo'
            Dim _Field4 As New CLS_Template_Fields
            _Field4.Coord_X = 5
            _Field4.Coord_Y = 25
            _Field4.Description = "ESN"
            _Field4.FieldName = "ESN"
            _Field4.FieldType = eFIELD_TYPE.LargeText2
            _Field4.Hide = False
            _Field4.Length = 500
            _Field4.Letter = String.Empty
            _Field4.Read_Only = False
            _Field4.SectionType = SECCION_ENCABEZADO
            _Field4.TabIndex = 10
            _Field4.Width = 112
            _Field4.ActualizaChecka = True
            _Fields.Add(_Field4)

            'tercer campo'
            Dim _Field5 As New CLS_Template_Fields
            _Field5.Coord_X = 5
            _Field5.Coord_Y = 25
            _Field5.Description = "NOM"
            _Field5.FieldName = "NOM"
            _Field5.FieldType = eFIELD_TYPE.LargeText2
            _Field5.Hide = False
            _Field5.Length = 500
            _Field5.Letter = String.Empty
            _Field5.Read_Only = False
            _Field5.SectionType = SECCION_ENCABEZADO
            _Field5.TabIndex = 10
            _Field5.Width = 112
            _Field5.ActualizaChecka = True
            _Fields.Add(_Field5)

            'tercer campo'
            Dim _Field6 As New CLS_Template_Fields
            _Field6.Coord_X = 5
            _Field6.Coord_Y = 25
            _Field6.Description = "cNICO"
            _Field6.FieldName = "cNICO"
            _Field6.FieldType = eFIELD_TYPE.LargeText2
            _Field6.Hide = False
            _Field6.Length = 500
            _Field6.Letter = String.Empty
            _Field6.Read_Only = False
            _Field6.SectionType = SECCION_ENCABEZADO
            _Field6.TabIndex = 10
            _Field6.Width = 112
            _Field6.ActualizaChecka = True
            _Fields.Add(_Field6)

            'tercer campo'
            Dim _Field7 As New CLS_Template_Fields
            _Field7.Coord_X = 5
            _Field7.Coord_Y = 25
            _Field7.Description = "cUMT"
            _Field7.FieldName = "cUMT"
            _Field7.FieldType = eFIELD_TYPE.LargeText2
            _Field7.Hide = False
            _Field7.Length = 500
            _Field7.Letter = String.Empty
            _Field7.Read_Only = False
            _Field7.SectionType = SECCION_ENCABEZADO
            _Field7.TabIndex = 10
            _Field7.Width = 112
            _Field7.ActualizaChecka = True
            _Fields.Add(_Field7)

            'tercer campo'
            Dim _Field8 As New CLS_Template_Fields
            _Field8.Coord_X = 5
            _Field8.Coord_Y = 25
            _Field8.Description = "FIN"
            _Field8.FieldName = "FIN"
            _Field8.FieldType = eFIELD_TYPE.LargeText2
            _Field8.Hide = False
            _Field8.Length = 500
            _Field8.Letter = String.Empty
            _Field8.Read_Only = False
            _Field8.SectionType = SECCION_ENCABEZADO
            _Field8.TabIndex = 10
            _Field8.Width = 112
            _Field8.ActualizaChecka = True
            _Fields.Add(_Field8)

            ' The collection is rebuilt on every call; callers may change it without affecting
            ' later calls.
            Return _Fields
        Catch ex As Exception
            ' Only the message survives into the new exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Funcion que construye el diseño de la tabla necesario
    ''' </summary>
    ''' <param name="AssemblyName">Nombre del ensamblado donde esta esta funcion</param>
    Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' Builds the structure as the other classes do; the eight-field template from
        ' GetTemplateFieldCollection is what differs.
        Dim _bookInfo As CLS_BookInfo
        Dim _BookTemplate As CLS_Template
        Dim _structure As CLS_BookStructure = Nothing

        Try
            _bookInfo = New CLS_BookInfo
            _bookInfo.Description = ""
            _bookInfo.IsForModule = True
            _bookInfo.Name = m_BookName
            _bookInfo.HeaderTableName = m_BookName

            _BookTemplate = New CLS_Template
            _BookTemplate.Description = m_BookName
            _BookTemplate.Fields = GetTemplateFieldCollection()
            _BookTemplate.Version = m_Version

            _structure = New CLS_BookStructure(AssemblyName, _bookInfo, NASAMINETRA, _BookTemplate)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener estructura. Descripcion: {0}", ex.Message), ex)
        End Try


        Return _structure
    End Function

#End Region

#Region "FUNCIONES PARA ACTUALZAR"

    ''' <summary>
    ''' FUNCION QUE VERIFICA LOS DATOS DEL LIBRO
    ''' </summary>
    Public Function VerifyData() As Boolean

        ' As in the state class, verification reads only the bundled CCEFraccionArancelaria
        ' resource, written to a fixed temporary path.
        Dim _tempPathFile As String = IO.Path.Combine(Environment.CurrentDirectory, "tmp_CatCCE_FraccionArancelaria.xml")
        CLS_FileAccess.WriteFile(_tempPathFile, My.Resources.CCEFraccionArancelaria)

        'obtenemos la informacion actual'
        Dim _dsExcel = CLS_Excel.GetExcelDataXLSX(_tempPathFile)
        'borramos el xml temporal'
        If IO.File.Exists(_tempPathFile) Then
            IO.File.Delete(_tempPathFile)
        End If

        ' Returns True once the DAL has been given a non-empty first table; otherwise it ends
        ' without Return and yields False.
        If _dsExcel IsNot Nothing AndAlso _dsExcel.Tables.Count > 0 AndAlso _dsExcel.Tables(0) IsNot Nothing AndAlso _dsExcel.Tables(0).Rows.Count > 0 Then
            'obtenemos la data table'
            Dim dt As DataTable = _dsExcel.Tables(0)

            'verificamos'
            _dal.VerifyData(dt)
            Return True

        End If


    End Function

    ''' <summary>
    ''' FUNCION QUE OBTIENE LOS DATOS A CARGAR ACTUALMENTE
    ''' </summary>
    Public Function GetData() As DataTable
        'definimos la version del libro'
        Dim _fileName As String = "tmp_CatCCE_FraccionArancelaria.xml"
        Dim _tempPathFile As String = IO.Path.Combine(Environment.CurrentDirectory, _fileName)

        'AUXILIAR
        Dim fileURL = (String.Format("{0}/public/files/Facturak/CFDI/CatalogosCCE/{1}", "https://www.facturas.example", _fileName))
        Dim _webClient As New System.Net.WebClient
        ' Stays False unless DownloadFile completes without throwing, which is what decides
        ' whether the resource is written.
        Dim _auxBoolean As Boolean = False

        'intentamos descargarlo'
        Try
            'descargamos el archivo'

            _webClient.DownloadFile(New Uri(fileURL), _tempPathFile)
            _auxBoolean = True
        Catch

        End Try

        If Not _auxBoolean Then
            ' Fallback to the bundled resource keeps GetData working when the download fails.
            CLS_FileAccess.WriteFile(_tempPathFile, My.Resources.CCEFraccionArancelaria)
        End If
        'obtenemos la informacion actual'
        Dim _dsExcel = CLS_Excel.GetExcelDataXLSX(_tempPathFile)
        'borramos el xml temporal'
        If IO.File.Exists(_tempPathFile) Then
            ' The temporary file is deleted before returning, so the returned table is the only
            ' copy.
            IO.File.Delete(_tempPathFile)
        End If

        'retornamos el primer elemento'
        Return _dsExcel.Tables(0)
    End Function

#End Region

    ''' <summary>
    ''' Runs the DAL's tariff fraction help only when the comercio exterior book exists; otherwise
    ''' it does nothing.
    ''' </summary>
    Public Sub GetOrCreateCCEFraccionArancelariaAyuda()
        Dim _mBook As New CLS_Book
        Dim _bookExiste As Boolean = _mBook.GetBook(CLS_ComercioExteriorBAL.BookName) IsNot Nothing
        If _bookExiste Then
            Dim _CLS_Template_Fields As New CLS_Template_Fields
            Dim _helpDAL As New CLS_CCEFraccionArancelariaDAL
            _helpDAL.GetCCEFraccionArancelariaHelp()
        End If
    End Sub

End Class

#End Region

#End Region

End Namespace
