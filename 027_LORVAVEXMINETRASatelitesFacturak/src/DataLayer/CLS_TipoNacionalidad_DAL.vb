Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Namespace DataLayer
	''' <summary>
    ''' Repositorio para la tabla de tipos de nacionalidades
	''' </summary>
	Public Class CLS_TipoNacionalidad_DAL
	    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
		''' <summary>
		''' Nombre de la tabla de tipos de nacionalidades
		''' </summary>
		Public Const BookName = "Retencion_Nacionalidad"
		''' <summary>
		''' Obtiene o establece la cadena de conexion a utilizar
		''' </remarks>
		Public Property ConnectionString As String

		''' <summary>
		''' Crea una nueva instancia de <see cref="CLS_TipoNacionalidad_DAL">CLS_TipoNacionalidad_DAL</see>
		''' </summary>
		Public Sub New()
			' Missing configuration or an empty SystemConnectionString yields an empty string here
			' instead of an exception.
			ConnectionString = If(Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, String.Empty)
		End Sub

		''' <summary>
		''' Inserta un registro en el sistema
		''' </summary>
        ''' <param name="TipoInfo">Objeto de tipo <see cref="CLS_TipoNacionalidad_Info">CLS_TipoNacionalidad_Info</see></param>
		''' <returns>Identificador del registro insertado</returns>
		''' <remarks>Este metodo solo sirve para propositos de pruebas de inserción.</remarks>
		Public Function Insert(TipoInfo As CLS_TipoNacionalidad_Info) As Integer
			Try
				Dim DeclaracionCollection As New List(Of CLS_FieldValues)

				'Informacion del registro
				DeclaracionCollection.Add(New CLS_FieldValues(BackOfficeFields.NacionalidadFld, TipoInfo.Nacionalidad, ModEnums.FieldType.Text))
				' Only the Nacionalidad field is sent, as text; the result of InsertinBook is
				' returned unchanged.
				Return Functions.InsertinBook(BookName, DeclaracionCollection, Nothing, ConnectionString)
			Catch ex As Exception
				Throw ex
			End Try
		End Function
		''' <summary>
		''' Obtiene la tabla de tipos de nacionalidades
		''' </summary>
		''' <returns>Una tabla de datos</returns>
		Public Function getTiposNacionalidadTable()
			Try
				Dim db As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
				' The table name is formatted into the query text, so BookName must remain a fixed
				' constant.
				Dim Table = SqlHelper.ExecuteDatatable(String.Format(VERY_STRICT_QUERIES.GetItemsFromTable, BookName), ConnectionString)
				Return Table
			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
        ''' Obtiene un registro de la tabla de tipos de nacionalidades
		''' </summary>
		''' <param name="Row">Fila que contiene los datos</param>
        ''' <returns>Un objeto de tipo <see cref="CLS_TipoNacionalidad_Info">CLS_TipoNacionalidad_Info</see></returns>
		Public Function GetTipoNacionalidad(Row As DataRow) As CLS_TipoNacionalidad_Info
			Try
				Dim tipo As New CLS_TipoNacionalidad_Info()
				With tipo
					' A null column leaves Nacionalidad at the default of a new
					' CLS_TipoNacionalidad_Info.
					If Not IsDBNull(Row(BackOfficeFields.NacionalidadFld)) Then .Nacionalidad = CStr(Row(BackOfficeFields.NacionalidadFld))
				End With
				Return tipo
			Catch ex As Exception
				Throw ex
			End Try

		End Function
		''' <summary>
        ''' Obtiene todos los registros de la tabla de tipos de nacionalidades
		''' </summary>
        ''' <returns>Una lista de objetos de tipo <see cref="CLS_TipoNacionalidad_Info">CLS_TipoNacionalidad_Info</see></returns>
		Public Function getTiposNacionalidad() As List(Of CLS_TipoNacionalidad_Info)
			Try
                Dim tiposNacionalidadCollection As New List(Of CLS_TipoNacionalidad_Info)
				' The cast is needed because getTiposNacionalidadTable has no declared return
				' type; a null or row-less table yields an empty list, not Nothing.
				Dim Table = DirectCast(getTiposNacionalidadTable(), DataTable)
				If Not Table Is Nothing Then
					If Table.Rows.Count > 0 Then
						For Each row As DataRow In Table.Rows
							Dim tipo = GetTipoNacionalidad(row)
                            tiposNacionalidadCollection.Add(tipo)
						Next
					End If
				End If
                Return tiposNacionalidadCollection
			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Crear los registros predeterminados
		''' </summary>
		Sub verifyDefaultRegisters()
			Try
                ' A separate instance is built, so reads and inserts use the configured system
                ' connection string, not this instance's ConnectionString.
                Dim db As New CLS_TipoNacionalidad_DAL()
                ' The list is read once, before either insert, so both checks compare against the
                ' same snapshot.
                Dim tipos = db.getTiposNacionalidad()
                Dim tipoText As New CLS_TipoNacionalidad_Info()
                tipoText.Nacionalidad = "Extranjero"
				' FindBy on the candidate entry decides whether a matching entry already exists;
				' an insert happens only when Find returns Nothing.
				If tipos.Find(AddressOf tipoText.FindBy) Is Nothing Then
					db.Insert(tipoText)
				End If
                tipoText = New CLS_TipoNacionalidad_Info()
                tipoText.Nacionalidad = "Nacional"
				If tipos.Find(AddressOf tipoText.FindBy) Is Nothing Then
					db.Insert(tipoText)
				End If
			Catch ex As Exception
				Throw ex
			End Try
		End Sub
	    ''' <summary>The nationality book's field and the query of its rows.</summary>
	    Private NotInheritable Class BackOfficeFields : Public Const NacionalidadFld As String = "Nacionalidad" : End Class
	    Private NotInheritable Class VERY_STRICT_QUERIES : Public Const GetItemsFromTable As String = "SELECT * FROM {0}" : End Class
	End Class
End Namespace
