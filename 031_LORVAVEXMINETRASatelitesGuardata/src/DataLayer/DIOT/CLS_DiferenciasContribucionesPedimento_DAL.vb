' Provides data access for the gAduana_DiferenciasContribucionesPedimento book. Reads and the
' delete run raw SQL against HeaderTableName. Insert and Update hand a typed field list to
' Functions.InsertinBook and UpdateinBook under the logical BookName. A DataRow is mapped to
' CLS_DiferenciasContribucionesPedimento_Info by one overload that the Id lookup reuses. Deletion
' negates NUM_DOC, and every read filters on NUM_DOC > 0, so deleted rows disappear from results
' without being removed.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer.DIOT
	Public Class CLS_DiferenciasContribucionesPedimento_DAL

		Public Const BookName As String = "gAduana_DiferenciasContribucionesPedimento"
		''' <summary>
		''' Starts as the logical book name. The constructor replaces it with the physical table
		''' name only when CONFIG supplies a connection string.
		''' </summary>
		Public HeaderTableName As String = BookName
		Private m_ConnectionString As String
		Public Property ConnectionString() As String
			Get
				Return m_ConnectionString
			End Get
			Set(ByVal Value As String)
				m_ConnectionString = Value
			End Set
		End Property

#Region " Constructors "
		Public Sub New()
			' Without CONFIG or a connection string, ConnectionString stays unset and
			' HeaderTableName keeps the book name.
			If Not CONFIG Is Nothing Then
				If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
					' Asignar la cadena de conexión a las demás propiedades y objetos
					ConnectionString = CONFIG.SystemConnectionString
					Dim MaestraDAL As New CLS_MAESTRA
					HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
				End If
			End If
		End Sub
#End Region

