' Business logic for dashboard records and their question (filter variable) records, built on two
' data-access objects that every method delegates to. Save validates a dashboard, inserts or
' updates it, then writes its question rows stamped with the dashboard Id.
' DownloadContentAsXMLFile and CheckParametersStatus both reload the stored XML by Id: the first
' writes it to disk, the second compares each report's filter count with the variables that
' CLS_ReportBAL reports. GetTemplateFieldStruct returns a fixed field layout. Most methods log a
' failure to the console and rethrow it as a new Exception whose message is prefixed with the
' method name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Windows.Forms
Namespace eBook.BusinessLayer.InternalBooks
	Public Class CLS_DashboardBAL
		Inherits CLS_InternalBook : Implements IInternalBook

		''' <summary>
		''' Every constructor creates both data-access objects, so no method here checks them for
		''' Nothing before use.
		''' </summary>
		Private oDashboardDAL As CLS_DashboardDAL
		Private oDashboardQuestionDAL As CLS_DashboardQuestionDAL
		''' <summary>
		''' FixedHeaderTable returns its own literal True rather than reading this constant.
		''' </summary>
		Public Const m_FixedTableName As Boolean = True
		Public Sub New()
			oDashboardDAL = New CLS_DashboardDAL
			oDashboardQuestionDAL = New CLS_DashboardQuestionDAL
		End Sub

		Private Shared m_ContentName As String = "Dashboards"

		''' <summary>
		''' Only the dashboard data-access object receives the connection string; the question
		''' object is built with its parameterless constructor in both overloads.
		''' </summary>
		Public Sub New(ConnectionString As String)
			oDashboardDAL = New CLS_DashboardDAL(ConnectionString)
			oDashboardQuestionDAL = New CLS_DashboardQuestionDAL
		End Sub

		Public ReadOnly Property BookDescription As String Implements IContentAdministration.BookDescription
			Get
				Return "Permite crear y administrar los elementos gráficos que se desplegarán en los Dashboard"
			End Get
		End Property
		Public ReadOnly Property BookName As String Implements IContentAdministration.BookName
			Get
				Return "Admón. Dashboards"
			End Get
		End Property
		''' <summary>
		''' Reads and writes only the dashboard data-access object's connection string; the question
		''' object is never touched by this property.
		''' </summary>
		Public Property ConnectionString As String Implements IContentAdministration.ConnectionString
			Get
				' With no data-access object the getter returns an empty string, and the setter
				' discards the value.
				If Not oDashboardDAL Is Nothing Then
					Return oDashboardDAL.ConnectionString
				End If
				Return String.Empty
			End Get
			Set(value As String)
				If Not oDashboardDAL Is Nothing Then
					oDashboardDAL.ConnectionString = value
				End If
			End Set
		End Property
		Public Function GetEntityObject(Id As Integer) As CLS_DashboardInfo
			Return oDashboardDAL.GetEntityObject(Id)
		End Function
		''' <summary>
		''' Returns the dashboard Id on success. A Nothing DashboardCfg leaves the Try through Exit
		''' Try and reaches End Function, so the caller gets 0.
		''' </summary>
		Public Function Save(DashboardCfg As CLS_DashboardInfo, DashboardQuestionList As List(Of CLS_DashboardQuestionInfo)) As Integer
			Dim Temp As CLS_DashboardInfo
			Dim QuestionRecord As CLS_DashboardQuestionInfo
			Try
				If DashboardCfg Is Nothing Then
					Exit Try
				End If
				Temp = DashboardCfg
				' isValid either returns True or throws, so a missing Name surfaces here as
				' "(Save) (isValid) Falta el nombre del Dashboard", prefixed twice.
				If isValid(DashboardCfg) Then
					' Id 0 marks a new record. Insert returns the generated Id, and each question
					' gets that Id as its ReportId before it is inserted, so questions are always
					' written after their dashboard.
					If Temp.Id = 0 Then
						Temp.Id = oDashboardDAL.Insert(DashboardCfg)
						If Not DashboardQuestionList Is Nothing Then
							For Each QuestionRecord In DashboardQuestionList
								QuestionRecord.ReportId = Temp.Id
								oDashboardQuestionDAL.Insert(QuestionRecord)
							Next
						End If
					Else
						' Update runs first, then the questions for this dashboard are cleared
						' before the loop re-inserts every entry of the list. The list given
						' therefore replaces the stored set, and a Nothing list leaves the
						' dashboard with no questions inserted.
						oDashboardDAL.Update(DashboardCfg)
						oDashboardQuestionDAL.ClearQuestions(DashboardCfg)
						If Not DashboardQuestionList Is Nothing Then
							For Each QuestionRecord In DashboardQuestionList
								' 2013-10-25 Main record ID is the reference
								QuestionRecord.ReportId = Temp.Id
								oDashboardQuestionDAL.Insert(QuestionRecord)
							Next
						End If
					End If
					Return Temp.Id
				Else
					Temp = Nothing
				End If
			Catch ex As Exception
				' The original exception is not kept as InnerException; only its message survives
				' in the new one.
				Dim msg As String = String.Format("(Save) {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function
		''' <summary>
		''' Determines if object content is valid for save operation
		''' </summary>
		''' <param name="DashboardCfg">Object to be analized</param>
		''' <returns>True = Object is valid for save operation | False = Object is not valid for save operation</returns>
		Private Function isValid(ByVal DashboardCfg As CLS_DashboardInfo) As Boolean
			' Fields are checked in the order Name, XMLName, XMLContent, and the first empty one
			' throws. A Nothing object is reported as valid, although Save rejects Nothing before
			' calling this.
			Try
				If Not DashboardCfg Is Nothing Then
					With DashboardCfg
						If String.IsNullOrEmpty(.Name) Then
							Throw New Exception("Falta el nombre del Dashboard")
						End If
						If String.IsNullOrEmpty(.XMLName) Then
							Throw New Exception("Se ha obviado la definición del archivo de plantilla donde se activarán las consultas")
						End If
						If String.IsNullOrEmpty(.XMLContent) Then
							Throw New Exception("Se ha obviado la definición del archivo de plantilla donde se activarán las consultas")
						End If
					End With
				End If
				Return True
			Catch ex As Exception
				Dim msg As String = String.Format("(isValid) {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function
		Public Function Delete(Id As Integer) As Boolean
			Return oDashboardDAL.Delete(Id)
		End Function

		Public Function FindBy(DashboardCfgInfo As CLS_DashboardInfo) As List(Of CLS_DashboardInfo)
			Return oDashboardDAL.FindBy(DashboardCfgInfo)
		End Function
		''' <summary>
		''' Generates a temporary XML file with the content retrieved from database for the selected content
		''' </summary>
		''' <param name="Dashboard"></param>
		''' <param name="TempDirectory">Temporary directory in disk where the new file will be saved</param>
		''' <returns>Complete path to the temporary file on disk</returns>
		Public Function DownloadContentAsXMLFile(Dashboard As CLS_DashboardInfo, TempDirectory As String) As String
			Dim oInfo As CLS_DashboardInfo
			Dim rslt As String
			Dim uri As String
			Dim XmlDoc As System.Xml.XmlDocument
			Dim strXMLContent As String
			Try
				' Only Dashboard.Id is read from the argument; the name and XML are taken from the
				' freshly loaded record. A Nothing argument raises a null reference that is
				' wrapped with the method prefix.
				oInfo = oDashboardDAL.GetEntityObject(Dashboard.Id)
				If oInfo Is Nothing Then
					Throw New Exception(String.Format("No existe en base de datos un reporte identificado con el Id. ""{0}""", Dashboard.Id))
				End If
				' The text returned by mod_path_ is joined directly to "statics" with no separator
				' added here, and the folder is created when absent.
				uri = String.Format("{0}statics", LORVAVEX.EVRERA.Funciones.mod_path_(TempDirectory))
				If Not System.IO.Directory.Exists(uri) Then
					System.IO.Directory.CreateDirectory(uri)
				End If
				' The file name is the stored XMLName, and StreamWriter overwrites a file of the
				' same name. This full path is the return value.
				rslt = String.Format("{0}\{1}", uri, oInfo.XMLName)
				XmlDoc = New System.Xml.XmlDocument
				' Trim removes surrounding whitespace before the ampersand escaping below. A
				' Nothing XMLContent throws here.
				strXMLContent = oInfo.XMLContent.Trim
				' Any "&" that does not start an entity or character reference becomes "&amp;", so
				' "A & B" is written as "A &amp; B" while an existing "&amp;" or "&lt;" is kept as is.
				strXMLContent = System.Text.RegularExpressions.Regex.Replace(strXMLContent, "&(?!(?:[A-Za-z][A-Za-z0-9]*|#[0-9]+|#x[0-9A-Fa-f]+);)", "&amp;")
				With New System.IO.StreamWriter(rslt)
					.Write(strXMLContent)
					.Close()
				End With
				Return rslt
			Catch ex As Exception
				Dim msg As String = String.Format("(DownloadContentAsXMLFile) {0}", ex.Message)
				Console.WriteLine(msg)
				Throw New Exception(msg)
			End Try
		End Function

		''' <summary>
		''' Delegates to the dashboard data-access object to build the help table.
		''' </summary>
		Public Function GetSimpleHelpTable() As DataTable Implements IHelp.GetSimpleHelpTable
			Return oDashboardDAL.GetSimpleHelpTable
		End Function

		Public Function GetId(DashboardName As String) As Integer
			Return oDashboardDAL.GetId(DashboardName)
		End Function
		''' <summary>
		''' Returns the data-access layer's integer result unchanged.
		''' </summary>
		Public Function DeleteQuestion(QuestionId As Integer) As Integer
			Return oDashboardQuestionDAL.Delete(QuestionId)
		End Function
		Public Function GetDashboardsVariables(DashboardId As Integer) As List(Of CLS_DashboardQuestionInfo)
			' Searches questions with a probe object whose only assigned value is ReportId, set to
			' the dashboard Id.
			Return oDashboardQuestionDAL.FindBy(New CLS_DashboardQuestionInfo With {.ReportId = DashboardId})
		End Function
		''' <summary>
		''' Interchange data between report question structure and Dashboard question structure
		''' </summary>
		Public Shared Function GetAsReportQuestion(DashQuestion As CLS_DashboardQuestionInfo) As CLS_ReportQuestionInfo
			' A field-by-field copy of fifteen properties, including Id and ReportId. A property
			' added to either info class must be added here and in GetAsDashboardQuestion. A
			' Nothing argument throws.
			Dim rslt As New CLS_ReportQuestionInfo
			rslt.AyudaMultiple = DashQuestion.AyudaMultiple
			rslt.CompareOperator = DashQuestion.CompareOperator
			rslt.DefaultValue = DashQuestion.DefaultValue
			rslt.EnvironmentVariable = DashQuestion.EnvironmentVariable
			rslt.FieldName = DashQuestion.FieldName
			rslt.FieldTable = DashQuestion.FieldTable
			rslt.FieldType = DashQuestion.FieldType
			rslt.FilterName = DashQuestion.FilterName
			rslt.FilterPrompt = DashQuestion.FilterPrompt
			rslt.FiltroPadre = DashQuestion.FiltroPadre
			rslt.HelpId = DashQuestion.HelpId
			rslt.Id = DashQuestion.Id
			rslt.Obligatorio = DashQuestion.Obligatorio
			rslt.ReportId = DashQuestion.ReportId
			rslt.SoloLectura = DashQuestion.SoloLectura
			Return rslt
		End Function
		''' <summary>
		''' Interchange data between report question structure and Dashboard question structure
		''' </summary>
		Public Shared Function GetAsDashboardQuestion(RepQuestion As CLS_ReportQuestionInfo) As CLS_DashboardQuestionInfo
			' Mirrors GetAsReportQuestion in the opposite direction with the same fifteen
			' properties.
			Dim rslt As New CLS_DashboardQuestionInfo
			rslt.AyudaMultiple = RepQuestion.AyudaMultiple
			rslt.CompareOperator = RepQuestion.CompareOperator
			rslt.DefaultValue = RepQuestion.DefaultValue
			rslt.EnvironmentVariable = RepQuestion.EnvironmentVariable
			rslt.FieldName = RepQuestion.FieldName
			rslt.FieldTable = RepQuestion.FieldTable
			rslt.FieldType = RepQuestion.FieldType
			rslt.FilterName = RepQuestion.FilterName
			rslt.FilterPrompt = RepQuestion.FilterPrompt
			rslt.FiltroPadre = RepQuestion.FiltroPadre
			rslt.HelpId = RepQuestion.HelpId
			rslt.Id = RepQuestion.Id
			rslt.Obligatorio = RepQuestion.Obligatorio
			rslt.ReportId = RepQuestion.ReportId
			rslt.SoloLectura = RepQuestion.SoloLectura
			Return rslt
		End Function
		''' <summary>
		''' Checks if numer of variables in Dashboard is same as is in reports
		''' </summary>
		''' <returns>True = numer of variables in Dashboard is same as is in reports | False = Some missing variables in dashboard</returns>
		Public Function CheckParametersStatus(dashboardId As Integer) As Boolean
			Dim oDashboard As CLS_DashboardInfo
			Dim RecordCount As Integer
			Dim reportsList As List(Of CLS_ReportQuestionInfo)
			Dim oReportsBAL As CLS_ReportBAL
			Dim xmlContent As XDocument
			Try
				' When the dashboard is missing, has Id 0 or less, or its variables list is
				' Nothing, control reaches End Function and the result is False.
				oDashboard = Me.GetEntityObject(dashboardId)
				If Not oDashboard Is Nothing Then
					' Malformed XML makes Parse throw, and the error is rethrown with the Spanish
					' prefix below.
					xmlContent = XDocument.Parse(oDashboard.XMLContent)
					' Only Nothing is rejected, so an empty variable list still lets the check
					' run.
					If oDashboard.Id > 0 AndAlso Me.GetDashboardsVariables(oDashboard.Id) IsNot Nothing Then
						oReportsBAL = New CLS_ReportBAL
						' Expects Dashboard/ReportsList/Report. A missing Dashboard or ReportsList
						' element makes Element return Nothing, which raises a null reference that
						' is wrapped.
						For Each oDashboardNode As XElement In xmlContent.Element("Dashboard").Element("ReportsList").Elements("Report")
							' A Report element without a FiltersList element also throws. Reports
							' with zero Filter descendants skip the comparison.
							RecordCount = oDashboardNode.Element("FiltersList").Descendants("Filter").Count()
							If RecordCount > 0 Then
								Dim NumeroVariablesEnDocumento As Integer
								' Despite its name, NumeroVariablesEnDocumento holds the report Id
								' looked up by the Name element's text, and that Id is passed to
								' GetReportVariables.
								NumeroVariablesEnDocumento = oReportsBAL.GetId((oDashboardNode.Element("Name").Value))
								reportsList = oReportsBAL.GetReportVariables(NumeroVariablesEnDocumento)
								If reportsList IsNot Nothing Then
									' Example: a Report element with 3 Filter entries whose report
									' defines 2 variables shows the message box and returns False
									' at once. A Nothing reportsList counts as matching.
									If reportsList.Count <> RecordCount Then
										MessageBox.Show(String.Format("El reporte denominado ""{0}"" no tiene el mismo número de variables definidas en el Dashboard, por lo tanto no se podrá almacenar el Tablero.", oDashboardNode.Element("Name").Value), "Revisión documento", MessageBoxButtons.OK, MessageBoxIcon.Information)
										Return False
									End If
								End If
							End If
						Next
						' Reached only when every report with filters matched its variable count.
						Return True
					End If
				End If
			Catch ex As Exception
				' Unlike the other methods, nothing is written to the console before rethrowing.
				Throw New Exception(String.Format("Se presentó el siguiente error al revisar los parámetros del tablero:{0}", ex.Message))
			End Try
		End Function

		#Region "Members from IInternalBook"

		''' <summary>
		''' Fixed names for template tables constraints all tables related to a content must use that name, and only one record must be present for that table
		''' </summary>
		Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
			Get
				' A literal that does not depend on m_FixedTableName.
				Return True
			End Get
		End Property

		''' <summary>
		''' This property is used for controling the structure of the temporary table used for saving and updating data for agreements on updates
		''' in case boths objects(Application code and database) content are not equivalent, the updater will not work and manual changes will be required
		''' </summary>
		Public ReadOnly Property Version As String Implements IInternalBook.Version
			Get
				Return "v5.0.26"
			End Get
		End Property

		''' <summary>
		''' Gets the header table related to the Internal book to be used
		''' </summary>
		''' <returns></returns>
		Public Overrides Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
			' Six fields are stacked at X 5, with Y going 5, 25, 45, 65, 85, 105 (20 px apart) and
			' TabIndex going 0, 4, …, 20 (steps of 4).
			Dim rslt As CLS_Template_Field_Collection = Nothing
			Try
				Dim collection As New CLS_Template_Field_Collection
				Dim oLabelField As New CLS_Template_Fields
				With oLabelField
					.Coord_X = 5
					.Coord_Y = 5
					.Description = "Nombre descriptivo del control gráfico; se mostrará enlistado en la lista y cuando el cursor quede fijo en la imagen "
					.FieldName = "LabelDescription"
					.FieldType = "TEXTO"
					.isMandatory = True
					.Letter = String.Empty
					.Length = 50
					.Read_Only = False
					.SectionType = "E"c
					.TabIndex = 0
				End With
				collection.Add(oLabelField)
				Dim oXmlNameField As New CLS_Template_Fields
				With oXmlNameField
					.Coord_X = 5 : .Coord_Y = 25
					.Description = "Descripción del Documento"
					.FieldName = "XMLName" : .FieldType = "TEXTO"
					.isMandatory = True : .Length = 200
					.Letter = "" : .Read_Only = True
					.SectionType = "E"c : .TabIndex = 4
				End With
				collection.Add(oXmlNameField)
				Dim oTemplateField As New CLS_Template_Fields
				With oTemplateField
					.Coord_X = 5 : .Coord_Y = 45
					.Description = "Párametros que ambientan la consulta del reporte, tales como filtros y condiciones"
					.FieldName = "TemplateConfig" : .FieldType = "TEXTO"
					.isMandatory = True : .Length = 5000
					.Letter = "" : .Read_Only = True
					.SectionType = "E"c : .TabIndex = 8
				End With
				collection.Add(oTemplateField)
				Dim oQueryField As New CLS_Template_Fields
				With oQueryField
					.Coord_X = 5 : .Coord_Y = 65
					.Description = "Consultas que alimentan los resultados de este reporte"
					.FieldName = "SelectionQuery" : .FieldType = "TEXTO"
					.isMandatory = True : .Length = 4000
					.Letter = "" : .Read_Only = True
					.SectionType = "E"c : .TabIndex = 12
				End With
				collection.Add(oQueryField)
				Dim oLinkedField As New CLS_Template_Fields
				With oLinkedField
					.Coord_X = 5 : .Coord_Y = 85
					' The only NUMERICO field, and the only one whose Length is never set.
					.Description = "Campos vinculados a otros documentos de ver más detalle" : .FieldName = "LinkedFields" : .FieldType = "NUMERICO"
					.isMandatory = True : .Letter = "" : .Read_Only = True : .SectionType = "E"c : .TabIndex = 16
				End With
				collection.Add(oLinkedField)
				Dim oExpressionField As New CLS_Template_Fields
				With oExpressionField
					.Coord_X = 5 : .Coord_Y = 105
					.Description = "Expresión (ancho y alto para el control) que define el tamaño del objeto" : .FieldName = "Expresion"
					.FieldType = "LISTA" : .isMandatory = True
					' The only LISTA field, and the only one with a non-empty Letter.
					.Letter = "EXPRESIONES DE TAMAÑO (pixeles)" : .Read_Only = True : .SectionType = "E"c
					.TabIndex = 20
				End With
				collection.Add(oExpressionField)
				' End of template structure
				rslt = collection
			Catch ex As Exception
				Console.WriteLine(String.Format("(GetTemplateFieldStruct) {0}", ex.Message))
				' The exception is logged and rethrown without the message wrapping used
				' elsewhere. Because of that, the Return below always gives the completed
				' collection.
				Throw ex
			End Try
			Return rslt
		End Function
		#End Region
	End Class
End Namespace
