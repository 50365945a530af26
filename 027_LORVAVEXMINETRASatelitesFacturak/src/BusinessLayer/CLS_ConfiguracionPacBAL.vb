' Defines the eFact_ConfigPAC book structure, reads its configuration through
' CLS_ConfiguracionPacDAO and seeds an initial row. GetBookStructure wraps the book metadata and
' the field template from GetFieldCollectionStructure into a CLS_BookStructure. DefaultValue opens
' the same book by name and writes the razonSocial and rfc columns the template defines, so field
' names in both places must stay in agreement. Reads go through a DAO created on each call.
Option Explicit On
Option Strict Off

Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Parsers
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace BusinessLayer
Public Class CLS_ConfiguracionPacBAL

    ''' <summary>
    ''' GetBookStructure uses this name for the book and the template, and DefaultValue uses it to
    ''' open the dataset.
    ''' </summary>
    Public Const BookName As String = "eFact_ConfigPAC"

    ''' <summary>
    ''' GetConfiguracionPAC replaces this with a new DAO on each call, and no other member reads it.
    ''' </summary>
    Dim _dao As CLS_ConfiguracionPacDAO


    Public Function GetConfiguracionPAC() As CLS_ConfiguracionPacInfo
        _dao = New CLS_ConfiguracionPacDAO
        Return _dao.GetConfiguracionPAC()
    End Function

    ''' <summary>
    ''' Builds a new book with both folios at 1, status Normal and LastUser from the global
    ''' gUsuario.Login, which must already be set. structureName equals BookName, so the book
    ''' description, the structure name and the template description all read "eFact_ConfigPAC".
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

        Try
            Dim structureName As String = "eFact_ConfigPAC"
            Dim book As New CLS_BookInfo
            book.ActualFolio = 1
            book.InitialFolio = 1
            book.LastUser = gUsuario.Login
            book.Name = BookName
            book.Description = structureName
            book.Status = CLS_BookInfo.eStatus.Normal
            Dim template As New CLS_Template
            template.Description = BookName
            template.Fields = GetFieldCollectionStructure()

            Return New CLS_BookStructure(AssemblyName, book, structureName, template)
        Catch ex As Exception
            ' A failure is written to the console and rethrown as a new exception that keeps only
            ' the original message text.
            Dim Message As String = String.Format("No se definir la estructura de libro. <{0}>", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function



    ''' <summary>
    ''' Builds seven fields, all in section "E" at Coord_X 5. They are stacked 20 units apart from
    ''' Coord_Y 25 to 145, with TabIndex rising by 5 from 5 to 35, so a field added at the end would
    ''' take Coord_Y 165 and TabIndex 40. Only razonSocial and rfc are mandatory.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection

        Try
            Dim fieldCollection As New CLS_Template_Field_Collection
            Dim fieldsInfo As New CLS_Template_Fields

            'Campos del Emisor
            '--------------------------------------------------
            fieldsInfo = New CLS_Template_Fields
            ' Each field gets a fresh instance before its With block, so entries already added to
            ' the collection keep their own settings.
            With fieldsInfo
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Razón Social"
                .Documentation = "Debe registrar el nombre o razón social del contribuyente Emisor"
                .FieldName = "razonSocial"
                .FieldType = CLS_Template_Fields.eFieldType.Caracter
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                fieldCollection.Add(fieldsInfo)

            End With

            'Otro
            fieldsInfo = New CLS_Template_Fields
            With fieldsInfo
                .Coord_X = 5
                .Coord_Y = 45
                .DefaultValue = String.Empty
                .Description = "RFC Emisor"
                .Documentation = "Debe registrar el RFC del contribuyente Emisor"
                .FieldName = "rfc"
                .FieldType = CLS_Template_Fields.eFieldType.Caracter
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                fieldCollection.Add(fieldsInfo)
            End With


            ' Otro
            fieldsInfo = New CLS_Template_Fields
            With fieldsInfo

                .Coord_X = 5
                .Coord_Y = 65
                .DefaultValue = String.Empty
                .Description = "Usuario Web Service"
                .Documentation = "Proporcionado por PAC, es el usuario para poder autenticar a la fachada."
                .FieldName = "UserWS"
                .FieldType = CLS_Template_Fields.eFieldType.Caracter
                .isMandatory = False
                .Length = 50
                ' UserWS, PassWS, UrlWs and IncludeSal set Hide to True, ColorTextCancel sets it
                ' to False, and the first two fields leave it unset.
                .Hide = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15

                fieldCollection.Add(fieldsInfo)
            End With


            ' Otro
            fieldsInfo = New CLS_Template_Fields
            With fieldsInfo

                .Coord_X = 5
                .Coord_Y = 85
                .DefaultValue = String.Empty
                .Description = "Password Web Service"
                .Documentation = "Proporcionado por PAC, es la contraseña para poder autenticar a la fachada."
                .FieldName = "PassWS"
                .FieldType = CLS_Template_Fields.eFieldType.Caracter
                .isMandatory = False
                ' PassWS and UrlWs allow 250 characters in a 300-wide control, where the first
                ' three text fields allow 50.
                .Length = 250
                .Hide = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 300
                fieldCollection.Add(fieldsInfo)
            End With


            ' Otro
            fieldsInfo = New CLS_Template_Fields
            With fieldsInfo

                .Coord_X = 5
                .Coord_Y = 105
                .DefaultValue = String.Empty
                .Description = "URL Webservice"
                .Documentation = "Proporcionado por PAC"
                .FieldName = "UrlWs"
                .FieldType = CLS_Template_Fields.eFieldType.Caracter
                .isMandatory = False
                .Length = 250
                .Hide = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 300
                fieldCollection.Add(fieldsInfo)
            End With


            ' Timbrado de Nomina con Saldos Insolutos (IncludeSal)
            fieldsInfo = New CLS_Template_Fields
            With fieldsInfo

                .Coord_X = 5
                .Coord_Y = 125
                .DefaultValue = String.Empty
                .Description = "Timbrado Nomina con Saldos Insolutos"
                .Documentation = "Seleccione la opción cuando el Sistema deba enviar los campos de Saldo Insoluto."
                .FieldName = "IncludeSal"
                ' This Logico field sets no Length. Its DefaultValue is first String.Empty and
                ' then 0, and the later assignment is the one that stays.
                .FieldType = CLS_Template_Fields.eFieldType.Logico
                .isMandatory = False
                .Hide = True
                .DefaultValue = 0
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                fieldCollection.Add(fieldsInfo)
            End With


            ' Otro
            fieldsInfo = New CLS_Template_Fields
            With fieldsInfo

                .Coord_X = 5
                .Coord_Y = 145
                .DefaultValue = String.Empty
                .Description = "Color del texto de cancelados"
                .Documentation = "Seleccione el color que desee para el texto de cancelados"
                .FieldName = "ColorTextCancel"
                .FieldType = CLS_Template_Fields.eFieldType.Caracter
                .isMandatory = False
                .Length = 30
                .Hide = False
                ' Overrides the String.Empty set a few lines above, so the field's DefaultValue
                ' ends as Nothing.
                .DefaultValue = Nothing
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Width = 300
                fieldCollection.Add(fieldsInfo)
            End With


            Return fieldCollection
        Catch ex As Exception
            Dim Message As String = String.Format("No se definir la estructura de campos en el template_fields. <{0}>", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function

    ''' <summary>
    ''' Delegates to a new CLS_ConfiguracionPacDAO on each call.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim dao As New CLS_ConfiguracionPacDAO
        Return dao.GetDocumentId()
    End Function

    ''' <summary>
    ''' Seeds the book only while its header table has no rows, so repeated calls add at most one
    ''' row. The new row takes razonSocial and rfc from constants decrypted by
    ''' CLS_Encryption.AES256_Decrypt, and its other columns keep the DataTable's defaults until
    ''' Update writes the row.
    ''' </summary>
    Public Shared Sub DefaultValue()
        Dim bookDataset As New CLS_BookDataset(BookName)

        If Not bookDataset Is Nothing Then
            If bookDataset.HeaderTable.Rows.Count = 0 Then
                Dim reg As DataRow = bookDataset.HeaderTable.NewRow
                reg("razonSocial") = CLS_Encryption.AES256_Decrypt("ENCRYPTED_DEFAULT_VALUE_1")
                reg("rfc") = CLS_Encryption.AES256_Decrypt("ENCRYPTED_DEFAULT_VALUE_2")
                bookDataset.HeaderTable.Rows.Add(reg)
                bookDataset.Update()
            End If
        End If
    End Sub

End Class
End Namespace
