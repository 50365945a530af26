Imports LORVAVEX.EVRERA

Namespace DataLayer
	''' <summary>
	''' Repositorio para la tabla de tipos de dividendos
	''' </summary>
	Public Class CLS_TipoDividendo_DAL
		''' <summary>
		''' Nombre de la tabla de tipos de dividendos
		''' </summary>
		Public Const BookName = "eTipoDividendo"
		''' <summary>
		''' Obtiene o establece la cadena de conexion a utilizar
		''' </remarks>
		Public Property ConnectionString

		''' <summary>
		''' Crea una nueva instancia de <see cref="CLS_TipoDividendo_DAL">CLS_TipoDividendo_DAL</see>
		''' </summary>
		Public Sub New()
			' Missing configuration or an empty SystemConnectionString leaves an empty connection
			' string, so construction does not fail; later data access gets that empty value.
			ConnectionString = If(Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, String.Empty)
		End Sub

	End Class
End Namespace
