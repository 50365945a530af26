' Loads the SAT tipo-factor catalogue, describes its eBook book and wires the tipo-factor help
' into the templates of the billing series. ExisteEnCatalogo caches the data layer's catalogue in
' mCatalogoOffLine and filters it by key and help type. GetOrCreateTipoFactorPefacturaAyuda walks
' each serie from CLS_SerieBAL and finds the detail-section fields CFDITF_Descripcion and
' CFDITF_Id in that serie's template. It points them at the help id returned by the data layer,
' hides them and saves each one. VerifyData and GetData write a workbook, read it through
' CLS_Excel and delete it, as in the other catalogue classes.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataLayer
Imports LORVAVEX.EVRERA.EntityObjects

Namespace Business

	Public Class CLS_CFDITipoFactorBAL
	    ' The site's constant, which the first commit lacks, named for what it holds.
	    Private Const C_SITE_REPORT As String = "C_SITE_REPORT"
	    ' The catalogue's built-in workbook, which the first commit lacks: a blank placeholder.
	    Private Shared Function GetCatalogoTipoFactorXlsx() As Byte()
	        ' Supplies the bytes that VerifyData always writes, and that GetData writes when the
	        ' download fails, as an .xlsx file for CLS_Excel to read.
	        Return {}
	    End Function
		Public Const m_Version As String = "4.4.5.9"
		''' <summary>
		''' Every name in GetBookStructure is built from this: Book_CFDITipoFactor,
		''' Template_CFDITipoFactor and Module_CFDITipoFactor.
		''' </summary>
		Public Const m_BookName As String = "CFDITipoFactor"
		Private mDAL As CLS_CFDITipoFactorDAL
		''' <summary>
		''' Catalogue cache, assigned only in ExisteEnCatalogo and kept for the life of the instance
		''' once it has rows.
		''' </summary>
		Private mCatalogoOffLine As DataTable

		Public Sub New()
			mDAL = New CLS_CFDITipoFactorDAL
		End Sub

		''' <summary>
		''' Loads the catalogue on first use, or again while the cached table has no rows, then
		''' reports whether any current row matches. The filter reads CFDITA_ help columns, while
		''' the template fields of this class use CFDITF_ names.
		''' </summary>
		Public Function ExisteEnCatalogo(ByVal ClaveTipoFactor As String) As Boolean
			If mCatalogoOffLine Is Nothing OrElse mCatalogoOffLine.Rows.Count <= 0 Then
				mCatalogoOffLine = mDAL.GetCatalogo()
			End If

			' The key is matched as quoted text, as in the other catalogs. Only rows whose help
			' type is TipoFactor count.
			Dim res As DataRow() = mCatalogoOffLine.Select(String.Format("CFDITA_ClaveTipoAyuda = '{0}' AND CFDITA_TipoAyuda = '{1}'", ClaveTipoFactor, CFDITipoAyuda_2022.TipoFactor), String.Empty, DataViewRowState.CurrentRows)
			Return res IsNot Nothing AndAlso res.Length > 0
		End Function

		'Obtener las series del sistema
		'Para cada serie obtener la plantilla
		'Obtener de la plantilla los campos de factor de subtotal y descuento
		'Actualizar ayuda para que no autocomplete y no ser editable
		Public Sub GetOrCreateTipoFactorPefacturaAyuda()
			' oLibro and oSerieBal are created once and reused for every serie in the loop.
			Dim oLibro As CoreFoundation.eBook.BusinessLayer.CLS_Book = New CoreFoundation.eBook.BusinessLayer.CLS_Book
			Dim oSerieBal As CLS_SerieBAL = New CLS_SerieBAL
			Dim oTemplateField As CLS_Template_Fields
			Dim oTemplateFieldColl As CLS_Template_Field_Collection
			Dim oLibroInfo As CLS_BookInfo
			Dim oTipoFactorDAL As CLS_CFDITipoFactorDAL
			Dim IdAyudaTipoRelacion As Integer

			For Each oSerieInfo As CLS_SerieInfo In oSerieBal.GetSeries()
				' A serie whose book can't be found is skipped without error.
				oLibroInfo = oLibro.GetBook(oSerieInfo.BookId)
				If oLibroInfo Is Nothing Then Continue For
				oTemplateField = New CLS_Template_Fields
				oTipoFactorDAL = New CLS_CFDITipoFactorDAL

				IdAyudaTipoRelacion = 0
				' The help id is asked of a new data-layer object on each pass; the call takes no
				' serie argument.
				IdAyudaTipoRelacion = oTipoFactorDAL.GetTipoFactorHelp()
				Try
					' Zero or a negative id means there is no help to attach, and that serie's
					' fields are left unchanged.
					If IdAyudaTipoRelacion > 0 Then

						oTemplateField.FieldName = "CFDITF_Descripcion"
						oTemplateField.SectionType = "D"c
						oTemplateField.TemplateId = oLibroInfo.TemplateId
						' The search criteria are the field name, detail section D and the book's
						' template id; only the first match is updated and saved.
						oTemplateFieldColl = CLS_Template_Fields.FindBy(oTemplateField)
						If oTemplateFieldColl IsNot Nothing AndAlso oTemplateFieldColl.Count > 0 Then
							oTemplateField = oTemplateFieldColl(0)
							oTemplateField.HelpId = IdAyudaTipoRelacion
							oTemplateField.Read_Only = False 'PARA EVITAR QUE AUTOCOMPLETE AL CARGAR CONFIG. DE VENTANA
							oTemplateField.Definitive = True 'PARA EVITAR SEA 'EDITABLE'
							oTemplateField.isMandatory = False
							oTemplateField.Hide = True
							oTemplateField.Save()
						End If

						' A fresh object is built so that the second search is not made from the
						' field just saved.
						oTemplateField = New CLS_Template_Fields
						oTemplateField.FieldName = "CFDITF_Id"
						oTemplateField.SectionType = "D"c
						oTemplateField.TemplateId = oLibroInfo.TemplateId
						oTemplateFieldColl = CLS_Template_Fields.FindBy(oTemplateField)
						If oTemplateFieldColl IsNot Nothing AndAlso oTemplateFieldColl.Count > 0 Then
							oTemplateField = oTemplateFieldColl(0)
							oTemplateField.HelpId = IdAyudaTipoRelacion
							oTemplateField.Read_Only = False 'PARA EVITAR QUE AUTOCOMPLETE AL CARGAR CONFIG. DE VENTANA
							oTemplateField.Definitive = True 'PARA EVITAR SEA 'EDITABLE'
							oTemplateField.isMandatory = False
							oTemplateField.Hide = True
							oTemplateField.Save()
						End If
					End If
				Catch ex As Exception
					' An error on any serie ends the whole loop; fields already saved for earlier
					' series keep their changes.
					Throw ex
				End Try
			Next
		End Sub


		''' <summary>
		''' Builds one editable character field for header section E: CFDITF_Descripcion at (5,5),
		''' 50 long, tab 5, width 112. Any error becomes a plain Exception carrying only its
		''' message.
		''' </summary>
		Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
			Try
				Dim RetTemplateFieldCollection As New CLS_Template_Field_Collection

				Dim oTemplateField As New CLS_Template_Fields
				oTemplateField = New CLS_Template_Fields

				oTemplateField.Coord_X = 5
				oTemplateField.Coord_Y = 5
				oTemplateField.Description = "Descripcion"
				oTemplateField.FieldName = "CFDITF_Descripcion"
				oTemplateField.FieldType = "C"
				oTemplateField.Hide = False
				oTemplateField.Length = 50
				oTemplateField.Letter = String.Empty
				oTemplateField.Read_Only = False
				oTemplateField.SectionType = "E"c
				oTemplateField.TabIndex = 5
				oTemplateField.Width = 112
				oTemplateField.ActualizaChecka = True
				RetTemplateFieldCollection.Add(oTemplateField)

				Return RetTemplateFieldCollection
			Catch ex As Exception
				Throw New Exception(ex.Message)
			End Try
		End Function

		''' <summary>
		''' Any failure, including one from GetTemplateFieldCollection, is wrapped in an exception
		''' with a Spanish message and the original as inner exception.
		''' </summary>
		Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
			Try
				Dim RetBookStructure As CLS_BookStructure = Nothing

				Dim book As New CLS_BookInfo
				book.Description = "Tipo Factor"
				book.IsForModule = True

				book.Name = "Book_" + m_BookName
				book.HeaderTableName = "Book_" + m_BookName

				Dim template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
				template.Description = "Book_" + m_BookName
				template.Fields = GetTemplateFieldCollection()
				template.Version = "Template_" + m_BookName
				RetBookStructure = New CLS_BookStructure(AssemblyName, book, "Module_" + m_BookName, template)

				Return RetBookStructure
			Catch ex As Exception
				Throw New Exception(String.Format("No se pudo cargar la estructura del libro para el Catálogo '{0}'", ex.Message), ex)
			End Try
		End Function


		''' <summary>
		''' Writes the built-in bytes to CFDITF_Descripcion 3.3.xlsx in the current directory, reads
		''' the first sheet and deletes the file before looking at the result. It returns True only
		''' when that sheet has rows and they have been passed to the data layer, and False
		''' otherwise.
		''' </summary>
		Public Function VerifyData() As Boolean
			Dim file As String
			file = IO.Path.Combine(System.Environment.CurrentDirectory, "CFDITF_Descripcion 3.3.xlsx")

			CLS_FileAccess.WriteFile(file, GetCatalogoTipoFactorXlsx())

			Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(file)
			If IO.File.Exists(file) Then
				IO.File.Delete(file)
			End If

			If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
				Dim dt As DataTable = ds.Tables(0)
				mDAL.VerifyData(dt)
				Return True
			End If
			Return False
		End Function
		''' <summary>
		''' The link is C_SITE_REPORT followed by /portal_catalogos.aspx?file=CFDITF_Descripcion
		''' 3.3.xlsx, and the download lands at the same local path the fallback uses.
		''' </summary>
		Public Function GetData() As DataTable
			Dim DestinationFolder As String
			Dim SourceFile As String
			SourceFile = "CFDITF_Descripcion 3.3.xlsx"
			DestinationFolder = IO.Path.Combine(System.Environment.CurrentDirectory, SourceFile)

			Dim link As String
			link = String.Format("{0}/portal_catalogos.aspx?file={1}", C_SITE_REPORT, SourceFile)

			Dim wcDescarga As New System.Net.WebClient
			Dim LogDescarga As Boolean
			LogDescarga = False
			' Any download error is swallowed and only leaves LogDescarga False.
			Try
				wcDescarga.DownloadFile(New System.Uri(link), DestinationFolder)
				LogDescarga = True
			Catch ex As Exception
			End Try
			' The client is disposed after the Try block, so this runs whether or not the download
			' threw.
			wcDescarga.Dispose()


			' Without a download, the built-in bytes are written to the same path, so the read
			' below finds a file there.
			If LogDescarga = False Then
				CLS_FileAccess.WriteFile(DestinationFolder, GetCatalogoTipoFactorXlsx())
			End If

			Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(DestinationFolder)
			If IO.File.Exists(DestinationFolder) Then
				IO.File.Delete(DestinationFolder)
			End If

			' Returns the first sheet of whichever workbook was read; the file on disk has already
			' been deleted.
			Return ds.Tables(0)
		End Function


	    ''' <summary>The kinds of help of the SAT catalogue rows.</summary>
	    Private NotInheritable Class CFDITipoAyuda_2022 : Public Const TipoFactor As String = "TipoFactor" : End Class
	End Class
End Namespace
