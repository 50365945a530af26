' Builds stored procedures that read viewer settings from the project-variables table, and passes
' the bulk-upload check through to the data layer. Each GetOrCreate method writes a SQL body. The
' body selects one value into a single output parameter, from rows whose program and section are
' both 'COMMON' and whose variable name is fixed. The method then hands the procedure name, body,
' parameter list and a description to the data-access object and returns that call's Integer
' result. CreateProceduresVisoresSAT walks all seven settings, building each procedure and then
' executing the one of the same name. The connection string is kept only in the data-access
' object, so every call here shares it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.EVRERA.GLOBAL

Namespace BusinessLayer
    Public Class CLS_DefaultProceduresBAL


#Region "Campos"

        ''' <summary> Define el acceso a datos para la entidad DefaultProceduresDAL </summary>
        Private ReadOnly DefaultProceduresDAL As CLS_DefaultProceduresDAL
        ''' <summary> Define el acceso a datos para la entidad Maestra </summary>
        Private ReadOnly MaestraDAL As CLS_MAESTRA

#End Region

#Region "Constantes"
        ''' <summary>
        ''' Each constant is used twice: as the procedure name given to GetOrCreateDefaultProcedure
        ''' and as the name given to ExecuteDefaultProcedure. Changing one value therefore changes
        ''' both calls for that setting.
        ''' </summary>
        Public Const ProcGetLastUpdateVisoresER As String = "PROC_VISORES_SAT_LAST_UPDATE"
        Public Const ProcGetLastUpdateVisorGeneral As String = "PROC_VISOR_GENERAL_LAST_UPDATE"
        Public Const ProcGetLimitPrecisionVisores As String = "PROC_VISORES_SAT_LIMIT_PRECISION"
        Public Const ProcGetStyleRoundVisores As String = "PROC_VISORES_SAT_STYLE_ROUND_VISORES"
        Public Const ProcGetTypeRFCGenerationVisores As String = "PROC_VISORES_SAT_TYPE_RFC_REGIMEN_GENERATION"
        Public Const ProcGetYearInitGenerationVisores As String = "PROC_VISORES_SAT_YEAR_INIT_GENERATION"
        Public Const ProcGetModuleGenerationVisores As String = "PROC_VISORES_SAT_MODULE_GENERATION"

#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Has no storage of its own: reads and writes go straight to the data-access object, so
        ''' that object must exist before either accessor runs.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return DefaultProceduresDAL.ConnectionString
            End Get
            Set(value As String)
                DefaultProceduresDAL.ConnectionString = value
            End Set
        End Property

#End Region

#Region "Constructores"

        ''' <summary>
        ''' The data-access object must be created before ConnectionString is assigned, because the
        ''' setter writes through to it; swapping these lines would raise a null reference. The
        ''' initial connection comes from the system configuration and can be replaced afterwards
        ''' through the property.
        ''' </summary>
        Public Sub New()
            DefaultProceduresDAL = New CLS_DefaultProceduresDAL()
            MaestraDAL = New CLS_MAESTRA()
            ConnectionString = CONFIG.SystemConnectionString
        End Sub


#End Region

