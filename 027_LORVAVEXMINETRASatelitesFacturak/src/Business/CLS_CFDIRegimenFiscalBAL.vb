' Serves the fiscal regime catalog both as a book definition and as data. ExisteEnCatalogo caches
' the data layer's catalog in m_DataTable on first use and filters it by key and Situacion.
' GetBookStructure joins the name and version constants with the four-field layout from
' GetTemplateFieldCollection. VerifyData feeds the embedded workbook's first sheet to the data
' layer, while GetData prefers a download from the repository and falls back to the embedded copy.
' Both go through a temporary file in the current directory that they delete after reading.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace Business
Public Class CLS_CFDIRegimenFiscalBAL

    Public Const m_Version As String = "4.4.5.9"
    Public Const m_BookName As String = "CFDIRegimenFiscal"

    ''' <summary>
    ''' Data-layer object shared by ExisteEnCatalogo and VerifyData.
    ''' </summary>
    Private m_DL As New CLS_CFDIRegimenFiscalDAL
    ''' <summary>
    ''' Catalog cache that stays Nothing until the first ExisteEnCatalogo call.
    ''' </summary>
    Private m_DataTable As DataTable

    ''' <summary>
    ''' Returns True when some catalog row has this ClaveRegimenFiscal with the Situacion value
    ''' CLS_DBValues.Situacion_Valor, and False otherwise.
    ''' </summary>
    Public Function ExisteEnCatalogo(ByVal ClaveRegimenFiscal As String) As Boolean
        ' Refills when the cache is missing or empty, so an empty catalog triggers a data-layer
        ' query on each call.
        If m_DataTable Is Nothing OrElse m_DataTable.Rows.Count <= 0 Then
            m_DataTable = m_DL.GetCatalogo
        End If


        ' Quotes are doubled before formatting: 60'1 yields ClaveRegimenFiscal = '60''1', which
        ' keeps the key inside the literal.
        Dim lrows As DataRow() = m_DataTable.Select(String.Format("ClaveRegimenFiscal = '{0}' AND Situacion = '{1}'",
                                                                    Replace(ClaveRegimenFiscal, "'", "''"),
                                                                    CLS_DBValues.Situacion_Valor))
        Return lrows IsNot Nothing AndAlso lrows.Length > 0

    End Function
    ''' <summary>
    ''' Four section E fields in one column at X 5, Y 5, 25, 45 and 65, each 112 wide. The multiline
    ''' name field comes first, with length 50 and tab index 5; the three string fields follow with
    ''' length 100 and tab index 10. GetBookStructure reaches this through Me, so an override
    ''' changes the registered layout.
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
                .Description = "Persona Fisica"
                .FieldName = "Persona Fisica"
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
                .Description = "Persona Moral"
                .FieldName = "Persona Moral"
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
    ''' Wraps m_BookName, m_Version and the field layout into a structure under the Kardex category
    ''' for the given assembly name. Errors are rethrown with a Spanish message and the original as
    ''' the inner exception.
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
    ''' Reads only the embedded copy. When the first sheet has rows it is passed to the data layer
    ''' and True is returned; otherwise no Return runs and the function yields the Boolean default,
    ''' False.
    ''' </summary>
    Public Function VerifyData() As Boolean
        Dim OpenFileDirectory As String = Path.Combine(System.Environment.CurrentDirectory, "CFDIRegimenFiscal.xlsx")
        Procnasa.BusinessLayer.CLS_FileAccess.WriteFile(OpenFileDirectory, My.Resources.CFDIRegimenFiscal)
        Dim ds As DataSet
        ds = Procnasa.BusinessLayer.CLS_Excel.GetExcelDataXLSX(OpenFileDirectory)

        ' Deleted right after reading, before the rows are checked.
        If File.Exists(OpenFileDirectory) Then
            File.Delete(OpenFileDirectory)
        End If

        If ds IsNot Nothing AndAlso
                ds.Tables.Count > 0 AndAlso
                ds.Tables(0) IsNot Nothing AndAlso
                ds.Tables(0).Rows.Count > 0 Then

            Dim dt As DataTable = ds.Tables(0)
            m_DL.VerifyData(dt)
            Return True
        End If


    End Function

    ''' <summary>
    ''' Returns the first sheet of the catalog workbook, taken from the repository when the download
    ''' succeeds and from the embedded resource otherwise.
    ''' </summary>
    Public Function GetData() As DataTable

        Dim Filename As String = "CFDIRegimenFiscal.xlsx"
        Dim OpenFileDirectory As String = String.Empty

        OpenFileDirectory = Path.Combine(System.Environment.CurrentDirectory, Filename)

        Dim url As String = String.Format(CLS_DBValues.HOST_MINETRA_REPOSITORY, "CFDI", Filename)

        Dim clientDownloader As New Net.WebClient
        Dim result As Boolean = False
        Try
            ' Any failure, including an invalid address, leaves result False, so the embedded copy
            ' is written to the same path.
            clientDownloader.DownloadFile(New Uri(url), OpenFileDirectory)
            result = True
        Catch
        End Try
        If result = False Then
            Procnasa.BusinessLayer.CLS_FileAccess.WriteFile(OpenFileDirectory, My.Resources.CFDIRegimenFiscal)
        End If

        Dim ds As DataSet
        ds = Procnasa.BusinessLayer.CLS_Excel.GetExcelDataXLSX(OpenFileDirectory)

        ' Temporary file removed once its contents are in the DataSet.
        If File.Exists(OpenFileDirectory) Then
            File.Delete(OpenFileDirectory)
        End If

        ' Only the first sheet is returned; other sheets are ignored.
        Return ds.Tables(0)
    End Function
End Class
End Namespace
