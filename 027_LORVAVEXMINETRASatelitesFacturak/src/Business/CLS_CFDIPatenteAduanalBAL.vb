' Exposes the customs patent catalog as a book. It combines a cached key lookup against the data
' layer's catalog, a book structure built from the name and version constants plus a three-field
' layout, and two routines that read the catalog workbook. VerifyData reads only the embedded copy
' and passes its first sheet to the data layer. GetData tries the remote repository first, falls
' back to the embedded copy, and returns the first sheet. Both write the workbook to the current
' directory and delete it after reading.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace Business
Public Class CLS_CFDIPatenteAduanalBAL

    Public Const m_Version As String = "4.4.5.9"
    Public Const m_BookName As String = "CFDIPatenteAduanal"

    ''' <summary>
    ''' Data-layer object shared by ExisteEnCatalogo and VerifyData.
    ''' </summary>
    Private m_DL As New CLS_CFDIPatenteAduanalDAL
    ''' <summary>
    ''' Catalog cache, filled on the first ExisteEnCatalogo call and kept for this instance.
    ''' </summary>
    Private m_DataTable As DataTable

    ''' <summary>
    ''' Returns True when a catalog row has this key with the Situacion value
    ''' CLS_DBValues.Situacion_Valor. The key is matched against the column ClavePatenteAduana,
    ''' spelled without the final l of the parameter name.
    ''' </summary>
    Public Function ExisteEnCatalogo(ByVal ClavePatenteAduanal As String) As Boolean
        ' A missing or empty cache is refilled, so an empty catalog is queried again on every
        ' call.
        If m_DataTable Is Nothing OrElse m_DataTable.Rows.Count <= 0 Then
            m_DataTable = m_DL.GetCatalogo
        End If


        ' Doubling single quotes keeps the key inside the literal: 12'3 becomes '12''3'.
        Dim lrows As DataRow() = m_DataTable.Select(String.Format("ClavePatenteAduana = '{0}' AND Situacion = '{1}'",
                                                                    Replace(ClavePatenteAduanal, "'", "''"),
                                                                    CLS_DBValues.Situacion_Valor))
        Return lrows IsNot Nothing AndAlso lrows.Length > 0

    End Function
    ''' <summary>
    ''' Three section E fields stacked at Y 5, 25 and 45. The first is the multiline name field with
    ''' length 50 and tab index 5; the other two are strings of length 100 at tab index 10.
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
                .Description = "PatenteAduanalCinco"
                .FieldName = "PatenteAduanalCinco"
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
                .Description = "PatenteAduanalCuatro"
                .FieldName = "PatenteAduanalCuatro"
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
    ''' Book info and template both take m_BookName; the template adds this field layout and
    ''' m_Version, and the result is filed under the Kardex category. Failures are rethrown with a
    ''' Spanish message that wraps the original.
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
    ''' Returns True only when the embedded workbook's first sheet has rows and was handed to the
    ''' data layer; the network is not used here.
    ''' </summary>
    Public Function VerifyData() As Boolean
        Dim OpenFileDirectory As String = Path.Combine(System.Environment.CurrentDirectory, "CFDIPatenteAduanal.xlsx")
        Procnasa.BusinessLayer.CLS_FileAccess.WriteFile(OpenFileDirectory, My.Resources.CFDIPatenteAduanal)
        Dim ds As DataSet
        ds = Procnasa.BusinessLayer.CLS_Excel.GetExcelDataXLSX(OpenFileDirectory)

        ' Removed as soon as it is read, so the current directory is left as it was.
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
        Return False


    End Function

    ''' <summary>
    ''' Downloads the workbook from the address built from HOST_MINETRA_REPOSITORY with the folder
    ''' CFDI and the file name. On any download error the embedded copy is written to the same path
    ''' instead, and the first sheet is read either way.
    ''' </summary>
    Public Function GetData() As DataTable

        Dim Filename As String = "CFDIPatenteAduanal.xlsx"
        Dim OpenFileDirectory As String = String.Empty

        OpenFileDirectory = Path.Combine(System.Environment.CurrentDirectory, Filename)

        Dim url As String = String.Format(CLS_DBValues.HOST_MINETRA_REPOSITORY, "CFDI", Filename)

        Dim clientDownloader As New Net.WebClient
        Dim result As Boolean = False
        Try
            ' Because the Uri is built inside the Try, a malformed address also falls through to
            ' the embedded fallback.
            clientDownloader.DownloadFile(New Uri(url), OpenFileDirectory)
            result = True
        Catch
        End Try
        clientDownloader.Dispose()
        If result = False Then
            Procnasa.BusinessLayer.CLS_FileAccess.WriteFile(OpenFileDirectory, My.Resources.CFDIPatenteAduanal)
        End If


        Dim ds As DataSet
        ds = Procnasa.BusinessLayer.CLS_Excel.GetExcelDataXLSX(OpenFileDirectory)

        ' Uses the same temporary path as VerifyData, so overlapping calls would clash on this
        ' file.
        If File.Exists(OpenFileDirectory) Then
            File.Delete(OpenFileDirectory)
        End If


        ' Only the first sheet is returned.
        Return ds.Tables(0)
    End Function
End Class
End Namespace
