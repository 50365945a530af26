' Business layer for the internal book "iCatalogoConfig", which holds catalog configuration
' records. Each instance owns one CLS_CatalogoConfigDAL, and ConnectionString reads and writes
' that object's setting, so a value set there affects the reads, saves, deletes and code checks
' made after it. Save inserts when Id is 0 and otherwise updates. GetBookInfo follows a catalog
' record through its tree configuration to the book that tree belongs to. The IInternalBook
' members give the book's name, description, version and the template fields it is built from.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Internal Book for Catalog Configuration
    ''' </summary>
    Public Class CLS_CatalogoConfigBAL : Inherits CLS_InternalBook : Implements IInternalBook


        Public Const m_BookName As String = "iCatalogoConfig"
        Public Const m_BookDescription As String = "Configuracion de Catalogos"
        Public Const m_Version As String = "4.0.9.2"

        Public Const m_FixedTableName As Boolean = True

#Region " Constructors "

        Public Sub New()

        End Sub

#End Region

#Region "Private Declarations"

        ''' <summary>
        ''' Created with the instance and never replaced, so every call on this object uses the same
        ''' data-layer object and its connection setting.
        ''' </summary>
        Private _CatalogoConfigDA As New CLS_CatalogoConfigDAL

#End Region
        Public Property ConnectionString() As String
            Get
                Return _CatalogoConfigDA.ConnectionString
            End Get
            Set(ByVal value As String)
                Me._CatalogoConfigDA.ConnectionString = value
            End Set

        End Property

#Region " -- GetEntityObject -- "

        ''' <summary>
        ''' Maps one DataRow to an entity through the data layer, for callers that already hold
        ''' rows, such as those from the parameterless overload.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_CatalogoConfigInfo
            Return Me._CatalogoConfigDA.GetEntityObject(Row)
        End Function

        ''' <summary>
        ''' Returns a DataTable rather than entity objects.
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Return _CatalogoConfigDA.GetEntityObject()
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CatalogoConfigInfo
            Return _CatalogoConfigDA.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Lookup by Code instead of Id; VerifyCodeField checks a Code through the same data-layer
        ''' object.
        ''' </summary>
        Public Function GetEntityObject(ByVal Code As String) As CLS_CatalogoConfigInfo
            Return _CatalogoConfigDA.GetEntityObject(Code)
        End Function

#End Region

#Region " -- Save "
        Public Function Save(ByVal CatalogoConfigInfo As CLS_CatalogoConfigInfo) As Integer
            Try
                ' Only a non-Nothing record with Id 0 is inserted; Nothing also takes the update
                ' branch. Any exception is rethrown as a plain Exception carrying only the
                ' message, so the original type and stack trace are dropped.
                If Not CatalogoConfigInfo Is Nothing AndAlso CatalogoConfigInfo.Id = 0 Then
                    Return _CatalogoConfigDA.Insert(CatalogoConfigInfo)
                Else
                    _CatalogoConfigDA.Update(CatalogoConfigInfo)
                    ' The caller gets back the Id it passed in, not anything from Update.
                    Return CatalogoConfigInfo.Id
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
#End Region

#Region " -- Delete "

        ''' <summary>
        ''' Passes on the data layer's Integer result as is, whereas CLS_Button.Delete returns a
        ''' Boolean.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Return _CatalogoConfigDA.Delete(Id)
        End Function

#End Region

        ''' <summary>
        ''' Passes the Code to the data layer, which decides what True means.
        ''' </summary>
        Public Function VerifyCodeField(ByVal Code As String) As Boolean
            Return _CatalogoConfigDA.VerifyCodeField(Code)
        End Function

#Region " Book Info "
        Public Function GetBookInfo(ByVal IdCatalogo As Integer) As CLS_BookInfo
            ' Loads the catalog record by Id and hands it to the overload below, so one call makes
            ' three lookups: catalog, tree configuration, then book.
            Return GetBookInfo(GetEntityObject(IdCatalogo))
        End Function

        Public Function GetBookInfo(ByVal CatalagoInfo As CLS_CatalogoConfigInfo) As CLS_BookInfo
            Dim TreeColl As New CLS_BookTreeStructCfg
            ' IdTreeConfig links the catalog to a tree configuration, whose BookId in turn names
            ' the book read through CLS_Book.GetBook.
            Dim TreeInfo As CLS_BookTreeStructCfgInfo = TreeColl.GetEntityObject(CatalagoInfo.IdTreeConfig)
            Dim BookColl As New CLS_Book
            Return BookColl.GetBook(TreeInfo.BookId)
        End Function

#End Region

#Region "IInternalBook Members"

        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return m_Version
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                ''Will use Fixed/Default Table Name
                Return m_FixedTableName
            End Get
        End Property

        ''Creates Book (Template)
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' BaseField numbers the first four fields 1 to 4 and gives Title 0. TabIndex steps by
            ' 5 up to 15, then jumps to 35 for Title, and rows are 20 units apart at X 5.
            Dim fields As New CLS_Template_Field_Collection
            Dim TemplateFieldEnt As New CLS_Template_Fields
            With TemplateFieldEnt
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Book Name"
                .FieldName = "BookName"
                .FieldType = "C"
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            fields.Add(TemplateFieldEnt)

            TemplateFieldEnt = New CLS_Template_Fields
            With TemplateFieldEnt
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Catálogo Descripcíon"
                .FieldName = "CatalogoDescripcion"
                .FieldType = "C"
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
            End With
            fields.Add(TemplateFieldEnt)
            TemplateFieldEnt = New CLS_Template_Fields
            With TemplateFieldEnt
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Book Desc"
                .FieldName = "BookDescription"
                .FieldType = "C"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 500
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
            End With
            fields.Add(TemplateFieldEnt)
            TemplateFieldEnt = New CLS_Template_Fields
            With TemplateFieldEnt
                .BaseField = 4
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Tree Config"
                .FieldName = "CfgTree"
                .FieldType = "N"
                .isMandatory = True
                ' "B" here and "I" on Title are Letter codes; CLS_Button marks "B" as Bold.
                .Letter = "B"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
            End With
            fields.Add(TemplateFieldEnt)
            TemplateFieldEnt = New CLS_Template_Fields
            With TemplateFieldEnt
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Title"
                .FieldName = "Title"
                .FieldType = "N"
                .isMandatory = False
                .Letter = "I"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 35
            End With
            fields.Add(TemplateFieldEnt)
            ' Unlike CLS_Button's template, there is no try/catch here, so any exception reaches
            ' the caller unchanged.
            Return fields
        End Function
#End Region
    End Class

End Namespace
