' Describes a Facturak module book as a fixed seven-field template, and passes reads of stored
' CLS_Mercancia records to CLS_ComercioExteriorDAO. GetBookStructure fills a CLS_BookInfo and a
' CLS_Template, takes the field list from the private GetFields, and wraps both with the caller's
' assembly name in a CLS_BookStructure. The instance field _Name and the shared BookName property
' both read CLS_ComercioExteriorDAO.BookName2, so they always report the same name.
' GetComplementoByOperationId depends on the DAO that the constructor creates.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
Public Class CLS_MercanciaBAL
#Region "Declaraciones"
    ''' <summary>
    ''' Created once in the constructor; GetComplementoByOperationId is the only method here that
    ''' reads through it.
    ''' </summary>
    Private ComercioExteriorDAO As CLS_ComercioExteriorDAO
    ''' <summary>
    ''' Template version string, looked up by key through EncryptedStrings when the instance is
    ''' built and copied into each template GetBookStructure produces.
    ''' </summary>
    Private _Version As String = EncryptedStrings.GetString(917197600)
    ''' <summary>
    ''' Becomes both the book info Name and the template Description in GetBookStructure.
    ''' </summary>
    Private _Name As String = CLS_ComercioExteriorDAO.BookName2
#End Region
#Region "Constructores"
    Public Sub New()
        ComercioExteriorDAO = New CLS_ComercioExteriorDAO
    End Sub
#End Region
#Region "Métodos"
    ''' <summary>
    ''' Returns whatever list the DAO's GetComplementoByOperationId2 produces; no checks or
    ''' filtering happen at this layer.
    ''' </summary>
    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_Mercancia)
        ' CType turns the integer book id into its decimal text, e.g. 42 becomes "42", so the DAO
        ' call receives the book id as a String while OperationId stays an Integer.
        GetComplementoByOperationId = ComercioExteriorDAO.GetComplementoByOperationId2(CType(OperationBookId, String), OperationId)
    End Function

    ''' <summary>
    ''' Shared, so a caller can read the book name without creating an instance and its DAO; it
    ''' returns the same value as _Name.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return CLS_ComercioExteriorDAO.BookName2
        End Get
    End Property
#End Region
#Region "Métodos"
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' Replaced on success; every failure below is rethrown, so a caller gets either a complete
        ' structure or an exception, never this Nothing.
        GetBookStructure = Nothing
        Try
            Dim sBookInfo As CLS_BookInfo = New CLS_BookInfo
            With sBookInfo
                ' The same looked-up description is passed again to the CLS_BookStructure
                ' constructor below.
                .Description = EncryptedStrings.GetString(917177352)
                .IsForModule = True
                .ModuleName = ModuleInformation.Facturak
                .Name = _Name
            End With
            Dim _Template As CLS_Template = New CLS_Template
            With _Template
                .Description = _Name
                ' GetFields builds a fresh collection on every call, so each returned structure
                ' gets its own field list.
                .Fields = GetFields()
                .Version = _Version
            End With
            GetBookStructure = New CLS_BookStructure(AssemblyName, sBookInfo, EncryptedStrings.GetString(917177352), _Template)
        Catch ex As Exception
            ' ex.Message is the format argument and ex stays attached as InnerException, so an
            ' exception already rewrapped by GetFields is still reachable.
            Throw New Exception(String.Format(EncryptedStrings.GetString(917075995), ex.Message), ex)
        End Try
    End Function
#End Region
#Region "Métodos"
    ''' <summary>
    ''' Seven fields in tab order 1 to 7, each at Coord_X 5 with Coord_Y stepping by 20 from 20 to
    ''' 140, width 112 and section type E; every FieldName uses the same key as its Description.
    ''' </summary>
    Private Function GetFields() As CLS_Template_Field_Collection
        Try
            Dim _sTemp As CLS_Template_Field_Collection = New CLS_Template_Field_Collection
            Dim sField As CLS_Template_Fields = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 20
                .Description = EncryptedStrings.GetString(917178346)
                .FieldName = EncryptedStrings.GetString(917178346)
                .FieldType = EncryptedStrings.GetString(917076214)
                .Hide = False
                .Length = 100
                ' One of only two mandatory fields; the other is the sixth, at tab index 6.
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 1
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917178355)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 40
                .Description = EncryptedStrings.GetString(917070124)
                .FieldName = EncryptedStrings.GetString(917070124)
                .FieldType = EncryptedStrings.GetString(917076214)
                .Hide = False
                ' Length limits differ per field: 100, 8, 20, 2, 20 and 20 for the first six.
                .Length = 8
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 2
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917178153)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 60
                .Description = EncryptedStrings.GetString(917177920)
                .FieldName = EncryptedStrings.GetString(917177920)
                .FieldType = EncryptedStrings.GetString(917076158)
                .Hide = False
                .Length = 20
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 3
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917177943)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 80
                .Description = EncryptedStrings.GetString(917070641)
                .FieldName = EncryptedStrings.GetString(917070641)
                .FieldType = EncryptedStrings.GetString(917076214)
                .Hide = False
                .Length = 2
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917178729)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 100
                .Description = EncryptedStrings.GetString(917178644)
                .FieldName = EncryptedStrings.GetString(917178644)
                .FieldType = EncryptedStrings.GetString(917076158)
                .Hide = False
                .Length = 20
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917178622)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 120
                .Description = EncryptedStrings.GetString(917178487)
                .FieldName = EncryptedStrings.GetString(917178487)
                .FieldType = EncryptedStrings.GetString(917076158)
                .Hide = False
                .Length = 20
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 6
                .Width = 112
                .Documentation = EncryptedStrings.GetString(917178456)
            End With
            _sTemp.Add(sField)
            sField = New CLS_Template_Fields
            With sField
                .Coord_X = 5
                .Coord_Y = 140
                .Description = EncryptedStrings.GetString(917182639)
                .Documentation = EncryptedStrings.GetString(917176752)
                .FieldName = EncryptedStrings.GetString(917182639)
                .FieldType = EncryptedStrings.GetString(917076158)
                ' Hidden and read-only, unlike the six fields before it; Length is never assigned
                ' here, so it keeps whatever a new CLS_Template_Fields starts with.
                .Hide = True
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 7
                .Width = 112
            End With
            _sTemp.Add(sField)
            Return _sTemp
        Catch ex As Exception
            ' Only the message text moves into the new exception; GetBookStructure then wraps this
            ' one again with its own formatted message.
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region
End Class
End Namespace
