' Data access for the Cat_TipoFactor catalog book. It reads the catalog, clears the catalog along
' with its control and help rows, and finds or creates the help entry tied to the book. Every
' query uses ConnectionString, which the constructor takes from the global system configuration
' when one is present.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer

	Public Class CLS_CFDITipoFactorDAL

#Region "Props"

		''' <summary>
		''' Used as the table name in the SQL text and as the key for book-id and header-table
		''' lookups.
		''' </summary>
		Private m_BookName As String = "Cat_TipoFactor"

		Private _ConnectionString As String

		Public Property ConnectionString As String
			Get
				Return _ConnectionString
			End Get
			Set(value As String)
				_ConnectionString = value
			End Set
		End Property

#End Region

#Region "Methods"


#Region "Public"

		''' <summary>
		''' When there is no global configuration, or its system connection string is empty,
		''' ConnectionString stays Nothing until a caller sets it.
		''' </summary>
		Public Sub New()
			If [GLOBAL].CONFIG IsNot Nothing Then
				If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
					Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
				End If
			End If
		End Sub

		''' <summary>
		''' Builds one SQL batch and runs it with a single ExecuteNonQuery call, then returns True
		''' every time. Failures show up only as exceptions from SqlHelper. A null or empty table
		''' adds no text, so the call is made with an empty string.
		''' </summary>
		Public Function VerifyData(TablaTipoFactor As DataTable) As Boolean

			Dim _Sql As New StringBuilder()

			If TablaTipoFactor IsNot Nothing Then
				If TablaTipoFactor.Rows.Count > 0 Then

					For Each row As DataRow In TablaTipoFactor.Rows

						' Only the first column of each row is read, as the key. A key of O'Brien
						' is written as 'O''Brien'.
						_Sql.AppendLine(String.Format("DELETE FROM {1} WHERE IDS_Cat_TipoFactor = '{0}';", SqlValue(row(0)), m_BookName))
						_Sql.AppendLine(String.Format("", m_BookName))
						_Sql.AppendLine(String.Format("", SqlValue([GLOBAL].gUsuario.Iniciales), SqlValue(row(0))))
					Next

					' After the per-row deletes, the batch clears the whole control table, then
					' the CAT_HELP rows, and finally truncates the catalog table.
					_Sql.AppendLine(String.Format("DELETE FROM BOOK_CONTROL_{0};", m_BookName))
					_Sql.AppendLine("DELETE FROM CAT_HELP WHERE IDN_ID_REF >= 3000;")
					_Sql.AppendLine(String.Format("", m_BookName))
					_Sql.AppendLine(String.Format("TRUNCATE TABLE {0};", m_BookName))
				End If

			End If
			SqlHelper.ExecuteNonQuery(_Sql.ToString(), Me.ConnectionString)
			Return True
		End Function

		''' <summary>
		''' Returns the Id of the first help entry described as "Ayuda para el campo:
		''' Cat_TipoFactor" and inserts one when the search finds none. If GetBookId gives zero or
		''' less, no branch returns, so the result is the Integer default of 0.
		''' </summary>
		Public Function GetTipoFactorHelp() As Integer
			Try
				Dim _Bloq As New CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}
				Dim _Bookid As Integer = _Bloq.GetBookId(m_BookName)
				Dim _HelpDescription As String = "Ayuda para el campo: " & m_BookName
				If _Bookid > 0 Then
					Dim _Help As New CLS_HELP()
					Dim _HelpInfo As New CLS_TabEstInfo() With {.Description = _HelpDescription}
					Dim _LHelp As List(Of CLS_TabEstInfo) = _Help.FindBy(_HelpInfo)
					If _LHelp IsNot Nothing Then
						If _LHelp.Count > 0 Then
							Return _LHelp(0).Id
						End If
					End If
					Dim _mDal As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
					'para el insert del CLS_TAB_EST
					_HelpInfo.Field1 = "Ayuda"
					_HelpInfo.Field2 = "Descripción"
					' The book id is built into the code, so book 42 gives Hlp42.
					_HelpInfo.Code = "Hlp" & _Bookid
					_HelpInfo.Header1 = "Tipo de factor"
					_HelpInfo.Header2 = "Descripción"
					_HelpInfo.TableName = _mDal.GetHeaderTableName(m_BookName)
					Return CType(_Help, CLS_TAB_EST).Insert(_HelpInfo)
				End If
			Catch ex As Exception
				Throw ex
			End Try
		End Function

		Public Function GetCatalogo() As DataTable
			Return SqlHelper.ExecuteDatatable(String.Format("SELECT IDS_Cat_TipoFactor, Descripcion FROM {0} ORDER BY {1}", m_BookName, "Descripcion"), Me.ConnectionString)
		End Function

		''' <summary>
		''' Doubles single quotes so the value can sit inside a quoted SQL literal. Nothing and
		''' DBNull both convert to an empty string.
		''' </summary>
		Private Shared Function SqlValue(value As Object) As String
			Return Convert.ToString(value).Replace("'", "''")
		End Function

#End Region

#End Region

	End Class

End Namespace
