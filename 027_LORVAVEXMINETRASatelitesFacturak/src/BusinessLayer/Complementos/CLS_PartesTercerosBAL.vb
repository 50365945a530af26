' Describes a Facturak module book with seven template fields, named from
' CLS_PorCuentadeTercerosDAO.BookName3. GetBookStructure fills a CLS_BookInfo and a CLS_Template,
' takes the field list from the private GetFields, and wraps both with the caller's assembly name
' in a CLS_BookStructure. The shared BookName property and the _Name field read the same DAO
' value, so code can get the name without an instance. An exception from GetFields comes out of
' GetBookStructure wrapped twice: first with only its message, then with a formatted message that
' keeps it as inner exception.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
Public Class CLS_PartesTercerosBAL
#Region "Declaraciones"
    ''' <summary>
    ''' Created in the constructor, so each instance gets its own CLS_PorCuentadeTercerosDAO.
    ''' </summary>
    Private ComercioExteriorDAO As CLS_PorCuentadeTercerosDAO
    ''' <summary>
    ''' Looked up with the same key CLS_MercanciaBAL uses for its version, so both templates report
    ''' the same version string.
    ''' </summary>
    Private _Version As String = EncryptedStrings.GetString(917197600)
    ''' <summary>
    ''' Becomes both the book info Name and the template Description.
    ''' </summary>
    Private _Name As String = CLS_PorCuentadeTercerosDAO.BookName3
#End Region
#Region "Constructores"
    Public Sub New()
        ComercioExteriorDAO = New CLS_PorCuentadeTercerosDAO
    End Sub
#End Region
#Region "Métodos"
    Public Shared ReadOnly Property BookName As String
        Get
            Return CLS_PorCuentadeTercerosDAO.BookName3
        End Get
    End Property

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' Replaced on success; every failure path throws, so callers never receive this Nothing.
        GetBookStructure = Nothing
        Try
            Dim sBookInfo As CLS_BookInfo = New CLS_BookInfo
            With sBookInfo
                ' This looked-up description also goes to the CLS_BookStructure constructor below.
                .Description = EncryptedStrings.GetString(917179324)
                .IsForModule = True
                .ModuleName = ModuleInformation.Facturak
                .Name = _Name
            End With
            Dim _Template As CLS_Template = New CLS_Template
            With _Template
                .Description = _Name
                .Fields = GetFields()
                .Version = _Version
            End With
            GetBookStructure = New CLS_BookStructure(AssemblyName, sBookInfo, EncryptedStrings.GetString(917179324), _Template)
        Catch ex As Exception
            ' ex.Message fills the format argument and ex is kept as InnerException.
            Throw New Exception(String.Format(EncryptedStrings.GetString(917075995), ex.Message), ex)
        End Try
    End Function
#End Region
#Region "Métodos"
    ''' <summary>
    ''' Seven fields at Coord_X 5, width 112, section type E, with Coord_Y rising from 20 to 160;
    ''' tab indexes run 1, 2, 3, then 4 for the last four.
    ''' </summary>
    Private Function GetFields() As CLS_Template_Field_Collection
        Try
            Dim _sTemp As CLS_Template_Field_Collection = New CLS_Template_Field_Collection
            Dim sField As CLS_Template_Fields = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 20
                .Description = EncryptedStrings.GetString(917068675)
                .FieldName = EncryptedStrings.GetString(917068675)
                .FieldType = EncryptedStrings.GetString(917076158)
                .Hide = False
                .Length = 50
                .isMandatory = True
                .Letter = String.Empty
                ' Mandatory and visible but read-only, so the field is shown without being
                ' editable.
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 1
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917097643)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 40
                .Description = EncryptedStrings.GetString(917074906)
                .FieldName = EncryptedStrings.GetString(917074906)
                .FieldType = EncryptedStrings.GetString(917076214)
                .Hide = False
                ' Length 5000 is the largest limit in this template; the other fields allow 20, 50
                ' or 100.
                .Length = 5000
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 2
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917179286)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 60
                .Description = EncryptedStrings.GetString(917067757)
                .FieldName = EncryptedStrings.GetString(917067757)
                .FieldType = EncryptedStrings.GetString(917076158)
                .Hide = False
                .Length = 20
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 3
                .Width = 112
                ' Documentation reuses the field's own key rather than a separate text key, as do
                ' the next four fields.
                .Documentation = EncryptedStrings.GetString(917067757)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 100
                ' Same key, type key and length 100 as the first field of CLS_MercanciaBAL, but
                ' optional here instead of mandatory.
                .Description = EncryptedStrings.GetString(917178346)
                .FieldName = EncryptedStrings.GetString(917178346)
                .FieldType = EncryptedStrings.GetString(917076214)
                .Hide = False
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917178346)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 120
                .Description = EncryptedStrings.GetString(917179259)
                .FieldName = EncryptedStrings.GetString(917179259)
                .FieldType = EncryptedStrings.GetString(917076214)
                .Hide = False
                .Length = 100
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917179259)
            End With
            _sTemp.Add(sField)

            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 140
                .Description = EncryptedStrings.GetString(917179254)
                ' FieldName and Description come from separate keys here, unlike the fields above.
                .FieldName = EncryptedStrings.GetString(917074767)
                .FieldType = EncryptedStrings.GetString(917076158)
                .Hide = False
                .Length = 20
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917179254)
            End With
            _sTemp.Add(sField)

            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 160
                .Description = EncryptedStrings.GetString(917177659)
                .FieldName = EncryptedStrings.GetString(917177615)
                .FieldType = EncryptedStrings.GetString(917076158)
                ' Hidden but left editable, unlike the hidden field in CLS_MercanciaBAL, which is
                ' also read-only.
                .Hide = True
                .Length = 20
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917177659)
            End With
            _sTemp.Add(sField)
            Return _sTemp
        Catch ex As Exception
            ' Only ex.Message is kept; GetBookStructure adds the second wrap with the original as
            ' inner exception.
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region
End Class
End Namespace
