' Builds a dashboard as a DataTable from one configuration record. Load copies the record into
' properties. GetInitialPresentation builds the output and accumulator schemas, runs the
' stored-procedure summary, then walks the ordered operation list: value lines are printed into
' _presentation while a one-row accumulator keeps running totals that operations add to, subtract
' from, multiply, divide, snapshot under nVar and reset. GetDrillDownTable later queries the
' workspace table one level deeper for a chosen row and reuses the presentation and accumulator
' schemas, so a GetInitialPresentation call has to come first. Shared helpers search records,
' export a table to two folders and quote values for the dynamic SQL.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess


Namespace eBook.BusinessLayer
''' <summary>
''' Holds mutable per-run state (_presentation, _acumulator, _operationConfig and the lazily filled
''' column lists), so each GetInitialPresentation call rebuilds the presentation and accumulator and
''' replaces what an earlier call produced.
''' </summary>
Public Class CLS_DashBoard
    ''' <summary>
    ''' Load turns the Estatus text ACTIVO or ELIMINADO (trimmed, case-insensitive) into these
    ''' values and FindBy writes them back as the same uppercase words; any other text leaves Status
    ''' as it was.
    ''' </summary>
    Public Enum eStatus
        Active = 0
        Deleted = 1
    End Enum
    ''' <summary>
    ''' Load maps ForRep20 text MENU and REP to these values (trimmed, case-insensitive) and FindBy
    ''' writes them back as MENU or REP.
    ''' </summary>
    Public Enum eMenuType
        Menu = 0
        DashBoard = 1
    End Enum

#Region "Properties"

    ''' <summary>
    ''' The record this dashboard was loaded from. Its presence gates the lazy load of
    ''' ColumnsConfiguration and the whole of GetInitialPresentation, and the WorkSpaceId setter
    ''' writes back into it.
    ''' </summary>
    Private _entity As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_EFCONF20
    ''' <summary>
    ''' Filled by GetInitialPresentation from the entity and consumed by Load_OperationConfig in
    ''' list order, so the order of this list is the order of the printed rows.
    ''' </summary>
    Private _operationConfig As List(Of CLS_DashBoardOperationConfig)
    ''' <summary>
    ''' Output table rebuilt by Create_Presentation_DT_Structure. GetDrillDownTable clones its
    ''' schema, so it stays Nothing until GetInitialPresentation has run.
    ''' </summary>
    Private _presentation As DataTable
    ''' <summary>
    ''' Id del dashboard, presentación o menú (BXP20)
    ''' </summary>
    Private _id As Integer
    ''' <summary>
    ''' Nombre de la presentación ("NOM20")
    ''' </summary>
    Private _name As String = String.Empty
    ''' <summary>
    ''' Permite personalizar la prompt que permite acceder a cada detalle (PROMPT20)
    ''' </summary>
    Private _prompt As String
    ''' <summary>
    ''' Nombre de la tabla de configuración
    ''' </summary>
    Private _configurationTable As String = String.Empty
    ''' <summary>
    ''' Id del cuadro de mando padre, 0 si es dashboard de menú o dashboard de negocios (MENU20)
    ''' </summary>
    Private _parentId As Integer
    ''' <summary>
    ''' Estado del dashboard ("Activo" o "Eliminado")
    ''' </summary>
    Private _status As eStatus
    ''' <summary>
    ''' Tipo de cuadro de mando Menu o Dashboard ("menu" o "reporte")
    ''' </summary>
    Private _menuType As eMenuType
    ''' <summary>
    ''' Espacio de trabajo asociado a la presentación o cuadro de mando ( BLOQ20 )
    ''' </summary>
    Private _workSpaceId As Integer
    ''' <summary>
    ''' Ruta del formáto excel original de la presentación de negocios ("RUTA20")
    ''' </summary>
    Private _excelPath As String = String.Empty
    ''' <summary>
    ''' Ruta del archivo de excel de presentación de negocios formateado
    ''' </summary>
    Private _formattedXlsFullPath As String = String.Empty
    ''' <summary>
    ''' Reporte de Crystal Reports con Detalle por clave de cuenta
    ''' </summary>
    Private _crystalReport As String = String.Empty
    ''' <summary>
    ''' Si tiene activado el check box Maximo Detalle de ElnoroERP
    ''' </summary>
    Private _maximoDetalleElnoroERP As Boolean = False
    ''' <summary>
    ''' Id del reporte asignado en ElnoroERP
    ''' </summary>
    Private _idReportElnoroERP As Integer = 0
    ''' <summary>
    ''' Indica si el archivo de presentación formateada fue guardado ("PUB20")
    ''' </summary>
    Private _formattedXlsIsPublished As Boolean
    ''' <summary>
    ''' Nombre del procedimiento Almacenado ("PROCEDURE20")
    ''' </summary>
    Private _storedProcedureName As String = String.Empty
    ''' <summary>
    ''' When greater than 0 and DocumentIdColumnName is set, a full-depth drill-down key returns a
    ''' document id instead of a table.
    ''' </summary>
    Private _detailsBookId As Integer
    ''' <summary>
    ''' Copied from VistaDet20 by Load and used by FindBy as a search criterion when it differs from
    ''' 0.
    ''' </summary>
    Private _detailViewId As Integer

    ''' <summary>
    ''' Columna que contiene las llaves que enlazan el readaps en la estructura completa o con cualquier tabla del espacio de trabajo
    ''' </summary>
    Private _documentIdColumnName As String = String.Empty
    Private _allowZeros As Boolean
    ''' <summary>
    ''' Contiene el Detalles de la Estructura de Encabezados para realizar los Agrupadores de Nivel
    ''' </summary>
    Private _columnsConfiguration As List(Of CLS_DashBoard_ColumnConfiguration)
    ''' <summary>
    ''' Filtered once from ColumnsConfiguration. Its order decides which part of a level key belongs
    ''' to which column in BuildText and GetDrillDownTable.
    ''' </summary>
    Private _levelColumns As List(Of CLS_DashBoard_ColumnConfiguration)
    ''' <summary>
    ''' Only the first entry is ever read, as the single column that a non-empty department filters
    ''' on.
    ''' </summary>
    Private _departmentColumns As List(Of CLS_DashBoard_ColumnConfiguration)
    ''' <summary>
    ''' Each entry gives _presentation a Double value column plus a percent column, and gives
    ''' _acumulator one Double column of the same name.
    ''' </summary>
    Private _dataColumns As List(Of CLS_DashBoard_ColumnConfiguration)
    ''' <summary>
    ''' Each entry with both a name and a description becomes an expression column of _presentation.
    ''' </summary>
    Private _formulaColumns As List(Of CLS_DashBoard_ColumnConfiguration)

    ''' <summary>
    ''' Resolved lazily from WorkSpaceId; its TableName is the FROM table of every workspace query
    ''' here.
    ''' </summary>
    Private _workSpace As CLS_WorkSpace
    ''' <summary>
    ''' One-row running total with one Double column per data column. Its schema is the template for
    ''' every intermediate table built by GetNivelDLike, BuildText and GetDrillDownTable, so all
    ''' value tables line up by column name.
    ''' </summary>
    Private _acumulator As DataTable
#End Region


#Region "Constructor"
    ''' <summary>
    ''' Leaves _entity Nothing, so ColumnsConfiguration does not lazy-load and
    ''' GetInitialPresentation returns Nothing. FindBy uses such an instance as its baseline of
    ''' default values.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Hands a CLS_EFCONF20 built from the id to Load.
    ''' </summary>
    Public Sub New(ByVal Id As Integer)
        Me.Load(New CLS_EFCONF20(Id))
    End Sub
    ''' <summary>
    ''' A Nothing record is accepted: Load then sets nothing and the instance behaves like one built
    ''' with New().
    ''' </summary>
    Public Sub New(ByVal DashBoard As CLS_EFCONF20)
        Me.Load(DashBoard)
    End Sub
#End Region

#Region "Getters And Setters"
    Public Property Id As Integer
        Get
            Id = _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property
    Public Property Name As String
        Get
            Name = _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public Property Prompt As String
        Get
            Prompt = _prompt
        End Get
        Set(value As String)
            _prompt = value
        End Set
    End Property
    Public Property ConfigurationTable As String
        Get
            ConfigurationTable = _configurationTable
        End Get
        Set(value As String)
            _configurationTable = value
        End Set
    End Property
    Public Property ParentId As Integer
        Get
            ParentId = _parentId
        End Get
        Set(value As Integer)
            _parentId = value
        End Set
    End Property
    Public Property Status As eStatus
        Get
            Status = _status
        End Get
        Set(value As eStatus)
            _status = value
        End Set
    End Property
    Public Property MenuType As eMenuType
        Get
            MenuType = _menuType
        End Get
        Set(value As eMenuType)
            _menuType = value
        End Set
    End Property
    ''' <summary>
    ''' Besides the field, the setter writes the id into _entity.Cvebloq20 when a record is loaded.
    ''' The cached _workSpace is not reset, so a WorkSpace already read keeps pointing to the old
    ''' workspace.
    ''' </summary>
    Public Property WorkSpaceId As Integer
        Get
            WorkSpaceId = _workSpaceId
        End Get
        Set(value As Integer)
            _workSpaceId = value
            If _entity IsNot Nothing Then
                _entity.Cvebloq20 = value
            End If
        End Set
    End Property
    Public Property ExcelPath As String
        Get
            ExcelPath = _excelPath
        End Get
        Set(value As String)
            _excelPath = value
        End Set
    End Property
    Public Property FormattedXlsFullPath As String
        Get
            FormattedXlsFullPath = _formattedXlsFullPath
        End Get
        Set(value As String)
            _formattedXlsFullPath = value
        End Set
    End Property
    Public Property CrystalReport As String
        Get
            CrystalReport = _crystalReport
        End Get
        Set(value As String)
            _crystalReport = value
        End Set
    End Property
    Public Property maximoDetalleElnoroERP As Boolean
        Get
            maximoDetalleElnoroERP = _maximoDetalleElnoroERP
        End Get
        Set(value As Boolean)
            _maximoDetalleElnoroERP = value
        End Set
    End Property
    Public Property idReportElnoroERP As Integer
        Get
            idReportElnoroERP = _idReportElnoroERP
        End Get
        Set(value As Integer)
            _idReportElnoroERP = value
        End Set
    End Property
    Public Property FormattedXlsIsPublished As Boolean
        Get
            FormattedXlsIsPublished = _formattedXlsIsPublished
        End Get
        Set(ByVal value As Boolean)
            _formattedXlsIsPublished = value
        End Set
    End Property
    ''' <summary>
    ''' Nombre del procedimiento utilizado en la configuración
    ''' </summary>
    Public Property StoredProcedureName As String
        Get
            StoredProcedureName = _storedProcedureName
        End Get
        Set(ByVal value As String)
            _storedProcedureName = value
        End Set
    End Property
    Public Property DetailsBookId As Integer
        Get
            DetailsBookId = _detailsBookId
        End Get
        Set(value As Integer)
            _detailsBookId = value
        End Set
    End Property
    Public Property DetailViewId As Integer
        Get
            DetailViewId = _detailViewId
        End Get
        Set(value As Integer)
            _detailViewId = value
        End Set
    End Property
    Public Property DocumentIdColumnName As String
        Get
            DocumentIdColumnName = _documentIdColumnName
        End Get
        Set(value As String)
            _documentIdColumnName = value
        End Set
    End Property
    Public Property AllowZeros As Boolean
        Get
            AllowZeros = _allowZeros
        End Get
        Set(value As Boolean)
            _allowZeros = value
        End Set
    End Property
    Public Property ColumnsConfiguration As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            ' Loads once, filtered by this dashboard's Id, and only when a record was loaded. If
            ' FindBy yields Nothing, the load is tried again on each read; once a list is cached
            ' it is not refreshed.
            If _columnsConfiguration Is Nothing AndAlso _entity IsNot Nothing Then
                Dim params As New CLS_DashBoard_ColumnConfiguration
                params.DashBoardId = Me.Id
                _columnsConfiguration = CLS_DashBoard_ColumnConfiguration.FindBy(params)
            End If
            Return _columnsConfiguration
        End Get
        Set(value As List(Of CLS_DashBoard_ColumnConfiguration))
            _columnsConfiguration = value
        End Set
    End Property

    Public ReadOnly Property LevelColumns As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            ' Built once from ColumnsConfiguration and kept. Assigning ColumnsConfiguration later
            ' does not rebuild this list or the department, data and formula lists.
            If _levelColumns Is Nothing AndAlso ColumnsConfiguration IsNot Nothing Then
                _levelColumns = New List(Of CLS_DashBoard_ColumnConfiguration)
                For Each itm As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration

                    If itm IsNot Nothing AndAlso itm.ColumnType = CLS_DashBoard_ColumnConfiguration.eConfigurationType.Level Then
                        _levelColumns.Add(itm)
                    End If

                Next
            End If
            Return _levelColumns
        End Get

    End Property
    Public ReadOnly Property DepartmentColumns As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            If _departmentColumns Is Nothing AndAlso ColumnsConfiguration IsNot Nothing Then
                _departmentColumns = New List(Of CLS_DashBoard_ColumnConfiguration)
                For Each itm As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration

                    If itm IsNot Nothing AndAlso itm.ColumnType = CLS_DashBoard_ColumnConfiguration.eConfigurationType.Department Then
                        _departmentColumns.Add(itm)
                    End If

                Next
            End If
            Return _departmentColumns
        End Get

    End Property
    ''' <summary>
    ''' Unlike the other filtered lists, this one stays Nothing when the configuration list is
    ''' empty, which is why callers test it for Nothing before reading Count.
    ''' </summary>
    Public ReadOnly Property DataColumns As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            If _dataColumns Is Nothing AndAlso ColumnsConfiguration IsNot Nothing AndAlso ColumnsConfiguration.Count > 0 Then
                _dataColumns = New List(Of CLS_DashBoard_ColumnConfiguration)
                For Each itm As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration

                    If itm IsNot Nothing AndAlso itm.ColumnType = CLS_DashBoard_ColumnConfiguration.eConfigurationType.Data Then
                        _dataColumns.Add(itm)
                    End If

                Next
            End If
            Return _dataColumns
        End Get

    End Property
    Public ReadOnly Property FormulaColumns As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            ' Null entries are skipped, as in the other filtered lists.
            If _formulaColumns Is Nothing AndAlso ColumnsConfiguration IsNot Nothing Then
                _formulaColumns = New List(Of CLS_DashBoard_ColumnConfiguration)
                For Each itm As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration

                    If itm IsNot Nothing AndAlso itm.ColumnType = CLS_DashBoard_ColumnConfiguration.eConfigurationType.Formula Then
                        _formulaColumns.Add(itm)
                    End If

                Next
            End If
            Return _formulaColumns
        End Get


    End Property
    Public Property WorkSpace As CLS_WorkSpace
        Get
            ' A WorkSpaceId of 0 or less leaves this Nothing, and every path that reads
            ' WorkSpace.TableName then fails with the wrapped error of its method.
            If _workSpace Is Nothing AndAlso WorkSpaceId > 0 Then
                _workSpace = New CLS_WorkSpace(WorkSpaceId)
            End If
            Return _workSpace
        End Get
        Set(value As CLS_WorkSpace)
            _workSpace = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live DataTable, not a copy, so changes made by a caller affect later
    ''' calculations. GetInitialPresentation replaces the instance each time it runs.
    ''' </summary>
    Public Property Acumulator As DataTable
        Get
            Acumulator = _acumulator
        End Get
        Set(value As DataTable)
            _acumulator = value
        End Set
    End Property
    ''' <summary>
    ''' Copies the data-layer record into the properties; _entity is assigned first so that the
    ''' WorkSpaceId setter can write back into it.
    ''' </summary>
    Private Sub Load(ByVal dashBoard As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_EFCONF20)
        Try
            If dashBoard IsNot Nothing Then

                Me._entity = dashBoard
                With _entity
                    Me.AllowZeros = .AllowZeros
                    Me.ConfigurationTable = .NomRep20
                    Me.DetailsBookId = .BloqDet20
                    Me.DetailViewId = .VistaDet20
                    Me.DocumentIdColumnName = .ColNumDoc20
                    Me.ExcelPath = .RutaXls20
                    Me.FormattedXlsFullPath = .XlsFormateado20
                    Me.FormattedXlsIsPublished = .AttachFormateado20
                    Me.Id = .Id

                    ' A ForRep20 of Nothing makes Trim throw, which the catch below turns into the
                    ' load error. Any text other than MENU or REP keeps the current MenuType.
                    Select Case .ForRep20.Trim.ToUpper
                        Case "MENU"
                            Me.MenuType = eMenuType.Menu
                        Case "REP"
                            Me.MenuType = eMenuType.DashBoard
                    End Select

                    Me.Name = .Nombre20
                    Me.ParentId = .Menu20

                    ' Same matching rule as ForRep20; an unrecognised Estatus keeps the default
                    ' Active for a new instance.
                    Select Case .Estatus.Trim.ToUpper

                        Case "ACTIVO"
                            Me.Status = eStatus.Active
                        Case "ELIMINADO"
                            Me.Status = eStatus.Deleted
                    End Select

                    Me.StoredProcedureName = .Procedure20
                    ' Goes through the property setter, so the same value is written back to
                    ' _entity.Cvebloq20.
                    Me.WorkSpaceId = .Cvebloq20
                    Me.Prompt = .Prompt20
                    Me.CrystalReport = .crystalReports
                    Me.maximoDetalleElnoroERP = .maximoDetalleElnoroERP
                    Me.idReportElnoroERP = .idReportElnoroERP
                End With
            End If
        Catch ex As Exception
            ' Most methods here follow this pattern: print the message to the console and throw a
            ' new Exception that carries only the text. Nested calls therefore stack their
            ' messages, for example "Error al obtener la Presentación Inicial:" followed by the
            ' operation-loading message and then the original message, with no inner exception
            ' attached.
            Dim errMsg As String = "Error al dar de cargar el cuadro de mando"
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when no record is loaded. Otherwise the order matters: operation config
    ''' first, then the presentation and accumulator schemas, then the stored-procedure summary, and
    ''' finally the operation walk that fills the rows of _presentation. The returned table is the
    ''' same instance as _presentation.
    ''' </summary>
    Public Function GetInitialPresentation() As DataTable
        Dim presentation As DataTable = Nothing
        Dim initial_presentation As DataTable
        Try
            If _entity IsNot Nothing Then

                ' Stored in a field because Load_OperationConfig reads it from there rather than
                ' as a parameter.
                _operationConfig = _entity.GetOperationConfig

                Dim Array_Level_structure As List(Of CLS_CONF_NIVEL)

                ' Has to run before the walk below, since GetNivelDLike and the arithmetic helpers
                ' clone and update the _acumulator created here.
                Call Create_Presentation_DT_Structure()

                Array_Level_structure = Nothing
                If ColumnsConfiguration IsNot Nothing AndAlso ColumnsConfiguration.Count > 0 Then

                    ' Each non-null column configuration becomes a CLS_CONF_NIVEL in configuration
                    ' order. With no configuration, the stored-procedure call receives Nothing.
                    Array_Level_structure = New List(Of CLS_CONF_NIVEL)
                    For Each itm As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration
                        If itm Is Nothing Then
                            Continue For
                        End If
                        Array_Level_structure.Add(itm.Convert2DataObject())
                    Next
                End If

                ' This table is what GetNivelDLike filters by NivelD and DEPTO for lines that have
                ' no nVar snapshot.
                initial_presentation = _entity.LoadSummatoriesFromStoredProcedure(Array_Level_structure)

                'Nota: Eliminar la columna Detalle si es que la trae el Stored Procedure
                If initial_presentation.Columns.Contains("Detalle") Then
                    initial_presentation.Columns.Remove("Detalle")
                End If
                ' Fills _presentation in place, so the function only has to return the field
                ' afterwards.
                Call Load_OperationConfig(initial_presentation)

                presentation = _presentation

            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al obtener la Presentación Inicial: "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
        Return presentation
    End Function


    ''' <summary>
    ''' Schema only: nine text columns, then a value and a percent column per data column, then the
    ''' formula expression columns. Also creates a fresh, empty _acumulator with just the data
    ''' columns.
    ''' </summary>
    Private Sub Create_Presentation_DT_Structure()
        Try
            Me._presentation = New DataTable("Presentacion")
            With Me._presentation
                ' These descriptive columns are written by Load_OperationConfig, BuildText and
                ' GetDrillDownTable. GLOBAL_SIZEHEADER takes Anexo, and a non-empty Anexo also
                ' sets GLOBAL_BOLD.
                .Columns.Add(GLOBAL_ENCABEZADO, GetType(String))
                .Columns.Add(GLOBAL_NIVELD, GetType(String))


                .Columns.Add(GLOBAL_DEPARTAMENTO, GetType(String))
                .Columns.Add(GLOBAL_SIZEHEADER, GetType(String))
                .Columns.Add(GLOBAL_BOLD, GetType(String))
                .Columns.Add(GLOBAL_CRYSTAL1, GetType(String))
                .Columns.Add(GLOBAL_CRYSTAL2, GetType(String))
                .Columns.Add(GLOBAL_CRYSTAL3, GetType(String))
                .Columns.Add(GLOBAL_CUENTA_CONTABLE, GetType(String))
            End With

            ' Rebuilt empty each time, so totals from an earlier GetInitialPresentation call never
            ' carry over.
            Me._acumulator = New DataTable("ACUMULADOR")
            If Not Me.DataColumns Is Nothing Then
                If Me.DataColumns.Count > 0 Then
                    For Each current As CLS_DashBoard_ColumnConfiguration In Me.DataColumns
                        If current Is Nothing Then
                            Continue For
                        End If
                        ' Example: data columns Ventas and Costo give _presentation Ventas, Ventas
                        ' plus the percent suffix, Costo and Costo plus the suffix, while
                        ' _acumulator gets only Ventas and Costo. Two data columns with the same
                        ' name make Add throw and abort the whole structure.
                        Me._presentation.Columns.Add(New DataColumn(current.ColumnName, GetType(Double)))
                        Me._presentation.Columns.Add(New DataColumn(current.ColumnName & GLOBAL_VAR_PERCENT_COL, GetType(Double)))
                        Me._acumulator.Columns.Add(New DataColumn(current.ColumnName, GetType(Double)))
                    Next
                End If
            End If
            ' Formula columns are added after the data columns because an ADO.NET expression
            ' column can only refer to columns that already exist when it is added.
            If (Not Me.FormulaColumns Is Nothing) AndAlso (Me.FormulaColumns.Count > 0) Then
                For Each configuration3 As CLS_DashBoard_ColumnConfiguration In Me.FormulaColumns
                    If configuration3 Is Nothing Then
                        Continue For
                    End If
                    If (Not String.IsNullOrEmpty(configuration3.ColumnName) AndAlso Not String.IsNullOrEmpty(configuration3.DescriptionColumn)) Then
                        ' DescriptionColumn is used as the DataColumn expression, so the value is
                        ' computed per row from the other columns of that row and cannot be
                        ' written directly.
                        Dim column As New DataColumn(configuration3.ColumnName, GetType(Double), configuration3.DescriptionColumn)
                        column.DefaultValue = 0
                        ' Any failure of Add, whether a repeated name or an expression that cannot
                        ' be evaluated, is reported with the duplicate-column message that names
                        ' the expression.
                        Try
                            Me._presentation.Columns.Add(column)
                        Catch dupEx As Exception
                            Throw New Exception("La columna está duplicada o ya existe en el nivel anterior, por favor, desmarque algunas de las columnas para eliminar la duplicidad de columnas: " & configuration3.DescriptionColumn)
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al crear la estructura de la Presentación Inicial"
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the operation list in order. Each line resolves its own values (CNivelD and
    ''' Departamento) and a comparison base (C100 and D100) through GetNivelDLike, changes the
    ''' one-row accumulator, may save the accumulator under nVar, and may print a row. An
    ''' unrecognised Oper1 is skipped without a row.
    ''' </summary>
    Private Sub Load_OperationConfig(ByVal initial_presentation As DataTable)
        Dim config As CLS_DashBoardOperationConfig
        Try
            ' Removes rows only; the columns from Create_Presentation_DT_Structure stay in place.
            Me._presentation.Clear()
            If Not _operationConfig Is Nothing Then
                ' initial_presentation_ds collects the nVar snapshots. Later lines whose key names
                ' a snapshot read it instead of the stored-procedure table, which is how subtotals
                ' feed later lines.
                Dim initial_presentation_ds As New DataSet(TBL_TMP_PRESENTATION_INITIAL)
                Dim stored_procedure_ds As New DataSet("STORED_PROCEDURE")

                Dim index As Integer
                Dim oper1 As String
                Dim row As DataRow
                Dim nivel_d_dt As DataTable

                For Each config In _operationConfig
                    index += 1
                    oper1 = config.Oper1.Trim.ToUpper
                    Select Case oper1
                        ' A heading row with no values. The Continue For runs before the snapshot,
                        ' so with Print_Row off the nVar snapshot is not taken either.
                        Case "DEFINICION"
                            If Not config.Print_Row Then
                                Continue For
                            End If
                            row = Me._presentation.NewRow()
                            row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                            row(GLOBAL_NIVELD) = String.Empty
                            row(GLOBAL_DEPARTAMENTO) = String.Empty
                            row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                            If row(GLOBAL_SIZEHEADER).ToString.Trim <> String.Empty Then
                                row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                            End If

                            ' Example: nVar 1 stores a copy of the current accumulator as table
                            ' "1", and a later line whose key names table 1 reads that copy.
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            row(GLOBAL_CRYSTAL1) = config.CampoCrystal1.ToString.Trim
                            row(GLOBAL_CRYSTAL2) = config.CampoCrystal2.ToString.Trim
                            row(GLOBAL_CRYSTAL3) = config.CampoCrystal3.ToString.Trim
                            row(GLOBAL_CUENTA_CONTABLE) = config.CuentaContable.ToString.Trim
                            Me._presentation.Rows.Add(row)
                        ' The row shows this line's own values with percentages against the C100
                        ' and D100 base, while the accumulator receives the line's values added to
                        ' it.
                        Case "SUMA"
                            nivel_d_dt = Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Dim stored_procedure_dt As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            ' Adds before the snapshot, so the nVar copy already includes this
                            ' line.
                            Me.Add_Data(nivel_d_dt)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            If config.Print_Row Then
                                row = Me._presentation.NewRow()
                                row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                                row(GLOBAL_NIVELD) = config.CNivelD.Trim
                                row(GLOBAL_DEPARTAMENTO) = config.Departamento.Trim
                                row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                                If Not row(GLOBAL_SIZEHEADER).ToString.Trim = String.Empty Then
                                    row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                                End If
                                ' Passes nivel_d_dt rather than the accumulator, so the printed
                                ' figures belong to the line and not to the running total.
                                Me.Operations(row, nivel_d_dt, stored_procedure_dt)
                                row(GLOBAL_CRYSTAL1) = config.CampoCrystal1.ToString.Trim
                                row(GLOBAL_CRYSTAL2) = config.CampoCrystal2.ToString.Trim
                                row(GLOBAL_CRYSTAL3) = config.CampoCrystal3.ToString.Trim
                                row(GLOBAL_CUENTA_CONTABLE) = config.CuentaContable.ToString.Trim
                                Me._presentation.Rows.Add(row)
                            End If
                        ' Same flow as SUMA, but the line's values are subtracted from the
                        ' accumulator; the printed row still shows the positive line values.
                        Case "RESTA"
                            nivel_d_dt = Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Dim nivel_d_dt3 As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Me.Subtraction(nivel_d_dt)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            If config.Print_Row Then
                                row = Me._presentation.NewRow()
                                row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                                row(GLOBAL_NIVELD) = config.CNivelD.Trim
                                row(GLOBAL_DEPARTAMENTO) = config.Departamento.Trim
                                row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                                If Not row(GLOBAL_SIZEHEADER).ToString.Trim = String.Empty Then
                                    row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                                End If
                                Me.Operations(row, nivel_d_dt, nivel_d_dt3)
                                row(GLOBAL_CRYSTAL1) = config.CampoCrystal1.ToString.Trim
                                row(GLOBAL_CRYSTAL2) = config.CampoCrystal2.ToString.Trim
                                row(GLOBAL_CRYSTAL3) = config.CampoCrystal3.ToString.Trim
                                row(GLOBAL_CUENTA_CONTABLE) = config.CuentaContable.ToString.Trim
                                Me._presentation.Rows.Add(row)
                            End If
                        ' Same flow as SUMA with multiplication. On an empty accumulator,
                        ' Multiplication starts it at 0 instead of at the line's values.
                        Case "MULTIPLICA"
                            nivel_d_dt = Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Dim nivel_d_dt4 As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Me.Multiplication(nivel_d_dt)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            If config.Print_Row Then
                                row = Me._presentation.NewRow()
                                row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                                row(GLOBAL_NIVELD) = config.CNivelD.Trim
                                row(GLOBAL_DEPARTAMENTO) = config.Departamento.Trim
                                row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                                If Not row(GLOBAL_SIZEHEADER).ToString.Trim = String.Empty Then
                                    row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                                End If
                                Me.Operations(row, nivel_d_dt, nivel_d_dt4)
                                row(GLOBAL_CRYSTAL1) = config.CampoCrystal1.ToString.Trim
                                row(GLOBAL_CRYSTAL2) = config.CampoCrystal2.ToString.Trim
                                row(GLOBAL_CRYSTAL3) = config.CampoCrystal3.ToString.Trim
                                row(GLOBAL_CUENTA_CONTABLE) = config.CuentaContable.ToString.Trim
                                Me._presentation.Rows.Add(row)
                            End If
                        ' Same flow as SUMA with division; a zero divisor column gives 0 and an
                        ' empty accumulator starts at 0.
                        Case "DIVIDE"
                            nivel_d_dt = Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Dim nivel_d_dt5 As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Me.Division(nivel_d_dt)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            If config.Print_Row Then
                                row = Me._presentation.NewRow()
                                row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                                row(GLOBAL_NIVELD) = config.CNivelD.Trim
                                row(GLOBAL_DEPARTAMENTO) = config.Departamento.Trim
                                row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                                If Not row(GLOBAL_SIZEHEADER).ToString.Trim = String.Empty Then
                                    row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                                End If
                                Me.Operations(row, nivel_d_dt, nivel_d_dt5)
                                row(GLOBAL_CRYSTAL1) = config.CampoCrystal1.ToString.Trim
                                row(GLOBAL_CRYSTAL2) = config.CampoCrystal2.ToString.Trim
                                row(GLOBAL_CRYSTAL3) = config.CampoCrystal3.ToString.Trim
                                row(GLOBAL_CUENTA_CONTABLE) = config.CuentaContable.ToString.Trim
                                Me._presentation.Rows.Add(row)
                            End If
                        ' Expands the key through BuildText into one or more rows. No nVar
                        ' snapshot is taken and nothing is cleared; BuildText adds its query
                        ' results to the accumulator itself.
                        Case "ELIMINADO"
                            Dim nivel_d_dt6 As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Dim encabezado As String = CStr(IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim))
                            Me.BuildText(config.CNivelD.Trim, encabezado, config.Departamento.Trim, nivel_d_dt6, initial_presentation_ds, stored_procedure_ds)
                        ' Prints regardless of Print_Row and fills no GLOBAL_CRYSTAL or
                        ' GLOBAL_CUENTA_CONTABLE columns, then adds the line to the accumulator.
                        Case "MENU"
                            row = Me._presentation.NewRow()
                            row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                            row(GLOBAL_NIVELD) = config.CNivelD.Trim
                            row(GLOBAL_DEPARTAMENTO) = config.Departamento.Trim
                            row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                            If Not row(GLOBAL_SIZEHEADER).ToString.Trim = String.Empty Then
                                row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                            End If
                            nivel_d_dt = Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Dim nivel_d_dt7 As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Me.Operations(row, nivel_d_dt, nivel_d_dt7)
                            Me.Add_Data(nivel_d_dt)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            Me._presentation.Rows.Add(row)
                        ' Like MENU, but the line's values are subtracted from the accumulator
                        ' after the row is filled.
                        Case "REP"
                            row = Me._presentation.NewRow()
                            row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                            row(GLOBAL_NIVELD) = config.CNivelD.Trim
                            row(GLOBAL_DEPARTAMENTO) = config.Departamento.Trim
                            row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                            If Not row(GLOBAL_SIZEHEADER).ToString.Trim = String.Empty Then
                                row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                            End If
                            nivel_d_dt = Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Dim nivel_d_dt8 As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Me.Operations(row, nivel_d_dt, nivel_d_dt8)
                            Me.Subtraction(nivel_d_dt)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            Me._presentation.Rows.Add(row)
                        ' Subtotal line: adds its own key's values (nothing when CNivelD is empty,
                        ' because GetNivelDLike then returns no rows), saves the snapshot, prints
                        ' the running total against the base, then resets the accumulator.
                        ' Example: SUMA 100, SUMA 50 and RESTA 30 followed by SUMATORIO print 120.
                        Case "SUMATORIO"
                            Me.Add_Data(Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation))
                            Dim first As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            If config.Print_Row Then
                                row = Me._presentation.NewRow()
                                row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                                row(GLOBAL_NIVELD) = config.CNivelD.Trim
                                row(GLOBAL_DEPARTAMENTO) = config.Departamento.Trim
                                row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                                If Not row(GLOBAL_SIZEHEADER).ToString.Trim = String.Empty Then
                                    row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                                End If
                                Me.Operations(row, Me._acumulator, first)
                                row(GLOBAL_CRYSTAL1) = config.CampoCrystal1.ToString.Trim
                                row(GLOBAL_CRYSTAL2) = config.CampoCrystal2.ToString.Trim
                                row(GLOBAL_CRYSTAL3) = config.CampoCrystal3.ToString.Trim
                                row(GLOBAL_CUENTA_CONTABLE) = config.CuentaContable.ToString.Trim
                                Me._presentation.Rows.Add(row)
                            End If
                            ' Resets after printing, so the next group starts from an empty
                            ' accumulator while the nVar snapshot keeps the 120 of the example.
                            Me.ClearAcumulator()
                        ' Prints regardless of Print_Row, shows the accumulator against the base,
                        ' snapshots and resets, then appends a blank spacer row.
                        Case "PROMEDIO"
                            row = Me._presentation.NewRow()
                            row(GLOBAL_ENCABEZADO) = IIf(config.Encabezado.Trim <> String.Empty, config.Encabezado.Trim, config.CNivelD.Trim)
                            row(GLOBAL_NIVELD) = config.CNivelD.Trim
                            row(GLOBAL_DEPARTAMENTO) = config.Departamento.Trim
                            row(GLOBAL_SIZEHEADER) = config.Anexo.Trim
                            If Not row(GLOBAL_SIZEHEADER).ToString.Trim = String.Empty Then
                                row(GLOBAL_BOLD) = GLOBAL_BOLD_FLAG
                            End If
                            Me.Add_Data(Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation))
                            Dim prom_dt2 As DataTable = Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            Me.Operations(row, Me._acumulator, prom_dt2)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            Me.ClearAcumulator()
                            Me._presentation.Rows.Add(row)

                            row = Me._presentation.NewRow()
                            row(GLOBAL_ENCABEZADO) = String.Empty
                            row(GLOBAL_NIVELD) = String.Empty
                            Me._presentation.Rows.Add(row)
                        ' Adds the line's values, snapshots and resets without printing; it is
                        ' useful only through its nVar snapshot.
                        Case "DRILLDOWN"
                            Me.Add_Data(Me.GetNivelDLike(config.CNivelD.Trim, config.Departamento.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation))
                            Me.GetNivelDLike(config.C100.Trim, config.D100.Trim, initial_presentation_ds, stored_procedure_ds, initial_presentation)
                            If config.nVar > 0 Then
                                Me.StoredProcedureAcumulator(Me._acumulator, CStr(config.nVar), initial_presentation_ds)
                            End If
                            Me.ClearAcumulator()
                    End Select
                Next
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al cargar las operaciones para cada registro: "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Saves a copy of dt under the table name nVar. The first save copies schema and rows. Later
    ''' saves with the same nVar replace the rows, so the latest value wins.
    ''' </summary>
    Private Sub StoredProcedureAcumulator(ByVal dt As DataTable, ByVal nVar As String, ByVal ds As DataSet)
        Try
            Dim tmpAcumulatorDT As DataTable
            ' An empty accumulator (for example right after a reset) is not saved, and any earlier
            ' snapshot under the same nVar stays unchanged.
            If (nVar.Trim <> String.Empty AndAlso dt IsNot Nothing) AndAlso dt.Rows.Count > 0 Then
                If Not ds.Tables.Contains(nVar) Then
                    tmpAcumulatorDT = dt.Copy
                    tmpAcumulatorDT.TableName = nVar
                    ds.Tables.Add(tmpAcumulatorDT)
                Else
                    ds.Tables(nVar).Rows.Clear()
                    For Each row As DataRow In dt.Rows
                        ds.Tables(nVar).ImportRow(row)
                    Next
                End If
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al realizar la suma de las columnas: "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a table in the accumulator's shape for one key: no rows when the key is empty, the
    ''' first row of a snapshot named by the key, or one row copied from the stored-procedure table.
    ''' With no match it still returns one row whose columns are all DBNull.
    ''' </summary>
    Private Function GetNivelDLike(ByVal nivel_d As String, ByVal departamento As String, ByVal initial_presentation_ds As DataSet, ByVal stored_procedure_ds As DataSet, ByVal initial_presentation_dt As DataTable) As DataTable
        Dim nivel_d_dt As DataTable = Nothing
        Try
            nivel_d = LORVAVEX.EVRERA.Funciones.sqlEscape(nivel_d)
            departamento = LORVAVEX.EVRERA.Funciones.sqlEscape(departamento)
            Split(nivel_d, GLOBAL_PC_SEPARATOR, -1, CompareMethod.Binary)
            ' Clone copies columns only, so the result starts with no rows.
            nivel_d_dt = Me._acumulator.Clone
            ' Callers rely on this zero-row result: the arithmetic helpers and Operations skip a
            ' table with no rows.
            If nivel_d = String.Empty Then
                Return nivel_d_dt
            End If
            ' The escaped key is looked up as a table name among the nVar snapshots, so a snapshot
            ' takes precedence over stored-procedure data with the same key.
            If (Not initial_presentation_ds.Tables(nivel_d) Is Nothing) AndAlso (initial_presentation_ds.Tables(nivel_d).Rows.Count > 0) Then
                nivel_d_dt.ImportRow(initial_presentation_ds.Tables(nivel_d).Rows(0))
                Return nivel_d_dt
            End If
            Dim row As DataRow = nivel_d_dt.NewRow
            If Not initial_presentation_dt Is Nothing Then
                ' Example: key 4100 with no department gives the filter NivelD = '4100'; with
                ' department 10 it adds AND DEPTO = '10'. Only the first match is used, and a
                ' department filter needs a DEPTO column in the table.
                Dim dataRowArray As DataRow() = initial_presentation_dt.Select("NivelD = '" & nivel_d & "'" & IIf(departamento.Trim <> String.Empty, " AND DEPTO = '" & departamento & "'", String.Empty))
                If dataRowArray.Length > 0 Then
                    Dim column As DataColumn

                    For Each column In initial_presentation_dt.Columns
                        ' The key columns are skipped. Other columns that the accumulator schema
                        ' lacks fail on assignment and are silently ignored by the inner catch.
                        If (column.ColumnName.ToUpper.Trim <> "NIVELD") AndAlso (column.ColumnName.ToUpper.Trim <> "DEPTO") Then
                            Try
                                row(column.ColumnName.Trim) = IIf(Not IsDBNull(dataRowArray(0)(column.ColumnName.Trim)), dataRowArray(0)(column.ColumnName.Trim), 0)
                            Catch
                            End Try
                        End If
                    Next
                End If
            End If
            ' Added even without a match, so a non-empty key always produces one row.
            nivel_d_dt.Rows.Add(row)
        Catch ex As Exception
            Dim errMsg As String = "Error al revisar si ya existe una similar de la tabla inicial: "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
        Return nivel_d_dt
    End Function


    ''' <summary>
    ''' Adds the first row of data into the single accumulator row column by column. An empty
    ''' accumulator is seeded from that row with DBNull as 0, and a Nothing or empty data table
    ''' changes nothing.
    ''' </summary>
    Private Sub Add_Data(ByVal data As DataTable)
        Try
            Dim column As DataColumn
            If ((Not data Is Nothing) AndAlso (data.Rows.Count > 0)) AndAlso (Not Me._acumulator Is Nothing) Then
                If Me._acumulator.Rows.Count > 0 Then
                    For Each column In Me._acumulator.Columns
                        Try
                            Dim row As DataRow = Me._acumulator.Rows(0)
                            Dim columnName As String = column.ColumnName.Trim
                            ' Example: accumulator Ventas 150 plus data Ventas 30 gives 180. A
                            ' column whose addition fails is left as it was, because the exception
                            ' is swallowed for that column only.
                            row(columnName) = row(columnName) + data.Rows(0)(column.ColumnName.Trim)
                        Catch
                        End Try
                    Next
                Else
                    Dim row As DataRow = Me._acumulator.NewRow
                    For Each column In Me._acumulator.Columns
                        Try
                            row(column.ColumnName.Trim) = IIf(Not IsDBNull(data.Rows(0)(column.ColumnName.Trim)), data.Rows(0)(column.ColumnName.Trim), 0)
                        Catch
                        End Try
                    Next
                    Me._acumulator.Rows.Add(row)
                End If
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al sumar las columnas 'Vars': "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Counterpart of Add_Data for subtraction, keeping the same single-row rule and skipping empty
    ''' input.
    ''' </summary>
    Private Sub Subtraction(ByVal data As DataTable)
        Try
            Dim column As DataColumn
            If ((Not data Is Nothing) AndAlso (data.Rows.Count > 0)) AndAlso (Not Me._acumulator Is Nothing) Then
                If Me._acumulator.Rows.Count > 0 Then
                    For Each column In Me._acumulator.Columns
                        Try
                            Dim row As DataRow = Me._acumulator.Rows(0)
                            Dim columnName As String = column.ColumnName.Trim
                            row(columnName) = row(columnName) - data.Rows(0)(column.ColumnName.Trim)
                        Catch
                        End Try
                    Next
                Else
                    Dim row As DataRow = Me._acumulator.NewRow
                    For Each column In Me._acumulator.Columns
                        Try
                            ' Seeds an empty accumulator with the negated line, so a RESTA as the
                            ' first line of a group gives 30 becoming -30.
                            row(column.ColumnName.Trim) = (data.Rows(0)(column.ColumnName.Trim) * -1)
                        Catch
                        End Try
                    Next
                    Me._acumulator.Rows.Add(row)
                End If
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al restar las columnas 'Vars': "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Multiplies the accumulator row by the first row of data column by column.
    ''' </summary>
    Private Sub Multiplication(ByVal data As DataTable)
        Try
            Dim column As DataColumn
            If ((Not data Is Nothing) AndAlso (data.Rows.Count > 0)) AndAlso (Not Me._acumulator Is Nothing) Then
                If Me._acumulator.Rows.Count > 0 Then
                    For Each column In Me._acumulator.Columns
                        Try
                            Dim row As DataRow = Me._acumulator.Rows(0)
                            Dim columnName As String = column.ColumnName.Trim
                            ' Example: 10 times 1.16 gives 11.6; a column that cannot be
                            ' multiplied keeps its old value.
                            row(columnName) = row(columnName) * data.Rows(0)(column.ColumnName.Trim)
                        Catch
                        End Try
                    Next
                Else
                    ' An empty accumulator is seeded with zeros, not with the data, so a product
                    ' cannot start a group.
                    Dim row As DataRow = Me._acumulator.NewRow
                    For Each column In Me._acumulator.Columns
                        Try
                            row(column.ColumnName.Trim) = 0
                        Catch
                        End Try
                    Next
                    Me._acumulator.Rows.Add(row)
                End If
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al multiplicar las columnas 'Vars': "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Divides the accumulator row by the first row of data column by column, with empty input
    ''' skipped.
    ''' </summary>
    Private Sub Division(ByVal data As DataTable)
        Try
            Dim column As DataColumn
            If ((Not data Is Nothing) AndAlso (data.Rows.Count > 0)) AndAlso (Not Me._acumulator Is Nothing) Then
                If Me._acumulator.Rows.Count > 0 Then
                    For Each column In Me._acumulator.Columns
                        Try
                            ' Example: 120 divided by 40 gives 3; a divisor of 0 sets the column
                            ' to 0 instead of dividing.
                            If data.Rows(0)(column.ColumnName.Trim) = 0 Then
                                Me._acumulator.Rows(0)(column.ColumnName.Trim) = 0
                            Else
                                Dim row As DataRow = Me._acumulator.Rows(0)
                                Dim columnName As String = column.ColumnName.Trim
                                row(columnName) = row(columnName) / data.Rows(0)(column.ColumnName.Trim)
                            End If
                        Catch
                        End Try
                    Next
                Else
                    ' As in Multiplication, an empty accumulator starts at zeros.
                    Dim row As DataRow = Me._acumulator.NewRow
                    For Each column In Me._acumulator.Columns
                        Try
                            row(column.ColumnName.Trim) = 0
                        Catch
                        End Try
                    Next
                    Me._acumulator.Rows.Add(row)
                End If
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al dividir las columnas 'Vars':"
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Expands one level key into presentation rows. The key is split into parts that line up by
    ''' position with LevelColumns, and it must have no more parts than there are level columns. A
    ''' key with every level filled and a stored snapshot prints one row from that snapshot.
    ''' Otherwise the workspace table is queried, one row is printed per child with its data
    ''' columns summed, and each result is also added into the running total. Needs
    ''' WorkSpaceId &gt; 0 and every level column present in the workspace table schema.
    ''' </summary>
    Private Sub BuildText(ByVal nivel_d As String, ByVal encabezado As String, ByVal departamento As String, ByVal nivel_d_dt As DataTable, ByVal initial_presentation_ds As DataSet, ByVal stored_procedure_ds As DataSet)
        Dim i As Integer
        Dim row As DataRow
        Dim table As DataTable
        Dim strArray As String()
        Dim schema As DataTable
        Dim whereString As String = String.Empty
        Dim selectString As String
        Dim column As DataColumn
        Dim typeName As String = String.Empty
        selectString = String.Empty
        Try
            If nivel_d.Trim <> String.Empty Then
                ' Split on GLOBAL_PC_SEPARATOR; the number of parts decides between the snapshot
                ' path and the query path below.
                strArray = Split(nivel_d, GLOBAL_PC_SEPARATOR, -1, CompareMethod.Binary)

                table = Me._acumulator.Clone
                ' Fetched before the snapshot check, so the workspace table has to resolve even
                ' when the snapshot path returns early.
                schema = Functions.getTableSchema(Me.WorkSpace.TableName)
                If Me.LevelColumns IsNot Nothing Then
                    If ((Me.LevelColumns.Count > 0) AndAlso (Me.LevelColumns.Count >= strArray.Length)) Then
                        ' The snapshot row is printed against nivel_d_dt and is not added to the
                        ' accumulator, unlike the rows from the query path; size, bold and
                        ' GLOBAL_CRYSTAL columns stay empty.
                        If (Me.LevelColumns.Count = strArray.Length) AndAlso (Not initial_presentation_ds.Tables(nivel_d) Is Nothing) AndAlso (initial_presentation_ds.Tables(nivel_d).Rows.Count > 0) Then
                            table.ImportRow(initial_presentation_ds.Tables(nivel_d).Rows(0))
                            row = Me._presentation.NewRow
                            row(GLOBAL_ENCABEZADO) = encabezado
                            row(GLOBAL_NIVELD) = nivel_d
                            row(GLOBAL_DEPARTAMENTO) = departamento
                            Me.Operations(row, table, nivel_d_dt)
                            Me._presentation.Rows.Add(row)
                            Return
                        End If
                        ' Example: level columns Cta (text) and Sub (integer) with key parts 4100
                        ' and 01 give Cta = '4100' AND Sub = 01. Levels beyond the given parts are
                        ' not filtered.
                        For i = 0 To strArray.Length - 1
                            column = schema.Columns(Me.LevelColumns(i).ColumnName.Trim)
                            typeName = column.DataType.ToString.Trim
                            ' Text and date columns are quoted by SqlString; other types go
                            ' through SqlNumber, which leaves numeric text unquoted.
                            If (typeName = "System.String") Or (typeName = "System.DateTime") Then
                                whereString = whereString & IIf(whereString.Trim <> String.Empty, " AND " & Me.LevelColumns(i).ColumnName.Trim & " = " & SqlString(strArray(i).Trim), Me.LevelColumns(i).ColumnName.Trim & " = " & SqlString(strArray(i).Trim))
                            Else
                                whereString = whereString & IIf(whereString.Trim <> String.Empty, " AND " & Me.LevelColumns(i).ColumnName.Trim & " = " & SqlNumber(strArray(i).Trim), Me.LevelColumns(i).ColumnName.Trim & " = " & SqlNumber(strArray(i).Trim))
                            End If
                        Next
                        ' Only applied when a department was given and at least one department
                        ' column exists, using the first one.
                        If departamento.Trim <> String.Empty AndAlso ((Not Me.DepartmentColumns Is Nothing) AndAlso (Me.DepartmentColumns.Count > 0)) Then
                            column = schema.Columns(Me.DepartmentColumns(0).ColumnName.Trim)
                            typeName = column.DataType.ToString.Trim
                            If (typeName = "System.String") Or (typeName = "System.DateTime") Then
                                whereString = whereString & IIf(whereString.Trim <> String.Empty, " AND " & Me.DepartmentColumns(0).ColumnName.Trim & " = " & SqlString(departamento.Trim), Me.DepartmentColumns(0).ColumnName.Trim & " = " & SqlString(departamento.Trim))
                            Else
                                whereString = whereString & IIf(whereString.Trim <> String.Empty, " AND " & Me.DepartmentColumns(0).ColumnName.Trim & " = " & SqlNumber(departamento.Trim), Me.DepartmentColumns(0).ColumnName.Trim & " = " & SqlNumber(departamento.Trim))
                            End If
                        End If
                        ' The heading is the last level's value followed by a space and its
                        ' description column when one is configured, built by SQL string
                        ' concatenation.
                        If Me.LevelColumns(Me.LevelColumns.Count - 1).DescriptionColumn.Trim <> String.Empty Then
                            selectString = selectString & Me.LevelColumns(Me.LevelColumns.Count - 1).ColumnName.Trim & " + ' ' + " & Me.LevelColumns(Me.LevelColumns.Count - 1).DescriptionColumn.Trim & " AS Encabezado"
                        Else
                            selectString = selectString & Me.LevelColumns(Me.LevelColumns.Count - 1).ColumnName.Trim & " AS Encabezado"
                        End If
                        Dim columnsString As String = String.Empty
                        Dim groupString As String = String.Empty
                        Dim c As Integer
                        ' Groups by every level column and joins them with '-' into NivelD, for
                        ' example Cta + '-' + Sub AS NivelD grouped by Cta, Sub. Each result row
                        ' is therefore one distinct full-depth combination under the filtered
                        ' prefix.
                        For c = 0 To Me.LevelColumns.Count - 1
                            groupString = groupString & IIf(groupString = String.Empty, Me.LevelColumns(c).ColumnName.Trim, ", " & Me.LevelColumns(c).ColumnName.Trim)
                            columnsString = columnsString & IIf(columnsString.Trim = String.Empty, Me.LevelColumns(c).ColumnName.Trim, " + '-' + " & Me.LevelColumns(c).ColumnName.Trim)
                        Next
                        If columnsString.Trim <> String.Empty Then
                            selectString = selectString & ", " & columnsString & " AS NivelD"
                        End If
                        If Me.LevelColumns(Me.LevelColumns.Count - 1).DescriptionColumn.Trim <> String.Empty Then
                            groupString = groupString & ", " & Me.LevelColumns(Me.LevelColumns.Count - 1).DescriptionColumn.Trim
                        End If
                        ' table still has the accumulator's columns at this point, so each becomes
                        ' SUM(col) AS col and the query result matches _acumulator by name.
                        For Each column In table.Columns
                            selectString = selectString & IIf(selectString.Trim <> String.Empty, ", SUM(" & column.ColumnName & ") AS " & column.ColumnName, "SUM(" & column.ColumnName & ") AS " & column.ColumnName)
                        Next
                        ' Each data column is summed and grouped by the level columns, so each
                        ' child gives one row.
                        table = SQL.SQLDisconectedSchema.ExecuteDatatable("SELECT DISTINCT " & selectString & " FROM " & Me.WorkSpace.TableName & " WHERE " & whereString & " GROUP BY " & groupString, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                        If (Not table Is Nothing) AndAlso (table.Rows.Count > 0) Then
                            ' Each result row becomes its own one-row value table, is printed with
                            ' percentages against nivel_d_dt, and then feeds the accumulator.
                            For Each resultRow As DataRow In table.Rows
                                Dim rowTable As DataTable = Me._acumulator.Clone
                                rowTable.ImportRow(resultRow)
                                row = Me._presentation.NewRow
                                row(GLOBAL_ENCABEZADO) = resultRow("Encabezado").ToString.Trim
                                row(GLOBAL_NIVELD) = resultRow("NivelD").ToString.Trim
                                row(GLOBAL_DEPARTAMENTO) = departamento
                                Me.Operations(row, rowTable, nivel_d_dt)
                                Me._presentation.Rows.Add(row)
                                ' Added after printing, so each row shows its own sums while the
                                ' accumulator collects the total for a later SUMATORIO or
                                ' snapshot.
                                Me.Add_Data(rowTable)
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al obtener la concatenación del Nivel D: "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Clear drops the row but keeps the columns, so the next arithmetic call takes its
    ''' empty-accumulator branch. nVar snapshots are separate copies and survive the reset.
    ''' </summary>
    Private Sub ClearAcumulator()
        Try
            If Not Me._acumulator Is Nothing Then
                Me._acumulator.Clear()
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al limpiar el acumulador"
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Copia a la fila los valores de data2 y calcula el porcentaje de cada columna respecto de data1
    ''' </summary>
    Private Sub Operations(ByVal dr As DataRow, ByVal data2 As DataTable, ByVal data1 As DataTable)
        Dim column As DataColumn
        Try
            ' A data2 with no rows (for example from an empty key) leaves the row's value and
            ' percent cells as they are, which is DBNull for a new row.
            If ((Not data2 Is Nothing) AndAlso (data2.Rows.Count > 0)) AndAlso (Not dr Is Nothing) Then
                ' Iterates data2's columns, so dr has to contain each of them and the matching
                ' percent column; if not, the zeroing in the catch fails too and the whole call
                ' throws the wrapped error.
                For Each column In data2.Columns
                    Try
                        ' Only the first row of data2 is read; DBNull and NaN are written as 0.
                        dr(column.ColumnName.Trim) = IIf((Not IsDBNull(data2.Rows(0)(column.ColumnName.Trim)) AndAlso Not Double.IsNaN(CDbl(data2.Rows(0)(column.ColumnName.Trim)))), data2.Rows(0)(column.ColumnName.Trim), 0)
                        ' The divisor check rounds, so a base between -0.5 and 0.5 counts as zero
                        ' and gives a percentage of 0. A missing or non-numeric base also gives 0.
                        If Not IsDBNull(data2.Rows(0)(column.ColumnName.Trim)) AndAlso IsNumeric(data2.Rows(0)(column.ColumnName.Trim)) AndAlso (Not data1 Is Nothing) AndAlso (data1.Rows.Count > 0) AndAlso Not IsDBNull(data1.Rows(0)(column.ColumnName.Trim)) AndAlso IsNumeric(data1.Rows(0)(column.ColumnName.Trim)) AndAlso (Math.Round(CDbl(data1.Rows(0)(column.ColumnName.Trim))) <> 0) Then
                            ' Example: value 25 against base 200 stores 0.125, a fraction rather
                            ' than a value multiplied by 100.
                            dr(column.ColumnName.Trim & GLOBAL_VAR_PERCENT_COL) = (data2.Rows(0)(column.ColumnName.Trim) / data1.Rows(0)(column.ColumnName.Trim))
                        Else
                            dr(column.ColumnName.Trim & GLOBAL_VAR_PERCENT_COL) = 0
                        End If
                    Catch colEx As Exception
                        ' A value that CDbl cannot convert lands here and zeroes both cells
                        ' instead of aborting the row.
                        dr(column.ColumnName.Trim) = 0
                        dr(column.ColumnName.Trim & GLOBAL_VAR_PERCENT_COL) = 0
                    End Try
                Next
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al obtener la diferencia de las filas"
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Se encarga de recuperar las columnas para el DrillDown
    ''' </summary>
    ''' <returns>Tabla de DrillDown</returns>
    Public Function GetDrillDownTable(ByVal valAcum As String, ByVal Depto As String, ByVal saldoTotal As DataTable, ByVal ColDesc As String) As Object
        ' The result is Nothing, a boxed Integer document id, or a DataTable, so callers have to
        ' check the type.
        Dim DrillDown As Object = Nothing
        Try

            Dim i As Integer
            Dim valores As String = String.Empty
            Dim DrillDownDT As DataTable
            Dim gpoCols As String = String.Empty
            Dim dataTipo As String
            Dim Levels() As String
            Dim rowdr As DataRow
            Dim soloNivelCols As String = String.Empty
            Dim soloDescCols As String = String.Empty
            Dim nivel As String = String.Empty
            Dim nivelDesc As String = String.Empty
            Dim soloDatCols As String = String.Empty
            Dim detalleId As Object = Nothing

            ' An empty key returns Nothing without touching the workspace.
            If valAcum.Trim <> String.Empty Then
                Dim branchSchema As DataTable = Functions.getTableSchema(Me.WorkSpace.TableName)

                ' Split with the same separator as BuildText; the number of parts chooses the
                ' branch: fewer than the level count queries one level deeper, equal to it looks
                ' up a document id, anything else returns Nothing.
                Levels = Split(valAcum, GLOBAL_PC_SEPARATOR, -1, CompareMethod.Binary)
                ' Example with three levels and a one-part key: filter on level 0, group by levels
                ' 0 and 1 plus level 1's description, NivelD is level 1's value, and the heading
                ' is level 1 followed by its description.
                If ((Levels.Length > 0) AndAlso (Me.LevelColumns.Count > 0)) AndAlso (Levels.Length < Me.LevelColumns.Count) Then
                    For i = 0 To Levels.Length - 1
                        'Agregar Detalle Agrupador de Nivel.
                        gpoCols &= Me.LevelColumns(i).ColumnName.Trim & ", "
                        soloNivelCols &= " " & Me.LevelColumns(i).ColumnName.Trim & ","
                        'EVALUAR TABLE TIPO STRING
                        dataTipo = branchSchema.Columns(Me.LevelColumns(i).ColumnName.Trim).DataType.ToString.Trim()
                        If dataTipo = "System.String" Or dataTipo = "System.DateTime" Then
                            valores &= Me.LevelColumns(i).ColumnName.Trim & " = " & SqlString(Levels(i)) & " AND "
                        Else
                            valores &= Me.LevelColumns(i).ColumnName.Trim & " = " & SqlNumber(Levels(i)) & " AND "
                        End If
                    Next
                    ' Removes the trailing " AND " (five characters): Cta = '4100' AND becomes Cta
                    ' = '4100'.
                    valores = Mid(valores, 1, valores.Length - 5)

                    ' After the loop i equals Levels.Length, which here is a valid index, so
                    ' LevelColumns(i) is the next level down.
                    If i <= (Me.LevelColumns.Count - 1) Then
                        'Agregar Detalle La Columna del Siguiente Nivel a mostrar.
                        soloNivelCols &= " " & Me.LevelColumns(i).ColumnName.Trim & " AS NivelD"
                        gpoCols &= Me.LevelColumns(i).ColumnName.Trim

                        nivel = Me.LevelColumns(i).ColumnName.Trim
                        nivelDesc = Me.LevelColumns(i).DescriptionColumn.Trim

                        If nivelDesc <> String.Empty Then
                            soloDescCols &= " " & nivel & " + ' ' + " & nivelDesc & " AS Encabezado,"
                            gpoCols &= ", " & nivelDesc
                        Else
                            soloDescCols &= " " & nivel & " AS Encabezado,"
                        End If
                    Else
                        'Es el ultimo Nivel
                        Return DrillDown
                    End If
                ElseIf Levels.Length = Me.LevelColumns.Count AndAlso Me.DetailsBookId > 0 AndAlso Not String.IsNullOrEmpty(Me.DocumentIdColumnName) Then
                    'Obtiene el Detalle Id del siguiente Detalle que puede ser un libro o alguna vista de base de datos
                    Dim isany As Boolean = False
                    ' The document-id column is matched case-insensitively against the workspace
                    ' schema; when it is absent the method returns Nothing rather than issuing a
                    ' query that would fail.
                    For Each column As DataColumn In branchSchema.Columns
                        If column.ColumnName.Trim.ToUpper() = Me.DocumentIdColumnName.Trim.ToUpper Then
                            isany = True
                            Exit For
                        End If
                    Next
                    If isany = False Then
                        Return Nothing
                    End If


                    For i = 0 To Levels.Length - 1
                        'Agregar Detalle Agrupador de Nivel.
                        gpoCols &= Me.LevelColumns(i).ColumnName.Trim & ", "
                        soloNivelCols &= " " & Me.LevelColumns(i).ColumnName.Trim & ","
                        'EVALUAR TABLE TIPO STRING
                        dataTipo = branchSchema.Columns(Me.LevelColumns(i).ColumnName.Trim()).DataType.ToString.Trim()
                        If dataTipo = "System.String" Or dataTipo = "System.DateTime" Then
                            valores &= Me.LevelColumns(i).ColumnName.Trim & " = " & SqlString(Levels(i)) & " AND "
                        Else
                            valores &= Me.LevelColumns(i).ColumnName.Trim & " = " & SqlNumber(Levels(i)) & " AND "
                        End If
                    Next
                    valores = Mid(valores, 1, valores.Length - 5)
                    ' Uses only the level filter; no department filter and no sums. The first
                    ' distinct id is returned as Integer only when it is numeric and positive,
                    ' otherwise Nothing.
                    Dim docTable As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable("SELECT DISTINCT " & Me.DocumentIdColumnName.Trim & " FROM " & Me.WorkSpace.TableName & " WHERE " & valores, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                    If docTable.Rows.Count > 0 AndAlso IsDBNull(docTable.Rows(0)(Me.DocumentIdColumnName.Trim)) = False AndAlso IsNumeric(docTable.Rows(0)(Me.DocumentIdColumnName.Trim).ToString.Trim) AndAlso CInt(docTable.Rows(0)(Me.DocumentIdColumnName.Trim)) > 0 Then
                        detalleId = CInt(docTable.Rows(0)(Me.DocumentIdColumnName.Trim))
                    End If
                    Return detalleId
                Else
                    ' Reached for keys with more parts than levels, or a full-depth key without a
                    ' detail book or document column.
                    Return DrillDown
                End If
                ' The department filter follows the level filter and uses only the first
                ' department column, with the same quoting rule as the levels.
                If Depto <> String.Empty AndAlso Not Me.DepartmentColumns Is Nothing AndAlso Me.DepartmentColumns.Count > 0 Then
                    dataTipo = branchSchema.Columns(Me.DepartmentColumns(0).ColumnName.Trim).DataType.ToString.Trim
                    If dataTipo = "System.String" Or dataTipo = "System.DateTime" Then
                        valores &= " AND " & Me.DepartmentColumns(0).ColumnName.Trim & " = " & SqlString(Depto)
                    Else
                        valores &= " AND " & Me.DepartmentColumns(0).ColumnName.Trim & " = " & SqlNumber(Depto)
                    End If
                End If
                'AGREGA LOS TOTALES
                If Not Me.DataColumns Is Nothing AndAlso Me.DataColumns.Count > 0 Then

                    ' Sums use the DataColumns names, the same names the accumulator was built
                    ' from, which lets the rows below be copied into accumulator-shaped tables by
                    ' name. With no data columns, the query returns only the heading and level
                    ' columns.
                    For i = 0 To Me.DataColumns.Count - 1
                        soloDatCols &= ", SUM(" & Me.DataColumns(i).ColumnName.Trim & ") as " & Me.DataColumns(i).ColumnName.Trim()
                    Next
                End If

                ' Example result: SELECT DISTINCT Sub + ' ' + DescSub AS Encabezado, Cta, Sub AS
                ' NivelD, SUM(Ventas) as Ventas FROM the workspace table WHERE Cta = '4100' GROUP
                ' BY Cta, Sub, DescSub.
                DrillDownDT = SQL.SQLDisconectedSchema.ExecuteDatatable("SELECT DISTINCT " & soloDescCols & soloNivelCols & soloDatCols & " FROM " & Me.WorkSpace.TableName & " WHERE " & valores & " GROUP BY " & gpoCols, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                ' No rows leaves DrillDown as Nothing.
                If Not DrillDownDT.Rows.Count <= 0 Then
                    If DrillDownDT.Rows.Count = 1 Then
                        rowdr = DrillDownDT.Rows(0)
                        ' The row is read through GLOBAL_ENCABEZADO and GLOBAL_NIVELD as well as
                        ' through the literal Encabezado and NivelD aliases, so these names have
                        ' to refer to the same result columns. A blank heading comes from a NULL
                        ' or empty level value and description.
                        If rowdr(GLOBAL_ENCABEZADO).ToString.Trim() = String.Empty Then
                            Dim row_dr As DataRow
                            Dim col_dr As DataColumn
                            For Each col_dr In Me._acumulator.Columns
                                ' The first accumulator column whose value rounds to non-zero
                                ' triggers the descent; if every one rounds to zero, the single
                                ' blank row is shown as it is.
                                If IsDBNull(rowdr(col_dr.ColumnName.Trim)) = False AndAlso IsNumeric(rowdr(col_dr.ColumnName.Trim)) AndAlso Math.Round(CDbl(rowdr(col_dr.ColumnName.Trim))) <> 0 Then
                                    Dim rowTable As DataTable = Me.Acumulator.Clone
                                    row_dr = rowTable.NewRow
                                    For Each cdr As DataColumn In rowTable.Columns
                                        row_dr(cdr.ColumnName.Trim) = rowdr(cdr.ColumnName.Trim)
                                    Next
                                    rowTable.Rows.Add(row_dr)
                                    ' Recurses with the key extended by this row's NivelD and with
                                    ' the row's own totals as the new base for percentages. Each
                                    ' call goes one level down, and the recursion ends once the
                                    ' key reaches full depth.
                                    DrillDown = Me.GetDrillDownTable(valAcum & GLOBAL_PC_SEPARATOR & rowdr("NivelD").ToString.Trim, Depto, rowTable, rowdr("Encabezado").ToString.Trim)
                                    Return DrillDown
                                End If
                            Next
                        End If
                    End If

                    ' Cloning _presentation gives the same value, percent and formula columns as
                    ' the main view, so it needs GetInitialPresentation to have run.
                    Dim resultTable As DataTable = Me._presentation.Clone

                    Dim row As DataRow = resultTable.NewRow
                    row(GLOBAL_ENCABEZADO) = ColDesc.Trim()
                    row(GLOBAL_NIVELD) = ColDesc.Trim()
                    row(GLOBAL_DEPARTAMENTO) = Depto.Trim
                    resultTable.Rows.Add(row)

                    row = resultTable.NewRow
                    Dim drt As DataTable = Me._acumulator.Clone
                    ' An empty filter selects every row, sorted by heading.
                    Dim arrayDr As DataRow() = DrillDownDT.Select(String.Empty, GLOBAL_ENCABEZADO)
                    For i = 0 To arrayDr.Length - 1
                        drt.Clear()
                        row = resultTable.NewRow
                        ' Child headings are indented by three spaces; an empty heading is shown
                        ' as NA.
                        row(GLOBAL_ENCABEZADO) = IIf(arrayDr(i)(GLOBAL_ENCABEZADO).ToString.Trim <> String.Empty, "   " & arrayDr(i)(GLOBAL_ENCABEZADO).ToString.Trim, "NA")
                        row(GLOBAL_NIVELD) = arrayDr(i)(GLOBAL_NIVELD).ToString.Trim
                        row(GLOBAL_DEPARTAMENTO) = Depto.Trim
                        Dim rw As DataRow = drt.NewRow
                        Dim dc As DataColumn
                        For Each dc In drt.Columns
                            Try
                                ' Copies values by column name into an accumulator-shaped row;
                                ' columns missing from the query result stay DBNull because the
                                ' failure is swallowed.
                                rw(dc.ColumnName) = arrayDr(i)(dc.ColumnName)
                            Catch
                            End Try
                        Next
                        drt.Rows.Add(rw)
                        ' Percentages are shares of saldoTotal: child Ventas 50 against a total of
                        ' 200 gives 0.25.
                        Me.Operations(row, drt, saldoTotal)
                        resultTable.Rows.Add(row)
                    Next
                    'Añadimos la fila en blanco
                    row = resultTable.NewRow
                    row(GLOBAL_ENCABEZADO) = String.Empty
                    row(GLOBAL_NIVELD) = String.Empty
                    row(GLOBAL_DEPARTAMENTO) = String.Empty
                    resultTable.Rows.Add(row)


                    'Añadimos la ultima fila que contiene los saldos Finales
                    row = resultTable.NewRow
                    ' Closing row after a blank spacer, keyed by the full drill-down key.
                    row(GLOBAL_ENCABEZADO) = "Saldo Final " & ColDesc.Trim()
                    row(GLOBAL_NIVELD) = valAcum
                    row(GLOBAL_DEPARTAMENTO) = Depto
                    ' Compared with itself, each column whose total rounds to non-zero shows 1 as
                    ' its percentage, and the rest show 0.
                    Me.Operations(row, saldoTotal, saldoTotal)

                    resultTable.Rows.Add(row)
                    DrillDown = resultTable
                End If
            End If

        Catch ex As Exception
            Dim errMsg As String = "Error al obtener los Detalles de la seleccion"
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
        Return DrillDown
    End Function

    ''' <summary>
    ''' Returns a local path to the formatted workbook: a downloaded attachment when one exists for
    ''' this dashboard, otherwise the stored path, or an empty string when there is neither a stored
    ''' path nor an attachment.
    ''' </summary>
    Public Function DownloadFormattedExcelFile() As String
        Dim excelFormatedFileFullPath As String = String.Empty
        ' Download folder under the application start-up path, created on demand below.
        Dim sourceFolder As String = System.Windows.Forms.Application.StartupPath & "\Prestacion_EXCEL\"

        Try
            If Not String.IsNullOrEmpty(Me.FormattedXlsFullPath) Then

                Dim xlsFname As New FileInfo(Me.FormattedXlsFullPath)

                ' Only a published workbook is looked up among the attachments for
                ' CLS_Presentation.UserName and this Id; an unpublished one returns the stored
                ' path unchanged.
                If Me.FormattedXlsIsPublished Then
                    Dim attachFiles As New CLS_FileAttach
                    Dim files As EntityObjects.CLS_FileAttachInfo = attachFiles.GetFileAttach(CLS_Presentation.UserName, Me.Id, False)
                    ' An attachment id of 0 or less means no attachment, and the stored path is
                    ' returned instead.
                    If (files.Id > 0) Then
                        If System.IO.Directory.Exists(sourceFolder) = False Then
                            'VERIFICAR EXISTENCIA DEL DIRECTORIO
                            System.IO.Directory.CreateDirectory(sourceFolder)
                        End If
                        excelFormatedFileFullPath = attachFiles.DownloadFileData(files, sourceFolder)
                    Else
                        excelFormatedFileFullPath = Me.FormattedXlsFullPath
                    End If
                Else
                    excelFormatedFileFullPath = Me.FormattedXlsFullPath
                End If
            Else
                ' Without a stored path, the attachment goes into the user's REPORTES folder under
                ' the start-up path. This branch does not create that folder.
                sourceFolder = System.Windows.Forms.Application.StartupPath & "\REPORTES" & "\" & LORVAVEX.EVRERA.GLOBAL.gUsuario.Login & "\"
                Dim attachFiles As New CLS_FileAttach
                Dim files As EntityObjects.CLS_FileAttachInfo = attachFiles.GetFileAttach(CLS_Presentation.UserName, Me.Id, False)
                If (files.Id > 0) Then
                    excelFormatedFileFullPath = attachFiles.DownloadFileData(files, sourceFolder)
                End If
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error al obtener el Archivo de Excel Presentación"
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
        Return excelFormatedFileFullPath
    End Function

    ''' <summary>
    ''' Loads every EFCONF20 row whose Estatus is Activo. WITH (NOLOCK) is the SQL Server hint that
    ''' reads without taking shared locks.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Dim helpTable As DataTable = Nothing
        Try
            helpTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable("select *, Prompt20 from EFCONF20 WITH (NOLOCK) where Estatus = 'Activo'", LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim errMsg As String = String.Format("Error al cargar el Arbol de Presentaciones" & vbNewLine & "{0}", ex.Message)
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
        Return helpTable
    End Function


    ''' <summary>
    ''' Writes the same table to two folders, the user's REPORTES folder and Prestacion_EXCEL under
    ''' the start-up path, creating each if missing. An empty table or a blank file name writes
    ''' nothing.
    ''' </summary>
    Public Shared Function ExportDashBoardPresentation2Excel(ByVal dt As DataTable, ByVal FileName As String) As Integer
        Try
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 AndAlso (Not FileName Is Nothing AndAlso Not FileName.Trim = String.Empty) Then

                ' The folder name includes the login of the current user, so each user gets their
                ' own export folder.
                Dim Destination As String = LORVAVEX.EVRERA.Funciones.mod_path_(System.Windows.Forms.Application.StartupPath & "\REPORTES" & "\" & LORVAVEX.EVRERA.GLOBAL.gUsuario.Login & "\")

                If Not IO.Directory.Exists(Destination) Then
                    IO.Directory.CreateDirectory(Destination)
                End If
                LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(dt, Destination, FileName)
                ' Second copy into the folder that DownloadFormattedExcelFile reads from.
                Destination = LORVAVEX.EVRERA.Funciones.mod_path_(System.Windows.Forms.Application.StartupPath & "\Prestacion_EXCEL\")

                If Not IO.Directory.Exists(Destination) Then
                    IO.Directory.CreateDirectory(Destination)
                End If
                LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(dt, Destination, FileName)

            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al exportar el Reporte a Excel" & vbNewLine & "{0}", ex.Message))
            Throw ex
        End Try

    End Function
    Private Shared Sub VerticalNillToZero(ByVal dt As DataTable)
        Try
            If dt IsNot Nothing Then
                Dim dr As DataTable = dt.Clone()
                dr.Rows.Add(dr.NewRow)
            End If
        Catch ex As Exception
            Dim errMsg As String = "Error CONV01 al convertir el Nil de la Fila Vertical a Cero: "
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Searches stored dashboards using the properties of DashBoard that differ from a new
    ''' instance's defaults as criteria. Returns Nothing, not an empty list, when the input is
    ''' Nothing or nothing matches; each match is loaded through Load.
    ''' </summary>
    Public Shared Function FindBy(ByVal DashBoard As CLS_DashBoard) As List(Of CLS_DashBoard)
        Dim FindCLS_DashBoards As List(Of CLS_DashBoard) = Nothing
        Try
            If DashBoard IsNot Nothing Then

                ' Holds the default values (empty strings, zeros, Menu, Active) that each property
                ' is compared against.
                Dim updtCLS_DashBoard As New CLS_DashBoard
                Dim criteria As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_EFCONF20

                With DashBoard

                    ' String properties are compared trimmed and case-insensitively, so they must
                    ' not be Nothing: Trim would throw and surface as the search error.
                    If .ConfigurationTable.Trim.ToUpper <> updtCLS_DashBoard.ConfigurationTable.Trim.ToUpper Then criteria.NomRep20 = .ConfigurationTable
                    If .DetailsBookId <> updtCLS_DashBoard.DetailsBookId Then criteria.BloqDet20 = .DetailsBookId
                    If .DetailViewId <> updtCLS_DashBoard.DetailViewId Then criteria.VistaDet20 = .DetailViewId
                    If .DocumentIdColumnName.Trim.ToUpper <> updtCLS_DashBoard.DocumentIdColumnName.Trim.ToUpper Then criteria.ColNumDoc20 = .DocumentIdColumnName
                    If .ExcelPath.Trim.ToUpper <> updtCLS_DashBoard.ExcelPath.Trim.ToUpper Then criteria.RutaXls20 = .ExcelPath
                    If .FormattedXlsFullPath.Trim.ToUpper <> updtCLS_DashBoard.FormattedXlsFullPath.Trim.ToUpper Then criteria.XlsFormateado20 = .FormattedXlsFullPath
                    ' Example: Name ventas and WorkSpaceId 3 with everything else at default give
                    ' criteria Nombre20 = ventas and Cvebloq20 = 3.
                    If .Id <> updtCLS_DashBoard.Id Then criteria.Id = .Id
                    If .Name.Trim.ToUpper <> updtCLS_DashBoard.Name.Trim.ToUpper Then criteria.Nombre20 = .Name
                    If .ParentId <> updtCLS_DashBoard.ParentId Then criteria.Menu20 = .ParentId
                    If .StoredProcedureName.Trim.ToUpper <> updtCLS_DashBoard.StoredProcedureName.Trim.ToUpper Then criteria.Procedure20 = .StoredProcedureName
                    If .WorkSpaceId <> updtCLS_DashBoard.WorkSpaceId Then criteria.Cvebloq20 = .WorkSpaceId
                    ' Because Menu and Active equal the defaults, only DashBoard (REP) and Deleted
                    ' (ELIMINADO) can ever become criteria.
                    If .MenuType <> updtCLS_DashBoard.MenuType Then criteria.ForRep20 = CStr(IIf(.MenuType = eMenuType.Menu, "MENU", "REP"))
                    If .Status <> updtCLS_DashBoard.Status Then criteria.Estatus = CStr(IIf(.Status = eStatus.Active, "ACTIVO", "ELIMINADO"))

                End With

                Dim sourceFormulas As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_EFCONF20) = CLS_EFCONF20.FindBy(criteria)
                If (sourceFormulas IsNot Nothing) Then
                    If (sourceFormulas.Count > 0) Then
                        FindCLS_DashBoards = New List(Of CLS_DashBoard)
                        For Each formula As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_EFCONF20 In sourceFormulas
                            If (formula IsNot Nothing) Then
                                ' Each record goes through the constructor and Load, so a record
                                ' whose ForRep20 or Estatus is Nothing makes the whole search
                                ' fail.
                                FindCLS_DashBoards.Add(New CLS_DashBoard(formula))
                            End If
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            Dim errMsg As String = "Error al buscar el Cuadro de Mando"
            errMsg &= vbNewLine & ex.Message
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
        Return FindCLS_DashBoards
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles any inner quote, so ab'c becomes 'ab''c';
    ''' Nothing becomes ''.
    ''' </summary>
    Private Shared Function SqlString(ByVal value As String) As String
        If value Is Nothing Then
            value = String.Empty
        End If
        Return "'" & value.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Numeric text is returned unquoted (12.5 stays 12.5); anything else is quoted by SqlString,
    ''' so 12A becomes '12A'.
    ''' </summary>
    Private Shared Function SqlNumber(ByVal value As String) As String
        If IsNumeric(value) Then
            Return value
        End If
        Return SqlString(value)
    End Function
End Class
End Namespace
