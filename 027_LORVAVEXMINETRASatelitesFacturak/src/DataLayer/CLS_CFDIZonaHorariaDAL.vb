' Data access for the Cat_ZonaHoraria catalog book. It reads the catalog sorted by its key, and it
' clears the catalog, its control table and help rows in one SQL batch. The connection string
' comes from the global system configuration when one is present.
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer

	Public Class CLS_CFDIZonaHorariaDAL

#Region "Props"

		Private m_BookName As String = "Cat_ZonaHoraria"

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

#Region "public"

		Public Sub New()
			If [GLOBAL].CONFIG IsNot Nothing Then
				If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
					Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
				End If
			End If
		End Sub

		Public Function VerifyData(TablaZonaHoraria As DataTable) As Boolean

			Dim _Sql As New StringBuilder()

			If TablaZonaHoraria IsNot Nothing Then
				If TablaZonaHoraria.Rows.Count > 0 Then

					For Each row As DataRow In TablaZonaHoraria.Rows

						' The key is read by column name rather than by position, so the incoming
						' table must have a column named IDS_Cat_ZonaHoraria.
						_Sql.AppendLine(String.Format("DELETE FROM {2} WHERE {0} = '{1}';", "IDS_Cat_ZonaHoraria", SqlValue(row("IDS_Cat_ZonaHoraria")), m_BookName))
						_Sql.AppendLine(String.Format("", m_BookName, "IDS_Cat_ZonaHoraria", ""))
						_Sql.AppendLine(String.Format("", SqlValue([GLOBAL].gUsuario.Iniciales), SqlValue(row("IDS_Cat_ZonaHoraria")), SqlValue(row(""))))
					Next

				End If

			End If
			' These statements sit outside the null and row-count checks, so even a null or empty
			' table still clears the control table and truncates the catalog.
			_Sql.AppendLine(String.Format("DELETE FROM BOOK_CONTROL_{0};", m_BookName))
			' Clears CAT_HELP rows at or above 3000 for every book.
			_Sql.AppendLine(String.Format("DELETE FROM CAT_HELP WHERE IDN_ID_REF >= 3000;"))
			_Sql.AppendLine(String.Format("", m_BookName))
			_Sql.AppendLine(String.Format("TRUNCATE TABLE {0};", m_BookName))
			SqlHelper.ExecuteNonQuery(_Sql.ToString(), Me.ConnectionString)
			Return True
		End Function

		Public Function GetCatalogo() As DataTable
			' Unlike the other catalogs, the rows are sorted by the key column rather than by
			' Descripcion.
			Return SqlHelper.ExecuteDatatable(String.Format("SELECT IDS_Cat_ZonaHoraria, Descripcion FROM {0} ORDER BY {1}", m_BookName, "IDS_Cat_ZonaHoraria"), Me.ConnectionString)
		End Function

		''' <summary>
		''' Doubles single quotes. For example, Nothing gives an empty string and a'b gives a''b.
		''' </summary>
		Private Shared Function SqlValue(value As Object) As String
			Return Convert.ToString(value).Replace("'", "''")
		End Function

#End Region

#End Region

	End Class

End Namespace
