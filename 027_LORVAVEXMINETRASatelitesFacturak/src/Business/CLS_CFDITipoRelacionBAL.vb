' Loads the SAT tipo-relación catalogue and describes its eBook book. ExisteEnCatalogo fills
' mCatalogoOffLine from the data layer on first use and matches a key against CFDITRE_Id for rows
' of document type Comprobante. GetBookStructure builds the book from the two header fields
' returned by GetTemplateFieldCollection. VerifyData feeds the rows of the built-in workbook to
' the data layer. GetData returns the first sheet of a downloaded workbook, or of the built-in one
' when the download fails; each method writes its file to the current directory and deletes it
' after reading.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataLayer
Imports LORVAVEX.EVRERA.EntityObjects

Namespace Business

	Public Class CLS_CFDITipoRelacionBAL
	    ' The site's constant, which the first commit lacks, named for what it holds.
	    Private Const C_SITE_REPORT As String = "C_SITE_REPORT"
	    ' The catalogue's built-in workbook, which the first commit lacks: a blank placeholder.
	    Private Shared Function GetCatalogoTipoRelacionXlsx() As Byte()
	        ' Supplies the bytes that VerifyData always writes, and that GetData writes when the
	        ' download fails.
	        Return {}
	    End Function
		Public Const m_Version As String = "4.4.5.9"
		''' <summary>
		''' Every name in GetBookStructure is built from this: Book_CFDITipoRelacion,
		''' Template_CFDITipoRelacion and Module_CFDITipoRelacion.
		''' </summary>
		Public Const m_BookName As String = "CFDITipoRelacion"
		Private mDAL As CLS_CFDITipoRelacionDAL
		''' <summary>
		''' Catalogue cache, assigned only in ExisteEnCatalogo and kept for the life of the instance
		''' once it has rows.
		''' </summary>
		Private mCatalogoOffLine As DataTable

		Public Sub New()
			mDAL = New CLS_CFDITipoRelacionDAL
		End Sub

		Public Function ExisteEnCatalogo(ByVal ClaveTipoRelacion As String) As Boolean
			' An empty table counts as not loaded, so a catalogue with no rows is queried again on
			' every call.
			If mCatalogoOffLine Is Nothing OrElse mCatalogoOffLine.Rows.Count <= 0 Then
				mCatalogoOffLine = mDAL.GetCatalogo()
			End If

			' The key is compared to CFDITRE_Id as quoted text; for key 01 the filter reads
			' CFDITRE_Id = '01' AND CFDITRE_TipoDocumento = 'Comprobante'. CurrentRows leaves out
			' rows marked deleted.
			Dim res As DataRow() = mCatalogoOffLine.Select(String.Format("CFDITRE_Id = '{0}' AND CFDITRE_TipoDocumento = '{1}'", ClaveTipoRelacion, CFDITipoDocumento_2022.Comprobante), String.Empty, DataViewRowState.CurrentRows)
			Return res IsNot Nothing AndAlso res.Length > 0
		End Function

		''' <summary>
		''' Builds two editable header (E) character fields: the description at (5,5), 50 long, and
		''' CFDITRE_Id at (5,25), 100 long; both carry tab index 5. Any error becomes a plain
		''' Exception carrying only its message.
		''' </summary>
		Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
			Try
				Dim RetTemplateFieldCollection As New CLS_Template_Field_Collection

				Dim oTemplateField As New CLS_Template_Fields
				oTemplateField = New CLS_Template_Fields

				oTemplateField.Coord_X = 5
				oTemplateField.Coord_Y = 5
				oTemplateField.Description = "Descripcion"
				oTemplateField.FieldName = "CFDITRE_Descripcion"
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

				oTemplateField = New CLS_Template_Fields
				oTemplateField.Coord_X = 5
				oTemplateField.Coord_Y = 25
				oTemplateField.Description = "Id (Catálogo SAT cfdi 3.2)"
				oTemplateField.FieldName = "CFDITRE_Id"
				oTemplateField.FieldType = "C"
				oTemplateField.Hide = False
				oTemplateField.Length = 100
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
		''' Any failure, including one from GetTemplateFieldCollection, is wrapped with a Spanish
		''' message and the original as inner exception.
		''' </summary>
		Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
			Try
				Dim RetBookStructure As CLS_BookStructure = Nothing

				Dim book As New CLS_BookInfo
				book.Description = "Tipo Relacion"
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
		''' The file is read and deleted before the result is checked. True means the first sheet
		''' had rows and they went to the data layer, and False means they did not.
		''' </summary>
		Public Function VerifyData() As Boolean
			Dim file As String
			file = IO.Path.Combine(System.Environment.CurrentDirectory, "CFDITRE_Descripcion 3.3.xlsx")

			CLS_FileAccess.WriteFile(file, GetCatalogoTipoRelacionXlsx())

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
		''' The link is C_SITE_REPORT followed by /portal_catalogos.aspx?file=CFDITRE_Descripcion
		''' 3.3.xlsx, and the download and the fallback share one local path.
		''' </summary>
		Public Function GetData() As DataTable
			Dim DestinationFolder As String
			Dim SourceFile As String
			SourceFile = "CFDITRE_Descripcion 3.3.xlsx"
			DestinationFolder = IO.Path.Combine(System.Environment.CurrentDirectory, SourceFile)

			Dim link As String
			link = String.Format("{0}/portal_catalogos.aspx?file={1}", C_SITE_REPORT, SourceFile)

			Dim wcDescarga As New System.Net.WebClient
			Dim LogDescarga As Boolean
			LogDescarga = False
			Try
				wcDescarga.DownloadFile(New System.Uri(link), DestinationFolder)
				LogDescarga = True
			Catch ex As Exception
			Finally
				' Finally disposes the client whether the download succeeded or threw; a swallowed
				' error only leaves LogDescarga False.
				wcDescarga.Dispose()
			End Try

			' Without a download, the built-in bytes are written to the same path for the read
			' below.
			If LogDescarga = False Then
				CLS_FileAccess.WriteFile(DestinationFolder, GetCatalogoTipoRelacionXlsx())
			End If

			Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(DestinationFolder)
			If IO.File.Exists(DestinationFolder) Then
				IO.File.Delete(DestinationFolder)
			End If

			Return ds.Tables(0)
		End Function


	    ''' <summary>The kinds of document of the SAT catalogue rows.</summary>
	    Private NotInheritable Class CFDITipoDocumento_2022 : Public Const Comprobante As String = "Comprobante" : End Class
	End Class
End Namespace
