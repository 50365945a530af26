' Business layer for contact directory configurations, registered as an internal book through the
' IInternalBook members. Nearly every method forwards to one private data-layer object, which also
' holds the connection string, so that object is the only state the class keeps. Save picks insert
' or update from the Id and validates first. GetOrInstallDefaultDirectory finds the system
' directory by code and, when it is absent, resolves or builds its book before inserting a
' configuration row for it. GetTemplateFieldStruct describes the entry form's fields for the book.
Option Strict On
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_ContactDirectoryConfigBAL
    Inherits CLS_InternalBook
    Implements IInternalBook
#Region " Members "
    Public Const m_BookName As String = "iDirectoryConfig"
    Public Const m_BookDescription As String = "Configuracion de Directorios"
    Public Const m_Version As String = "4.2.0.0"
    ''' <summary>
    ''' Created with the instance and used by all data calls below, so every call from one object
    ''' shares its connection string.
    ''' </summary>
    Private oContactDirectoryConfigDAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks.CLS_ContactDirectoryConfigDAL
    Public Const m_DefaultDirectory As String = "iDirectorioSistema"
    Public Const m_FixedTableName As Boolean = True
#End Region
#Region " Properties "
    ''' <summary>
    ''' The value is stored only on the data-layer object; GetOrInstallDefaultDirectory also copies
    ''' it onto the CLS_Conf_Bloq it creates.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return oContactDirectoryConfigDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            oContactDirectoryConfigDAL.ConnectionString = Value
        End Set
    End Property
#End Region
#Region " Public Methods "
    Public Function GetDirectoryConfig(ByVal Row As System.Data.DataRow) As CLS_ContactDirectoryConfigInfo
        Return oContactDirectoryConfigDAL.GetDirectoryConfig(Row)
    End Function

    Public Function GetDirectoryConfig(ByVal Id As Integer) As CLS_ContactDirectoryConfigInfo
        Return oContactDirectoryConfigDAL.GetDirectoryConfig(Id)
    End Function

    Public Function GetDirectoryConfig(ByVal Code As String) As CLS_ContactDirectoryConfigInfo
        Return oContactDirectoryConfigDAL.GetDirectoryConfig(Code)
    End Function

    Public Function ConfigurationIsValid(ByVal ConfigurationInfo As CLS_ContactDirectoryConfigInfo) As Boolean
        Return oContactDirectoryConfigDAL.ConfigurationIsValid(ConfigurationInfo)
    End Function

    Public Function Delete(ByVal ConfigurationID As Integer) As Integer
        Return oContactDirectoryConfigDAL.Delete(ConfigurationID)
    End Function

    Public Function GetId(ByVal DirectoryCode As String) As Integer
        Return oContactDirectoryConfigDAL.GetId(DirectoryCode)
    End Function

    Public Function GetSimpleHelpTable() As System.Data.DataTable
        Return oContactDirectoryConfigDAL.GetSimpleHelpTable()
    End Function

    Public Function FindBy(ByVal DirectoryConfigInfo As CLS_ContactDirectoryConfigInfo) As System.Collections.Generic.List(Of CLS_ContactDirectoryConfigInfo)
        Return oContactDirectoryConfigDAL.FindBy(DirectoryConfigInfo)
    End Function

    ''' <summary>
    ''' Returns 0 without touching the data layer when the argument is Nothing or fails
    ''' ConfigurationIsValid, because pId keeps its default. An Id of 0 means a new record and goes
    ''' to Insert; any other Id, negatives included, goes to Update. In each case the result is
    ''' whatever the data layer returns.
    ''' </summary>
    Public Function Save(ByVal DirectoryConfigurationInfo As CLS_ContactDirectoryConfigInfo) As Integer
        Try
            Dim pId As Integer
            If Not DirectoryConfigurationInfo Is Nothing Then
                If ConfigurationIsValid(DirectoryConfigurationInfo) Then
                    If DirectoryConfigurationInfo.Id = 0 Then
                        pId = oContactDirectoryConfigDAL.Insert(DirectoryConfigurationInfo)
                    Else
                        pId = oContactDirectoryConfigDAL.Update(DirectoryConfigurationInfo)
                    End If
                End If
            End If
            Return pId
        Catch ex As Exception
            Console.WriteLine(String.Format(Constants.Name_Msg_ErrorDirectoryConfigProp, ex.Message))
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks the default up by its code through the string overload, so it returns whatever that
    ''' lookup gives and installs nothing.
    ''' </summary>
    Public Function GetDefaultDirectoryConfig() As CLS_ContactDirectoryConfigInfo
        GetDefaultDirectoryConfig = GetDirectoryConfig(Constants.Name_Directory_Code)
    End Function
    ''' <summary>
    ''' A directory found by code counts as present only when its Id is above 0. Otherwise a book id
    ''' is taken from CLS_Conf_Bloq by the same code. If that gives 0 or less, the book structure
    ''' named by Constants.Name_Book2 is passed to VerifyBookStruct with False. A positive book id
    ''' leads to an insert of a new default configuration. A non-positive one raises
    ''' Constants.Name_Msg_ErrorSystemDirectory.
    ''' </summary>
    Public Function GetOrInstallDefaultDirectory() As Integer
        Dim DefaultDirectory As CLS_ContactDirectoryConfigInfo = oContactDirectoryConfigDAL.GetDirectoryConfig(Constants.Name_Directory_Code)
        Dim IntBookId As Integer
        If Not DefaultDirectory Is Nothing AndAlso DefaultDirectory.Id > 0 Then
            GetOrInstallDefaultDirectory = DefaultDirectory.Id
        Else
            ' Only this lookup receives the connection string; the CLS_Book and EndUser objects
            ' below are created without it.
            IntBookId = (New DataLayer.CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}).GetBookId(Constants.Name_Directory_Code)
            If IntBookId <= 0 Then
                Dim oBook As New CLS_Book
                Dim oEndUser As New EndUser
                Dim oBookstruct As CLS_BookStructure = oEndUser.GetEndUserBookStructure(Constants.Name_Book2)
                IntBookId = oBook.VerifyBookStruct(oBookstruct, False)
            End If
            If IntBookId > 0 Then
                DefaultDirectory = New CLS_ContactDirectoryConfigInfo
                DefaultDirectory.BookId = IntBookId
                DefaultDirectory.Code = Constants.Name_Directory_Code
                DefaultDirectory.Description = Constants.Name_Directory_Desc
                DefaultDirectory.Name = Constants.Name_Directory_Name
                ' The function returns what Insert returns, the same kind of value that Save hands
                ' back for a new record.
                GetOrInstallDefaultDirectory = oContactDirectoryConfigDAL.Insert(DefaultDirectory)
            Else
                Throw New Exception(Constants.Name_Msg_ErrorSystemDirectory)
            End If
        End If
    End Function


    Public Function GetSimpleHelpTable(ByVal Bookid As Integer) As System.Data.DataTable

        Return oContactDirectoryConfigDAL.GetSimpleHelpTable(Bookid)
    End Function
