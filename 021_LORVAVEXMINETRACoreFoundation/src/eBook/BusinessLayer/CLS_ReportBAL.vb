Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.BusinessLayer
    Public Class CLS_ReportBAL
#Region "Properties"

        Public Const SPBaseName As String = "usp_RPT_"
        'Epra crete nombre para reportes con XLSPublish
        Public Const XMLPublishModuleName As String = "XLSReport"
        'Crear nombre para reportes con DxReport
        Public Const DxReportModuleName As String = "DxReport"
        Private conf_ReportesDAL As CLS_Conf_ReportesDAL
        Private Report_Question As CLS_ReportQuestionDAL
        Public BasicReport As Boolean = False
        Public Const RPTPath As String = "\RPT\"

#End Region

#Region "Constructor"

        Public Sub New()
            conf_ReportesDAL = New CLS_Conf_ReportesDAL()
            Report_Question = New CLS_ReportQuestionDAL()
        End Sub

#End Region

#Region "Public Functions"

        ''' <summary>
        ''' Obtiene o establece la cadena de conexión
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ConnectionString() As String
            Get
                Return conf_ReportesDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                If Not conf_ReportesDAL Is Nothing Then
                    conf_ReportesDAL.ConnectionString = Value
                End If

                If Not Report_Question Is Nothing Then
                    Report_Question.ConnectionString = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Obtiene un reporte por medio de su Identificador
        ''' </summary>
        ''' <param name="ReportId">Identificador del reporte que será extraído</param>
        ''' <returns>Un objeto CLS_ReportInfo con las propiedades del reporte solicitado</returns>
        ''' <remarks></remarks>
        Public Function GetReport(ReportId As Integer) As CLS_ReportInfo
            Return conf_ReportesDAL.GetReport(ReportId)
        End Function

        ''' <summary>
        ''' Obtiene un reporte por medio de un dato clave (Nombre del reporte)
        ''' </summary>
        ''' <param name="ReportName">Dato clave con el cual so sustraerá el reporte</param>
        ''' <returns>Un objeto CLS_ReportInfo con las propiedades del reporte solicitado</returns>
        ''' <remarks></remarks>
        Public Function GetReport(ReportName As String) As CLS_ReportInfo
            Return conf_ReportesDAL.GetReport(ReportName)
        End Function

        ''' <summary>
        ''' Extrae las variables de un reporte
        ''' </summary>
        ''' <param name="Variable">Objeto primer parametro con el nombre del reporte. Este objeto puede traer cualquier propiedad claves.</param>
        ''' <returns>
        ''' Un objeto List(Of CLS_ReportQuestionInfo) con las variables que coinciden con las propiedades 
        ''' del parámetro de búsqueda
        ''' </returns>
        ''' <remarks></remarks>
        Public Function GetReportVariables(Variable As CLS_ReportQuestionInfo) As List(Of CLS_ReportQuestionInfo)
            Return FindBy(Variable)
        End Function

        ''' <summary>
        ''' Obtiene las variables de un reporte por medio de su Id
        ''' </summary>
        ''' <param name="ReportId">Identificador del reporte al que se le sustraerán las variables</param>
        ''' <returns>
        ''' Un objeto List(Of CLS_ReportQuestionInfo) con las variables que coinciden con las propiedades 
        ''' del parámetro de búsqueda
        ''' </returns>
        ''' <remarks></remarks>
        Public Function GetReportVariables(ReportId As Integer) As List(Of CLS_ReportQuestionInfo)
            Dim Variable As New CLS_ReportQuestionInfo() With {.ReportId = ReportId}
            Return FindBy(Variable)
        End Function
        ''' <summary>
        ''' Checks if report is Crystal
        ''' </summary>
        ''' <param name="ReportId">ID of report</param>
        ''' <returns>
        ''' True if report is crystal
        ''' </returns>
        ''' <remarks>
        ''' Consult if report has a .rpt file attached. 
        ''' Is not optimal but report type field may not be accessible.
        ''' </remarks>
        Public Function IsCrystalReport(ReportId As Integer) As Boolean
            Dim FileAttachManager = New Global.LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_FileAttach()
            Dim Fileatach As CLS_FileAttachInfo = FileAttachManager.GetFileAttach("SrcRpt", ReportId, False)
            If Not Fileatach Is Nothing Then
                If Not String.IsNullOrEmpty(Fileatach.FileName) Then
                    Return True
                End If
            End If
        End Function
        ''' <summary>
        ''' Checks if report is DevExpress Report Designer
        ''' </summary>
        ''' <param name="ReportId">ID of report</param>
        ''' <returns>
        ''' True if report is DxReport
        ''' </returns>
        ''' <remarks>
        ''' Consult if report has a .repx file attached. 
        ''' Is not optimal but report type field may not be accessible.
        ''' </remarks>
        Public Function IsDxReport(ReportId As Integer) As Boolean
            Dim FileAttachManager = New Global.LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_FileAttach()
            Dim Fileatach As CLS_FileAttachInfo = FileAttachManager.GetFileAttach("SrcDxRpt", ReportId, False)
            If Not Fileatach Is Nothing Then
                If Not String.IsNullOrEmpty(Fileatach.FileName) Then
                    Return True
                End If
            End If
        End Function
        Public Function GetPublishedDxReportFilePath(ReportId As Integer, FilePath As String) As String
            Dim DOCUMENTFILES As String = String.Empty

            Dim fa As New CLS_FileAttach()
            fa.ConnectionString = Me.ConnectionString

            Dim attach As CLS_FileAttachInfo = fa.GetFileAttach("SrcDxRpt", ReportId, True)

            If Not String.IsNullOrEmpty(attach.FileName) Then
                If Not Directory.Exists(FilePath) Then Directory.CreateDirectory(FilePath)
                DOCUMENTFILES = fa.DownloadFileData(attach, FilePath)
            End If

            Return DOCUMENTFILES
        End Function
        Public Function GetRPTFilePath(Path As String, ReportId As Integer) As String
            Dim FILESCRCRP As String = String.Empty
            Dim DOCUMENTFILES As String = String.Empty

            If Path Is Nothing OrElse Path.Trim() = String.Empty Then Throw New Exception("No se inicializo el Path")

            Dim fa As New CLS_FileAttach()
            fa.ConnectionString = Me.ConnectionString

            Dim attach As CLS_FileAttachInfo = fa.GetFileAttach("SrcRpt", ReportId, True)

            If (Not String.IsNullOrEmpty(attach.FileName)) Then
                DOCUMENTFILES = Funciones.mod_path_(Funciones.mod_path_(Path) + "Templates")
                FILESCRCRP = fa.DownloadFileData(attach, DOCUMENTFILES)
            End If

            Return FILESCRCRP
        End Function

        ''' <summary>
        ''' Retorna la ruta del archivo rpt
        ''' </summary>
        ''' <param name="FileAttachId">ID de la tabla CB0080A</param>
        ''' <param name="Path">Path donde se guardará temporalmente la plantilla</param>
        ''' <returns>La ruta completa del archivo rpt temporal</returns>
        ''' <remarks>La tabla link secuencialmente no es necesaria para reportes.</remarks>
        Public Function GetRPTFilePath(FileAttachId As Integer, Path As String) As String
            Dim FILESCRCRP As String = String.Empty
            Dim DOCUMENTFILES As String = String.Empty

            If Path Is Nothing OrElse Path.Trim() = String.Empty Then Throw New Exception("No se inicializo el Path")

            Dim fa As New CLS_FileAttach()
            fa.ConnectionString = Me.ConnectionString

            Dim attach As CLS_FileAttachInfo = fa.GetFileAttach(FileAttachId, True)

            If (Not String.IsNullOrEmpty(attach.FileName)) Then
                DOCUMENTFILES = Funciones.mod_path_(Funciones.mod_path_(Path) + "Templates")
                FILESCRCRP = fa.DownloadFileData(attach, DOCUMENTFILES)
            End If

            Return FILESCRCRP
        End Function

        ''' <summary>
        ''' Guardado de reportes almacenados
        ''' </summary>
        ''' <param name="ReportInfo">Objeto CLS_ReportInfo</param>
        ''' <param name="ReportQuestionInfo">Lista de variables</param>
        ''' <remarks>Guarda o actualiza los reportes almacenados. Si el ID del parametro es 0 se realiza un Insert, en caso contrario se actualiza. 
        ''' Los ID´s de CB0080S tambien sirven como nombre de los StoredProcedures</remarks>
        Public Function Save(ReportInfo As CLS_ReportInfo, ReportQuestionInfo As List(Of CLS_ReportQuestionInfo)) As Integer
            If Not ReportInfo Is Nothing Then
                Dim ReportId As Integer
                If ReportInfo.Id <= 0 Then
                    ReportId = conf_ReportesDAL.Insert(ReportInfo)
                    ReportInfo.Id = ReportId
                    If ReportQuestionInfo IsNot Nothing Then
                        Dim Question As CLS_ReportQuestionInfo
                        For Each Question In ReportQuestionInfo
                            Question.ReportId = ReportId
                            Report_Question.Insert(Question)
                        Next
                    End If

                Else
                    conf_ReportesDAL.Update(ReportInfo)
                    ReportId = ReportInfo.Id

                    'Eliminar todas las preguntas de 104A001
                    conf_ReportesDAL.ClearQuestions(ReportInfo)

                    'Save questions.
                    If ReportQuestionInfo IsNot Nothing Then
                        Dim question As CLS_ReportQuestionInfo
                        For Each question In ReportQuestionInfo
                            question.ReportId = ReportInfo.Id
                            Me.SaveQuestion(question)
                        Next
                    End If
                End If

                'Create Stored Procedure-NO HACER PARA REPORTES BASICOS
                If (Not BasicReport) Then
                    conf_ReportesDAL.UpdateBaseStoredProcedure(ReportInfo)
                End If

                Return ReportId
            End If
        End Function

        ''' <summary>
        ''' Duplica un reporte almacenado
        ''' </summary>
        ''' <param name="ReportInfo">Objeto del reporte base del que se derivará el reporte nuevo</param>
        ''' <param name="ReportQuestions">Lista de preguntas (parámetros) del reporte que se está duplicando</param>
        ''' <param name="NewReportName">Nuevo nombre del reporte a generar</param>
        ''' <returns>El ID del nuevo reporte</returns>
        ''' <remarks>
        ''' Realiza una insercion de preguntas y reporte almacenado
        ''' </remarks>
        Public Function CopyReport(ReportInfo As CLS_ReportInfo, ReportQuestions As List(Of CLS_ReportQuestionInfo), NewReportName As String) As Integer
            Dim NewReportInfo As CLS_ReportInfo = CType(CLS_Reflection.CopyPropertyValues(ReportInfo), CLS_ReportInfo)
            NewReportInfo.Name = NewReportName
            NewReportInfo.Id = 0
            NewReportInfo.StoredProcedure = String.Empty

            'Eliminar IDs de CB0080A

            For Each Question As CLS_ReportQuestionInfo In ReportQuestions
                Question.ReportId = 0
                Question.Id = 0
            Next

            Return Save(NewReportInfo, ReportQuestions)
        End Function

        ''' <summary>
        ''' Duplica un reporte almacenado
        ''' </summary>
        ''' <param name="ReportId">Identificador del reporte que se duplicará</param>
        ''' <param name="NewReportName">Nombre del reporte a crear</param>
        ''' <returns>El ID del nuevo reporte</returns>
        ''' <remarks></remarks>
        Public Function CopyReport(ReportId As Integer, NewReportName As String) As Integer
            Dim ReportInfo As CLS_ReportInfo = Me.GetReport(ReportId)
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then Throw New Exception("Error al obtener el reporte.")
            Dim ReportQuestions As List(Of CLS_ReportQuestionInfo) = GetReportVariables(ReportId)
            Return CopyReport(ReportInfo, ReportQuestions, NewReportName)
        End Function

        ''' <summary>
        ''' Elimina un reporte almacenado
        ''' </summary>
        ''' <param name="ReportId">Identificador del reporte que se eliminará</param>
        ''' <returns>Un valor positivo si la operación es exitosa</returns>
        ''' <remarks></remarks>
        Public Function Delete(ReportId As Integer) As Integer
            Return conf_ReportesDAL.Delete(ReportId)
        End Function

        ''' <summary>
        ''' Da de baja un reporte almacenado
        ''' </summary>
        ''' <param name="ReportId">Identificador del reporte que será dado de baja</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DeleteLogic(ReportId As Integer) As Integer
            Return conf_ReportesDAL.DeleteLogic(ReportId)
        End Function

        ''' <summary>
        ''' Determina si un reporte tiene preguntas en CB0080A
        ''' </summary>
        ''' <param name="Id">Identificador del reporte</param>
        ''' <returns>True o False. True si tiene preguntas</returns>
        ''' <remarks></remarks>
        Public Function HasQuestions(Id As Integer) As Boolean
            Dim bolRes As Boolean
            If Not conf_ReportesDAL Is Nothing Then
                bolRes = conf_ReportesDAL.HasQuestion(Id)
            End If
            Return bolRes
        End Function

        ''' <summary>
        ''' Obtiene un reporte a partir de un stored procedure almacenado en la propiedad <see cref="CLS_ReportInfo.StoredProcedure">StoredProcedure</see>
        ''' </summary>
        ''' <param name="ReportInfo">Objeto CLS_ReportInfo</param>
        ''' <param name="ParameterAnswers">Respuesta a las variables en formato de variable/respuesta</param>
        ''' <returns>Una DataTable con los datos del reporte</returns>
        ''' <remarks></remarks>
        Public Function GetReportTableFromStoredProcedure(ReportInfo As CLS_ReportInfo, ParameterAnswers As Hashtable) As DataTable
            Return SqlHelper.GetTableFromStoredProcedure(ReportInfo.StoredProcedure, ParameterAnswers, Me.ConnectionString, 10 * 60)
        End Function

        ''' <summary>
        ''' Obtiene un reporte a partir de una sentencia Select generada por el usuario mediante el generador
        ''' </summary>
        ''' <param name="SQLStatement">Sentencia de SQL</param>
        ''' <returns></returns>
        ''' <remarks>
        ''' Agregar la sentencia USE [Base]
        ''' </remarks>
        Public Function GetReportTableFromSQLStatement(ByVal SQLStatement As String) As DataTable
            Try
                Dim dtResult = SqlHelper.ExecuteDatatable(String.Format("USE [{1}];DECLARE @CveUsu CHAR(4); SET @CveUsu = '{0}';", [GLOBAL].gUsuario.Iniciales, "Procnasa") & SQLStatement, Me.ConnectionString)
                Return dtResult
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Obtiene un reporte a partir de una sentencia Select generada por el usuario mediante el generador
        ''' </summary>
        ''' <param name="SelectStatement">Sentencia select</param>
        ''' <param name="ParameterAnswers">Respuestas a las variables</param>
        ''' <returns>Una DataTable con los datos del reporte</returns>
        ''' <remarks></remarks>
        Public Function GetReportTable(SelectStatement As String, ParameterAnswers As Hashtable) As DataTable
            Return SqlHelper.ExecuteDatatable(SelectStatement, ParameterAnswers, Me.ConnectionString, 10 * 60)
        End Function

        ''' <summary>
        ''' Obtiene un reporte a partir de una sentencia Select generada por el usuario mediante el generador
        ''' </summary>
        ''' <param name="SelectStatement">Sentencia select</param>
        ''' <param name="ParameterAnswers">Respuestas a las variables</param>
        ''' <returns>Una DataTable con los datos del reporte</returns>
        ''' <remarks></remarks>
        Public Function GetReportSQLStatement(SelectStatement As String, ParameterAnswers As Hashtable) As String
            Dim val As String

            If (Not ParameterAnswers Is Nothing) AndAlso ParameterAnswers.Keys.Count > 0 Then
                For Each key As String In ParameterAnswers.Keys
                    val = String.Empty
                    If ParameterAnswers(key) IsNot Nothing Then
                        val = CType(ParameterAnswers(key), String)
                        If IsDate(ParameterAnswers(key)) Then
                            val = Format(ParameterAnswers(key), "dd/MM/yyyy")
                        End If
                    End If
                    SelectStatement = SelectStatement.Replace(key.Trim().ToUpper(), String.Format("{0}", val))
                Next
            End If

            Return SelectStatement

        End Function

        ''' <summary>
        ''' Obtiene una pequeña tabla de ayuda para la salida de la ventana de selección de reportes
        ''' </summary>
        ''' <returns>Una DataTable con 3 columnas y el número de registros cargados</returns>
        ''' <remarks>Columnas cargadas: Cve_Rpt, Nom_Rpt, Clave</remarks>
        Public Function GetSimpleHelpTable() As DataTable
            Return conf_ReportesDAL.GetSimpleHelpTable()
        End Function

        ''' <summary>
        ''' Crea un <see cref="StoredProcedure">Stored Procedure</see> con los datos previos a su creación
        ''' </summary>
        ''' <param name="ReportName">Nombre del reporte</param>
        ''' <param name="ReportQuery">Consulta del reporte</param>
        ''' <returns>El nombre del stored procedure generado</returns>
        ''' <remarks></remarks>
        Public Function CreateStoredProcedure(ReportName As String, ReportQuery As String) As String
            Return conf_ReportesDAL.CreateStoredProcedure(ReportName, ReportQuery)
        End Function

        Public Function FindBy(ReportInfo As CLS_ReportInfo) As List(Of CLS_ReportInfo)
            Return conf_ReportesDAL.FindBy(ReportInfo)
        End Function

        Public Function SimpleHelp_findBy(ReportInfo As CLS_ReportInfo) As CLS_ReportInfo()
            Return conf_ReportesDAL.SimpleHelp_findBy(ReportInfo)
        End Function

        ''' <summary>
        ''' Crea el archivo XML para la generacion del esquema que será asociado a CrystalReport
        ''' </summary>
        ''' <param name="ReportInfo"></param>
        ''' <param name="Filename"></param>
        ''' <returns>Schema obtenido</returns>
        ''' <remarks></remarks>
        Public Function CreateXMLFileData(ByVal ReportInfo As CLS_ReportInfo, ByVal Filename As String) As DataSet
            If Not String.IsNullOrEmpty(ReportInfo.SQLStatement) AndAlso Not String.IsNullOrEmpty(Filename) Then
                Dim registers As Integer, fields As Integer
                Dim dtResult = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(ReportInfo.SQLStatement, [GLOBAL].CONFIG.SystemConnectionString, registers, fields)
                Return CreateXMLFileData(dtResult, Filename)
            Else
                Throw New ArgumentException("Parámetros inválidos")
            End If
        End Function

        ''' <summary>
        ''' Crea el archivo XML para schema de la generacion e creacion de documento xls
        ''' </summary>
        ''' <param name="dt"></param>
        ''' <param name="Filename"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateXMLFileData(ByVal dt As DataTable, ByVal Filename As String) As DataSet
            If Not dt Is Nothing AndAlso Not String.IsNullOrEmpty(Filename) Then
                Dim dsDatos As New DataSet("DataSetReporting")
                dsDatos.Tables.Add(dt)

                Dim s As String = Application.StartupPath + "\XML\" + Filename + ".xml"
                If Not System.IO.Directory.Exists(Application.StartupPath + "\XML") Then System.IO.Directory.CreateDirectory(Application.StartupPath + "\XML")
                dsDatos.WriteXml(s)

                Return dsDatos

            Else
                Throw New ArgumentException("Parámetros inválidos")
            End If
        End Function

        ''' <summary>
        ''' Obtiene el nombre del archivo xls de un reporte
        ''' </summary>
        ''' <param name="ReportId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPublishedXLSFile(ByVal ReportId As Integer) As String
            Dim FileName As String = String.Empty
            Dim FileAttachManager = New Global.LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_FileAttach()
            Dim Fileatach As CLS_FileAttachInfo = FileAttachManager.GetFileAttach("SrcXLSPublish", ReportId, False)
            If Not Fileatach Is Nothing Then FileName = Fileatach.FileName
            Return FileName
        End Function

        ''' <summary>
        ''' Sube el archivo XLS de un reporte
        ''' </summary>
        ''' <param name="ReportId">Id del reporte</param>
        ''' <param name="FullFileName">Path completo del archivo</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function PublishXLS(ByVal ReportId As Integer, ByVal FullFileName As String) As Boolean
            If ReportId > 0 AndAlso Not String.IsNullOrEmpty(FullFileName) Then
                Dim FileAttachManager = New CLS_FileAttach()
                Dim Fileatach As CLS_FileAttachInfo = FileAttachManager.GetFileAttach("SrcXLSPublish", ReportId, False)
                If Fileatach Is Nothing Then
                    Fileatach = New CLS_FileAttachInfo() With {.ProgramSec = "SrcXLSPublish", .IdSec = ReportId}
                End If

                FileAttachManager.UploadFileData(Fileatach, FullFileName)

                Return True
            Else
                Throw New Exception("Parámetros inválidos")
            End If
        End Function
        ''' <summary>
        ''' Guarda un archivo .repx en CB0080A
        ''' </summary>
        ''' <param name="ReportId">Id del reporte</param>
        ''' <param name="FullFileName">Path completo del nuevo archivo .repx</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function PublishDxReportFile(ByVal ReportId As Integer, ByVal FullFileName As String) As Boolean
            If ReportId > 0 AndAlso Not String.IsNullOrEmpty(FullFileName) Then
                Dim FileAttachManager = New CLS_FileAttach()
                Dim Fileatach As CLS_FileAttachInfo = FileAttachManager.GetFileAttach("SrcDxRpt", ReportId, False)
                If Fileatach Is Nothing Then
                    Fileatach = New CLS_FileAttachInfo() With {.ProgramSec = "SrcDxRpt", .IdSec = ReportId}
                End If

                FileAttachManager.UploadFileData(Fileatach, FullFileName)

                Return True
            Else
                Throw New Exception("Parámetros inválidos")
            End If
        End Function
        ''' <summary>
        ''' Obtiene el identificador de un reporte por medio de su nombre
        ''' </summary>
        ''' <param name="ReportName">Nombre del reporte</param>
        ''' <returns>Identificador del reporte</returns>
        ''' <remarks></remarks>
        Public Function GetId(ReportName As String) As Integer
            Return conf_ReportesDAL.GetId(ReportName)
        End Function

        Public Function GetReportName(ReportId As Integer) As String
            Dim Res As String = String.Empty
            'Utiliza el método básico
            Dim Report As CLS_ReportInfo = conf_ReportesDAL.GetReport(ReportId)

            If Not Report Is Nothing Then
                Res = Report.Name
            End If

            Return Res
        End Function

        Public Function LoadRelationships(dsTabEst As DataSet, dtTabEstNum As DataTable, dtTabEstDat As DataTable, dtTabEstCve As DataTable) As DataSet
            Return conf_ReportesDAL.LoadRelationships(dsTabEst, dtTabEstNum, dtTabEstDat, dtTabEstCve)
        End Function

        ''' <summary>
        ''' Carga un archivo de cristal reports para ser consumido
        ''' </summary>
        ''' <param name="FilePath">Ruta del archivo</param>
        ''' <param name="ReportParameters">Hashtable con los valores Key = Nombre del parámetro, Value = Valor del parámetro</param>
        ''' <returns></returns>
        Public Shared Function LoadRPT(ByVal FilePath As String, ByVal ReportParameters As Hashtable) As ReportDocument
            Dim CRW As ReportDocument
            Dim ConnInfo As ConnectionInfo
            Dim table As CrystalDecisions.CrystalReports.Engine.Table
            Dim passwordAux = [GLOBAL].CONFIG.Password
            If passwordAux.Contains("'-sqlcipher") Then
                passwordAux = passwordAux.Replace("'-sqlcipher", Nothing)
            End If

            Try

                If Not FilePath Is Nothing AndAlso FilePath.Trim() <> String.Empty Then
                    CRW = New ReportDocument()
                    CRW.Load(FilePath, OpenReportMethod.OpenReportByTempCopy)
                    ConnInfo = New ConnectionInfo With {.ServerName = [GLOBAL].CONFIG.Server, .DatabaseName = [GLOBAL].CONFIG.DbSystem, .UserID = [GLOBAL].CONFIG.Username, .Password = passwordAux, .IntegratedSecurity = String.IsNullOrEmpty([GLOBAL].CONFIG.Username)}
                    For Each table In CRW.Database.Tables
                        Dim tableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = table.LogOnInfo
                        tableLogonInfo.ConnectionInfo = ConnInfo
                        table.ApplyLogOnInfo(tableLogonInfo)
                        table.Location = String.Format("{0}.{1}", ConnInfo.DatabaseName, table.Location.Substring(table.Location.LastIndexOf(".") + 1))
                        table.LogOnInfo.ConnectionInfo.ServerName = ConnInfo.ServerName
                    Next

                    If CRW.Subreports.Count > 0 Then
                        For i As Integer = 0 To CRW.Subreports.Count - 1
                            For Each table In CRW.Subreports(i).Database.Tables
                                Dim tableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = table.LogOnInfo
                                tableLogonInfo.ConnectionInfo = ConnInfo
                                table.ApplyLogOnInfo(tableLogonInfo)
                                table.Location = String.Format("{0}.{1}", ConnInfo.DatabaseName, table.Location.Substring(table.Location.LastIndexOf(".") + 1))
                                table.LogOnInfo.ConnectionInfo.ServerName = ConnInfo.ServerName
                            Next
                        Next

                    End If

                    If ReportParameters IsNot Nothing AndAlso ReportParameters.Count > 0 Then
                        For Each key In ReportParameters.Keys
                            CRW.SetParameterValue(key, ReportParameters(key))
                        Next
                    End If

                    Return CRW
                Else
                    MessageBox.Show("Ruta inválida del archivo.")
                End If
            Catch ex As Exception
                If CRW IsNot Nothing Then CRW.Close() : CRW.Dispose()
                MessageBox.Show(String.Format("Error al cargar el reporte.{1}Trace:{0}{1}Trace:{2}", ex.Message, vbNewLine, ex.StackTrace))
            End Try

            Return Nothing
        End Function
        ''' <summary>
        ''' Carga un archivo de cristal reports para ser consumido
        ''' </summary>
        ''' <param name="FilePath"></param>
        ''' <param name="ReportParameters"></param>
        ''' <param name="p_connectionString">Cadena de conexión en el orden SERVER;UID;PWD;DATABASE</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadRPT(ByVal FilePath As String, ByVal ReportParameters As Hashtable, ByVal p_connectionString As String) As ReportDocument
            Dim CRW As ReportDocument
            Dim ConnInfo As ConnectionInfo
            Dim table As CrystalDecisions.CrystalReports.Engine.Table
            Dim passwordAux = [GLOBAL].CONFIG.Password
            If passwordAux.Contains("'-sqlcipher") Then
                passwordAux = passwordAux.Replace("'-sqlcipher", Nothing)
            End If
            Dim Integrated As Boolean

            Try

                If Not FilePath Is Nothing AndAlso FilePath.Trim() <> String.Empty Then
                    CRW = New ReportDocument()
                    CRW.Load(FilePath, OpenReportMethod.OpenReportByTempCopy)
                    ConnInfo = New ConnectionInfo
                    Dim server As String = String.Empty
                    Dim DataBase As String = String.Empty
                    Dim UserId As String = String.Empty
                    Dim Password As String = String.Empty
                    If p_connectionString.ToString.Trim = String.Empty Then
                        server = [GLOBAL].CONFIG.Server
                        DataBase = [GLOBAL].CONFIG.DbSystem
                        UserId = [GLOBAL].CONFIG.Username
                        Password = passwordAux
                        Integrated = String.IsNullOrEmpty([GLOBAL].CONFIG.Username)
                    Else
                        Dim Cadena As Array = p_connectionString.Split(";"c)
                        Dim Pattern As String
                        For i = 0 To Cadena.Length - 1
                            Pattern = Cadena(i).ToString().Trim
                            Select Case i
                                Case 0
                                    Pattern = Mid(Pattern, 8)
                                    server = Pattern.ToString.Trim
                                Case 1
                                    Pattern = Mid(Pattern, 5)
                                    UserId = Pattern.ToString.Trim
                                Case 2
                                    Pattern = Mid(Pattern, 5)
                                    Password = Pattern.ToString.Trim
                                    If Password.Contains("'-sqlcipher") Then
                                        Password = Password.Replace("'-sqlcipher", Nothing)
                                    End If
                                Case 3
                                    Pattern = Mid(Pattern, 10)
                                    DataBase = Pattern.ToString.Trim
                            End Select
                        Next
                    End If
                    ConnInfo.ServerName = server
                    ConnInfo.DatabaseName = DataBase
                    ConnInfo.UserID = UserId
                    ConnInfo.Password = Password
                    ConnInfo.IntegratedSecurity = Integrated


                    For Each table In CRW.Database.Tables
                        Dim tableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = table.LogOnInfo
                        tableLogonInfo.ConnectionInfo = ConnInfo
                        table.ApplyLogOnInfo(tableLogonInfo)
                        table.Location = String.Format("{0}.{1}", ConnInfo.DatabaseName, table.Location.Substring(table.Location.LastIndexOf(".") + 1))
                        table.LogOnInfo.ConnectionInfo.ServerName = ConnInfo.ServerName
                    Next

                    If CRW.Subreports.Count > 0 Then
                        For i As Integer = 0 To CRW.Subreports.Count - 1
                            For Each table In CRW.Subreports(i).Database.Tables
                                Dim tableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = table.LogOnInfo
                                tableLogonInfo.ConnectionInfo = ConnInfo
                                table.ApplyLogOnInfo(tableLogonInfo)
                                table.Location = String.Format("{0}.{1}", ConnInfo.DatabaseName, table.Location.Substring(table.Location.LastIndexOf(".") + 1))
                                table.LogOnInfo.ConnectionInfo.ServerName = ConnInfo.ServerName
                            Next
                        Next

                    End If

                    If ReportParameters IsNot Nothing AndAlso ReportParameters.Count > 0 Then
                        For Each key In ReportParameters.Keys
                            CRW.SetParameterValue(key, ReportParameters(key))
                        Next
                    End If

                    Return CRW
                Else
                    MessageBox.Show("Ruta inválida del archivo.")
                End If

            Catch ex As Exception
                If CRW IsNot Nothing Then CRW.Close() : CRW.Dispose()
                MessageBox.Show(String.Format("Error al cargar el reporte.{1}Trace:{0}{1}Trace:{2}", ex.Message, vbNewLine, ex.StackTrace))
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Retorna el objeto variable correspondiente al Id
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <returns></returns>
        ''' <remarks>Si el Id se corresponde con un reporte se retornara un object CLS_ReportQuestionInfo con null en Textfilter option y textDescription</remarks>
        Public Function GetVariable(Id As Integer) As CLS_ReportQuestionInfo
            Return Me.Report_Question.GetVariable(Id)
        End Function

        ''' <summary>
        ''' Guarda una pregunta asociada a un reporte
        ''' </summary>
        ''' <param name="ReportQuestionInfo">Objeto pregunta</param>
        ''' <returns>El identificador de la pregunta</returns>
        ''' <remarks></remarks>
        Public Function SaveQuestion(ReportQuestionInfo As CLS_ReportQuestionInfo) As Integer
            If (Not ReportQuestionInfo Is Nothing) AndAlso CheckQuestion(ReportQuestionInfo) Then
                ReportQuestionInfo.Id = 0
                Return Report_Question.Insert(ReportQuestionInfo)
            End If
        End Function

        ''' <summary>
        ''' Elimina una pregunta de la tabla 104A001
        ''' </summary>
        ''' <param name="QuesrionId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DeleteQuestions(QuesrionId As Integer) As Integer
            Return Report_Question.Delete(QuesrionId)
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Función auxiliar para establecer la existencia de variables obligatorias para el guardado de una pregunta
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CheckQuestion(ReportQuestionInfo As CLS_ReportQuestionInfo) As Boolean
            If ReportQuestionInfo.ReportId = 0 Then
                Throw New Exception("Este reporte carece de identificador asociado. Es escencial que el reporte sea relacionado con este método")
            End If
            If String.IsNullOrEmpty(ReportQuestionInfo.FilterName) Then
                Throw New Exception("Debe introducir un nombre para la pregunta a realizar.")
            End If
            Return True
        End Function

#End Region

#Region "Report_Question"

        ''' <summary>
        ''' Obtiene un listado de preguntas por un objeto de búsqueda
        ''' </summary>
        ''' <param name="Variable"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindBy(Variable As CLS_ReportQuestionInfo) As List(Of CLS_ReportQuestionInfo)
            Return Report_Question.FindBy(Variable)
        End Function

        ''' <summary>
        ''' Obtiene una tabla con las variables disponibles
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSimpleHelpQuestionTable() As DataTable
            Return Report_Question.GetSimpleHelpQuestionTable()
        End Function

#End Region

#Region "Clean section"

        ''' <summary>
        ''' Borrar registros de FileAttach 
        ''' </summary>
        ''' <param name="IdReport">Id de reporte</param>
        ''' <remarks></remarks>
        Public Function CleanReportFileAttach(ByVal IdReport As Integer) As Integer
            Return conf_ReportesDAL.CleanReportFileAttach(IdReport)
        End Function

#End Region

    End Class
End Namespace
