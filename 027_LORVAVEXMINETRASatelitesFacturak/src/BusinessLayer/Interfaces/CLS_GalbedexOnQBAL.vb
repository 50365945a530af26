' Turns hotel charge exports, in CSV/Excel or XML form, into Facturak pre-invoices, and describes
' the eBook template that goes with them. Each import entry point reads the source into
' DataTables, loads the eBook header table into dtHeaders as a concept catalogue, and fills a
' CLS_OperacionInfo from the first row or from the Encabezado table. It then hands each charge to
' a concept helper, which classifies it against the catalogue and either adds it to a header total
' or appends a taxed detail line. The series, branch and operation BALs save the result, and the
' source is moved into a processed or dated folder. dtHeaders must be loaded before any concept
' helper runs, and every entry point loads it first.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.eBOOKS.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.CoreAdministracion.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms

Namespace BusinessLayer.Interfaces
''' <summary>
''' Instances carry state between calls: the eBook header table used as a concept catalogue, a
''' lazily loaded interface configuration and a connection string. The concept helpers filter
''' dtHeaders directly, so an entry method must load it before they run; on Nothing the Select call
''' throws. The two shared methods need no instance and only describe the eBook layout.
''' </summary>
Public Class CLS_GalbedexOnQBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const CFDIConsumoFinal As String = "CFDIConsumoFinal"
    Private Const PAGO_EN_UNA_SOLA_EXIBICION As String = "PAGO_EN_UNA_SOLA_EXIBICION"

    ''' <summary>
    ''' Set only by LoadGeneralConfiguracion, which replaces it with a new DAO on every call; the
    ''' other members create their own DAO locally and leave this field alone.
    ''' </summary>
    Private GalbedexOnQDAO As DataLayer.Interfaces.CLS_GalbedexOnQDAO
    ''' <summary>
    ''' Header table of the eBook named by MOD_BookNames.GetEaasyBooksName. Its DESCRIPTION column
    ''' is matched with LIKE, and the first matching row supplies EXTRA_ALFA_01 (compared against
    ''' the classification names), EXTRA_NUMERIC_01 (read as a tax type), Concepto, MontoIVA and,
    ''' where used, Unidad and the product and unit keys. Each entry method reloads it, so a call
    ''' sees the catalogue as it stands at the start of that call.
    ''' </summary>
    Private dtHeaders As DataTable
    Public Const BookName As String = "GalbedexOnQCfg"
    ''' <summary>
    ''' Cached configuration. GetDataXLS and the DataTable overload of SavePrefactura load it on
    ''' first need and reuse it for the life of the instance, so configuration edits made later are
    ''' not seen by that instance. ImportXML works from its parameter, and the Hilton and Tampico
    ''' entry points load through separate instances, so none of them reads or fills this field.
    ''' </summary>
    Private RenvovikOnQConfig As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_GalbedexOnQInfo
    ''' <summary>
    ''' Untyped backing field. It holds Nothing until the constructor or a caller sets it.
    ''' AddConceptoAFactura hands it to CLS_MAESTRA, and ImportXML passes it to the series, branch
    ''' and operation BALs.
    ''' </summary>
    Private _ConnectionString
    ''' <summary>
    ''' Inside the three-argument SavePrefactura a parameter of the same name shadows this property,
    ''' so that method uses the connection string it is given, not this one.
    ''' </summary>
    Public Property ConnectionString
        Get
            Return _ConnectionString
        End Get
        Set(value)
            _ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Both checks are needed. CONFIG can be Nothing before the system configuration exists, and an
    ''' empty connection string is not copied, so the property keeps Nothing rather than an empty
    ''' string in either case.
    ''' </summary>
    Public Sub New()
        If (Not [GLOBAL].CONFIG Is Nothing AndAlso
           Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Builds the field layout of the eBook template. Each CLS_Template_Fields is filled and added,
    ''' then the same variable is pointed at a fresh instance, so every Add gets its own object.
    ''' SectionType E fields form two columns at X 5 and X 300, with rows 20 units apart and
    ''' TabIndex rising in steps of 5, then by 1 from 65 to 68. The three D fields at the end repeat
    ''' Y values 145 to 185 and TabIndex values 35 to 45 already used by E fields.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim coleccionDeCampos As New CLS_Template_Field_Collection
            Dim campo As New CLS_Template_Fields

            '********** Datos De la Poliza **********
            campo.Coord_X = 5
            campo.Coord_Y = 5
            campo.Description = "Numero de Aud. o Entrada"
            campo.Documentation = "No. de Auditoria o Entrada"
            campo.FieldName = "NumeroAudOEntrada"
            campo.FieldType = "S"
            campo.isMandatory = True
            campo.Length = 500
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 0
            campo.Width = 500
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 25
            campo.Description = "Numero de Folio"
            campo.Documentation = "No. de Folio"
            campo.FieldName = "NoFolio"
            campo.FieldType = "S"
            campo.isMandatory = True
            campo.Length = 500
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 5
            campo.Width = 500
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 45
            ' Serie and NoFolioSalida default to the text 00001 although their type is N. Letter A
            ' is set only on the three numeric folio-like fields Serie, NoFolioSalida and
            ' NoIntegrante.
            campo.DefaultValue = "00001"
            campo.Description = "Código de la Serie"
            campo.Documentation = "No. de la Serie"
            campo.FieldName = "Serie"
            campo.FieldType = "N"
            campo.isMandatory = True
            campo.Length = 50
            campo.Letter = "A"
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 10
            campo.Width = 100
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 65
            campo.DefaultValue = "00001"
            campo.Description = "Número de Folio de Salida"
            campo.Documentation = "No. de Folio de Salida"
            campo.FieldName = "NoFolioSalida"
            campo.FieldType = "N"
            campo.isMandatory = True
            campo.Length = 50
            campo.Letter = "A"
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 15
            campo.Width = 100
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 85
            campo.DefaultValue = 1
            campo.Description = "No. Integrante"
            campo.Documentation = "No. de Integrante"
            campo.FieldName = "NoIntegrante"
            campo.FieldType = "N"
            campo.isMandatory = True
            campo.Length = 50
            campo.Letter = "A"
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 20
            campo.Width = 20
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 105
            campo.Description = "Nombre"
            campo.Documentation = "Nombre"
            campo.FieldName = "Nombre"
            campo.FieldType = "S"
            campo.isMandatory = True
            campo.Length = 112
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 25
            campo.Width = 112
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 125
            campo.Description = "Categoria"
            campo.DefaultValue = "0"
            campo.Documentation = "Categoria"
            campo.FieldName = "Categoria"
            campo.FieldType = "N"
            campo.isMandatory = True
            campo.Length = 112
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 30
            campo.Width = 112
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 145
            campo.Description = "Tipo de Cargo"
            campo.DefaultValue = "0"
            campo.Documentation = "Tipo de Cargo"
            campo.FieldName = "TipoCargo"
            campo.FieldType = "N"
            campo.isMandatory = True
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 35
            coleccionDeCampos.Add(campo)

            ' Fields from Documento onward are hidden unless NASASAHF.exe exists in the
            ' application's startup folder. GetBookStructure tests the same path to choose the
            ' panel height, so both tests must change together. With the file present,
            ' ocultarCampos is False, the thirteen fields that follow this flag show, and the
            ' panel is 325 high. Without the file they are hidden and the panel is 200 high.
            Dim ocultarCampos As Boolean = Not File.Exists(String.Format("{0}NASASAHF.exe", mod_path_(Application.StartupPath)))

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 165
            campo.Description = "Documento"
            campo.DefaultValue = "0"
            campo.Documentation = "Documento"
            campo.FieldName = "Documento"
            campo.FieldType = "N"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 40
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 185
            campo.Description = "Estatus En Convenio"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Estatus En Convenio"
            campo.FieldName = "EstatusEnConvenio"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 45
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 205
            campo.Description = "Cuenta Contable"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Cuenta Contable"
            campo.FieldName = "CuentaContable"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 50
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 225
            campo.Description = "Departamento Servicio"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Departamento Servicio"
            campo.FieldName = "DepartamentoServicio"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 55
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 245
            campo.Description = "Departamento"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Departamento"
            campo.FieldName = "Departamento"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 60
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 265
            campo.Description = "Negocio"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Negocio"
            campo.FieldName = "Negocio"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 65
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 105
            campo.Description = "Carga Directa"
            campo.DefaultValue = "0"
            campo.Documentation = "Carga Directa"
            campo.FieldName = "CargaDirecta"
            campo.FieldType = "N"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 66
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 125
            campo.Description = "Clave"
            campo.DefaultValue = "10000000"
            campo.Documentation = "Clave"
            campo.FieldName = "Clave"
            campo.FieldType = "N"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 67
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 145
            campo.Description = "Servicio (Cargo)"
            campo.DefaultValue = "0"
            campo.Documentation = "Servicio (Cargo)"
            campo.FieldName = "Servicio"
            campo.FieldType = "N"
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 68
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 165
            campo.Description = "Fecha"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Fecha"
            campo.FieldName = "Fecha"
            ' The only field of type H and the only one with HourType set. Like its neighbours it
            ' is optional and follows ocultarCampos.
            campo.FieldType = "H"
            campo.HourType = True
            campo.isMandatory = FALSE
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 70
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 185
            campo.Description = "Descripcion"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Descripcion"
            campo.FieldName = "NombreDescripcion"
            campo.FieldType = "S"
            campo.isMandatory = False
            campo.Length = 500
            campo.Width = 300
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 75
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 205
            campo.Description = "Noches"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Noches"
            campo.FieldName = "Noches"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 500
            campo.Width = 200
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 80
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 225
            campo.Description = "Cargos"
            campo.DefaultValue = String.Empty
            campo.Documentation = "Cargos"
            campo.FieldName = "Cargos"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 500
            campo.Width = 200
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 85
            campo.Hide = ocultarCampos
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 245
            campo.Description = "No. de Factura"
            campo.DefaultValue = String.Empty
            campo.Documentation = "No. de Factura"
            campo.FieldName = "NoFactura"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 500
            campo.Width = 200
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 90
            ' NoFactura and NoRazonSocial are hidden whatever ocultarCampos says, yet both remain
            ' in the collection.
            campo.Hide = True
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 300
            campo.Coord_Y = 265
            campo.Description = "No. de Razon Social"
            campo.DefaultValue = String.Empty
            campo.Documentation = "No. de Razon Social"
            campo.FieldName = "NoRazonSocial"
            campo.FieldType = "S"
            campo.isMandatory = FALSE
            campo.Length = 500
            campo.Width = 200
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "E"
            campo.TabIndex = 95
            campo.Hide = True
            coleccionDeCampos.Add(campo)

            '********** Datos de Encabezado Desconocido **********
            campo = New CLS_Template_Fields
            ' Section D starts here. Its coordinates and tab order overlap those of the E fields
            ' TipoCargo, Documento and EstatusEnConvenio, so any renumbering has to keep each
            ' section's order on its own terms.
            campo.Coord_X = 5
            campo.Coord_Y = 145
            campo.Description = "RFC"
            campo.Documentation = "RFC"
            campo.FieldName = "RFC"
            campo.FieldType = "S"
            campo.isMandatory = True
            campo.Length = 50
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "D"
            campo.TabIndex = 35
            campo.Width = 300
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 165
            campo.Description = "Razon Social"
            campo.Documentation = "Razon Social"
            campo.FieldName = "RazonSocial"
            campo.FieldType = "S"
            campo.isMandatory = True
            campo.Length = 500
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "D"
            campo.TabIndex = 40
            campo.Width = 300
            coleccionDeCampos.Add(campo)

            campo = New CLS_Template_Fields
            campo.Coord_X = 5
            campo.Coord_Y = 185
            campo.Description = "Correo Electronico"
            campo.Documentation = "Correo Electronico"
            campo.FieldName = "EXTRA_NUMERIC_01"
            campo.FieldType = "N"
            campo.isMandatory = False
            campo.Length = 500
            campo.Letter = String.Empty
            campo.Read_Only = False
            campo.SectionType = "D"
            campo.TabIndex = 45
            campo.Width = 300
            coleccionDeCampos.Add(campo)

            '----------------Montamos la Salida--------
            Return coleccionDeCampos
        Catch ex As Exception
            ' Any failure while building is written to the console and rethrown as a plain
            ' Exception that carries only the message text. The original exception is not attached
            ' as an inner exception, so callers lose its type and stack.
            Dim _message As String = String.Format("> Error al obtener la Coleccion de Campos de Comisiones Bancarias. {0}", ex.Message)
            Console.WriteLine(_message)
            Throw New Exception(_message)
        End Try
    End Function

    ''' <summary>
    ''' Assembles the book definition. The actual and initial folio both start at 1, the last user
    ''' is the current global user's login, and the template takes its fields from
    ''' GetFieldCollectionStructure. It reads [GLOBAL].gUsuario, so it expects a current user to be
    ''' set. Failures are logged and rethrown in the same way as in the field builder.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim BookTitle As String = "Cuentas Por Cobrar Galbedex OnQ"
            Dim BookInformation As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim TemplateInfo As CLS_Template

            BookInformation.ActualFolio = 1
            BookInformation.InitialFolio = 1
            BookInformation.LastUser = [GLOBAL].gUsuario.Login
            BookInformation.Name = "Poliza Contable"
            BookInformation.Description = "Creada Automaticamente por FACTURAK"
            BookInformation.Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active

            TemplateInfo = New CLS_Template
            TemplateInfo.Description = "Poliza Contable"
            TemplateInfo.Fields = GetFieldCollectionStructure()
            TemplateInfo.PnlHeight = IIf(File.Exists(String.Format("{0}NASASAHF.exe", mod_path_(Application.StartupPath))), 325, 200)

            Return New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInformation, BookTitle, TemplateInfo)
        Catch ex As Exception
            Dim _message As String = String.Format("> Error al obtener la estructura del libro Constancia de Retencion. {0}", ex.Message)
            Console.WriteLine(_message)
            Throw New Exception(_message)
        End Try
    End Function

    ''' <summary>
    ''' Each call creates a new DAO and asks it for the document id; nothing is cached.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim dao As New DataLayer.Interfaces.CLS_GalbedexOnQDAO
        Return dao.GetDocumentId
    End Function
    ''' <summary>
    ''' Read again on every call. ValidaConceptoRegistradoPorUsuario calls it once per concept, and
    ''' the Tampico import calls it once per concept line, so every concept costs a DAO round trip.
    ''' </summary>
    Public Function GetDetailsTable() As DataTable
        Dim dao As New DataLayer.Interfaces.CLS_GalbedexOnQDAO
        Return dao.GalbedexOnQConfigurationDetailsTable()
    End Function
    ''' <summary>
    ''' Replaces GalbedexOnQDAO with a new DAO and returns a freshly loaded configuration. It does
    ''' not store the result in RenvovikOnQConfig, so callers that want caching keep the result
    ''' themselves.
    ''' </summary>
    Public Function LoadGeneralConfiguracion() As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_GalbedexOnQInfo
        GalbedexOnQDAO = New DataLayer.Interfaces.CLS_GalbedexOnQDAO
        Return GalbedexOnQDAO.GalbedexOnQConfiguration()
    End Function

    ''' <summary>
    ''' Imports one CSV/Excel export. It reads the rows and loads the catalogue into dtHeaders
    ''' before any classification. It then either splits the concepts across databases or saves one
    ''' pre-invoice on the system database, and finally moves the source into a Procesados
    ''' subfolder. The move comes after the save, so a save that throws leaves the source in the
    ''' input folder.
    ''' </summary>
    Public Function GetDataXLS(ByVal fileInfo As FileInfo) As CLS_OperacionInfo
        Dim _result As CLS_OperacionInfo = Nothing
        Dim dtArchivoCSV As DataTable
        dtArchivoCSV = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetCSVFileData(fileInfo.FullName)

        ' The book dataset is rebuilt on each import, so dtHeaders reflects catalogue edits made
        ' since the previous file.
        Dim dtsBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(MOD_BookNames.GetEaasyBooksName)
        dtHeaders = dtsBook.HeaderTable
        If RenvovikOnQConfig Is Nothing Then RenvovikOnQConfig = LoadGeneralConfiguracion()
        ' With FacturaMasDeUnaRazonSocial set, the rows are split into Directo and Indirecto
        ' tables, and each table is saved through its own connection. Otherwise the whole export
        ' becomes one pre-invoice on the system connection.
        If RenvovikOnQConfig.FacturaMasDeUnaRazonSocial Then
            Dim dsArchivoCSV = SeparaConceptos(dtArchivoCSV)
            SavePrefactura(dsArchivoCSV, fileInfo.Name)
        Else
            SavePrefactura(dtArchivoCSV, fileInfo.Name, [GLOBAL].CONFIG.SystemConnectionString)
        End If

        Dim InputDirectory, OutputPath As String

        ' Built by concatenation on the configured directory as stored, without the Trim and
        ' mod_path_ that SavePrefactura applies before checking the same directory.
        InputDirectory = RenvovikOnQConfig.DirectorioDeEntrada & "\Procesados"
        If Not Directory.Exists(InputDirectory) Then
            Directory.CreateDirectory(InputDirectory)
        End If
        OutputPath = IO.Path.Combine(InputDirectory, fileInfo.Name)

        ' An existing file of the same name in the processed folder is deleted first, because
        ' File.Move throws when the target already exists.
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        ' Moving, rather than copying, takes the source out of the input directory, so the same
        ' export is not picked up again from there.
        IO.File.Move(fileInfo.FullName, OutputPath)

        Return _result
    End Function
    ''' <summary>
    ''' Routes every row of the export into a Directo or an Indirecto copy of the table. The added
    ''' Extra01 column marks a row as already routed, so rows pulled in early as companions of a
    ''' direct concept are skipped when the loop reaches them. Both copies are cloned after the
    ''' column is added and therefore share its schema. The method needs dtHeaders loaded. The
    ''' returned DataSet holds Directo, Indirecto and the source table at positions 0, 1 and 2, and
    ''' SavePrefactura reads the tables by those positions.
    ''' </summary>
    Public Function SeparaConceptos(ByVal dtArchivoCSV As DataTable) As DataSet
        ' A new column starts as DBNull in every row, which the loop reads as not yet routed.
        ' Calling this twice on the same table throws, because the column name already exists.
        dtArchivoCSV.Columns.Add("Extra01", GetType(Boolean))
        Dim rowsDirect() As DataRow

        'Tabla para Directo
        Dim dtDitect As DataTable = dtArchivoCSV.Clone
        dtDitect.TableName = "Directo"
        'Tabla para Indirecto
        Dim dtIndirect As DataTable = dtArchivoCSV.Clone
        dtIndirect.TableName = "Indirecto"

        For Each row As DataRow In dtArchivoCSV.Rows
            Dim rowReady As Boolean

            If IsDBNull(row("Extra01")) Then
                rowReady = True
            Else
                rowReady = Not row("Extra01")
            End If

            If rowReady Then
                Dim DescripcionConcepto As String = String.Empty
                Dim ImporteConcepto As Object = String.Empty

                ' When column 55 holds text, the description and amount come from columns 55 and
                ' 54; otherwise they come from 43 and 42. This choice only picks the columns. The
                ' table the row goes to depends on the catalogue lookup below.
                If String.IsNullOrEmpty(row(55).ToString.Trim) Then
                    'Concepto Directo
                    DescripcionConcepto = row(43).ToString.Trim
                    ImporteConcepto = row(42).ToString.Trim
                Else
                    'Concepto Indirecto
                    DescripcionConcepto = row(55).ToString.Trim
                    ImporteConcepto = row(54).ToString.Trim
                End If

                '############## OBTENER CLASIFICACION ######################
                Dim ConceptoCaracteresPermitidos As String = CaracteresPermitidos(DescripcionConcepto)
                ' Only the first six characters of the cleaned description are matched, anywhere
                ' inside DESCRIPTION, and the first catalogue row found decides the route.
                ' Example: HOSPEDAJE 101 stays HOSPEDAJE 101 after cleaning, is cut to HOSPED, and
                ' the filter becomes DESCRIPTION LIKE '%HOSPED%'. A shorter description is used
                ' whole.
                rowsDirect = dtHeaders.Select(String.Format("DESCRIPTION LIKE '%{0}%'", LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(ConceptoCaracteresPermitidos, 1, 6))), String.Empty, DataViewRowState.CurrentRows)
                If Not rowsDirect Is Nothing AndAlso rowsDirect.Length > 0 Then
                    Dim conceptoClasificacion As String = rowsDirect(0)("EXTRA_ALFA_01").ToString
                    Dim ConceptoTipo As Int16 = Convert.ToInt16(IIf(IsDBNull(rowsDirect(0)("EXTRA_NUMERIC_01").ToString), "0", rowsDirect(0)("EXTRA_NUMERIC_01").ToString))
                    '############################ DIRECTOS ######################################
                    If conceptoClasificacion = "Directo" Then
                        ' A Directo classification puts the row into the Directo table. It also
                        ' pulls in every row whose Column18 equals this row's amount text, and
                        ' flags each of them so the main loop skips them later.
                        row("Extra01") = True
                        dtDitect.ImportRow(row)
                        Dim rowsOwnerResultsIn As DataRow()
                        rowsOwnerResultsIn = dtArchivoCSV.Select(String.Format("Column18 = '{0}'", ImporteConcepto), String.Empty, DataViewRowState.CurrentRows)
                        If Not rowsOwnerResultsIn Is Nothing AndAlso rowsOwnerResultsIn.Length > 0 Then
                            Dim rowresult As DataRow
                            For Each rowresult In rowsOwnerResultsIn
                                rowresult("Extra01") = True
                                dtDitect.ImportRow(rowresult)
                            Next
                        End If
                        '############################ INDIRECTOS ######################################
                    Else
                        ' Any other classification, and a description with no catalogue match,
                        ' sends the row to the Indirecto table.
                        row("Extra01") = True
                        dtIndirect.ImportRow(row)
                    End If
                Else
                    row("Extra01") = True
                    dtIndirect.ImportRow(row)
                End If
            End If
        Next

        ' Tables are added in this order on purpose, because the DataSet overload of
        ' SavePrefactura picks them by position.
        Dim dtPrefacturas As New DataSet("Prefactura")
        dtPrefacturas.Tables.Add(dtDitect)
        dtPrefacturas.Tables.Add(dtIndirect)
        dtPrefacturas.Tables.Add(dtArchivoCSV)
        Return dtPrefacturas
    End Function
    ''' <summary>
    ''' Saves the split tables through the connection entries registered for the wizard's first step
    ''' and its connection-string section. Tables are taken by position, so the DataSet must have
    ''' the layout SeparaConceptos returns. Positions 2, 0 and 1 are saved, in that order, on the
    ''' system connection, the first registered connection and the second registered connection. It
    ''' throws when the DataSet has no tables or fewer than two connection entries exist.
    ''' </summary>
    Public Function SavePrefactura(ByVal dsArchivoCSV As DataSet, ByVal FileName As String) As Boolean
        If Not dsArchivoCSV Is Nothing AndAlso dsArchivoCSV.Tables.Count > 0 Then
            Dim DatabaseConnection As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
            Dim entities = DatabaseConnection.FindBy(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo With {
                                                    .ProgramName = CLS_Common_Values.Satellite_FCFDi_Wizard_Step_1,
                                                    .ProgramSectionName = CLS_Common_Values.DatabaseConnection_String
                        })

            If Not entities Is Nothing AndAlso entities.Count > 1 Then
                ' Each inner save shows its own message boxes, and a failure in one save stops the
                ' later ones, because exceptions are not caught here.
                Dim dtDirect As DataTable = dsArchivoCSV.Tables(2)
                SavePrefactura(dtDirect, FileName, [GLOBAL].CONFIG.SystemConnectionString)

                Dim dtInDirect As DataTable = dsArchivoCSV.Tables(0)
                SavePrefactura(dtInDirect, FileName, DatabaseConnection.GetConnectionString(entities(0)))

                Dim dtPlusInformation As DataTable = dsArchivoCSV.Tables(1)
                ' entities(1) is read here, so the guard above asks for at least two connection
                ' entries for this program and section name.
                SavePrefactura(dtPlusInformation, FileName, DatabaseConnection.GetConnectionString(entities(1)))
            Else
                Throw New Exception("No Es posible obtener la configuración de conexion a la base de datos del facturador.")
            End If
        Else
            Throw New Exception("No Es posible obtener la configuración la estructura del archivo Excel.")
        End If
    End Function
    ''' <summary>
    ''' Builds and saves one pre-invoice from a table of export rows. Header data come from the
    ''' first row only: dates from columns 7 and 11, observations from 5, 6, 7 and 11, the control
    ''' number from 33 and the order number from 71, so a row with fewer than 72 columns throws.
    ''' Every row then adds a concept. The series, branch and operation BALs are bound to the
    ''' connection string parameter.
    ''' </summary>
    Public Function SavePrefactura(ByVal dtArchivoCSV As DataTable, ByVal FileName As String, ByVal ConnectionString As String) As Boolean
        ' A missing or empty table shows a message box, which waits for the user, and nothing is
        ' saved.
        If Not dtArchivoCSV Is Nothing AndAlso dtArchivoCSV.Rows.Count > 0 Then
            If (RenvovikOnQConfig Is Nothing) Then RenvovikOnQConfig = LoadGeneralConfiguracion()
            ' The raw configured directory is recorded in the shared system configuration before
            ' it is trimmed and checked, so the recorded value is the one the configuration holds
            ' even when the folder is missing.
            Dim InputPath As String = RenvovikOnQConfig.DirectorioDeEntrada
            'LOG DIRECTORIO DE ENTRADA'
            MOD_General.gSystemConfig.InputDirectory = InputPath
            'LOG DIRECTORIO DE ENTRADA'

            InputPath = mod_path_(InputPath.Trim)

            ' A missing input directory ends the import with a message and returns False before
            ' any pre-invoice is built.
            If Not Directory.Exists(InputPath) Then
                MessageBox.Show("No es posible obtener el directorio de entrada: " & InputPath)
                Return False
            End If

            Dim prefactura As New CLS_OperacionInfo

            Dim series As CLS_SerieInfo
            ' The payment form, conditions, method, currency and parity are fixed literals on this
            ' path; none of them is read from the export or the configuration.
            prefactura.FechaFactura = Now()
            prefactura.FormaPago = "EFECTIVO"
            prefactura.CondicionesPago = "CONTADO"
            prefactura.MetodoPago = "EFECTIVO"
            prefactura.Moneda = "Pesos"
            prefactura.Paridad = 1

            Dim Fechadelaentrada, FechaSalida As Date
            '---------------------------
            Dim fechaSplit As Array

            ' Each date is split on slashes and rebuilt by comprobarFechaInicial or
            ' comprobarFechaFinal. A null cell falls back to today, and those helpers also return
            ' today when a cell cannot be turned into a date, so a malformed cell yields today's
            ' date as well.
            If Not IsDBNull(dtArchivoCSV.Rows(0)(7)) Then
                fechaSplit = Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/")

                If IsDate(comprobarFechaInicial(fechaSplit)) Then
                    Fechadelaentrada = comprobarFechaInicial(fechaSplit)
                Else
                    Fechadelaentrada = Today
                End If
            Else
                Fechadelaentrada = Today
            End If
            If Not IsDBNull(dtArchivoCSV.Rows(0)(11)) Then
                fechaSplit = Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/")

                If IsDate(comprobarFechaFinal(fechaSplit)) Then
                    FechaSalida = comprobarFechaFinal(fechaSplit)
                Else
                    FechaSalida = Today
                End If
            Else
                FechaSalida = Today
            End If
            '-----------------------------

            prefactura.TasaIva = RenvovikOnQConfig.IVA
            ' These rates, together with TasaIva set just above, must be copied onto the
            ' pre-invoice before any concept is added. AddConceptoAFactura reads
            ' Prefactura.TasaIva and ExtraNumerico2 to split gross amounts, so if these lines
            ' moved below the loop, every tax would be computed with unset rates.
            prefactura.ISHPorciento = RenvovikOnQConfig.ISH
            prefactura.ExtraNumerico2 = RenvovikOnQConfig.TipoCuenta
            ' Example: entry on day 3 and exit on day 5 of the same month give ESTANCIA DEL 3 DE
            ' <MONTH> AL 5 DE <MONTH>, followed by a trailing space, with the month name from the
            ' current culture in upper case.
            prefactura.Observaciones1 = String.Format("ESTANCIA DEL {0} DE {1} AL {2} DE {3} ",
                                                      Fechadelaentrada.Day,
                                                      UCase(MonthName(Fechadelaentrada.Month)),
                                                      FechaSalida.Day,
                                                      UCase(MonthName(FechaSalida.Month)))
            prefactura.Observaciones2 = dtArchivoCSV.Rows(0)(5).ToString.Trim
            prefactura.Observaciones3 = dtArchivoCSV.Rows(0)(6).ToString.Trim
            prefactura.Observaciones4 = dtArchivoCSV.Rows(0)(7).ToString.Trim
            prefactura.Observaciones5 = dtArchivoCSV.Rows(0)(11).ToString.Trim

            ' The control and order numbers come from the first row only; later rows contribute
            ' nothing but concepts.
            prefactura.NumeroControl = dtArchivoCSV.Rows(0)(33).ToString.Trim
            prefactura.NumeroOrden = dtArchivoCSV.Rows(0)(71).ToString.Trim
            ' A row contributes through the second column group (name 55, amount 56, text 53) when
            ' column 55 holds text, otherwise through the first group (43, 44, 41). The third
            ' argument ends up in the concept's Observaciones.
            For Each row As DataRow In dtArchivoCSV.Rows
                If Not String.IsNullOrEmpty(row(55).ToString.Trim) Then
                    AddConceptoAFactura(row(55).ToString.Trim, row(56).ToString.Trim, row(53).ToString.Trim, prefactura, RenvovikOnQConfig.TipoBusqueda)
                Else
                    AddConceptoAFactura(row(43).ToString.Trim, row(44).ToString.Trim, row(41).ToString.Trim, prefactura, RenvovikOnQConfig.TipoBusqueda)
                End If
            Next

            ' Totals are summed once, after all rows: Subtotal (net line amounts) plus ISHImporte
            ' plus TotalIva. ExtraNumerico1 and ExtraNumerico3 accumulate separately and are not
            ' part of TotalImporte. Example: a 116 charge of tax type 1 at rate 16 and an ISH
            ' charge of 3 give Subtotal 100, TotalIva 16 and TotalImporte 119.
            If prefactura.Detalle.Count > 0 Then
                prefactura.TotalImporte = prefactura.Subtotal + prefactura.ISHImporte + prefactura.TotalIva
                series = New CLS_SerieInfo
                ' The series is looked up by the configured Serie, and its BookId becomes the
                ' pre-invoice's book, so the saved operation goes to the book linked to that
                ' series.
                Dim serieb = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL With {.ConnectionString = ConnectionString}
                'Modificaciones
                series = serieb.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfig.Serie.ToString), RenvovikOnQConfig.Serie.ToString, serieb.GetSerie(1)))

                Dim sucursal = New CLS_SurcursalInfo

                Dim sucursalbal = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL With {.ConnectionString = ConnectionString}

                ' On this path the branch is the one with id 1 on the given connection.
                sucursal = sucursalbal.GetSucursal(1)
                prefactura.BookId = series.BookId
                prefactura.Sucursal = sucursal
                Dim prefacturaBAL = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionBAL With {.ConnectionString = ConnectionString}
                ' Save receives the series together with the pre-invoice. True is returned only
                ' after this call; a pre-invoice without detail lines is not saved.
                prefacturaBAL.Save(series, prefactura)
                Return True
            End If
        Else
            MessageBox.Show(String.Format("No hay conceptos disponibles en el archivo: {0}.", FileName))
        End If
    End Function
    ''' <summary>
    ''' Variant of GetDataXLS for a layout whose concepts go through AddConceptoAFacturaHilton. It
    ''' loads a fresh configuration through a separate instance and reads the header fields from the
    ''' first row, as SavePrefactura does, but without the control number. It saves only when
    ''' FacturaMasDeUnaRazonSocial is off. The source is moved into Procesados whenever at least one
    ''' detail line was produced, saved or not; with no lines it stays in the input folder.
    ''' </summary>
    Public Function GetDataXLSHilton(ByVal fileInfo As FileInfo) As CLS_OperacionInfo
        Dim _result As CLS_OperacionInfo = Nothing
        Dim dtArchivoCSV As DataTable
        dtArchivoCSV = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetCSVFileData(fileInfo.FullName)

        Dim dtsBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(MOD_BookNames.GetEaasyBooksName)
        dtHeaders = dtsBook.HeaderTable

        If dtArchivoCSV Is Nothing OrElse dtArchivoCSV.Rows.Count <= 0 Then
            MessageBox.Show(String.Format("No hay conceptos disponibles en el archivo: {0}.", fileInfo.Name))
            Return _result
        End If

        Dim ConfiguracionGalbedexOnQ As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_GalbedexOnQInfo
        ' A separate instance loads the configuration, so this call neither reads nor fills
        ' RenvovikOnQConfig.
        Dim GalbedexOnQBal As New CLS_GalbedexOnQBAL
        Dim InputPath As String

        ConfiguracionGalbedexOnQ = GalbedexOnQBal.LoadGeneralConfiguracion
        InputPath = ConfiguracionGalbedexOnQ.DirectorioDeEntrada

        'LOG DIRECTORIO DE ENTRADA'
        MOD_General.gSystemConfig.InputDirectory = InputPath
        'LOG DIRECTORIO DE ENTRADA'

        InputPath = mod_path_(InputPath.Trim)

        If Not Directory.Exists(InputPath) Then
            MessageBox.Show("No es posible obtener el directorio de entrada: " & InputPath)
            Return _result
        End If

        Dim prefactura As New CLS_OperacionInfo

        Dim series As CLS_SerieInfo

        prefactura.FechaFactura = Now()
        prefactura.FormaPago = "EFECTIVO"
        prefactura.CondicionesPago = "CONTADO"
        prefactura.MetodoPago = "EFECTIVO"
        prefactura.Moneda = "Pesos"
        prefactura.Paridad = 1

        Dim Fechadelaentrada, FechaSalida As Date
        '---------------------------
        Dim fechaSplit As Array

        If Not IsDBNull(dtArchivoCSV.Rows(0)(7)) Then
            fechaSplit = Split(dtArchivoCSV.Rows(0)(7).ToString.Trim, "/")

            If IsDate(comprobarFechaInicial(fechaSplit)) Then
                Fechadelaentrada = comprobarFechaInicial(fechaSplit)
            Else
                Fechadelaentrada = Today
            End If
        Else
            Fechadelaentrada = Today
        End If
        If Not IsDBNull(dtArchivoCSV.Rows(0)(11)) Then
            fechaSplit = Split(dtArchivoCSV.Rows(0)(11).ToString.Trim, "/")

            If IsDate(comprobarFechaFinal(fechaSplit)) Then
                FechaSalida = comprobarFechaFinal(fechaSplit)
            Else
                FechaSalida = Today
            End If
        Else
            FechaSalida = Today
        End If

        prefactura.TasaIva = ConfiguracionGalbedexOnQ.IVA
        prefactura.ISHPorciento = ConfiguracionGalbedexOnQ.ISH
        prefactura.ExtraNumerico2 = ConfiguracionGalbedexOnQ.TipoCuenta
        prefactura.Observaciones1 = String.Format("ESTANCIA DEL {0} DE {1} AL {2} DE {3} ",
                                                  Fechadelaentrada.Day,
                                                  UCase(MonthName(Fechadelaentrada.Month)),
                                                  FechaSalida.Day,
                                                  UCase(MonthName(FechaSalida.Month)))
        prefactura.Observaciones2 = dtArchivoCSV.Rows(0)(5).ToString.Trim
        prefactura.Observaciones3 = dtArchivoCSV.Rows(0)(6).ToString.Trim
        prefactura.Observaciones4 = dtArchivoCSV.Rows(0)(7).ToString.Trim
        prefactura.Observaciones5 = dtArchivoCSV.Rows(0)(11).ToString.Trim
        prefactura.NumeroOrden = dtArchivoCSV.Rows(0)(71).ToString.Trim
        For Each row As DataRow In dtArchivoCSV.Rows
            If Not String.IsNullOrEmpty(row(55).ToString.Trim) Then
                AddConceptoAFacturaHilton(row(55).ToString.Trim, row(56).ToString.Trim, row(53).ToString.Trim, prefactura)
            Else
                AddConceptoAFacturaHilton(row(43).ToString.Trim, row(44).ToString.Trim, row(41).ToString.Trim, prefactura)
            End If
        Next
        If prefactura.Detalle.Count > 0 Then
            prefactura.TotalImporte = prefactura.Subtotal + prefactura.ISHImporte + prefactura.TotalIva
            If Not ConfiguracionGalbedexOnQ.FacturaMasDeUnaRazonSocial Then
                series = New CLS_SerieInfo
                ' No ConnectionString is assigned to the series, branch and operation BALs on this
                ' path.
                Dim serieb = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                'Modificaciones

                series = serieb.GetSeriesBySerie(IIf(Not IsDBNull(ConfiguracionGalbedexOnQ.Serie.ToString), ConfiguracionGalbedexOnQ.Serie.ToString, serieb.GetSerie(1)))

                Dim sucursal = New CLS_SurcursalInfo

                Dim sucursalbal = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL

                sucursal = sucursalbal.GetSucursal(1)
                prefactura.BookId = series.BookId
                prefactura.Sucursal = sucursal

                Dim prefacturaBAL = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionBAL
                prefacturaBAL.Save(series, prefactura)
            End If

            ' InputPath here is the trimmed directory normalised by mod_path_, whereas GetDataXLS
            ' appends the subfolder to the configured value as stored.
            Dim InputDirectory As String = InputPath & "\Procesados"
            If Not Directory.Exists(InputDirectory) Then
                Directory.CreateDirectory(InputDirectory)
            End If
            Dim OutputPath As String = IO.Path.Combine(InputDirectory, fileInfo.Name)

            If File.Exists(OutputPath) Then
                File.Delete(OutputPath)
            End If
            IO.File.Move(fileInfo.FullName, OutputPath)
        End If

        Return _result
    End Function

    ''' <summary>
    ''' Classifies one charge and adds it to the pre-invoice's totals or detail lines. With
    ''' TipoBusqueda 0, the catalogue row comes from dtHeaders by the first six cleaned characters;
    ''' otherwise it comes from a SQL query on the header table. The classification sends the amount
    ''' to ISH, ExtraNumerico1 or ExtraNumerico3, drops it, or builds a detail line whose net amount
    ''' and IVA depend on the tax type. Amounts arrive as text and are converted implicitly, so a
    ''' non-numeric amount throws and is rethrown below with a message prefix.
    ''' </summary>
    Private Sub AddConceptoAFactura(ByVal ConceptoNOM As String, ByVal ImporteConcepto As String, ByVal TipoImporteConcepto As String, ByVal Prefactura As CLS_OperacionInfo, ByVal TipoBusqueda As String)
        Dim NuevoConcepto As CLS_OperacionDetalleInfo
        Dim rows() As DataRow
        Dim Clasificacion As String
        Dim ConceptoClidnovaCaracteresPermitidos As String
        Dim NuevoImporte As Decimal
        Dim tre, prueba As Double

        Try
            prueba = 0

            If Not String.IsNullOrEmpty(ImporteConcepto.Trim) AndAlso IsNumeric(ImporteConcepto.Trim) Then
                tre = ImporteConcepto
            End If

            If TipoBusqueda = "0" Then
                ConceptoClidnovaCaracteresPermitidos = CaracteresPermitidos(ConceptoNOM)
                rows = dtHeaders.Select(String.Format("DESCRIPTION LIKE '%{0}%'", LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(ConceptoClidnovaCaracteresPermitidos, 1, 6))))
            Else
                ' The SQL branch cuts the name at the first double space and then at the first
                ' percent sign, but only when either is found after position 0. Example: HOSPEDAJE
                ' HAB 101 becomes HOSPEDAJE, and TARIFA 16% IVA becomes TARIFA. The query runs on
                ' the system connection string; CLS_MAESTRA only supplies the header table name.
                Dim ConceptoNOM2 As String = ConceptoNOM
                If ConceptoNOM2.IndexOf("  ") > 0 Then ConceptoNOM2 = ConceptoNOM2.Substring(0, ConceptoNOM2.IndexOf("  ")).Trim
                If ConceptoNOM2.IndexOf("%") > 0 Then ConceptoNOM2 = ConceptoNOM2.Substring(0, ConceptoNOM2.IndexOf("%")).Trim

                Dim maestra = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                rows = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {1} WHERE DESCRIPTION LIKE '%{0}%'",
                                                                           LORVAVEX.EVRERA.Funciones.sqlEscape(ConceptoNOM2), maestra.GetHeaderTableName(MOD_BookNames.GetEaasyBooksName)), [GLOBAL].CONFIG.SystemConnectionString).Select()

            End If

            If Not rows Is Nothing AndAlso rows.Length > 0 Then
                Clasificacion = rows(0)("EXTRA_ALFA_01").ToString
                ' A null or empty EXTRA_NUMERIC_01 counts as tax type 0. Text that is not an
                ' integer makes Convert.ToInt16 throw.
                Dim ConceptoTipo As Int16 = Convert.ToInt16(IIf(IsDBNull(rows(0)("EXTRA_NUMERIC_01").ToString), "0", If(String.IsNullOrEmpty(rows(0)("EXTRA_NUMERIC_01").ToString), "0", rows(0)("EXTRA_NUMERIC_01").ToString)))

                ' Classifications are tested in order and compared exactly, including case. ISH,
                ' No Facturable, Sujeto a RI, Tip Directo and Desayuno only add to header totals.
                ' Extras and Por amortizar fail every branch, so such a charge is dropped.
                If Clasificacion = "ISH" Then
                    Prefactura.ISHImporte += ImporteConcepto
                ElseIf Clasificacion = "No Facturable" Or Clasificacion = "Sujeto a RI" Then
                    Prefactura.ExtraNumerico1 += ImporteConcepto
                ElseIf Clasificacion = "Tip Directo" Or Clasificacion = "Desayuno" Then
                    Prefactura.ExtraNumerico3 += ImporteConcepto
                ElseIf Not Clasificacion = "ISH" And Not Clasificacion = "Extras" And Not Clasificacion = "No Facturable" And Not Clasificacion = "Sujeto a RI" And Not Clasificacion = "Por amortizar" Then
                    NuevoConcepto = New CLS_OperacionDetalleInfo

                    NuevoConcepto.Cantidad = 1
                    NuevoConcepto.Identificacion = rows(0)("EXTRA_ALFA_01").ToString
                    NuevoConcepto.ValorUnitario = ImporteConcepto
                    NuevoConcepto.Descripcion = rows(0)("Concepto").ToString
                    NuevoConcepto.Observaciones = TipoImporteConcepto
                    ' MontoIVA is copied as text into the line's ExtraNumerico1, with 0 when the
                    ' cell is empty.
                    NuevoConcepto.ExtraNumerico1 = If(IsDBNull(rows(0)("MontoIVA").ToString), "0", If(String.IsNullOrEmpty(rows(0)("MontoIVA").ToString), "0", rows(0)("MontoIVA").ToString))
                    '------------------> se agrego para el Comprobante Fiscal 3.3 <-----------------------
                    If IsNothing(MOD_General.gGeneralConfig) Then MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
                    ' The general configuration is loaded into the shared module on first use and
                    ' then kept. Product and unit keys are filled only for CFDI 3.3, from the
                    ' catalogue columns Clave ProdServ and Clave Unidad, or from the literals
                    ' 01010101 and E48 when those cells are null.
                    If MOD_General.gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDv33 Then
                        NuevoConcepto.ClaveProdServ = IIf(Not IsDBNull(rows(0)("Clave ProdServ")), rows(0)("Clave ProdServ").ToString.Trim, "01010101")
                        NuevoConcepto.ClaveUnidad = IIf(Not IsDBNull(rows(0)("Clave Unidad")), rows(0)("Clave Unidad").ToString.Trim, "E48")
                    End If
                    '-------------------------------------------------------------------------------------

                    If ConceptoTipo = 0 Then
                        ' Tax type 0 and unknown types keep the amount as net, with no IVA. Type 1
                        ' treats the amount as IVA-inclusive and rounds the net to 2 decimals: 116
                        ' at rate 16 gives 100.00 and IVA 16. Type 2 removes both IVA and the
                        ' ExtraNumerico2 percentage: 118 with rates 16 and 2 gives 100, adds 16 to
                        ' TotalIva and adds 2 to ExtraNumerico1. Type 3 treats the amount as net
                        ' and puts IVA on top: 100 gives IVA 16.
                        NuevoConcepto.Importe = ImporteConcepto
                        NuevoConcepto.IvaPorciento = 0
                        NuevoConcepto.IvaImporte = 0
                    ElseIf ConceptoTipo = 1 Then
                        NuevoConcepto.Importe = Math.Round(ImporteConcepto / (1 + (Prefactura.TasaIva / 100)), 2)
                        NuevoConcepto.ValorUnitario = NuevoConcepto.Importe
                        NuevoConcepto.IvaPorciento = Prefactura.TasaIva
                        NuevoConcepto.IvaImporte = NuevoConcepto.Importe * (Prefactura.TasaIva / 100)
                        Prefactura.TotalIva += NuevoConcepto.IvaImporte
                    ElseIf ConceptoTipo = 2 Then
                        NuevoConcepto.Importe = ImporteConcepto / (1 + (Prefactura.TasaIva / 100) + (Prefactura.ExtraNumerico2 / 100))
                        NuevoConcepto.ValorUnitario = NuevoConcepto.Importe
                        Prefactura.TotalIva += NuevoConcepto.Importe * (Prefactura.TasaIva / 100)
                        Prefactura.ExtraNumerico1 += NuevoConcepto.Importe * (Prefactura.ExtraNumerico2 / 100)
                        NuevoConcepto.IvaPorciento = Prefactura.TasaIva
                        NuevoConcepto.IvaImporte = NuevoConcepto.Importe * (Prefactura.TasaIva / 100)
                    ElseIf ConceptoTipo = 3 Then
                        NuevoConcepto.Importe = ImporteConcepto
                        NuevoConcepto.ValorUnitario = NuevoConcepto.Importe
                        NuevoConcepto.IvaPorciento = Prefactura.TasaIva
                        NuevoConcepto.IvaImporte = NuevoConcepto.Importe * (Prefactura.TasaIva / 100)
                        Prefactura.TotalIva += NuevoConcepto.IvaImporte
                    Else
                        NuevoConcepto.Importe = ImporteConcepto
                        NuevoConcepto.IvaPorciento = 0
                        NuevoConcepto.IvaImporte = 0
                    End If

                    ' The unit name comes from the unit-key catalogue, and an empty result falls
                    ' back to Unidades. Outside CFDI 3.3, ClaveUnidad has not been set on this
                    ' line before the lookup.
                    Dim Unidad As String = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIClaveUnidadBAL().GetNombre(NuevoConcepto.ClaveUnidad)
                    NuevoConcepto.Unidades = IIf(Not String.IsNullOrEmpty(Unidad), Unidad, "Unidades")

                    ' A line is kept only when its classification value is not registered as a
                    ' NoConcepto in the details table and its net amount is above zero, so refunds
                    ' and zero charges never reach the detail list. Subtotal grows by the net
                    ' amount, not by the gross text.
                    If Not ValidaConceptoRegistradoPorUsuario(NuevoConcepto.Identificacion) Then
                        If NuevoConcepto.Importe > 0 Then
                            Prefactura.Detalle.Add(NuevoConcepto)
                            'se cambio el ImporteConcepto por NuevoConcepto.Importe
                            Prefactura.Subtotal += NuevoConcepto.Importe
                        End If
                    End If
                End If
            Else
                ' With no catalogue match, the charge becomes a line with an empty identification,
                ' its raw name as the description and its gross amount as the net, with no IVA. It
                ' is still checked against the details table with an empty key, so a details row
                ' with an empty NoConcepto suppresses every unmatched charge.
                NuevoConcepto = New CLS_OperacionDetalleInfo
                NuevoConcepto.Cantidad = 1
                NuevoConcepto.Identificacion = String.Empty
                NuevoConcepto.ValorUnitario = ImporteConcepto
                NuevoConcepto.Descripcion = ConceptoNOM
                'se cambio el ImporteConcepto por NuevoConcepto.Importe, son iguales por eso no hay problema'
                NuevoConcepto.Importe = ImporteConcepto
                '---------------------------
                NuevoConcepto.Observaciones = TipoImporteConcepto
                NuevoConcepto.ExtraNumerico1 = 0
                NuevoConcepto.Unidades = "Unidades"
                NuevoConcepto.IvaPorciento = 0
                NuevoConcepto.IvaImporte = 0
                If Not ValidaConceptoRegistradoPorUsuario(NuevoConcepto.Identificacion) Then
                    If NuevoConcepto.Importe > 0 Then
                        Prefactura.Detalle.Add(NuevoConcepto)
                        'se cambio el ImporteConcepto por NuevoConcepto.Importe
                        Prefactura.Subtotal += ImporteConcepto
                        '---------------------------
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a bad amount conversion or a failed query, is written to the
            ' console and rethrown with the message only. SavePrefactura lets it propagate, while
            ' ImportXML catches it and moves the source to its error folder.
            Dim _message As String = String.Format("> Error al separar los conceptos de la Prefactura. {0}", ex.Message)
            Console.WriteLine(_message)
            Throw New Exception(_message)
        End Try
    End Sub
    ''' <summary>
    ''' Lighter classification used by GetDataXLSHilton. It first cuts the name at a double space or
    ''' a percent sign, then skips the charge entirely unless the amount is numeric and above zero.
    ''' Matching uses up to 20 cleaned characters against dtHeaders only, and Extras here adds to
    ''' TotalIva instead of being dropped. Matched lines are added whatever their net amount, with
    ''' the unit taken from the catalogue's Unidad column or set to Servicio.
    ''' </summary>
    Private Sub AddConceptoAFacturaHilton(ByVal ConceptoNOM As String, ByVal ImporteConcepto As String, ByVal TipoImporteConcepto As String, ByVal Prefactura As CLS_OperacionInfo)
        Dim NuevoConcepto As CLS_OperacionDetalleInfo
        Dim rows() As DataRow
        Dim Clasificacion As String
        Dim ConceptoClidnovaCaracteresPermitidos As String
        Dim NuevoImporte As Decimal
        Try
            Dim prueba As Double = 0

            If Not String.IsNullOrEmpty(ImporteConcepto.Trim) AndAlso
                IsNumeric(ImporteConcepto.Trim) Then
                prueba = ImporteConcepto
            End If

            ' Mid takes a length, and IndexOf returns the number of characters before the match,
            ' so the name is cut just before the double space or percent sign. A match at position
            ' 0 leaves the name unchanged.
            If ConceptoNOM.IndexOf("  ") > 0 Then ConceptoNOM = Mid(ConceptoNOM, 1, ConceptoNOM.IndexOf("  ")).Trim
            If ConceptoNOM.IndexOf("%") > 0 Then ConceptoNOM = Mid(ConceptoNOM, 1, ConceptoNOM.IndexOf("%")).Trim

            If prueba > 0 Then
                ConceptoClidnovaCaracteresPermitidos = CaracteresPermitidos(ConceptoNOM)
                rows = dtHeaders.Select(String.Format("DESCRIPTION LIKE '%{0}%'", LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(ConceptoClidnovaCaracteresPermitidos, 1, 20))))
                If Not rows Is Nothing AndAlso rows.Length > 0 Then
                    Clasificacion = rows(0)("EXTRA_ALFA_01").ToString
                    Dim ConceptoTipo As Int16 = Convert.ToInt16(IIf(IsDBNull(rows(0)("EXTRA_NUMERIC_01").ToString), "0", rows(0)("EXTRA_NUMERIC_01").ToString))

                    If Clasificacion = "ISH" Then
                        Prefactura.ISHImporte += ImporteConcepto
                    ElseIf Clasificacion = "Extras" Then
                        Prefactura.TotalIva += ImporteConcepto
                    ElseIf Clasificacion = "No Facturable" Or Clasificacion = "Sujeto a RI" Then
                        Prefactura.ExtraNumerico1 += ImporteConcepto
                    ElseIf Not Clasificacion = "ISH" And Not Clasificacion = "Extras" And Not Clasificacion = "No Facturable" And Not Clasificacion = "Sujeto a RI" And Not Clasificacion = "Por amortizar" Then
                        NuevoConcepto = New CLS_OperacionDetalleInfo

                        NuevoConcepto.Cantidad = 1
                        NuevoConcepto.Identificacion = rows(0)("EXTRA_ALFA_01").ToString
                        NuevoConcepto.ValorUnitario = ImporteConcepto
                        NuevoConcepto.Descripcion = rows(0)("Concepto").ToString
                        NuevoConcepto.Observaciones = TipoImporteConcepto
                        NuevoConcepto.ExtraNumerico1 = rows(0)("MontoIVA").ToString
                        NuevoConcepto.Unidades = IIf(Not String.IsNullOrEmpty(rows(0)("Unidad").ToString.Trim), rows(0)("Unidad").ToString.Trim, "Servicio")

                        ' Type 1 is not rounded here: 100 at rate 16 gives about 86.2069 net and
                        ' adds about 13.7931 to TotalIva. Only types 1 and 2 add IVA, and no
                        ' IvaPorciento or IvaImporte is set on the line.
                        If ConceptoTipo = 0 Then
                            NuevoConcepto.Importe = ImporteConcepto
                        ElseIf ConceptoTipo = 1 Then
                            NuevoConcepto.Importe = ImporteConcepto / (1 + (Prefactura.TasaIva / 100))
                            NuevoConcepto.ValorUnitario = NuevoConcepto.Importe
                            Prefactura.TotalIva += NuevoConcepto.Importe * (Prefactura.TasaIva / 100)
                        ElseIf ConceptoTipo = 2 Then
                            NuevoConcepto.Importe = ImporteConcepto / (1 + (Prefactura.TasaIva / 100) + (Prefactura.ExtraNumerico2 / 100))
                            NuevoConcepto.ValorUnitario = NuevoConcepto.Importe
                            Prefactura.TotalIva += NuevoConcepto.Importe * (Prefactura.TasaIva / 100)
                            Prefactura.ExtraNumerico1 += NuevoConcepto.Importe * (Prefactura.ExtraNumerico2 / 100)
                        Else
                            NuevoConcepto.Importe = ImporteConcepto
                        End If

                        If Not ValidaConceptoRegistradoPorUsuario(NuevoConcepto.Identificacion) Then
                            Prefactura.Detalle.Add(NuevoConcepto)
                            'se cambio el ImporteConcepto por NuevoConcepto.Importe
                            Prefactura.Subtotal += NuevoConcepto.Importe
                        End If
                    End If
                Else
                    ' A positive charge with no catalogue match becomes a line with an empty
                    ' identification and its gross amount as the net. Unlike AddConceptoAFactura,
                    ' no IVA fields are set.
                    NuevoConcepto = New CLS_OperacionDetalleInfo
                    NuevoConcepto.Cantidad = 1
                    NuevoConcepto.Identificacion = String.Empty
                    NuevoConcepto.ValorUnitario = ImporteConcepto
                    NuevoConcepto.Descripcion = ConceptoNOM
                    'se cambio el ImporteConcepto por NuevoConcepto.Importe, son iguales por eso no hay problema
                    NuevoConcepto.Importe = ImporteConcepto
                    '---------------------------
                    NuevoConcepto.Observaciones = TipoImporteConcepto
                    NuevoConcepto.ExtraNumerico1 = 0
                    NuevoConcepto.Unidades = "Servicio"
                    If Not ValidaConceptoRegistradoPorUsuario(NuevoConcepto.Identificacion) Then
                        Prefactura.Detalle.Add(NuevoConcepto)
                        'se cambio el ImporteConcepto por NuevoConcepto.Importe
                        Prefactura.Subtotal += ImporteConcepto
                        '---------------------------
                    End If
                End If
            End If
        Catch ex As Exception
            Dim _message As String = String.Format("> Error al separar los conceptos de la Prefactura. {0}", ex.Message)
            Console.WriteLine(_message)
            Throw New Exception(_message)
        End Try
    End Sub
    ''' <summary>
    ''' The text with only its letters, digits and spaces, so that it can stand in a LIKE pattern
    ''' of the concepts' catalogue.
    ''' </summary>
    Private Function CaracteresPermitidos(ByVal Texto As String) As String
        ' Example: Room-Tax #1 becomes RoomTax 1, and the callers then keep its first 6 or 20
        ' characters for the LIKE filter.
        Return New String(Texto.Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = " "c).ToArray()).Trim
    End Function
    ''' <summary>
    ''' True when the details table holds a row whose NoConcepto equals the given key; a missing or
    ''' empty table yields False. The table is fetched again on every call, and callers leave the
    ''' concept out of the detail list when this returns True.
    ''' </summary>
    Private Function ValidaConceptoRegistradoPorUsuario(ByVal SEERCConceptoAlus As String) As Boolean
        Try
            Dim dtConceptosPersonalizados As DataTable = GetDetailsTable()
            Dim ConceptosRows() As DataRow
            If Not dtConceptosPersonalizados Is Nothing Then
                If dtConceptosPersonalizados.Rows.Count > 0 Then
                    ConceptosRows = dtConceptosPersonalizados.Select(String.Format("NoConcepto = '{0}'", LORVAVEX.EVRERA.Funciones.sqlEscape(SEERCConceptoAlus)), String.Empty, DataViewRowState.CurrentRows)
                    If Not ConceptosRows Is Nothing Then
                        If ConceptosRows.Length > 0 Then
                            Return True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Dim _message As String = String.Format("> Error al validar el codigo del concepto. {0}", ex.Message)
            Console.WriteLine(_message)
            Throw New Exception(_message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Import for a third layout. Dates come from columns 5 and 9, observations from 0, 2, 5 and 9,
    ''' and concepts from description column 36 and amount column 37. NumeroOrden comes from column
    ''' 39 when column 38 holds TMP, otherwise from column 41. The pre-invoice is saved and the
    ''' source moved to Procesados whether or not any detail line was produced, and no connection
    ''' string is given to the BALs.
    ''' </summary>
    Public Function GetDataXLSTampico(ByVal fileInfo As FileInfo) As CLS_OperacionInfo
        Dim _result As CLS_OperacionInfo = Nothing
        Dim dtArchivoCSV As DataTable
        dtArchivoCSV = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetCSVFileData(fileInfo.FullName)

        Dim dtsBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(MOD_BookNames.GetEaasyBooksName)
        dtHeaders = dtsBook.HeaderTable

        If dtArchivoCSV Is Nothing OrElse
            dtArchivoCSV.Rows.Count <= 0 Then
            MessageBox.Show("No hay conceptos disponibles en el archivo: " & fileInfo.Name & ".")
            Return _result
        End If

        Dim ConfiguracionGalbedexOnQ As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_GalbedexOnQInfo
        Dim GalbedexOnQBal As New CLS_GalbedexOnQBAL
        ConfiguracionGalbedexOnQ = GalbedexOnQBal.LoadGeneralConfiguracion
        ' The configuration is loaded through two instances, and again for the series lookup
        ' below, so each read goes to the DAO. The input path comes from this second instance.
        Dim ConfiguracionBal As New CLS_GalbedexOnQBAL
        Dim InputPath As String = ConfiguracionBal.LoadGeneralConfiguracion.DirectorioDeEntrada

        'LOG DIRECTORIO DE ENTRADA'
        MOD_General.gSystemConfig.InputDirectory = InputPath
        'LOG DIRECTORIO DE ENTRADA'

        InputPath = mod_path_(InputPath.Trim)

        If Not Directory.Exists(InputPath) Then
            MessageBox.Show("No es posible obtener el directorio de entrada: " & InputPath)
            Return _result
        End If

        Dim prefactura As New CLS_OperacionInfo
        Dim series As CLS_SerieInfo
        prefactura.FechaFactura = Now()
        prefactura.FormaPago = "EFECTIVO"
        prefactura.CondicionesPago = "CONTADO"
        prefactura.MetodoPago = "EFECTIVO"
        prefactura.Moneda = "Pesos"
        prefactura.Paridad = 1
        Dim Fechadelaentrada, FechaSalida As Date
        '---------------------------
        Dim fechaSplit As Array

        If Not IsDBNull(dtArchivoCSV.Rows(0)(5)) Then
            fechaSplit = Split(dtArchivoCSV.Rows(0)(5).ToString.Trim, "/")
            If IsDate(comprobarFechaInicial(fechaSplit)) Then
                Fechadelaentrada = comprobarFechaInicial(fechaSplit)
            Else
                Fechadelaentrada = Today
            End If
        Else
            Fechadelaentrada = Today
        End If
        If Not IsDBNull(dtArchivoCSV.Rows(0)(9)) Then
            fechaSplit = Split(dtArchivoCSV.Rows(0)(9).ToString.Trim, "/")

            If IsDate(comprobarFechaFinal(fechaSplit)) Then
                FechaSalida = comprobarFechaFinal(fechaSplit)
            Else
                FechaSalida = Today
            End If
        Else
            FechaSalida = Today
        End If
        '-----------------------------

        prefactura.TasaIva = ConfiguracionGalbedexOnQ.IVA
        prefactura.ISHPorciento = ConfiguracionGalbedexOnQ.ISH
        prefactura.ExtraNumerico2 = ConfiguracionGalbedexOnQ.TipoCuenta
        prefactura.Observaciones1 = "ESTANCIA DEL " & Fechadelaentrada.Day & " DE " & UCase(MonthName(Fechadelaentrada.Month)) & " AL " & FechaSalida.Day & " DE " & UCase(MonthName(FechaSalida.Month))
        prefactura.Observaciones2 = dtArchivoCSV.Rows(0)(0).ToString.Trim
        prefactura.Observaciones3 = dtArchivoCSV.Rows(0)(2).ToString.Trim
        prefactura.Observaciones4 = dtArchivoCSV.Rows(0)(5).ToString.Trim
        prefactura.Observaciones5 = dtArchivoCSV.Rows(0)(9).ToString.Trim
        ' The TMP test is on the first row only, so the whole export uses one order-number column.
        If dtArchivoCSV.Rows(0)(38).ToString.Trim = "TMP" Then
            prefactura.NumeroOrden = dtArchivoCSV.Rows(0)(39).ToString.Trim
        Else
            prefactura.NumeroOrden = dtArchivoCSV.Rows(0)(41).ToString.Trim
        End If
        Dim incluirImportesCero As Boolean = True

        ' Concepts are classified inline here rather than through the helpers; only rows with text
        ' in column 36 are considered.
        For Each row As DataRow In dtArchivoCSV.Rows
            If Not String.IsNullOrEmpty(row(36).ToString.Trim) Then
                Dim ImporteConcepto As Double = 0
                If Not String.IsNullOrEmpty(row(37).ToString.Trim) AndAlso IsNumeric(row(37).ToString.Trim) Then
                    ImporteConcepto = row(37)
                End If
                ' Only numeric amounts above zero are processed; empty, non-numeric, zero or
                ' negative amounts skip the row.
                If ImporteConcepto > 0 Then
                    Dim ConceptoCaracteresPermitidos As String = CaracteresPermitidos(row(36).ToString.Trim)
                    Dim rows() As DataRow
                    rows = dtHeaders.Select("DESCRIPTION LIKE '%" + LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(ConceptoCaracteresPermitidos, 1, 6)) + "%';")
                    If Not rows Is Nothing AndAlso rows.Length > 0 Then
                        Dim Clasificacion As String = rows(0)("EXTRA_ALFA_01").ToString
                        Dim ConceptoTipo As Int16 = Convert.ToInt16(IIf(IsDBNull(rows(0)("EXTRA_NUMERIC_01").ToString), "0", rows(0)("EXTRA_NUMERIC_01").ToString))
                        ' The raw cell from column 37 is added here rather than ImporteConcepto.
                        ' ISH, Extras (added to TotalIva), No Facturable and Sujeto a RI change
                        ' header totals only.
                        If Clasificacion = "ISH" Then
                            prefactura.ISHImporte += row(37)
                        ElseIf Clasificacion = "Extras" Then
                            prefactura.TotalIva += row(37)
                        ElseIf Clasificacion = "No Facturable" Or Clasificacion = "Sujeto a RI" Then
                            prefactura.ExtraNumerico1 += row(37)
                        ElseIf Not Clasificacion = "ISH" And Not Clasificacion = "Extras" And Not Clasificacion = "No Facturable" And Not Clasificacion = "Sujeto a RI" And Not Clasificacion = "Por amortizar" Then
                            Dim concepto As New CLS_OperacionDetalleInfo
                            concepto.Cantidad = 1
                            concepto.Identificacion = rows(0)("EXTRA_ALFA_01").ToString
                            concepto.ValorUnitario = row(37)
                            concepto.Descripcion = rows(0)("Concepto").ToString
                            concepto.ExtraNumerico1 = rows(0)("MontoIVA").ToString
                            concepto.Unidades = "Servicio"

                            If ConceptoTipo = 0 Then
                                concepto.Importe = row(37)
                            ElseIf ConceptoTipo = 1 Then
                                ' Tax types use the rates as stored, without dividing by 100: net
                                ' = amount − amount × TasaIva. With a stored rate of 0.16, 100
                                ' gives 84 and adds 16 to TotalIva. Type 2 also subtracts amount ×
                                ' ExtraNumerico2 and adds that part to ExtraNumerico1, but adds
                                ' nothing to TotalIva.
                                concepto.Importe = row(37) - (Convert.ToDouble(row(37)) * Convert.ToDouble(prefactura.TasaIva))
                                prefactura.TotalIva += Convert.ToDouble(row(37)) * Convert.ToDouble(prefactura.TasaIva)
                            ElseIf ConceptoTipo = 2 Then
                                concepto.Importe = row(37) - (Convert.ToDouble(row(37)) * Convert.ToDouble(prefactura.TasaIva)) - (Convert.ToDouble(row(37)) * Convert.ToDouble(prefactura.ExtraNumerico2))
                                prefactura.ExtraNumerico1 += Convert.ToDouble(row(37)) * Convert.ToDouble(prefactura.ExtraNumerico2)
                            Else
                                concepto.Importe = row(37)
                            End If
                            ' The concept is added only when the counter reaches the row count of
                            ' the details table, that is, when every row's RFC differs from the
                            ' concept's identification. With an empty details table the loop body
                            ' never runs, and the concept is not added. Subtotal grows by the
                            ' gross amount from column 37.
                            Dim ExisteConcepto As Integer = 0
                            For Each otro As DataRow In ConfiguracionBal.GetDetailsTable.Rows
                                If otro("RFC") <> concepto.Identificacion And concepto.Cantidad > 0 Then
                                    ExisteConcepto += 1
                                    If otro.Table.Rows.Count = ExisteConcepto Then
                                        prefactura.Detalle.Add(concepto)
                                        prefactura.Subtotal += row(37)
                                    End If
                                End If
                            Next
                            ExisteConcepto = 0
                        End If
                    Else
                        ' A description with no catalogue match becomes a line with an empty
                        ' identification and goes through the same details-table count, so a
                        ' details row whose RFC is empty keeps every such line out.
                        Dim concepto As New CLS_OperacionDetalleInfo
                        concepto.Cantidad = 1
                        concepto.Identificacion = String.Empty
                        concepto.ValorUnitario = row(37)
                        concepto.Descripcion = row(36).ToString.Trim
                        concepto.Importe = row(37)
                        concepto.ExtraNumerico1 = 0
                        concepto.Unidades = "Servicio"
                        Dim ExisteConcepto As Integer = 0
                        For Each otro As DataRow In ConfiguracionBal.GetDetailsTable.Rows
                            If otro("RFC") <> concepto.Identificacion And concepto.Cantidad > 0 Then
                                ExisteConcepto += 1
                                If otro.Table.Rows.Count = ExisteConcepto Then
                                    prefactura.Detalle.Add(concepto)
                                    prefactura.Subtotal += row(37)
                                End If
                            End If
                        Next
                        ExisteConcepto = 0
                    End If
                End If
            End If
        Next
        If Not incluirImportesCero Then
            Exit Function
        End If

        ' The totals and the save follow without any check on the number of detail lines, so an
        ' export with no qualifying concepts still goes to Save.
        prefactura.TotalImporte = prefactura.Subtotal + prefactura.ISHImporte + prefactura.TotalIva

        series = New CLS_SerieInfo
        Dim serieb As New CLS_SerieBAL
        ' The configuration is read twice more here, once for the test and once for the value,
        ' each through the DAO.
        series = serieb.GetSeriesBySerie(IIf(Not IsDBNull(ConfiguracionBal.LoadGeneralConfiguracion.Serie.ToString), ConfiguracionBal.LoadGeneralConfiguracion.Serie.ToString, serieb.GetSerie(1)))


        Dim sucursal As New CLS_SurcursalInfo

        Dim sucursalbal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL

        ' As on the other paths, the branch is the one with id 1.
        sucursal = sucursalbal.GetSucursal(1)
        prefactura.BookId = series.BookId
        prefactura.Sucursal = sucursal
        Dim prefacturaBAL = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionBAL
        prefacturaBAL.Save(series, prefactura)


        ' The processed folder sits under the trimmed, normalised input path, and an existing file
        ' of the same name is deleted before the move.
        Dim InputDirectory As String = InputPath & "\Procesados"
        If Not Directory.Exists(InputDirectory) Then
            Directory.CreateDirectory(InputDirectory)
        End If
        Dim OutputPath As String = IO.Path.Combine(InputDirectory, fileInfo.Name)

        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        IO.File.Move(fileInfo.FullName, OutputPath)

        Return _result
    End Function
    ''' <summary>
    ''' Rebuilds a date split on slashes as text for CDate. When the third part is longer than four
    ''' characters, such as a year followed by a time, the parts keep their order: 5/3/2024 10:00
    ''' gives 05/03/2024. Otherwise the first two parts swap: 5/3/2024 gives 03/05/2024. Only the
    ''' first four characters of the third part are kept, and single digits are zero-padded. Fewer
    ''' than three parts, or text CDate cannot read, return today.
    ''' </summary>
    Public Function comprobarFechaInicial(ByVal FechaInicialArray As Array) As Date
        Dim FechaInicial As String = String.Empty

        Try
            If FechaInicialArray(2).ToString.Length > 4 Then
                If FechaInicialArray(0).ToString.Length < 2 Then
                    FechaInicial = FechaInicial & "0" & FechaInicialArray(0).ToString & "/"
                Else
                    FechaInicial = FechaInicial & FechaInicialArray(0).ToString & "/"
                End If
                If FechaInicialArray(1).ToString.Length < 2 Then
                    FechaInicial = FechaInicial & "0" & FechaInicialArray(1).ToString & "/"
                Else
                    FechaInicial = FechaInicial & FechaInicialArray(1).ToString & "/"
                End If


                FechaInicial = FechaInicial & Mid(FechaInicialArray(2).ToString, 1, 4)
            Else
                If FechaInicialArray(1).ToString.Length < 2 Then
                    FechaInicial = FechaInicial & "0" & FechaInicialArray(1).ToString & "/"
                Else
                    FechaInicial = FechaInicial & FechaInicialArray(1).ToString & "/"
                End If

                If FechaInicialArray(0).ToString.Length < 2 Then
                    FechaInicial = FechaInicial & "0" & FechaInicialArray(0).ToString & "/"
                Else
                    FechaInicial = FechaInicial & FechaInicialArray(0).ToString & "/"
                End If

                FechaInicial = FechaInicial + Mid(FechaInicialArray(2).ToString, 1, 4)

            End If
            ' CDate reads the rebuilt text in the current culture, so the resulting day and month
            ' depend on that culture's date order.
            Return CDate(FechaInicial)
        Catch ex As Exception
            Return Today
        End Try
    End Function
    ''' <summary>
    ''' Applies the same rebuilding as comprobarFechaInicial to the exit date, so that entry and
    ''' exit dates are read the same way.
    ''' </summary>
    Public Function comprobarFechaFinal(ByVal FechaFinalArray As Array) As Date
        Dim FechaInicial As String = String.Empty
        Try
            If FechaFinalArray(2).ToString.Length > 4 Then
                If FechaFinalArray(0).ToString.Length < 2 Then
                    FechaInicial = FechaInicial & "0" & FechaFinalArray(0).ToString & "/"
                Else
                    FechaInicial = FechaInicial & FechaFinalArray(0).ToString & "/"
                End If
                If FechaFinalArray(1).ToString.Length < 2 Then
                    FechaInicial = FechaInicial & "0" & FechaFinalArray(1).ToString & "/"
                Else
                    FechaInicial = FechaInicial & FechaFinalArray(1).ToString & "/"
                End If


                FechaInicial = FechaInicial + Mid(FechaFinalArray(2).ToString, 1, 4)
            Else
                If FechaFinalArray(1).ToString.Length < 2 Then
                    FechaInicial = FechaInicial & "0" & FechaFinalArray(1).ToString & "/"
                Else
                    FechaInicial = FechaInicial & FechaFinalArray(1).ToString & "/"
                End If

                If FechaFinalArray(0).ToString.Length < 2 Then
                    FechaInicial = FechaInicial & "0" & FechaFinalArray(0).ToString & "/"
                Else
                    FechaInicial = FechaInicial & FechaFinalArray(0).ToString & "/"
                End If

                FechaInicial = FechaInicial + Mid(FechaFinalArray(2).ToString, 1, 4)

            End If
            Return CDate(FechaInicial)
        Catch ex As Exception
            Return Today
        End Try
    End Function
    ''' <summary>
    ''' Imports one XML export as a pre-invoice. ReadXml with an inferred typed schema turns it into
    ''' tables; Encabezado supplies the header values, and a missing Detalle throws. The name, split
    ''' on underscores, must have at least seven parts. After any save, the source moves into a
    ''' dated folder under the output directory. Any exception moves it to Sin_Exito instead, logs
    ''' the error and returns False. Success returns True even when no detail line produced a save.
    ''' </summary>
    Public Function ImportXML(ByVal fileInfo As IO.FileInfo, ByVal RenvovikOnQConfigInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_GalbedexOnQInfo) As Object
        Try
            Dim prefactura As CLS_OperacionInfo
            Dim CFDIDataSet As DataSet = Nothing
            Dim HilltonDataTable As DataTable = Nothing
            Dim DetailDataTable As DataTable = Nothing
            ' Set when any detail row's Columna6 is exactly Efectivo. It later selects the CXC
            ' series and the payment method 01.
            Dim incluirEfectivo As Boolean = False

            If RenvovikOnQConfigInfo Is Nothing Then RenvovikOnQConfigInfo = LoadGeneralConfiguracion()

            Dim dtsBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(MOD_BookNames.GetEaasyBooksName)
            dtHeaders = dtsBook.HeaderTable

            ' For an empty source no tables are read and HilltonDataTable stays Nothing, so the
            ' first header access below throws and the error path runs.
            If Not fileInfo Is Nothing AndAlso fileInfo.Length > 0 Then
                Dim CFDIFileInfo = New FileInfo(fileInfo.FullName)
                CFDIDataSet = New DataSet
                ' InferTypedSchema gives numeric columns numeric types, which the sign test and
                ' the negation on Columna14 below rely on.
                CFDIDataSet.ReadXml(CFDIFileInfo.FullName, System.Data.XmlReadMode.InferTypedSchema)

                If Not CFDIDataSet Is Nothing Then
                    If CFDIDataSet.Tables.Count > 0 Then
                        ' Encabezado is read from its first row only, through every header access
                        ' that follows.
                        HilltonDataTable = CFDIDataSet.Tables("Encabezado")
                        DetailDataTable = CFDIDataSet.Tables("Detalle")

                        If DetailDataTable Is Nothing Then
                            Throw New Exception("No Exite un Detalle en la Tabla")
                        End If

                    End If
                End If
            End If

            Dim fileinfoSplit() As String = fileInfo.Name.Split("_"c)
            prefactura = New CLS_OperacionInfo
            prefactura.FechaFactura = Now()
            prefactura.FormaPago = "EFECTIVO"
            prefactura.CondicionesPago = "CONTADO"
            prefactura.MetodoPago = "EFECTIVO"


            ' Header values are taken only when their column exists, so a header without Moneda
            ' leaves the currency unset rather than failing.
            If HilltonDataTable.Columns.Contains("Moneda") Then prefactura.Moneda = HilltonDataTable.Rows(0)("Moneda").ToString.Trim

            prefactura.Paridad = 1

            If HilltonDataTable.Columns.Contains("Rfc") Then prefactura.Receptor.Rfc = HilltonDataTable.Rows(0)("Rfc").ToString.Trim
            ' Example: parts A_B_C_D_E_F_G.xml give fileinfoSplit(5) = F and fileinfoSplit(6) =
            ' G.xml, so Observaciones9 becomes G. A name with fewer than seven parts throws here
            ' and takes the error path.
            prefactura.Observaciones9 = fileinfoSplit(6).Split("."c)(0)
            '-Se agrego para sustituir la tabla ClientesAutorizados.dbf

            If HilltonDataTable.Columns.Contains("Email") Then prefactura.Receptor.Email = HilltonDataTable.Rows(0)("Email").ToString.Trim
            ' When the header supplies an RFC, the receptor's names, fiscal address and client key
            ' are copied from the first client in the client book with that RFC. When no client
            ' matches, the commercial name becomes Cliente no Encontrado and the rest stays empty.
            If Not prefactura.Receptor.Rfc.Trim = String.Empty Then
                Dim clientbal As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
                Dim cliente As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo)
                Dim cliente_ = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo
                cliente_.RFC = prefactura.Receptor.Rfc
                cliente = clientbal.FindBy(cliente_)
                If Not IsNothing(cliente) AndAlso cliente.Count > 0 Then
                    prefactura.Receptor.RazonSocial = cliente(0).RazonSocial
                    prefactura.Receptor.NombreComercial = cliente(0).NombreComercial
                    prefactura.Receptor.DomicilioFical.Calle = cliente(0).Calle
                    prefactura.Receptor.DomicilioFical.Colonia = cliente(0).Colonia
                    prefactura.Receptor.DomicilioFical.noExterior = cliente(0).NoExterior
                    prefactura.Receptor.DomicilioFical.Municipio = cliente(0).Municipio
                    prefactura.Receptor.DomicilioFical.Estado = cliente(0).Estado
                    prefactura.Receptor.DomicilioFical.Pais = cliente(0).Pais
                    prefactura.Receptor.DomicilioFical.CodigoPostal = cliente(0).CodigoPostal
                    prefactura.Receptor.ClaveCliente = cliente(0).ClaveCliente

                Else
                    prefactura.Receptor.NombreComercial = "Cliente no Encontrado"
                End If
            End If

            Dim FechaEntrada As Date
            Dim FechaSalida As Date

            ' Each date is parsed only when its column exists and is not null; either missing
            ' case, or an unreadable value, falls back to today.
            If HilltonDataTable.Columns.Contains("FechadeEntrada") Then
                '---------------------------
                If Not IsDBNull(HilltonDataTable(0)("FechadeEntrada")) Then
                    If IsDate(comprobarFechaInicial(Split(HilltonDataTable(0)("FechadeEntrada").ToString.Trim, "/"))) Then
                        FechaEntrada = comprobarFechaInicial(Split(HilltonDataTable(0)("FechadeEntrada").ToString.Trim, "/"))
                    Else
                        FechaEntrada = Today
                    End If
                Else
                    FechaEntrada = Today
                End If
            Else
                FechaEntrada = Today
            End If
            If HilltonDataTable.Columns.Contains("FechaSalida") Then
                '-----------------------------
                If Not IsDBNull(HilltonDataTable(0)("FechaSalida")) Then
                    If IsDate(comprobarFechaFinal(Split(HilltonDataTable(0)("FechaSalida").ToString.Trim, "/"))) Then
                        FechaSalida = comprobarFechaFinal(Split(HilltonDataTable(0)("FechaSalida").ToString.Trim, "/"))
                    Else
                        FechaSalida = Today
                    End If
                Else
                    FechaSalida = Today
                End If
            Else
                FechaSalida = Today
            End If

            prefactura.TasaIva = RenvovikOnQConfigInfo.IVA
            prefactura.ISHPorciento = RenvovikOnQConfigInfo.ISH
            prefactura.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta
            ' The stay text is written only when TipoBusqueda is 0; any other search mode leaves
            ' Observaciones1 empty.
            If RenvovikOnQConfigInfo.TipoBusqueda = 0 Then
                prefactura.Observaciones1 = String.Format("ESTANCIA DEL {0} DE {1} AL {2} DE {3} ",
                                                          FechaEntrada.Day,
                                                          UCase(MonthName(FechaEntrada.Month)),
                                                          FechaSalida.Day,
                                                          UCase(MonthName(FechaSalida.Month)))
            Else
                prefactura.Observaciones1 = String.Empty
            End If


            Dim Hotel_NumeroSucursal As String = String.Empty
            Dim Hotel_Sucursal As String = String.Empty

            '-----------------------------Llenamos Las Observaciones-------------------------------------
            If HilltonDataTable.Columns.Contains("NumeroSucursal") Then _
                Hotel_NumeroSucursal = HilltonDataTable.Rows(0)("NumeroSucursal").ToString.Trim
            If HilltonDataTable.Columns.Contains("Sucursal") Then _
                Hotel_Sucursal = HilltonDataTable.Rows(0)("Sucursal").ToString.Trim
            ' Example: NumeroSucursal 12 and Sucursal Centro give 12 Centro; a missing column
            ' leaves its part empty, so the text can start or end with a space.
            prefactura.Observaciones2 = String.Format("{0} {1}", Hotel_NumeroSucursal, Hotel_Sucursal)

            If HilltonDataTable.Columns.Contains("Estacion") Then _
                prefactura.Observaciones3 = HilltonDataTable.Rows(0)("Estacion").ToString.Trim
            ' Observaciones4 and 5 keep the date cells as text rather than the parsed dates. A
            ' missing column gives today's date as yyyyMMdd.
            prefactura.Observaciones4 = If(HilltonDataTable.Columns.Contains("FechadeEntrada") = False,
                                            Today.ToString("yyyyMMdd").Replace("/", String.Empty),
                                            HilltonDataTable.Rows(0)("FechadeEntrada").ToString.Trim)

            prefactura.Observaciones5 = If(HilltonDataTable.Columns.Contains("FechaSalida") = False,
                                            Today.ToString("yyyyMMdd").Replace("/", String.Empty),
                                            HilltonDataTable.Rows(0)("FechaSalida").ToString.Trim)

            '-----------------------------Fin de Llenado de Observaciones------------------------------------------------

            If HilltonDataTable.Columns.Contains("NoFactura") Then
                ' Example: name part F, NoFactura 123 and Estacion 7 give F12307 as both
                ' NumeroControl and NumeroOrden.
                prefactura.NumeroControl =
                    String.Concat(fileinfoSplit(5).ToString, HilltonDataTable.Rows(0)("NoFactura").ToString.Trim,
                                  "0", HilltonDataTable.Rows(0)("Estacion").ToString.Trim)
            End If

            If HilltonDataTable.Columns.Contains("NoFactura") Then
                prefactura.NumeroOrden = _
                    String.Concat(fileinfoSplit(5).ToString, HilltonDataTable.Rows(0)("NoFactura").ToString.Trim,
                                  "0", HilltonDataTable.Rows(0)("Estacion").ToString.Trim)
            End If

            ' Without NoFactura but with NumeroOrden, the control number is name part 5, then
            ' NumeroOrden, then the current time as yyyyMMddHHmmss, for example F55 followed by
            ' fourteen digits. The order number copies it, and Observaciones3 is replaced by the
            ' raw NumeroOrden.
            If Not HilltonDataTable.Columns.Contains("NoFactura") _
            And HilltonDataTable.Columns.Contains("NumeroOrden") Then
                prefactura.NumeroControl =
                    String.Concat(fileinfoSplit(5).ToString, HilltonDataTable.Rows(0)("NumeroOrden").ToString.Trim,
                                  Now.Year.ToString("0000"),
                                  Now.Month.ToString("00"),
                                  Now.Day.ToString("00"),
                                  Now.Hour.ToString("00"),
                                  Now.Minute.ToString("00"),
                                  Now.Second.ToString("00"))
                prefactura.NumeroOrden = prefactura.NumeroControl
                prefactura.Observaciones3 = HilltonDataTable.Rows(0)("NumeroOrden").ToString.Trim
            End If

            ' Observaciones10 keeps name part 5 on its own, whichever numbering rule ran above.
            prefactura.Observaciones10 = fileinfoSplit(5).ToString

            ' A detail row becomes a concept only when Columna10 is not PAGO and no row shares its
            ' Columna2, Columna3 and Columna7 while holding, in Columna4, the negative size of its
            ' Columna14 amount. Example: amounts of 250 and −250 both search Columna4 = '-250'.
            ' The amount, name and observation come from Columna14, Columna6 and Columna15.
            For Each hilltonRow As DataRow In DetailDataTable.Rows
                Dim SeerchdataRow As String =
                        String.Format("Columna2 = '{0}' And Columna3 = '{1}' And Columna4 = '{2}' And Columna7 = '{3}'",
                                      hilltonRow.Item("Columna2").ToString.Trim,
                                      hilltonRow.Item("Columna3").ToString.Trim,
                                      If(hilltonRow.Item("Columna14") < 0, hilltonRow.Item("Columna14").ToString.Trim,
                                          (hilltonRow.Item("Columna14") * -1).ToString.Trim),
                                      hilltonRow.Item("Columna7").ToString.Trim)

                Dim SernchooeeData() As DataRow = DetailDataTable.Select(SeerchdataRow)

                '----------------------------------------------------------------------------------------------------
                If SernchooeeData Is Nothing OrElse SernchooeeData.Length <= 0 Then
                    If hilltonRow.Item("Columna10").ToString.Trim.ToUpper <> "PAGO" Then
                        Me.AddConceptoAFactura(hilltonRow.Item("Columna6").ToString.Trim,
                                               hilltonRow.Item("Columna14").ToString.Trim,
                                               hilltonRow.Item("Columna15").ToString.Trim,
                                               prefactura,
                                               RenvovikOnQConfigInfo.TipoBusqueda)
                    End If
                End If

                ' The cash test is exact and case-sensitive, while the PAGO test below upper-cases
                ' Columna6 first.
                If hilltonRow.Item("Columna6").ToString.Trim = "Efectivo" Then
                    incluirEfectivo = True
                End If

                ' A Columna6 of PAGO records the card text from Columna16 in NumCtaPago, for
                ' example TARJETA No. 1234.
                If hilltonRow.Item("Columna6").ToString.ToUpper.Trim = "PAGO" Then
                    prefactura.NumCtaPago = String.Format("TARJETA No. {0}", hilltonRow.Item("Columna16"))
                    prefactura.MetodoPago = "01"
                End If
            Next

            'añadido su metododepago
            prefactura.MetodoPago = String.Empty
            Dim buscatarjeta As DataRow()
            buscatarjeta = DetailDataTable.Select("Columna10 = 'Pago'")
            ' The scan covers rows whose Columna10 is exactly Pago. The first one with no row
            ' sharing its Columna2, Columna3 and Columna14 sets MetodoPago to the key the DAO
            ' returns for its Columna6, and the scan stops. When no row qualifies, MetodoPago
            ' stays empty and becomes EFECTIVO below.
            For Each variableRow As DataRow In buscatarjeta
                Dim hilltonRow As DataRow = variableRow

                Dim SeerchdataRow As String = String.Format("Columna2 = '{0}' And Columna3 = '{1}' And Columna14 = '{2}'", hilltonRow.Item("Columna2").ToString.Trim, hilltonRow.Item("Columna3").ToString.Trim, hilltonRow.Item("Columna14").ToString.Trim)
                Dim SernchooeeData() As DataRow = DetailDataTable.Select(SeerchdataRow)

                If SernchooeeData Is Nothing OrElse
                    SernchooeeData.Length <= 0 Then
                    'Creamos la Forma del MEtodo de Pago
                    prefactura.MetodoPago = String.Format("{0}{1}",
                                                          If(prefactura.MetodoPago = String.Empty,
                                                              String.Empty, "%"), GetClaveMetododePago(hilltonRow.Item("Columna6").ToString.Trim))
                    Exit For
                End If
            Next
            '-------------------------------------------------------------------------------------------------------------------------
            If prefactura.MetodoPago = String.Empty Then prefactura.MetodoPago = "EFECTIVO"
            '-------------------------------------------------------------------------------------------------------------------------
            If prefactura.Detalle.Count > 0 Then
                ' With AgruparDetalle equal to 1, lines with the same description are merged into
                ' the first such line, summing Importe and IvaImporte and setting ValorUnitario to
                ' the sum: Hospedaje 100 and Hospedaje 50 become one Hospedaje line of 150. The
                ' first line object is changed in place, and Subtotal is unaffected because the
                ' sum stays the same.
                If RenvovikOnQConfigInfo.AgruparDetalle = 1 Then
                    Dim Modprefactura As New List(Of CLS_OperacionDetalleInfo)
                    For Each Concepto As CLS_OperacionDetalleInfo In prefactura.Detalle
                        Dim Flag As Boolean = False
                        Dim idx As Integer
                        ' Exit For leaves idx on the matching line, and the merge relies on that;
                        ' without a match, idx ends at Count and is not used.
                        For idx = 0 To Modprefactura.Count - 1
                            If Concepto.Descripcion = Modprefactura(idx).Descripcion Then Flag = True : Exit For
                        Next
                        If Flag Then
                            Modprefactura(idx).Importe += Concepto.Importe
                            Modprefactura(idx).IvaImporte += Concepto.IvaImporte
                            Modprefactura(idx).ValorUnitario = Modprefactura(idx).Importe
                        Else
                            Modprefactura.Add(Concepto)
                        End If
                    Next
                    ' The detail list is refilled from the merged list, so its order is the order
                    ' in which each description first appeared.
                    prefactura.Detalle.Clear()
                    For Each Concepto As CLS_OperacionDetalleInfo In Modprefactura
                        prefactura.Detalle.Add(Concepto)
                    Next
                End If
                ' TotalImporte is computed after any merge, from the header totals that the
                ' concept helper accumulated.
                prefactura.TotalImporte = prefactura.Subtotal + prefactura.ISHImporte + prefactura.TotalIva
                Dim series = New CLS_SerieInfo
                'Modificaciones
                Dim serieb = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}

                ' NASADOCUFACTURAK.exe is looked for relative to the current working directory.
                ' When it is present, a cash payment takes SerieCXC and any other invoice takes
                ' Serie. When it is absent, only Serie is used.
                If File.Exists("NASADOCUFACTURAK.exe") Then
                    If incluirEfectivo = True Then
                        series = serieb.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.SerieCXC.ToString), RenvovikOnQConfigInfo.SerieCXC.ToString,
                                 IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString), RenvovikOnQConfigInfo.Serie.ToString, serieb.GetSerie(1))))
                    Else
                        series = serieb.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString), RenvovikOnQConfigInfo.Serie.ToString, serieb.GetSerie(1)))
                    End If
                Else
                    series = serieb.GetSeriesBySerie(RenvovikOnQConfigInfo.Serie.ToString)
                End If
                ' The chosen series is stored on the pre-invoice, and its BookId becomes the book
                ' unless the public-general rule below replaces both.
                prefactura.Serie = series

                Dim sucursal = New CLS_SurcursalInfo
                Dim sucursalbal = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL With {.ConnectionString = Me.ConnectionString}

                sucursal = sucursalbal.GetSucursal(1)
                prefactura.BookId = series.BookId
                prefactura.Sucursal = sucursal

                ' When that program is present, a non-cash invoice whose receptor RFC appears,
                ' ignoring case, inside RFCPublicoGral switches to SeriePublicoGral. An empty
                ' receptor RFC is contained in any text, so it takes this path too.
                If File.Exists("NASADOCUFACTURAK.exe") AndAlso Not incluirEfectivo And RenvovikOnQConfigInfo.RFCPublicoGral.ToString.ToUpper.Contains(prefactura.Receptor.Rfc.ToString.ToUpper) Then
                    series = serieb.GetSeriesBySerie(IIf(Not IsDBNull(RenvovikOnQConfigInfo.SeriePublicoGral.ToString), RenvovikOnQConfigInfo.SeriePublicoGral.ToString, IIf(Not IsDBNull(RenvovikOnQConfigInfo.Serie.ToString), RenvovikOnQConfigInfo.Serie.ToString, serieb.GetSerie(1))))
                    prefactura.Serie = series

                    ' When the lookup returns a positive id, both the pre-invoice and the series
                    ' move to the Cuentas X Cobrar Mixto book; otherwise the series' own book
                    ' stays.
                    Dim bookId_Concentrador = MOD_Funciones.GetBookIdConcentrador("Cuentas X Cobrar Mixto", [GLOBAL].CONFIG.SystemConnectionString)

                    If bookId_Concentrador > 0 Then
                        prefactura.BookId = bookId_Concentrador
                        series.BookId = bookId_Concentrador
                    End If
                End If

                Dim prefacturaBAL = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionBAL
                prefacturaBAL.ConnectionString = Me.ConnectionString
                ' For CFDI 3.3, the payment key built above moves into FormaPago, and MetodoPago
                ' becomes 01 for cash or the single-payment constant otherwise. gGeneralConfig
                ' must already be loaded; AddConceptoAFactura loads it for each concept line it
                ' matches in the catalogue.
                If MOD_General.gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDv33 Then
                    Dim MetodoPagoOriginal As String = prefactura.FormaPago
                    Dim BackMetodoPagoOriginal As String = prefactura.MetodoPago
                    prefactura.FormaPago = BackMetodoPagoOriginal

                    If incluirEfectivo = True Then
                        prefactura.MetodoPago = "01"
                    Else
                        prefactura.MetodoPago = PAGO_EN_UNA_SOLA_EXIBICION
                    End If

                End If

                ' UsoCFDI is set to the same constant on every save from this path.
                prefactura.UsoCFDI = CFDIConsumoFinal

                prefacturaBAL.Save(series, prefactura)
            End If

            ' Processed sources go to a folder named with the current date as yyyyMMdd under the
            ' output directory, created when missing.
            Dim OutputPathModDatFolder As String = String.Empty
            OutputPathModDatFolder = String.Format("{0}\{1}",
                                                   mod_path_(RenvovikOnQConfigInfo.DirectorioDeSalida),
                                                   Format(Now, "yyyyMMdd"), (prefactura.Serie.Serie & "-"))

            If Not Directory.Exists(OutputPathModDatFolder) Then
                Directory.CreateDirectory(OutputPathModDatFolder)
            End If

            Dim OutputPath As String = IO.Path.Combine(OutputPathModDatFolder, fileInfo.Name)

            ' An existing file of the same name is deleted first, because File.Move throws when
            ' the target already exists.
            If File.Exists(OutputPath) Then
                File.Delete(OutputPath)
            End If
            ' The move target joins the folder, as returned by mod_path_, with the source's name.
            IO.File.Move(fileInfo.FullName,
                         String.Format("{0}{1}", mod_path_(OutputPathModDatFolder), fileInfo.Name))

            Return True

        Catch ex As Exception
            ' The error path moves the source into Sin_Exito under the output directory and
            ' records the message in the log book under the current user's id. It also writes the
            ' message to the Windows event log as an Information entry with source Facturak, then
            ' returns False instead of throwing.
            Dim ExceptionMessage = String.Format("No es Posible Importar el Archivo {0}: {1}", fileInfo.Name, ex.Message)
            ex = New CoreException(ex.Message, ExceptionMessage)
            CoreException.CoreException_MoverArchivosImportacion_AError(fileInfo.Name,
                                                                        String.Format("{0}\Sin_Exito",
                                                                                      mod_path_(RenvovikOnQConfigInfo.DirectorioDeSalida)))
            Call New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora().PushBitacora([GLOBAL].gUsuario.ID,
                                                CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Error, ExceptionMessage)
            LORVAVEX.EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog(ExceptionMessage, "Facturak", System.Diagnostics.EventLogEntryType.Information, "Application")

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates a new DAO on each call to map a payment description to its key; ImportXML passes it
    ''' Columna6 of a payment row.
    ''' </summary>
    Public Function GetClaveMetododePago(ByVal DescMetodoPago As String) As String
        Dim dao As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_GalbedexOnQDAO
        Return dao.GetClaveMetododePago(DescMetodoPago)
    End Function
End Class

End Namespace