#Region " Methods "

		''' <summary>
		''' Returns Nothing, never an empty table, when no rows with a positive NUM_DOC exist.
		''' </summary>
		Public Function GetEntityObject() As DataTable
			Try
				Dim CommandText As String = _
					String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName)
				Dim Table As DataTable = SqlHelper.ExecuteDatatable(CommandText, ConnectionString)
				If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
					Return Table
				End If
				Return Nothing
			Catch ex As Exception
				Dim InnerMessage As String = String.Format("CLS_DiferenciasContribucionesPedimento_DAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(InnerMessage)
				Throw New Exception(InnerMessage)
			End Try
		End Function

		''' <summary>
		''' NUM_DOC is optional and is checked with Columns.Contains. The other nine columns must
		''' exist, or DataRow.Item throws and the error is rethrown wrapped. DBNull values leave the
		''' property at its default, and present values are assigned through implicit conversion.
		''' </summary>
		Public Function GetEntityObject(ByVal Row As DataRow) As CLS_DiferenciasContribucionesPedimento_Info
			Try
				If Row Is Nothing Then
					Throw New Exception("No recibí los datos para llenar el objeto entidad.")
				End If
				Dim ReturnInfo As New CLS_DiferenciasContribucionesPedimento_Info
				If Row IsNot Nothing Then
					With ReturnInfo
						If Row.Table.Columns.Contains("NUM_DOC") AndAlso Not IsDBNull(Row.Item("NUM_DOC")) Then .Id = Row.Item("NUM_DOC")
						If Not IsDBNull(Row.Item("Clave")) Then .Clave = Row.Item("Clave")
						If Not IsDBNull(Row.Item("Patente")) Then .Patente = Row.Item("Patente")
						If Not IsDBNull(Row.Item("Pedimento")) Then .Pedimento = Row.Item("Pedimento")
						If Not IsDBNull(Row.Item("SeccionAduanera")) Then .SeccionAduanera = Row.Item("SeccionAduanera")
						If Not IsDBNull(Row.Item("ClaveContribucion")) Then .ClaveContribucion = Row.Item("ClaveContribucion")
						If Not IsDBNull(Row.Item("FormaPago")) Then .FormaPago = Row.Item("FormaPago")
						If Not IsDBNull(Row.Item("ImportePago")) Then .ImportePago = Row.Item("ImportePago")
						If Not IsDBNull(Row.Item("TipoPedimento")) Then .TipoPedimento = Row.Item("TipoPedimento")
						If Not IsDBNull(Row.Item("FechaPagoReal")) Then .FechaPagoReal = Row.Item("FechaPagoReal")
					End With
				End If
				Return ReturnInfo
			Catch ex As Exception
				Dim InnerMessage As String = String.Format("CLS_DiferenciasContribucionesPedimento_DAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(InnerMessage)
				Throw New Exception(InnerMessage)
			End Try
		End Function

		''' <summary>
		''' An Id of zero or less can never match, and a soft-deleted row (NUM_DOC -5 for Id 5) is
		''' skipped. In both cases the result is a new, empty Info object rather than Nothing.
		''' </summary>
		Public Function GetEntityObject(ByVal Id As Integer) As CLS_DiferenciasContribucionesPedimento_Info
			Try
				Dim CommandText As String = _
					String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id)
				Dim Table As DataTable = SqlHelper.ExecuteDatatable(CommandText, ConnectionString)
				Dim ReturnInfo As New CLS_DiferenciasContribucionesPedimento_Info
				If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
					ReturnInfo = GetEntityObject(Table.Rows.Item(0))
				End If
				Return ReturnInfo
			Catch ex As Exception
				Dim InnerMessage As String = String.Format("CLS_DiferenciasContribucionesPedimento_DAL.GetEntityObject: {0}", ex.Message)
				Console.WriteLine(InnerMessage)
				Throw New Exception(InnerMessage)
			End Try
		End Function


		''' <summary>
		''' Field order and types here must stay in step with Update. Text columns use LongText
		''' except TipoPedimento (ShortText), the three code and amount columns use NumberType, and
		''' FechaPagoReal uses DateExcel. The return value is whatever InsertinBook returns.
		''' </summary>
		Public Function Insert(ByVal DiferenciasContribucionesPedimentoInfo As CLS_DiferenciasContribucionesPedimento_Info) As Integer
			Try
				If DiferenciasContribucionesPedimentoInfo IsNot Nothing Then
					With DiferenciasContribucionesPedimentoInfo
						Dim FieldsValues As New List(Of CLS_FieldValues)
						With DiferenciasContribucionesPedimentoInfo
							FieldsValues.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.LongText))
							FieldsValues.Add(New CLS_FieldValues("Patente", .Patente, ModEnums.FieldType.LongText))
							FieldsValues.Add(New CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.LongText))
							FieldsValues.Add(New CLS_FieldValues("SeccionAduanera", .SeccionAduanera, ModEnums.FieldType.LongText))
							FieldsValues.Add(New CLS_FieldValues("ClaveContribucion", .ClaveContribucion, ModEnums.FieldType.NumberType))
							FieldsValues.Add(New CLS_FieldValues("FormaPago", .FormaPago, ModEnums.FieldType.NumberType))
							FieldsValues.Add(New CLS_FieldValues("ImportePago", .ImportePago, ModEnums.FieldType.NumberType))
							FieldsValues.Add(New CLS_FieldValues("TipoPedimento", .TipoPedimento, ModEnums.FieldType.ShortText))
							FieldsValues.Add(New CLS_FieldValues("FechaPagoReal", .FechaPagoReal, ModEnums.FieldType.DateExcel))
						End With
						Return Functions.InsertinBook(BookName, FieldsValues, Nothing, ConnectionString)
					End With
				Else
					' This exception is caught below and rethrown with the "Insert:" prefix added
					' to its message.
					Throw New Exception("No recibí el parámetro correcto.")
				End If
			Catch ex As Exception
				Dim InnerMessage As String = String.Format("CLS_DiferenciasContribucionesPedimento_DAL.Insert: {0}", ex.Message)
				Console.WriteLine(InnerMessage)
				Throw New Exception(InnerMessage)
			End Try
		End Function

		''' <summary>
		''' Sends the same nine fields as Insert. The Info object's Id selects which row
		''' UpdateinBook changes.
		''' </summary>
		Public Function Update(ByVal DiferenciasContribucionesPedimentoInfo As CLS_DiferenciasContribucionesPedimento_Info) As Integer
			Try
				If DiferenciasContribucionesPedimentoInfo IsNot Nothing Then
					With DiferenciasContribucionesPedimentoInfo
						Dim FieldsValues As New List(Of CLS_FieldValues)
						With DiferenciasContribucionesPedimentoInfo
							FieldsValues.Add(New CLS_FieldValues("Clave", .Clave, ModEnums.FieldType.LongText))
							FieldsValues.Add(New CLS_FieldValues("Patente", .Patente, ModEnums.FieldType.LongText))
							FieldsValues.Add(New CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.LongText))
							FieldsValues.Add(New CLS_FieldValues("SeccionAduanera", .SeccionAduanera, ModEnums.FieldType.LongText))
							FieldsValues.Add(New CLS_FieldValues("ClaveContribucion", .ClaveContribucion, ModEnums.FieldType.NumberType))
							FieldsValues.Add(New CLS_FieldValues("FormaPago", .FormaPago, ModEnums.FieldType.NumberType))
							FieldsValues.Add(New CLS_FieldValues("ImportePago", .ImportePago, ModEnums.FieldType.NumberType))
							FieldsValues.Add(New CLS_FieldValues("TipoPedimento", .TipoPedimento, ModEnums.FieldType.ShortText))
							FieldsValues.Add(New CLS_FieldValues("FechaPagoReal", .FechaPagoReal, ModEnums.FieldType.DateExcel))
						End With
						Return Functions.UpdateinBook(BookName, FieldsValues, Nothing, DiferenciasContribucionesPedimentoInfo.Id, ConnectionString)
					End With
				Else
					Throw New Exception("No recibí el parámetro correcto.")
				End If
			Catch ex As Exception
				Dim InnerMessage As String = String.Format("CLS_DiferenciasContribucionesPedimento_DAL.Update: {0}", ex.Message)
				Console.WriteLine(InnerMessage)
				Throw New Exception(InnerMessage)
			End Try
		End Function

		Public Function Delete(ByVal Id As Integer) As Integer
			Dim CommandText As String = _
				String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)
			Return CInt(SqlHelper.ExecuteScalar(CommandText, ConnectionString))
		End Function

#End Region

	End Class
End Namespace
