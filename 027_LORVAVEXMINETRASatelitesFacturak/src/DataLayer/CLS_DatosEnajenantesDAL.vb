' Data access for the DatosEnajenantes book. Its only logic resolves the book's header table name
' through CLS_MAESTRA. ConnectionString is stored here and is checked before that lookup.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA

Namespace DataLayer

	Public Class CLS_DatosEnajenantesDAL

#Region "Props"

		Public Const m_BookName As String = "DatosEnajenantes"
		Dim _ConnectionString As String

#End Region

#Region "Methods"
		Private Function getTdtable() As String
			Return getTablename()
		End Function
		Public Property ConnectionString As String
			Get
				Return Me._ConnectionString
			End Get
			Set(value As String)
				Me._ConnectionString = value
			End Set
		End Property
		''' <summary>
		''' Returns an empty string unless a global configuration exists and ConnectionString is
		''' set. Only then does it ask CLS_MAESTRA for the header table of "DatosEnajenantes".
		''' </summary>
		Private Function getTablename() As String
			Dim tablename As String = String.Empty
			If [GLOBAL].CONFIG IsNot Nothing Then
				If Not String.IsNullOrEmpty(_ConnectionString) Then
					Dim eMaestra As New CLS_MAESTRA()
					tablename = eMaestra.GetHeaderTableName("DatosEnajenantes")
				End If
			End If
			Return tablename
		End Function


#End Region

	End Class

End Namespace
