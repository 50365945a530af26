' Describes a Facturak module book whose template has two fields. GetBookStructure fills a
' CLS_BookInfo and a CLS_Template, takes the fields from the private GetFields, and wraps both
' with the caller's assembly name in a CLS_BookStructure. The book name comes from
' CLS_PagosExtranjerosDAO.BookName through the public _BookName field.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
Public Class CLS_PagosExtranjerosBAL
#Region "Declaraciones"
    Private ComercioExteriorDAO As CLS_PagosExtranjerosDAO
    Private _Version As String = EncryptedStrings.GetString(917179371)
    ''' <summary>
    ''' Public and writable, so a caller that changes it before GetBookStructure changes both the
    ''' book info Name and the template Description.
    ''' </summary>
    Public _BookName As String = CLS_PagosExtranjerosDAO.BookName
#End Region
#Region "Constructores"
    Public Sub New()
        ComercioExteriorDAO = New CLS_PagosExtranjerosDAO
    End Sub
#End Region
#Region "Métodos"
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' Any exception below is rethrown, so this Nothing never reaches a caller.
        GetBookStructure = Nothing
        Try
            Dim sBookInfo As CLS_BookInfo = New CLS_BookInfo
            With sBookInfo
                .Description = EncryptedStrings.GetString(917179385)
                .IsForModule = True
                .ModuleName = ModuleInformation.Facturak
                .Name = _BookName
            End With
            Dim _Template As CLS_Template = New CLS_Template
            With _Template
                .Description = _BookName
                .Fields = GetFields()
                .Version = _Version
            End With
            ' The description key used for the book info is passed again as the third constructor
            ' argument.
            GetBookStructure = New CLS_BookStructure(AssemblyName, sBookInfo, EncryptedStrings.GetString(917179385), _Template)
        Catch ex As Exception
            ' Wraps with a formatted message built from ex.Message and keeps ex as InnerException.
            Throw New Exception(String.Format(EncryptedStrings.GetString(917075995), ex.Message), ex)
        End Try
    End Function
#End Region
#Region "Campos Macro"
    ''' <summary>
    ''' Two fields, tab indexes 5 and 10 at Coord_Y 20 and 40; both are mandatory and both carry a
    ''' DefaultValue.
    ''' </summary>
    Private Function GetFields() As CLS_Template_Field_Collection
        Try
            Dim _sTemp As CLS_Template_Field_Collection = New CLS_Template_Field_Collection
            Dim sField As CLS_Template_Fields = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 20

                .Description = EncryptedStrings.GetString(917056441)
                .FieldName = EncryptedStrings.GetString(917056441)
                .FieldType = EncryptedStrings.GetString(917076214)
                ' Hidden and read-only while mandatory; the DefaultValue set below is the only
                ' value this definition supplies for it.
                .Hide = True
                .Length = 50
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 112
                .DefaultValue = EncryptedStrings.GetString(917061734)
                .Documentation = EncryptedStrings.GetString(917063598)
            End With

            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 40
                .Description = EncryptedStrings.GetString(917014447)
                .FieldName = EncryptedStrings.GetString(917014447)
                ' Its FieldType key differs from the first field's, while length, width and
                ' position rules match.
                .FieldType = EncryptedStrings.GetString(917057990)
                .Hide = False
                .Length = 50
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .DefaultValue = EncryptedStrings.GetString(917198002)
                .Documentation = EncryptedStrings.GetString(917179357)
            End With
            _sTemp.Add(sField)
            Return _sTemp
        Catch ex As Exception
            ' Only ex.Message is carried over; GetBookStructure wraps the result a second time.
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region
End Class
End Namespace