#End Region
    #Region "Properties"
    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return m_BookName
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return m_BookDescription
        End Get
    End Property

    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return m_Version
        End Get
    End Property

    ''' <summary>
    ''' Returns the literal True rather than reading m_FixedTableName.
    ''' </summary>
    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return True
        End Get
    End Property
#End Region
    #Region "Functions"

    ''' <summary>
    ''' Builds five fields of section "E" in a single column at Coord_X 5. Coord_Y climbs by 20 from
    ''' 5 to 85 in the order the fields are added, and TabIndex runs 0, 5, 10, 15, then 35.
    ''' BaseField numbers follow that order as 1, 2, 3, 4 and finally 0.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim XCollect As New CLS_Template_Field_Collection
        ' The first field uses this instance; each later block starts with a new one, so every
        ' entry added to the collection is its own object.
        Dim Xfld As New CLS_Template_Fields

        '#Base 1 Tipo Directorio
        With Xfld
            .BaseField = 1
            .Coord_X = 5
            .Coord_Y = 5
            .Description = Constants.Name_Msg_DirectoryCode
            .FieldName = Constants.DirectoryConfig_Code
            ' The code field alone is typed Constants.Type_Table and sets no Length, unlike the
            ' text and numeric fields after it.
            .FieldType = Constants.Type_Table
            .isMandatory = True
            .Letter = String.Empty
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 0
            XCollect.Add(Xfld)
        End With

        Xfld = New CLS_Template_Fields
        '#Base 2 Descripcion
        With Xfld
            .BaseField = 2
            .Coord_X = 5
            .Coord_Y = 25
            .Description = Constants.Name_Msg_DirectoryName
            .FieldName = Constants.SimpleText
            .FieldType = Constants.type_Text
            .isMandatory = True
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 5
            XCollect.Add(Xfld)
        End With

        Xfld = New CLS_Template_Fields
        '#Base 3 Cadena de Conexión
        With Xfld
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 45
            .Description = Constants.Name_Msg_DirectoryDesc
            .FieldName = Constants.DirectoryConfig_Description
            .FieldType = Constants.type_Text
            .isMandatory = False
            .Letter = String.Empty
            ' At 500 characters this is the longest field; the name field and the two
            ' Type_FreeNum_Par fields each allow 50.
            .Length = 500
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 10
            XCollect.Add(Xfld)
        End With

        Xfld = New CLS_Template_Fields
        '#Base 4
        With Xfld
            .BaseField = 4
            .Coord_X = 5
            .Coord_Y = 65
            .Description = "Password"
            .FieldName = "txtPassw"
            ' Only this field and the login field use Type_FreeNum_Par. Of the two, only this one
            ' is mandatory, and its Letter is the literal "1".
            .FieldType = Constants.Type_FreeNum_Par
            .isMandatory = True
            .Letter = "1"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 15
            XCollect.Add(Xfld)
        End With

        Xfld = New CLS_Template_Fields
        'Base 0 Login
        With Xfld
            .BaseField = 0
            .Coord_X = 5
            .Coord_Y = 85
            .Description = Constants.Name_Msg_DirectoryLogin
            .FieldName = Constants.DirectoryConfig_Login
            .FieldType = Constants.Type_FreeNum_Par
            .isMandatory = False
            ' Unlike the fields above, Letter here comes from Constants.UserLogin_Code instead of
            ' a literal.
            .Letter = Constants.UserLogin_Code
            .Length = 50
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 35
            XCollect.Add(Xfld)
        End With
        Return XCollect
    End Function

#End Region
End Class
End Namespace
