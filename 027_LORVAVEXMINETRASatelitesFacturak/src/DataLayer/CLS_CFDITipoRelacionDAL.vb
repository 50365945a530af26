' Data access for the Cat_TipoRelacion catalog book. It reads the catalog ordered by description
' and runs a single batch that clears the catalog together with its control and help rows. The
' connection string comes from the global system configuration when one is present.
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer

	Public Class CLS_CFDITipoRelacionDAL

#Region "Props"

		''' <summary>
		''' Used directly as the table name inside the SQL text.
		''' </summary>
		Private m_BookName As String = "Cat_TipoRelacion"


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

		''' <summary>
		''' Queues a delete for each row's first-column key. It then clears the control table and
		''' the CAT_HELP rows and truncates the catalog, all in one ExecuteNonQuery call, and
		''' returns True whatever the outcome. A null or empty table sends an empty batch.
		''' </summary>
		Public Function VerifyData(TablaTipoRelacion As DataTable) As Boolean

			Dim _Sql As New StringBuilder()

			If TablaTipoRelacion IsNot Nothing Then
				If TablaTipoRelacion.Rows.Count > 0 Then

					For Each row As DataRow In TablaTipoRelacion.Rows

						_Sql.AppendLine(String.Format("DELETE FROM {1} WHERE IDS_Cat_TipoRelacion = '{0}';", SqlValue(row(0)), m_BookName))
						_Sql.AppendLine(String.Format("", m_BookName))
						' Reads row(1) as well as row(0), so each row needs at least two columns.
						_Sql.AppendLine(String.Format("", SqlValue([GLOBAL].gUsuario.Iniciales), SqlValue(row(0)), SqlValue(row(1))))
					Next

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
			' Only the key and Descripcion columns come back, sorted alphabetically by
			' description.
			Return SqlHelper.ExecuteDatatable(String.Format("SELECT IDS_Cat_TipoRelacion, Descripcion FROM {0} ORDER BY {1}", m_BookName, "Descripcion"), Me.ConnectionString)
		End Function

		Private Shared Function SqlValue(value As Object) As String
			Return Convert.ToString(value).Replace("'", "''")
		End Function

#End Region
#End Region

	End Class

End Namespace
