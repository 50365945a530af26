' Data access for the Cat_UsoCfdi catalog book. It reads the catalog, rebuilds its control rows
' and clears the catalog in one SQL batch, and finds or creates the book's help entry.
' ConnectionString is taken from the global system configuration when one is present and is shared
' by every query and helper object the class creates.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer

	Public Class CLS_CFDIUsoCfdiDAL

#Region "Props"

		''' <summary>
		''' Used as the table name in SQL text and as the key for the book-id and header-table
		''' lookups.
		''' </summary>
		Private m_BookName As String = "Cat_UsoCfdi"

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

		Public Sub New()
			If [GLOBAL].CONFIG IsNot Nothing Then
				If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
					Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
				End If
			End If
		End Sub

		''' <summary>
		''' Each row needs at least four columns, because the loop reads row(0) through row(3). The
		''' method returns True every time, and an error appears only as an exception from
		''' ExecuteNonQuery.
		''' </summary>
		Public Function VerifyData(TablaUsoCfdi As DataTable) As Boolean

			Dim _Sql As New StringBuilder()

			If TablaUsoCfdi IsNot Nothing Then
				If TablaUsoCfdi.Rows.Count > 0 Then

					For Each row As DataRow In TablaUsoCfdi.Rows

						_Sql.AppendLine(String.Format("DELETE FROM {1} WHERE IDS_Cat_UsoCfdi = '{0}';", SqlValue(row(0)), m_BookName))
						_Sql.AppendLine(String.Format("", m_BookName))
						' Writes six control columns. Columns two and six are always NULL, and the
						' others are the row's first four values, each quoted after SqlValue.
						_Sql.AppendLine(String.Format("INSERT INTO BOOK_CONTROL_{0} VALUES ('{1}', NULL, '{2}', '{3}', '{4}', NULL);", m_BookName, SqlValue(row(0)), SqlValue(row(1)), SqlValue(row(2)), SqlValue(row(3))))
					Next

					' These cleanup statements run after every per-row statement in the same
					' batch, ending with the catalog truncate.
					_Sql.AppendLine(String.Format("DELETE FROM BOOK_CONTROL_{0};", m_BookName))
					_Sql.AppendLine("DELETE FROM CAT_HELP WHERE IDN_ID_REF >= 3000;")
					_Sql.AppendLine(String.Format("", m_BookName))
					_Sql.AppendLine(String.Format("TRUNCATE TABLE {0};", m_BookName))
				End If

			End If
			SqlHelper.ExecuteNonQuery(_Sql.ToString(), Me.ConnectionString)
			Return True
		End Function

		Public Function GetCatalogo() As DataTable
			Return SqlHelper.ExecuteDatatable(String.Format("SELECT IDS_Cat_UsoCfdi, Descripcion FROM {0} ORDER BY {1}", m_BookName, "Descripcion"), Me.ConnectionString)
		End Function


		''' <summary>
		''' Looks up help by the description "Ayuda para el campo: Cat_UsoCfdi" and returns the
		''' first match's Id. Otherwise it inserts a new entry and returns what Insert gives back.
		''' If GetBookId gives zero or less, nothing is returned explicitly, so the result is 0.
		''' </summary>
		Public Function GetUsoCFDIHelp() As Integer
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
					_HelpInfo.Field1 = "Descripción"
					_HelpInfo.Field2 = "Estatus"
					_HelpInfo.Code = "Hlp" & _Bookid
					_HelpInfo.Header1 = "Descripción"
					_HelpInfo.Header2 = "Estatus"
					_HelpInfo.TableName = _mDal.GetHeaderTableName(m_BookName)
					Return CType(_Help, CLS_TAB_EST).Insert(_HelpInfo)
				End If
			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Doubles single quotes for use inside quoted SQL literals. Nothing and DBNull turn into
		''' an empty string.
		''' </summary>
		Private Shared Function SqlValue(value As Object) As String
			Return Convert.ToString(value).Replace("'", "''")
		End Function
#End Region

	End Class

End Namespace
