' Builds the definition of an addenda book for an electronic-invoice catalogue. One shared
' function assembles the header-section field descriptors, setting their screen coordinates, tab
' order, lengths and mandatory flags. A second function wraps that collection in a template and
' pairs it with book metadata to produce a book structure for the given assembly name.
' GetBookStructure calls GetFieldCollectionStructure, so any change to the fields carries into
' every structure it returns. No state is kept between calls, and each call builds new objects.
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.MINETRA_FUNCTIONS
Imports LORVAVEX.MINETRA.Satelites.Facturak.CoreModule
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer


Namespace BusinessLayer.Addendas
	Public Class CLS_AddendaOxxoBAL
		Public Const BookName = "eFact_AddendaOxxo"
		Public Const AddendaTypeCode = "Oxxo"

		''' <summary>
		''' Adds nine descriptors, all in header section "E". The collection keeps them in Add
		''' order, while TabIndex sets the keyboard order separately. Positions form a grid: columns
		''' at X 5, 305 and 605, and rows at Y 5, 25, 45 and 65, spaced 20 apart.
		''' </summary>
		Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
			Try
				Dim CollectionHeader As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
				Dim Field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

				Field.Coord_X = 305
				Field.Coord_Y = 5
				Field.Description = My.Resources.Resource.ADDENDA_Titulo
				Field.Documentation = My.Resources.Resource.ADDENDA_TituloDoc
				Field.FieldName = My.Resources.Resource.ADDENDA_TituloName
				Field.FieldType = My.Resources.Resource.TiposFactura_Text
				Field.isMandatory = False
				' The title entry and the next entry are hidden and optional, and both use tab
				' index 0. That keeps them out of the 10 to 40 sequence used by the visible
				' fields.
				Field.Hide = True
				Field.Length = 50
				Field.Letter = My.Resources.Resource.letter_Column_E
				Field.Read_Only = False
				Field.SectionType = "E"c
				Field.TabIndex = 0
				CollectionHeader.Add(Field)

				' Despite the variable name, this entry carries the subtitle resources and sits 20
				' units below the title in the same column.
				Dim FieldToolTip As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				FieldToolTip.Coord_X = 305
				FieldToolTip.Coord_Y = 25
				FieldToolTip.Description = My.Resources.Resource.ADDENDA_SubTitulo
				FieldToolTip.Documentation = My.Resources.Resource.ADDENDA_SubTituloDoc
				FieldToolTip.FieldName = My.Resources.Resource.ADDENDA_SubTituloName
				FieldToolTip.FieldType = My.Resources.Resource.TiposFactura_Text
				FieldToolTip.isMandatory = False
				FieldToolTip.Hide = True
				FieldToolTip.Length = 50
				' This Letter is a literal, whereas the title entry takes its letter from a
				' resource.
				FieldToolTip.Letter = "I"
				FieldToolTip.Read_Only = False
				FieldToolTip.SectionType = "E"c
				FieldToolTip.TabIndex = 0
				CollectionHeader.Add(FieldToolTip)

				Dim FieldNumReference As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				FieldNumReference.Coord_X = 5
				FieldNumReference.Coord_Y = 5
				FieldNumReference.Description = My.Resources.Resource.ADDENDA_NumReferencia
				FieldNumReference.Documentation = My.Resources.Resource.ADDENDA_NumReferenciaDoc
				FieldNumReference.FieldName = My.Resources.Resource.ADDENDA_NumReferenciaNombreCampo
				FieldNumReference.FieldType = My.Resources.Resource.TiposFactura_Text
				FieldNumReference.isMandatory = True
				FieldNumReference.Length = 50
				FieldNumReference.Letter = ""
				FieldNumReference.Read_Only = False
				FieldNumReference.SectionType = "E"c
				' Visible fields step by 5 in reading order. Tracing the coordinates gives 10 at
				' (5,5), 15 at (5,25), 20 at (5,45), 25 at (305,45), 30 at (605,45), 35 at (5,65)
				' and 40 at (305,65). A new field needs an index that fits this sequence.
				FieldNumReference.TabIndex = 10
				' Width is set on only four entries: 100, 300 for the comment, 100 and 100. The
				' others keep whatever default the field class supplies.
				FieldNumReference.Width = 100
				CollectionHeader.Add(FieldNumReference)

				Dim FieldNumReferenceComment As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				FieldNumReferenceComment.Coord_X = 5
				FieldNumReferenceComment.Coord_Y = 25
				' This is the only entry with a preset value. Its Description comes from a tooltip
				' resource rather than a label resource.
				FieldNumReferenceComment.DefaultValue = My.Resources.Resource.ADDENDA_NumReferenciaComentario
				FieldNumReferenceComment.Description = My.Resources.Resource.ADDENDA_NumReferenciaComentarioToolTip
				FieldNumReferenceComment.Documentation = My.Resources.Resource.ADDENDA_NumReferenciaComentarioDoc
				FieldNumReferenceComment.FieldName = My.Resources.Resource.ADDENDA_NumReferenciaComentarioNombreCampo
				FieldNumReferenceComment.FieldType = My.Resources.Resource.TiposFactura_Text
				FieldNumReferenceComment.isMandatory = True
				FieldNumReferenceComment.Length = 50
				FieldNumReferenceComment.Letter = ""
				FieldNumReferenceComment.Read_Only = False
				FieldNumReferenceComment.SectionType = "E"c
				FieldNumReferenceComment.TabIndex = 15
				FieldNumReferenceComment.Width = 300
				CollectionHeader.Add(FieldNumReferenceComment)

				Dim FieldLogoCreation As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				FieldLogoCreation.Coord_X = 5
				FieldLogoCreation.Coord_Y = 45
				FieldLogoCreation.Description = My.Resources.Resource.ADDENDA_LogoCreacion
				FieldLogoCreation.Documentation = My.Resources.Resource.ADDENDA_LogoCreacionDoc
				FieldLogoCreation.FieldName = My.Resources.Resource.ADDENDA_LogoCreacionNombreCampo
				FieldLogoCreation.FieldType = My.Resources.Resource.TiposFactura_Text
				FieldLogoCreation.isMandatory = True
				' The logo, photo, store-logo and schema entries allow 100 characters. The other
				' entries allow 50.
				FieldLogoCreation.Length = 100
				FieldLogoCreation.Letter = ""
				FieldLogoCreation.Read_Only = False
				FieldLogoCreation.SectionType = "E"c
				FieldLogoCreation.TabIndex = 20
				CollectionHeader.Add(FieldLogoCreation)

				Dim FieldOrganizacion As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				FieldOrganizacion.Coord_X = 305
				FieldOrganizacion.Coord_Y = 45
				FieldOrganizacion.Description = My.Resources.Resource.ADDENDA_NombreOrganizacion
				FieldOrganizacion.Documentation = My.Resources.Resource.ADDENDA_NombreOrganizacionDoc
				FieldOrganizacion.FieldName = My.Resources.Resource.ADDENDA_NombreOrganizacionNombreCampo
				FieldOrganizacion.FieldType = My.Resources.Resource.TiposFactura_Text
				FieldOrganizacion.isMandatory = False
				FieldOrganizacion.Length = 50
				FieldOrganizacion.Letter = ""
				FieldOrganizacion.Read_Only = False
				FieldOrganizacion.SectionType = "E"c
				FieldOrganizacion.TabIndex = 25
				FieldOrganizacion.Width = 100
				CollectionHeader.Add(FieldOrganizacion)

				Dim FieldPhoto As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				FieldPhoto.Coord_X = 605
				FieldPhoto.Coord_Y = 45
				FieldPhoto.Description = My.Resources.Resource.ADDENDA_PhotoOJ
				FieldPhoto.Documentation = My.Resources.Resource.ADDENDA_PhotoOJDoc
				FieldPhoto.FieldName = My.Resources.Resource.ADDENDA_PhotoOJNombreCampo
				FieldPhoto.FieldType = My.Resources.Resource.TiposFactura_Text
				FieldPhoto.isMandatory = False
				FieldPhoto.Length = 100
				FieldPhoto.Letter = ""
				FieldPhoto.Read_Only = False
				FieldPhoto.SectionType = "E"c
				FieldPhoto.TabIndex = 30
				CollectionHeader.Add(FieldPhoto)

				Dim FieldLogoStore As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				FieldLogoStore.Coord_X = 5
				FieldLogoStore.Coord_Y = 65
				FieldLogoStore.Description = My.Resources.Resource.ADDENDA_LogoStore
				FieldLogoStore.Documentation = My.Resources.Resource.ADDENDA_LogoStoreDoc
				FieldLogoStore.FieldName = My.Resources.Resource.ADDENDA_LogoStoreNombreCampo
				FieldLogoStore.FieldType = My.Resources.Resource.TiposFactura_Text
				FieldLogoStore.isMandatory = True
				FieldLogoStore.Length = 100
				FieldLogoStore.Letter = ""
				FieldLogoStore.Read_Only = False
				FieldLogoStore.SectionType = "E"c
				FieldLogoStore.TabIndex = 35
				CollectionHeader.Add(FieldLogoStore)

				Dim FieldSchema As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
				FieldSchema.Coord_X = 305
				FieldSchema.Coord_Y = 65
				FieldSchema.Description = My.Resources.Resource.ADDENDA_Schema
				FieldSchema.Documentation = My.Resources.Resource.ADDENDA_SchemaDoc
				FieldSchema.FieldName = My.Resources.Resource.ADDENDA_SchemaNombreCampo
				FieldSchema.FieldType = My.Resources.Resource.TiposFactura_Text
				FieldSchema.isMandatory = True
				FieldSchema.Length = 100
				FieldSchema.Letter = ""
				FieldSchema.Read_Only = False
				FieldSchema.SectionType = "E"c
				FieldSchema.TabIndex = 40
				FieldSchema.Width = 100
				CollectionHeader.Add(FieldSchema)

				' Returned in Add order: title, subtitle, reference, reference comment, logo
				' creation, organisation, photo, store logo, schema.
				Return CollectionHeader
			Catch ex As Exception
				' The original message fills the resource's format placeholder. The new exception
				' carries only this text, so the original exception type and stack trace are not
				' passed on.
				Dim Msg As String = String.Format(My.Resources.Resource.Log_ConditionInvalid, ex.Message)
				Console.WriteLine(Msg)
				Throw New Exception(Msg)
			End Try
		End Function
		''' <summary>
		''' Produces a ready-to-register book for the supplied assembly name by combining metadata,
		''' display text and the field template.
		''' </summary>
		Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
			Try
				Dim BookClearText As String = My.Resources.Resource.ADDENDA_OxxoBookName
				Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

				' Folio numbering starts at 1 for both the current and the initial folio.
				BookInfo.ActualFolio = 1
				BookInfo.InitialFolio = 1
				' The last-user value comes from the shared global user object at call time.
				BookInfo.LastUser = gUsuario.Login
				' The same code resource names both the book and the template, while the
				' clear-text name passed to the constructor comes from a different resource.
				BookInfo.Name = My.Resources.Resource.ADDENDA_OxxoBookNameCode
				BookInfo.Description = My.Resources.Resource.ADDENDA_OxxoBookNameDesc
				BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active

				Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
				Template.Description = My.Resources.Resource.ADDENDA_OxxoBookNameCode
				' A new field collection is built on every call, so separate book structures never
				' share descriptors.
				Template.Fields = GetFieldCollectionStructure()

				Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, BookClearText, Template)
			Catch ex As Exception
				' Failures inside GetFieldCollectionStructure arrive here already wrapped. For
				' example, an inner message M becomes the condition-invalid text containing M, and
				' that text is formatted again into this error resource before being rethrown.
				Dim Msg As String = String.Format(My.Resources.Resource.Log_BookStructureError, ex.Message)
				Console.WriteLine(Msg)
				Throw New Exception(Msg)
			End Try
		End Function
	End Class
End Namespace
