' Reads and writes the PAC configuration book, eFact_ConfigPAC. Reads find the book's header table
' through CLS_MAESTRA and load the first row into a CLS_ConfiguracionPacInfo. Inserts go through
' Functions.InsertinBook with a list of typed field values, and GetDocumentId takes the next
' number from the header table's sequence. Lookups and queries use the ConnectionString the class
' inherits from CLS_BaseDataObject.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer

	Public Class CLS_ConfiguracionPacDAO
		Inherits CLS_BaseDataObject

#Region "Props"

		''' <summary>
		''' The book key used to resolve the header table's physical name. Insert passes the same
		''' text as a literal.
		''' </summary>
		Public Const BookName As String = "eFact_ConfigPAC"

#End Region

#Region "Methods"

		''' <summary>
		''' Obtiene el objeto ConfiguracionPacInfo
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetConfiguracionPAC() As CLS_ConfiguracionPacInfo
			Try
				Dim oDal As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
				Dim HeaderTableName As String = oDal.GetHeaderTableName(BookName)
				' A book with no registered header table stops the read with an exception that
				' names the book.
				If String.IsNullOrEmpty(HeaderTableName) Then
					Throw New Exception(String.Format("No se encontró tabla de cabecero para el libro: {0}", BookName))
				End If

				Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * From {0};", HeaderTableName), Me.ConnectionString)
				Dim oInfo As CLS_ConfiguracionPacInfo = Nothing
				' Only the first row is loaded, and any further rows are ignored. When the query
				' returns no rows, the method returns Nothing.
				If dt IsNot Nothing And dt.Rows.Count > 0 Then
					Dim dr As DataRow
					dr = dt.Rows(0)
					oInfo = New CLS_ConfiguracionPacInfo()
					With oInfo
						' Each column is copied only when it is not DBNull, so a null column
						' leaves that property at its default value.
						If IsDBNull(dr("IDS_EFCB_ConfiguracionPAC")) = False Then
							.ID = CInt(dr("IDS_EFCB_ConfiguracionPAC"))
						End If
						If IsDBNull(dr("Usuario")) = False Then
							.Usuario = dr("Usuario").ToString()
						End If
						If IsDBNull(dr("Password")) = False Then
							.Password = dr("Password").ToString()
						End If
						If IsDBNull(dr("EmisorRfc")) = False Then
							.EmisorRfc = dr("EmisorRfc").ToString()
						End If
						If IsDBNull(dr("EmisorNombre")) = False Then
							.EmisorNombre = dr("EmisorNombre").ToString()
						End If
						If IsDBNull(dr("EmisorEmail")) = False Then
							.EmisorEmail = dr("EmisorEmail").ToString()
						End If
						If IsDBNull(dr("LastConsultPen")) = False Then
							.LastConsultPen = CStr(dr("LastConsultPen"))
						End If
					End With

				End If
				Return oInfo
			Catch ex As Exception
				Throw ex
			End Try
		End Function

#Region "Insert"
		''' <summary>
		''' Inserta un nuevo registro en la base de datos
		''' </summary>
		''' <param name="ConfiguracionPacInfo">Objeto de la tabla: ConfiguracionPacInfo</param>
		''' <returns>Correcto: Regresa 0 (Cero) No. de error o numero negativo</returns>
		''' <remarks></remarks>
		Public Function Insert(ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer
			Try
				If ConfiguracionPacInfo IsNot Nothing Then
					Dim oFields As New List(Of CLS_FieldValues)

					With ConfiguracionPacInfo
						oFields.Add(New CLS_FieldValues("Usuario", .Usuario, Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType.StringType))
						oFields.Add(New CLS_FieldValues("Password", .Password, Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType.StringType))
						oFields.Add(New CLS_FieldValues("EmisorRfc", .EmisorRfc, Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType.StringType))
						oFields.Add(New CLS_FieldValues("EmisorNombre", .EmisorNombre, Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType.StringType))
						oFields.Add(New CLS_FieldValues("EmisorEmail", .EmisorEmail, Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType.StringType))
						' The Boolean is stored as a bit: True becomes "1" and False becomes "0".
						oFields.Add(New CLS_FieldValues("EmisorRegst", CStr(IIf(.IsRegistered, 1, 0)), Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType.BitType))
						oFields.Add(New CLS_FieldValues("LastConsultPen", .LastConsultPen, Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums.FieldType.StringType))
					End With
					' Returns whatever InsertinBook gives back. Per the doc comment, that is 0 on
					' success and an error number or a negative value otherwise.
					Return Functions.InsertinBook("eFact_ConfigPAC", oFields, Nothing)
				Else
					Throw New Exception("Nothing object to insert")
				End If
			Catch ex As Exception
				' Every failure, including the Nothing-argument case, is rethrown as a new
				' exception that keeps only the original message with a data-layer prefix.
				Throw New Exception(String.Format("Error en la capa de datos: {0}", ex.Message))
			End Try
		End Function
#End Region

#Region "Update"
		''' <summary>
		''' Actualiza el registro
		''' </summary>
		''' <param name="ConfiguracionPacInfo">Objeto del tipo: ConfiguracionPacInfo</param>
		''' <returns>Correcto: Regresa 0 (Cero) No. de error o numero negativo</returns>
		''' <remarks></remarks>
		Public Function Update(ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer

		End Function

#End Region

#Region "Help"

		''' <summary>
		''' Obtiene el consecutivo del Documento
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetDocumentId() As Integer
			Try
				Dim oDal = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
				Dim TableName As String = oDal.GetHeaderTableName(BookName)
				If String.IsNullOrEmpty(TableName) Then Throw New Exception(String.Format("No se encontró el libro: {0}", BookName))
				Dim _Script As New Text.StringBuilder()
				' The sequence name is the header table name plus _SEQ. A table named T reads from
				' T_SEQ.
				_Script.AppendLine(String.Format("SELECT NEXT VALUE FOR {0}_SEQ", TableName))
				_Script.AppendLine(String.Format("--ALTER TABLE {0} DROP CONSTRAINT if exists PK_{0} ;", TableName))
				_Script.AppendLine("--ALTER TABLE {0} ADD CONSTRAINT PK_{0}  PRIMARY KEY (IDN_EFCB_ConfiguracionPAC);")
				_Script.AppendLine("GO")
				' ExecuteScalar returns the first column of the first row, which is the sequence
				' value, converted to Integer.
				Return CInt(SqlHelper.ExecuteScalar(_Script.ToString(), Me.ConnectionString))
			Catch ex As Exception
				' The error is written to the console and rethrown with the same "Error-->" prefix
				' and only the message kept.
				Console.WriteLine(String.Format("Error--> {0}", ex.Message))
				Throw New Exception(String.Format("Error--> {0}", ex.Message))
			End Try
		End Function

#End Region

#End Region
	End Class

End Namespace