#Region "Métodos"

        ''' <summary>
        ''' Pure delegation to the data-access object; no error wrapping or extra work happens here.
        ''' </summary>
        Public Sub VerifyBulkUploadProcedure()
            DefaultProceduresDAL.VerifyBulkUploadProcedure()
        End Sub

        ''' <summary>
        ''' Runs seven build-then-execute pairs in a fixed order, and in each pair the builder for a
        ''' name runs before that name is executed. The first builder or execute that throws stops
        ''' the sequence, so the later settings are not processed. The Integer results of the
        ''' builders are ignored here.
        ''' </summary>
        Public Sub CreateProceduresVisoresSAT()
            GetOrCreateSPVisoresSATLastUpdate()
            DefaultProceduresDAL.ExecuteDefaultProcedure(ProcGetLastUpdateVisoresER)

            GetOrCreateSPVisorGeneralSATLastUpdate()
            DefaultProceduresDAL.ExecuteDefaultProcedure(ProcGetLastUpdateVisorGeneral)

            GetOrCreateSPVisoresSATLimitPrecision()
            DefaultProceduresDAL.ExecuteDefaultProcedure(ProcGetLimitPrecisionVisores)

            GetOrCreateSPVisoresSATStyleRound()
            DefaultProceduresDAL.ExecuteDefaultProcedure(ProcGetStyleRoundVisores)

            GetOrCreateSPVisoresSATTypeRFCGeneration()
            DefaultProceduresDAL.ExecuteDefaultProcedure(ProcGetTypeRFCGenerationVisores)

            GetOrCreateSPVisoresSATYearGeneration()
            DefaultProceduresDAL.ExecuteDefaultProcedure(ProcGetYearInitGenerationVisores)

            GetOrCreateSPVisoresSATModuleGeneration()
            DefaultProceduresDAL.ExecuteDefaultProcedure(ProcGetModuleGenerationVisores)
        End Sub

        ''' <summary>
        ''' Reads the FECHAVALUE of the LAST_UPDATE_VISORES row into the date output. Neither
        ''' last-update body adds an ISNULL fallback. So when no row matches, the T-SQL SELECT
        ''' assignment leaves the output at whatever value it entered with.
        ''' </summary>
        Public Function GetOrCreateSPVisoresSATLastUpdate() As Integer
            Dim result As Integer
            Try

                Dim Query As New Text.StringBuilder
                ' The same version marker opens every body built in this class.
                Query.AppendLine("--VERSION: !v1.0.0 ")
                ' The table name is resolved once, while the text is built, and is embedded in the
                ' SQL; the procedure does not look it up again at run time. TOP 1 assigns the
                ' value of a single matching row to the variable.
                Query.AppendLine($"SELECT TOP 1 @LAST_UPDATE_DATE = PVAR.FECHAVALUE FROM {MaestraDAL.GetHeaderTableName("iProjectVariables")} PVAR ")
                ' NUM_DOC > 0 restricts the read to rows with a positive document number.
                Query.AppendLine("WHERE PVAR.NUM_DOC > 0 AND PVAR.PROGRAMNAME = 'COMMON' AND PVAR.SECTIONNAME = 'COMMON' AND PVAR.VARIABLENAME = 'LAST_UPDATE_VISORES' ")

                ' The parameter Name must match the variable written in the SQL above. Type SALIDA
                ' marks it as the output the body fills, and FieldType FECHA pairs with the date
                ' column being read.
                Dim Parameters As New List(Of CLS_ProgramParametersInfo)
                Dim ParamDate As New CLS_ProgramParametersInfo()
                ParamDate.Name = "@LAST_UPDATE_DATE"
                ParamDate.Description = "Fecha de Corte"
                ParamDate.FieldType = "FECHA"
                ParamDate.Comparator = "="
                ParamDate.Type = "SALIDA"
                ParamDate.Mandatory = False
                Parameters.Add(ParamDate)

                ' The description travels with the definition, and the Integer the data layer
                ' returns is passed back unchanged.
                result = DefaultProceduresDAL.GetOrCreateDefaultProcedure(ProcGetLastUpdateVisoresER, Query.ToString(), Parameters,
                                                                          "SP para retornar la variable de entorno con la fecha de corte VisoresSAT")
            Catch ex As Exception
                ' Rewraps any failure as a plain Exception whose message starts with the class and
                ' method name, e.g. 'CLS_DefaultProceduresBAL.GetOrCreateSPVisoresSATLastUpdate: '
                ' plus the original message and a newline. Only that text is carried over, not the
                ' original exception object.
                Throw New Exception($"{Me.GetType().Name}.{Reflection.MethodBase.GetCurrentMethod().Name}: {ex.Message}{Environment.NewLine}")
            End Try
            Return result
        End Function

        Public Function GetOrCreateSPVisorGeneralSATLastUpdate() As Integer
            Dim result As Integer
            Try

                Dim Query As New Text.StringBuilder
                Query.AppendLine("--VERSION: !v1.0.0 ")
                Query.AppendLine($"SELECT TOP 1 @LAST_UPDATE_DATE = PVAR.FECHAVALUE FROM {MaestraDAL.GetHeaderTableName("iProjectVariables")} PVAR ")
                Query.AppendLine("WHERE PVAR.NUM_DOC > 0 AND PVAR.PROGRAMNAME = 'COMMON' AND PVAR.SECTIONNAME = 'COMMON' AND PVAR.VARIABLENAME = 'LAST_UPDATE_VISOR_GENERAL' ")

                Dim Parameters As New List(Of CLS_ProgramParametersInfo)
                Dim ParamDate As New CLS_ProgramParametersInfo()
                ParamDate.Name = "@LAST_UPDATE_DATE"
                ParamDate.Description = "Fecha de Corte"
                ParamDate.FieldType = "FECHA"
                ParamDate.Comparator = "="
                ParamDate.Type = "SALIDA"
                ParamDate.Mandatory = False
                Parameters.Add(ParamDate)

                result = DefaultProceduresDAL.GetOrCreateDefaultProcedure(ProcGetLastUpdateVisorGeneral, Query.ToString(), Parameters,
                                                                          "SP para retornar la variable de entorno con la fecha de corte VisorSAT General")
            Catch ex As Exception
                Throw New Exception($"{Me.GetType().Name}.{Reflection.MethodBase.GetCurrentMethod().Name}: {ex.Message}{Environment.NewLine}")
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Reads NUMEROVALUE of the LIMIT_DECIMALS_VISORES row as the decimal limit for the
        ''' viewers.
        ''' </summary>
        Public Function GetOrCreateSPVisoresSATLimitPrecision() As Integer
            Dim result As Integer
            Try

                Dim Query As New Text.StringBuilder
                Query.AppendLine("--VERSION: !v1.0.0 ")
                Query.AppendLine($"SELECT TOP 1 @LIMIT_PRECISION = PVAR.NUMEROVALUE FROM {MaestraDAL.GetHeaderTableName("iProjectVariables")} PVAR ")
                Query.AppendLine("WHERE PVAR.NUM_DOC > 0 AND PVAR.PROGRAMNAME = 'COMMON' AND PVAR.SECTIONNAME = 'COMMON' AND PVAR.VARIABLENAME = 'LIMIT_DECIMALS_VISORES' ")
                ' Fallback for a missing row or a NULL value: with no LIMIT_DECIMALS_VISORES row
                ' the output comes back as 2, while a stored 4 comes back as 4.
                Query.AppendLine("SET @LIMIT_PRECISION = ISNULL(@LIMIT_PRECISION, 2) ")

                Dim Parameters As New List(Of CLS_ProgramParametersInfo)
                Dim ParamNumberPrecision As New CLS_ProgramParametersInfo()
                ParamNumberPrecision.Name = "@LIMIT_PRECISION"
                ParamNumberPrecision.Description = "Limite de Decimales"
                ' NUMERO pairs with the numeric column assigned to this output.
                ParamNumberPrecision.FieldType = "NUMERO"
                ParamNumberPrecision.Comparator = "="
                ParamNumberPrecision.Type = "SALIDA"
                ParamNumberPrecision.Mandatory = False
                Parameters.Add(ParamNumberPrecision)

                result = DefaultProceduresDAL.GetOrCreateDefaultProcedure(ProcGetLimitPrecisionVisores, Query.ToString(), Parameters,
                                                                          "SP para retornar la variable de entorno limite precision para los visores")
            Catch ex As Exception
                Throw New Exception($"{Me.GetType().Name}.{Reflection.MethodBase.GetCurrentMethod().Name}: {ex.Message}{Environment.NewLine}")
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Reads the rounding style as text from TEXTOVALUE of the STYLE_ROUND_VISORES row.
        ''' </summary>
        Public Function GetOrCreateSPVisoresSATStyleRound() As Integer
            Dim result As Integer
            Try

                Dim Query As New Text.StringBuilder
                Query.AppendLine("--VERSION: !v1.0.0 ")
                Query.AppendLine($"SELECT TOP 1 @STYLE_ROUND = PVAR.TEXTOVALUE FROM {MaestraDAL.GetHeaderTableName("iProjectVariables")} PVAR ")
                Query.AppendLine("WHERE PVAR.NUM_DOC > 0 AND PVAR.PROGRAMNAME = 'COMMON' AND PVAR.SECTIONNAME = 'COMMON' AND PVAR.VARIABLENAME = 'STYLE_ROUND_VISORES' ")
                ' With no STYLE_ROUND_VISORES row, or a NULL text, the output becomes 'DOWN'.
                Query.AppendLine("SET @STYLE_ROUND = ISNULL(@STYLE_ROUND, 'DOWN') ")

                Dim Parameters As New List(Of CLS_ProgramParametersInfo)
                Dim ParamTextStyleRound As New CLS_ProgramParametersInfo()
                ParamTextStyleRound.Name = "@STYLE_ROUND"
                ParamTextStyleRound.Description = "Estilo de Redondeo"
                ParamTextStyleRound.FieldType = "TEXTO"
                ParamTextStyleRound.Comparator = "="
                ParamTextStyleRound.Type = "SALIDA"
                ParamTextStyleRound.Mandatory = False
                Parameters.Add(ParamTextStyleRound)

                result = DefaultProceduresDAL.GetOrCreateDefaultProcedure(ProcGetStyleRoundVisores, Query.ToString(), Parameters,
                                                                          "SP para retornar la variable de entorno estilo redondeo para los visores")
            Catch ex As Exception
                Throw New Exception($"{Me.GetType().Name}.{Reflection.MethodBase.GetCurrentMethod().Name}: {ex.Message}{Environment.NewLine}")
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Reads the RFC-regimen generation mode as text from TEXTOVALUE.
        ''' </summary>
        Public Function GetOrCreateSPVisoresSATTypeRFCGeneration() As Integer
            Dim result As Integer
            Try

                Dim Query As New Text.StringBuilder
                Query.AppendLine("--VERSION: !v1.0.0 ")
                Query.AppendLine($"SELECT TOP 1 @TYPE_GENERATION = PVAR.TEXTOVALUE FROM {MaestraDAL.GetHeaderTableName("iProjectVariables")} PVAR ")
                Query.AppendLine("WHERE PVAR.NUM_DOC > 0 AND PVAR.PROGRAMNAME = 'COMMON' AND PVAR.SECTIONNAME = 'COMMON' AND PVAR.VARIABLENAME = 'TYPE_RFC_REGIMEN_GENERATION' ")
                ' A missing or NULL TYPE_RFC_REGIMEN_GENERATION value yields 'AUTOGENERATE'.
                Query.AppendLine("SET @TYPE_GENERATION = ISNULL(@TYPE_GENERATION, 'AUTOGENERATE') ")

                Dim Parameters As New List(Of CLS_ProgramParametersInfo)
                Dim ParamTextTypeGenerationRFCRegimen As New CLS_ProgramParametersInfo()
                ParamTextTypeGenerationRFCRegimen.Name = "@TYPE_GENERATION"
                ParamTextTypeGenerationRFCRegimen.Description = "Modo de Generación Regimenes"
                ParamTextTypeGenerationRFCRegimen.FieldType = "TEXTO"
                ParamTextTypeGenerationRFCRegimen.Comparator = "="
                ParamTextTypeGenerationRFCRegimen.Type = "SALIDA"
                ParamTextTypeGenerationRFCRegimen.Mandatory = False
                Parameters.Add(ParamTextTypeGenerationRFCRegimen)

                result = DefaultProceduresDAL.GetOrCreateDefaultProcedure(ProcGetTypeRFCGenerationVisores, Query.ToString(), Parameters,
                                                                          "SP para retornar la variable de entorno tipo de generacion de rfc-regimenes para los visores")
            Catch ex As Exception
                Throw New Exception($"{Me.GetType().Name}.{Reflection.MethodBase.GetCurrentMethod().Name}: {ex.Message}{Environment.NewLine}")
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Reads the starting year as a number from NUMEROVALUE of the YEAR_INIT_GENERATION row.
        ''' </summary>
        Public Function GetOrCreateSPVisoresSATYearGeneration() As Integer
            Dim result As Integer
            Try

                Dim Query As New Text.StringBuilder
                Query.AppendLine("--VERSION: !v1.0.0 ")
                Query.AppendLine($"SELECT TOP 1 @YEAR = PVAR.NUMEROVALUE FROM {MaestraDAL.GetHeaderTableName("iProjectVariables")} PVAR  ")
                Query.AppendLine("WHERE PVAR.NUM_DOC > 0 AND PVAR.PROGRAMNAME = 'COMMON' AND PVAR.SECTIONNAME = 'COMMON' AND PVAR.VARIABLENAME = 'YEAR_INIT_GENERATION' ")
                ' The default 2022 applies only when no row matches or the stored value is NULL;
                ' any stored year is returned as is.
                Query.AppendLine("SET @YEAR = ISNULL(@YEAR, 2022) ")

                Dim Parameters As New List(Of CLS_ProgramParametersInfo)
                Dim ParamNumberYear As New CLS_ProgramParametersInfo()
                ParamNumberYear.Name = "@YEAR"
                ParamNumberYear.Description = "Año de Inicio"
                ParamNumberYear.FieldType = "NUMERO"
                ParamNumberYear.Comparator = "="
                ParamNumberYear.Type = "SALIDA"
                ParamNumberYear.Mandatory = False
                Parameters.Add(ParamNumberYear)

                result = DefaultProceduresDAL.GetOrCreateDefaultProcedure(ProcGetYearInitGenerationVisores, Query.ToString(), Parameters,
                                                                          "SP para retornar la variable de entorno año generacion de rfc-regimenes para los visores")
            Catch ex As Exception
                Throw New Exception($"{Me.GetType().Name}.{Reflection.MethodBase.GetCurrentMethod().Name}: {ex.Message}{Environment.NewLine}")
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Reads the module name as text from TEXTOVALUE of the MODULE_GENERATION row.
        ''' </summary>
        Public Function GetOrCreateSPVisoresSATModuleGeneration() As Integer
            Dim result As Integer
            Try

                Dim Query As New Text.StringBuilder
                Query.AppendLine("--VERSION: !v1.0.0 ")
                Query.AppendLine($"SELECT TOP 1 @MODULE_NAME = PVAR.TEXTOVALUE FROM {MaestraDAL.GetHeaderTableName("iProjectVariables")} PVAR  ")
                Query.AppendLine("WHERE PVAR.NUM_DOC > 0 AND PVAR.PROGRAMNAME = 'COMMON' AND PVAR.SECTIONNAME = 'COMMON' AND PVAR.VARIABLENAME = 'MODULE_GENERATION' ")
                ' A missing or NULL MODULE_GENERATION value is replaced by the fixed module name
                ' literal given here.
                Query.AppendLine("SET @MODULE_NAME = ISNULL(@MODULE_NAME, 'AUDITANET') ")

                Dim Parameters As New List(Of CLS_ProgramParametersInfo)
                Dim ParamTextModuleGeneration As New CLS_ProgramParametersInfo()
                ParamTextModuleGeneration.Name = "@MODULE_NAME"
                ParamTextModuleGeneration.Description = "Modulo"
                ParamTextModuleGeneration.FieldType = "TEXTO"
                ParamTextModuleGeneration.Comparator = "="
                ParamTextModuleGeneration.Type = "SALIDA"
                ParamTextModuleGeneration.Mandatory = False
                Parameters.Add(ParamTextModuleGeneration)

                result = DefaultProceduresDAL.GetOrCreateDefaultProcedure(ProcGetModuleGenerationVisores, Query.ToString(), Parameters,
                                                                          "SP para retornar la variable de entorno modulo generacion de rfc-regimenes para los visores")
            Catch ex As Exception
                Throw New Exception($"{Me.GetType().Name}.{Reflection.MethodBase.GetCurrentMethod().Name}: {ex.Message}{Environment.NewLine}")
            End Try
            Return result
        End Function

#End Region

    End Class
End Namespace
