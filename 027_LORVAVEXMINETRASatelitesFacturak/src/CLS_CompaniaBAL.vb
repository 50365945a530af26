Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.[GLOBAL]

Public Class CLS_CompaniaBAL
	''' <summary>
	''' The same name is used to look up the stored book and to name its template. Renaming it
	''' leaves any book already saved under the old name unreachable from this class.
	''' </summary>
	Public Const BookName As String = "eFact_CompanyInfo"
	Private _dao As CLS_CompaniaDAO
	Public Const TemplateVersion As String = "3.6.6.9"
	Public Sub New()
		_dao = New CLS_CompaniaDAO()
	End Sub

	Public Property ConnectionString() As String
		Get
			Return _dao.ConnectionString
		End Get
		Set(ByVal value As String)
			_dao.ConnectionString = value
		End Set
	End Property

	Public Function GetCompaniaInfo() As CLS_CompaniaInfo
		Return _dao.GetCompaniaInfo()
	End Function

	''' <summary>
	''' Retorna el listado de compañias
	''' </summary>
	Public Function GetCompaniaInfoAsTable() As DataTable
		Return _dao.GetCompaniaInfoAsTable()
	End Function

	Public Function GetCompaniaTableSchema() As DataTable
		Try
			Return _dao.GetCompaniaTableSchema()
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Guarda o inserta los datos de la empresa.
	''' </summary>
	Public Function Save(ByVal CompaniaInfo As CLS_CompaniaInfo) As Integer
		' An Id of exactly 0 marks a record that was never stored, so it is inserted. Any
		' other value, negative ones included, goes to Update.
		If CompaniaInfo.Id = 0 Then
			Return _dao.Insert(CompaniaInfo)
		Else
			Return _dao.Update(CompaniaInfo)
		End If
	End Function

	''' <summary>
	''' Obtiene el número de documentos existentes
	''' </summary>
	Public Function GetDocumentNumber() As Integer
		Return _dao.GetDocumentNumber()
	End Function

	''' <summary>
	''' Recupera el identificador único de la ayuda del catálogo de compañías, creándola si no existe
	''' </summary>
	Public Function GetHelpCompany() As Integer
		Try
			Dim HelpId As Integer = 0
			Dim cInfo As New CLS_Book()
			Dim bookInfo As CLS_BookInfo
			Dim helpDesc As String = "Catalogo compañias"

			bookInfo = cInfo.GetBook(BookName)

			If Not bookInfo Is Nothing Then
				If bookInfo.Id > 0 Then
					Dim helpDAL As New CLS_HELP
					Dim helpField As New CLS_TabEstInfo
					helpField.Description = helpDesc
					' An existing help is matched by description text alone, and the first
					' match is reused. Changing helpDesc makes the next call create a second
					' help instead of finding the old one.
					Dim collectionTabEst As List(Of CLS_TabEstInfo) = helpDAL.FindBy(helpField)
					If Not collectionTabEst Is Nothing AndAlso collectionTabEst.Count > 0 Then
						'La ayuda ya existe
						HelpId = collectionTabEst(0).Id
					Else
						'Se crea la ayuda
						helpField.Field1 = "ID"
						' These column names must match the FieldName values "ID" and
						' "Razon_social" in the company book template, or the lookup columns
						' will not line up with the book's fields.
						helpField.Field2 = "Razon_social"
						' The query is built from the book's header table, and the help is only
						' created after the book has been stored and has a positive Id.
						helpField.Code = "select ID, Razon_Social from " + bookInfo.HeaderTableName
						helpField.Header1 = "ID"
						helpField.Header2 = "Razon social"
						helpField.TableName = bookInfo.HeaderTableName
						HelpId = helpDAL.Save(helpField)
					End If
				End If
			End If
			' Returns 0 when the company book does not exist or has no positive Id. Callers
			' must treat 0 as "no help".
			Return HelpId
		Catch ex As Exception
			Throw ex
		End Try

	End Function

	Public Function GetCompanyInfoBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
		Dim field As CLS_Template_Fields
		Try

			Dim fileName As String = "LibroFieldinfo.xml"

			'BOOK INFO: Esta es la información que se guardara en la tabla clbs_BookInfo, con todos los campos nullos
			Dim bookInfo As New CLS_BookInfo
			' A new book starts with both its initial and its current folio at 1.
			bookInfo.ActualFolio = 1
			bookInfo.InitialFolio = 1
			' The last user is taken from the global session, so a user must be logged in
			' before the structure is built.
			bookInfo.LastUser = gUsuario.Login
			bookInfo.Name = BookName
			bookInfo.Description = "Datos  de la compañía contribuyente."
			bookInfo.Status = CLS_BookInfo.eStatus.Active

			Dim listFields As New CLS_Template_Field_Collection
			' Fields are laid out one per row, with Coord_Y rising by 20 and TabIndex by 4.
			' For example, COLONIA is the seventh field, so it gets Y = 6 × 20 = 120 and
			' TabIndex = 6 × 4 = 24. A new field in the middle needs the later fields shifted
			' to keep this order.
			field = New CLS_Template_Fields

			field.Coord_X = 0
			field.Coord_Y = 0
			field.Description = "ID"
			field.Documentation = "Identificador de cliente"
			field.FieldName = "ID"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 20
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			' Only the ID field has a special validation. Every field, ID included, is
			' declared with FieldType "N".
			field.SpecialValidation = "Numérico"
			field.TabIndex = 0
			field.Width = 112
			listFields.Add(field)

			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 20
			field.Description = "Razon social"
			field.Documentation = "Nombre completo de la empresa"
			field.FieldName = "Razon_social"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 100
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 4
			field.Width = 400
			listFields.Add(field)

			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 40
			field.Description = "CALLE"
			field.Documentation = "CALLE"
			field.FieldName = "CALLE"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 80
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 8
			field.Width = 400
			listFields.Add(field)

			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 60
			field.Description = "NO_EXTERIOR"
			field.Documentation = "Numero exterior"
			field.FieldName = "NO_EXTERIOR"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 30
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 12
			field.Width = 112
			listFields.Add(field)

			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 80
			field.Description = "NO_INTERIOR"
			field.Documentation = "Numero interior (inmueble)"
			field.FieldName = "NO_INTERIOR"
			field.FieldType = "N"
			' NO_INTERIOR, REFERENCIA, LOCALIDAD and TELEFONO are the only optional fields.
			' All the others are mandatory.
			field.isMandatory = False
			field.Length = 30
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 16
			field.Width = 112
			listFields.Add(field)

			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 100
			field.Description = "REFERENCIA"
			field.Documentation = "Referencia de la empresa"
			field.FieldName = "REFERENCIA"
			field.FieldType = "N"
			field.isMandatory = False
			field.Length = 60
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 20
			field.Width = 400
			listFields.Add(field)

			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 120
			field.Description = "COLONIA"
			field.Documentation = "COLONIA"
			field.FieldName = "COLONIA"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 80
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 24
			field.Width = 200
			listFields.Add(field)

			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 140
			field.Description = "LOCALIDAD"
			field.Documentation = "Clave de la localidad"
			field.FieldName = "LOCALIDAD"
			field.FieldType = "N"
			field.isMandatory = False
			field.Length = 60
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 28
			field.Width = 200
			listFields.Add(field)

			'NOMBRE_MUNICIPIO
			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 160
			field.Description = "MUNICIPIO"
			field.Documentation = "MUNICIPIO"
			field.FieldName = "MUNICIPIO"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 60
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 32
			field.Width = 200
			listFields.Add(field)

			'NOMBRE_ESTADO
			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 180
			field.Description = "ESTADO"
			field.Documentation = "ESTADO"
			field.FieldName = "ESTADO"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 60
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 36
			field.Width = 200
			listFields.Add(field)

			'NOMBRE_PAIS
			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 200
			field.Description = "PAIS"
			field.Documentation = "PAIS"
			field.FieldName = "PAIS"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 60
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 40
			field.Width = 200
			listFields.Add(field)

			'CLAVE_POSTAL
			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 220
			field.Description = "CP"
			field.Documentation = "Código postal"
			field.FieldName = "CP"
			field.FieldType = "N"
			field.isMandatory = True
			field.Length = 10
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 44
			field.Width = 112
			listFields.Add(field)

			field = New CLS_Template_Fields
			field.Coord_X = 0
			field.Coord_Y = 240
			field.Description = "TELEFONO"
			field.Documentation = "TELEFONO"
			field.FieldName = "TELEFONO"
			field.FieldType = "N"
			field.isMandatory = False
			field.Length = 20
			field.Letter = String.Empty
			field.Read_Only = False
			field.SectionType = "E"c
			field.TabIndex = 48
			field.Width = 112
			listFields.Add(field)

			'TEMPLATE
			Dim template_1 As New CLS_Template
			' The template is named after the book, which ties it to BookName.
			template_1.Description = bookInfo.Name
			template_1.Fields = listFields
			' The template carries the class's TemplateVersion constant, so a change to the
			' field list should go together with a change to that constant.
			template_1.Version = TemplateVersion

			'ESTRUCTURA
			Return New CLS_BookStructure(_AssemblyName, bookInfo, fileName, template_1)

		Catch ex As Exception
			' Whatever fails while building the structure, the caller receives a plain
			' Exception that holds only this prefixed message.
			Dim strError As String = " Error al crear libro de Compañias: " + ex.Message
			Console.WriteLine(strError)
			Throw New Exception(strError)
		End Try
	End Function

	''' <summary>
	''' Se crea el control de ayuda en los campos que referencian al catalogo de paises, estados, municipios, codigos postales, colonia y localidades
	''' </summary>
	Public Sub VerifyHelpsInFieldsCCE()
		' Each step reloads the book on its own. If one step throws, the steps after it do not
		' run, so some address fields may be left with a help and others without.
		VerifyPaisesHelpInField()
		VerifyEstadoHelpInField()
		VerifyMunicipioHelpInField()
		VerifyColoniaHelpInField()
		VerifyLocalidadHelpInField()
		VerifyCPHelpInField()
	End Sub


	''' <summary>
	''' Verifica la asignación del help del listado de paises en el campo "PAIS" del libro de compañías
	''' </summary>
	Public Sub VerifyPaisesHelpInField()
		Dim fields As CLS_Template_Field_Collection
		Dim librosDAL As New CLS_Book
		' The book must already exist. GetBook runs outside the Try, and a missing book makes
		' the TemplateId read below fail before any lookup is attempted.
		Dim libroInfo As CLS_BookInfo = librosDAL.GetBook(BookName)
		Dim fieldDAL As New CLS_Template_Fields
		Try
			'Se obtiene el campo del catalogo de paises y se le asigna el help
			fieldDAL.FieldName = "PAIS"
			fieldDAL.SectionType = "E"c
			fieldDAL.TemplateId = libroInfo.TemplateId
			fields = CLS_Template_Fields.FindBy(fieldDAL)
			If Not fields Is Nothing AndAlso fields.Count > 0 Then
				' Only the first matching field gets the help. Any other field with the same
				' name in the template is left unchanged.
				fieldDAL = fields.Item(0)
				Dim cce As New ccePais
				' The help id is always overwritten and saved, even when the field already
				' pointed to a help.
				fieldDAL.HelpId = cce.GetorCreateHelp
				fieldDAL.Save()
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Verifica la asignación del help del listado de estados en el campo "ESTADO" del libro de compañías
	''' </summary>
	Public Sub VerifyEstadoHelpInField()
		Dim fields As CLS_Template_Field_Collection
		Dim librosDAL As New CLS_Book
		Dim libroInfo As CLS_BookInfo = librosDAL.GetBook(BookName)
		Dim fieldDAL As New CLS_Template_Fields
		Try
			'Se obtiene el campo del catalogo de estados y se le asigna el help
			fieldDAL.FieldName = "ESTADO"
			fieldDAL.SectionType = "E"c
			fieldDAL.TemplateId = libroInfo.TemplateId
			fields = CLS_Template_Fields.FindBy(fieldDAL)
			If Not fields Is Nothing AndAlso fields.Count > 0 Then
				fieldDAL = fields.Item(0)
				Dim cce As New cceEstado
				fieldDAL.HelpId = cce.GetorCreateHelp
				fieldDAL.Save()
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Verifica la asignación del help del listado de municipios en el campo "MUNICIPIO" del libro de compañías
	''' </summary>
	Public Sub VerifyMunicipioHelpInField()
		Dim fields As CLS_Template_Field_Collection
		Dim librosDAL As New CLS_Book
		Dim libroInfo As CLS_BookInfo = librosDAL.GetBook(BookName)
		Dim fieldDAL As New CLS_Template_Fields
		Try
			'Se obtiene el campo del catalogo de municipios y se le asigna el help
			fieldDAL.FieldName = "MUNICIPIO"
			fieldDAL.SectionType = "E"c
			fieldDAL.TemplateId = libroInfo.TemplateId
			fields = CLS_Template_Fields.FindBy(fieldDAL)
			If Not fields Is Nothing AndAlso fields.Count > 0 Then
				fieldDAL = fields.Item(0)
				Dim cce As New cceMunicipio
				fieldDAL.HelpId = cce.GetorCreateHelp
				fieldDAL.Save()
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Verifica la asignación del help del listado de colonias en el campo "COLONIA" del libro de compañías
	''' </summary>
	Public Sub VerifyColoniaHelpInField()
		Dim fields As CLS_Template_Field_Collection
		Dim librosDAL As New CLS_Book
		Dim libroInfo As CLS_BookInfo = librosDAL.GetBook(BookName)
		Dim fieldDAL As New CLS_Template_Fields
		Try
			'Se obtiene el campo del catalogo de colonias y se le asigna el help
			fieldDAL.FieldName = "COLONIA"
			fieldDAL.SectionType = "E"c
			fieldDAL.TemplateId = libroInfo.TemplateId
			fields = CLS_Template_Fields.FindBy(fieldDAL)
			If Not fields Is Nothing AndAlso fields.Count > 0 Then
				fieldDAL = fields.Item(0)
				Dim cce As New cceColonias
				fieldDAL.HelpId = cce.GetorCreateHelp
				fieldDAL.Save()
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Verifica la asignación del help del listado de localidades en el campo "LOCALIDAD" del libro de compañías
	''' </summary>
	Public Sub VerifyLocalidadHelpInField()
		Dim fields As CLS_Template_Field_Collection
		Dim librosDAL As New CLS_Book
		Dim libroInfo As CLS_BookInfo = librosDAL.GetBook(BookName)
		Dim fieldDAL As New CLS_Template_Fields
		Try
			'Se obtiene el campo del catalogo de localidades y se le asigna el help
			fieldDAL.FieldName = "LOCALIDAD"
			fieldDAL.SectionType = "E"c
			fieldDAL.TemplateId = libroInfo.TemplateId
			fields = CLS_Template_Fields.FindBy(fieldDAL)
			If Not fields Is Nothing AndAlso fields.Count > 0 Then
				fieldDAL = fields.Item(0)
				Dim cce As New cceLocalidades
				fieldDAL.HelpId = cce.GetorCreateHelp
				fieldDAL.Save()
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Verifica la asignación del help del listado de códigos postales en el campo "CP" del libro de compañías
	''' </summary>
	Public Sub VerifyCPHelpInField()
		Dim fields As CLS_Template_Field_Collection
		Dim librosDAL As New CLS_Book
		Dim libroInfo As CLS_BookInfo = librosDAL.GetBook(BookName)
		Dim fieldDAL As New CLS_Template_Fields
		Try
			'Se obtiene el campo de la ayuda de codigos postales y se le asigna el help
			fieldDAL.FieldName = "CP"
			fieldDAL.SectionType = "E"c
			fieldDAL.TemplateId = libroInfo.TemplateId
			fields = CLS_Template_Fields.FindBy(fieldDAL)
			If Not fields Is Nothing AndAlso fields.Count > 0 Then
				fieldDAL = fields.Item(0)
				Dim cce As New cceCodigosPostales
				fieldDAL.HelpId = cce.GetorCreateHelp
				fieldDAL.Save()
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

End Class
