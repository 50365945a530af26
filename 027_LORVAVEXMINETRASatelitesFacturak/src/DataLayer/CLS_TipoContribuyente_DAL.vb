Imports LORVAVEX.EVRERA

Namespace DataLayer
	''' <summary>
	''' Repositorio para la tabla de tipos de contribuyentes
	''' </summary>
	Public Class CLS_TipoContribuyente_DAL
		''' <summary>
		''' Nombre de la tabla de tipos de contribuyentes
		''' </summary>
		Public Const BookName = "eTipoContribuyente"
		''' <summary>
		''' Obtiene o establece la cadena de conexion a utilizar
		''' </remarks>
		Public Property ConnectionString

		''' <summary>
		''' Crea una nueva instancia de <see cref="CLS_TipoContribuyente_DAL">CLS_TipoContribuyente_DAL</see>
		''' </summary>
		Public Sub New()
			' Missing configuration or an empty SystemConnectionString leaves an empty connection
			' string, so construction never fails here; any later data access gets the empty
			' value.
			ConnectionString = If(Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, String.Empty)
		End Sub
	End Class
End Namespace
