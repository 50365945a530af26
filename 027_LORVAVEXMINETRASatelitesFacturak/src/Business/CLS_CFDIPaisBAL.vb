' Keeps the country catalog behind a book definition and links its help lookup into other
' templates. ExisteEnCatalogo loads the catalog from the data layer into m_DataTable on first use
' and answers later checks from that cached table. GetBookStructure wraps the layout from the
' overridable GetTemplateFieldCollection with the name and version constants, so those three
' together shape what gets registered. VerifyData and GetData each write a workbook to the current
' directory, read its first sheet and delete the file: VerifyData uses only the embedded resource,
' while GetData tries the remote repository first. The two help routines write the data layer's
' help id into a named field of existing templates.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace Business
Public Class CLS_CFDIPaisBAL

    ''' <summary>
    ''' Written as the template Version in GetBookStructure.
    ''' </summary>
    Public Const m_Version As String = "4.4.5.9"
    ''' <summary>
    ''' Used as the book name, book description, header table name and template description in
    ''' GetBookStructure.
    ''' </summary>
    Public Const m_BookName As String = "CFDIPais"

    ''' <summary>
    ''' Data-layer object shared by ExisteEnCatalogo and VerifyData for the life of this instance.
    ''' </summary>
    Private m_eFacturaDAL As New CLS_CFDIPaisDAL
    ''' <summary>
    ''' Catalog cache for ExisteEnCatalogo; it stays Nothing until the first lookup and then lives
    ''' as long as this instance.
    ''' </summary>
    Private m_DataTable As DataTable


    ''' <summary>
    ''' Returns True when at least one catalog row has this key together with the Situacion value
    ''' CLS_DBValues.Situacion_Valor; a key with no such row gives False.
    ''' </summary>
    Public Function ExisteEnCatalogo(ByVal ClavePais As String) As Boolean
        ' Reloads when the cache is missing or has no rows, so an empty catalog is fetched again
        ' on every call instead of being cached.
        If m_DataTable Is Nothing OrElse m_DataTable.Rows.Count <= 0 Then
            m_DataTable = m_eFacturaDAL.GetCatalogo
        End If


        ' Single quotes are doubled so the key stays inside the filter literal: O'X becomes
        ' ClavePais = 'O''X', and a stray quote cannot end the string early.
        Dim lrows As DataRow() = m_DataTable.Select(String.Format("ClavePais = '{0}' AND Situacion = '{1}'",
                                                                    Replace(ClavePais, "'", "''"),
                                                                    CLS_DBValues.Situacion_Valor))
        Return lrows IsNot Nothing AndAlso lrows.Length > 0

    End Function
    ''' <summary>
    ''' Builds the country book layout: six section E fields in one column at X 5, with Y rising by
    ''' 20 from 5 to 105, each 112 wide. Only the first, the name field, is multiline with length 50
    ''' and tab index 5; the other five are strings of length 100 that share tab index 10.
    ''' GetBookStructure calls this through Me, so an override replaces the layout.
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim lCollection As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim lField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            lField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With lField
                .Coord_X = 5
                .Coord_Y = 5
                .Description = CLS_DBValues.Nombre_Name
                .FieldName = CLS_DBValues.Nombre_Name
                .FieldType = CoreFoundation.eBook.EntityObjects.CLS_Field.enumFieldType.MULTILINE_VARIABLE_LENGTH
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 112
                .ActualizaChecka = True
            End With
            lCollection.Add(lField)

            lField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With lField
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Descripcion"
                .FieldName = "Descripcion"
                .FieldType = CoreFoundation.eBook.EntityObjects.CLS_Field.enumFieldType.STRING
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            lCollection.Add(lField)

            lField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With lField
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Formato Rut"
                .FieldName = "Formato Rut"
                .FieldType = CoreFoundation.eBook.EntityObjects.CLS_Field.enumFieldType.STRING
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            lCollection.Add(lField)

            lField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With lField
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Formato Codigo Postal"
                .FieldName = "Formato Codigo Postal"
                .FieldType = CoreFoundation.eBook.EntityObjects.CLS_Field.enumFieldType.STRING
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            lCollection.Add(lField)

            lField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With lField
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Validacion de Estado"
                .FieldName = "Validacion de Estado"
                .FieldType = CoreFoundation.eBook.EntityObjects.CLS_Field.enumFieldType.STRING
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            lCollection.Add(lField)


            lField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With lField
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Validacion de Municipio"
                .FieldName = "Validacion de Municipio"
                .FieldType = CoreFoundation.eBook.EntityObjects.CLS_Field.enumFieldType.STRING
                .Hide = False
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            lCollection.Add(lField)

            Return lCollection
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Book info and template both take m_BookName, the template adds this field layout and
    ''' m_Version, and the result is filed under the Kardex category with the caller's assembly
    ''' name. Any failure is rethrown with a Spanish message and the original as the inner
    ''' exception.
    ''' </summary>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim lBookobj As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        Dim lTemplate As CoreFoundation.eBook.BusinessLayer.CLS_Template

        Try
            With lBookobj
                .Description = m_BookName
                .IsForModule = True
                .Name = m_BookName
                .HeaderTableName = m_BookName
            End With

            lTemplate = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            With lTemplate
                .Description = m_BookName
                .Fields = Me.GetTemplateFieldCollection
                .Version = m_Version
            End With

            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, lBookobj, CoreFoundation.eBook.eBook_DBValues.Kardex_Category, lTemplate)
        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrió el siguiente error al obtener la estructura de la base de datos: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Loads the embedded CFDIPais workbook without touching the network. Returns True only when
    ''' the first sheet has rows and has been handed to the data layer's VerifyData; otherwise it
    ''' returns False and nothing is passed on.
    ''' </summary>
    Public Function VerifyData() As Boolean
        ' Shares its path with GetData, so overlapping calls would write and delete the same file.
        Dim OpenFileDirectory As String = Path.Combine(System.Environment.CurrentDirectory, "CFDIPais.xlsx")
        Procnasa.BusinessLayer.CLS_FileAccess.WriteFile(OpenFileDirectory, My.Resources.CFDIPais)
        Dim ds As DataSet
        ds = Procnasa.BusinessLayer.CLS_Excel.GetExcelDataXLSX(OpenFileDirectory)

        ' Deleted once read and before the result is checked, so the success path leaves no file
        ' behind.
        If File.Exists(OpenFileDirectory) Then
            File.Delete(OpenFileDirectory)
        End If

        If ds IsNot Nothing AndAlso
                ds.Tables.Count > 0 AndAlso
                ds.Tables(0) IsNot Nothing AndAlso
                ds.Tables(0).Rows.Count > 0 Then

            Dim dt As DataTable = ds.Tables(0)
            m_eFacturaDAL.VerifyData(dt)
            Return True
        End If
        Return False


    End Function

    ''' <summary>
    ''' Fetches the current catalog sheet. It first tries the repository URL, falls back to the
    ''' embedded copy when the download fails for any reason, then reads the first sheet and removes
    ''' the local file.
    ''' </summary>
    Public Function GetData() As DataTable

        Dim Filename As String = "CFDIPais.xlsx"
        Dim OpenFileDirectory As String = String.Empty

        OpenFileDirectory = Path.Combine(System.Environment.CurrentDirectory, Filename)

        ' HOST_MINETRA_REPOSITORY is used as a format with two slots, filled with the folder CFDI
        ' and the file name.
        Dim url As String = String.Format(CLS_DBValues.HOST_MINETRA_REPOSITORY, "CFDI", Filename)

        Dim clientDownloader As New Net.WebClient
        Dim result As Boolean = False
        Try
            ' A failed download is swallowed by the empty Catch; result stays False and triggers
            ' the fallback below.
            clientDownloader.DownloadFile(New Uri(url), OpenFileDirectory)
            result = True
        Catch
        End Try
        ' Reached on both outcomes because the empty Catch keeps execution here, so the client is
        ' disposed either way.
        clientDownloader.Dispose()
        If result = False Then
            Procnasa.BusinessLayer.CLS_FileAccess.WriteFile(OpenFileDirectory, My.Resources.CFDIPais)
        End If



        Dim ds As DataSet
        ds = Procnasa.BusinessLayer.CLS_Excel.GetExcelDataXLSX(OpenFileDirectory)

        If File.Exists(OpenFileDirectory) Then
            File.Delete(OpenFileDirectory)
        End If


        ' Only the first sheet is returned; any other sheets in the workbook are ignored.
        Return ds.Tables(0)
    End Function

    ''' <summary>
    ''' Links the data layer's help id to the Clave field of the country book's template. Does
    ''' nothing when the book is not found or the help id is zero or negative. When several fields
    ''' match, only the first is updated and saved.
    ''' </summary>
    Public Sub GetOrCreatePaisAyuda()
        Dim lBookBR As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim lBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        Dim lTemplateFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Dim lFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

        ' Looked up by the configured country book name, not by m_BookName.
        lBook = lBookBR.GetBook(CLS_DBValues.Pais_BookName)

        If lBook IsNot Nothing Then
            lTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Dim lEntDAL As New CLS_CFDIPaisDAL
            Dim lHelpId As Integer = 0

            lHelpId = lEntDAL.GetPaisHelp

            Try
                If lHelpId > 0 Then
                    ' FieldName, SectionType and TemplateId together form the search criteria
                    ' passed to FindBy.
                    lTemplateFields.FieldName = "Clave"
                    lTemplateFields.SectionType = "E"c
                    lTemplateFields.TemplateId = lBook.TemplateId
                    lFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(lTemplateFields)
                    If lFields IsNot Nothing AndAlso lFields.Count > 0 Then
                        lTemplateFields = lFields(0)
                        lTemplateFields.HelpId = lHelpId
                        lTemplateFields.Save()
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Does the same linking as GetOrCreatePaisAyuda for every series: for each series whose book
    ''' exists, the field named by Pefactura_Pais_Ayuda in section E gets the help id. Series
    ''' without a book are skipped. An exception on one series ends the loop for the rest.
    ''' </summary>
    Public Sub GetOrCreatePaisPefacturaAyuda()

        Dim lBookBR As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim lSerieBR As New BusinessLayer.CLS_SerieBAL
        For Each serie In lSerieBR.GetSeries
            Dim lBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim lTemplateFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Dim lFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

            lBook = lBookBR.GetBook(serie.BookId)
            If lBook Is Nothing Then Continue For

            lTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Dim lEntDAL As New CLS_CFDIPaisDAL
            Dim lHelpId As Integer = 0

            ' The help id is read again for each series, which means one data-layer query per
            ' existing book.
            lHelpId = lEntDAL.GetPaisHelp

            Try
                If lHelpId > 0 Then
                    lTemplateFields.FieldName = CLS_DBValues.Pefactura_Pais_Ayuda
                    lTemplateFields.SectionType = "E"c
                    lTemplateFields.TemplateId = lBook.TemplateId
                    lFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(lTemplateFields)
                    If lFields IsNot Nothing AndAlso lFields.Count > 0 Then
                        lTemplateFields = lFields(0)
                        lTemplateFields.HelpId = lHelpId
                        lTemplateFields.Save()
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        Next


    End Sub
End Class
End Namespace
