' Business layer for the internal book named "iProcess", whose records are buttons found either by
' Id or by program, section and prompt. Reads, finds and deletes pass straight to the data-layer
' CLS_Button, aliased ButtonDAL. Save first runs Validate, then inserts or updates depending on
' whether Id is zero. Icon images are stored as file attachments: both icon methods look up this
' book's Id by name through CLS_Book. They then address the file by that book Id, type "I", the
' process Id and the field name IconFileImage, so the book must exist before any upload or
' download. GetTemplateFieldStruct supplies the field layout the book is built from, including
' that IconFileImage field.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports ButtonDAL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_Button
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.IO


Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Internal Book Button
    ''' </summary>
    Public Class CLS_Button : Inherits CLS_InternalBook : Implements IInternalBook

        ''' <summary>
        ''' BookName returns this constant, and both icon methods look the book up by it, so
        ''' renaming it changes which book row the attachments are stored against.
        ''' </summary>
        Public Const m_BookName As String = "iProcess"
        Public Const m_BookDescription As String = "Configuracion de Procesos"

        ''' <summary>
        ''' Returned unchanged by FixedHeaderTable.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True : ''Will use Fixed/Default Table Name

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

        '' -- GetEntityObject
        '' --
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_ButtonInfo
            ' Shared call on the data-layer class; this class holds no connection or other state
            ' for it.
            Return ButtonDAL.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Looks a button up by program, section and prompt, the same three fields Validate
        ''' requires before a save.
        ''' </summary>
        Public Function GetEntityObject(ByVal ProgramName As String, ByVal SectionName As String, ByVal Prompt As String) As CLS_ButtonInfo
            Return ButtonDAL.GetEntityObject(ProgramName, SectionName, Prompt)
        End Function

        ''' <summary>
        ''' The Id of the button with this Code, 0 when none stands; the satellites' installers save a button against it,
        ''' so a second run updates the button instead of adding another.
        ''' </summary>
        Public Shared Function GetId(ByVal Code As String) As Integer
            ' FindBy gets a probe that carries only Code, and List.Find then keeps the first entry
            ' whose Code equals the argument exactly, so any looser matches FindBy returns are
            ' ignored; Find yields Nothing when no entry matches.
            Dim Found As CLS_ButtonInfo = ButtonDAL.FindBy(New CLS_ButtonInfo With {.Code = Code}).Find(Function(b) b.Code = Code)
            ' Zero doubles as "not found", which Save treats as "insert", so a caller can put the
            ' result straight into the Id of an info object and call Save.
            Return If(Found Is Nothing, 0, Found.Id)
        End Function

#End Region

#Region " Save "
        '' Save CLS_Button
        Public Function Save(ByVal ProcessInfo As CLS_ButtonInfo) As Integer
            Try

                ' A Nothing argument skips both branches and the function ends without a Return,
                ' so it yields 0, the Integer default. Validate either returns True or throws, so
                ' the And short-circuits only on Nothing.
                If Not ProcessInfo Is Nothing AndAlso Me.Validate(ProcessInfo) Then

                    ' Id 0 marks a new record, whose Id comes from Insert; any other Id is updated
                    ' in place and echoed back.
                    If ProcessInfo.Id = 0 Then
                        Return ButtonDAL.Insert(ProcessInfo)
                    Else
                        ButtonDAL.Update(ProcessInfo)
                        Return ProcessInfo.Id
                    End If
                End If
            Catch ex As Exception
                ' Every failure, including Validate's own wrapped message, is rethrown as a plain
                ' Exception with this prefix. A missing Prompt therefore surfaces as "CLS_Button,
                ' Error: CLS_Button, Error: Field : [ Prompt ] is MANDATORY...!", and the original
                ' exception type and stack trace are not kept.
                Dim sb As String = String.Format("CLS_Button, Error: {0}", ex.Message())
                Console.WriteLine(sb)
                Throw New Exception(sb)
            End Try

        End Function
#End Region


#Region " Delete "

        '' --
        '' -- Delete method that receives Primary Key fields
        '' --
        Public Function Delete(ByVal Id As Integer) As Boolean

            ' Unlike the other calls here, Delete is an instance method of the data-layer class,
            ' so a new instance is made for each call.
            Dim Process As New ButtonDAL

            Return Process.Delete(Id)
        End Function

#End Region

#Region " Custom Methods "

        ''' <summary>
        ''' Returns False without touching storage when ProcessId is not positive or IconPath names
        ''' no existing file; otherwise the result is whatever UploadFile returns.
        ''' </summary>
        Public Function UploadIconImageFile(ProcessId As Integer, IconPath As String, UserInitials As String) As Boolean
            UploadIconImageFile = False
            If ProcessId > 0 AndAlso System.IO.File.Exists(IconPath) Then
                Dim bookDAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
                ' Resolved again on every call from BookName; a value of zero or less means the
                ' iProcess book has not been created.
                Dim IdBook As Integer = bookDAL.GetId(BookName)
                If IdBook <= 0 Then
                    Throw New Exception(String.Format("Book {0} does not exist, Create Process Book or Send File to Input Data Form", BookName))
                End If
                Dim ffaBAL As New CLS_FileFieldAttachmentBAL
                ' "IconFileImage" matches the FieldName of a template field in
                ' GetTemplateFieldStruct. DownloadIconImageFile reads back with the same book Id,
                ' "I" and field name, so these keys must change together.
                UploadIconImageFile = ffaBAL.UploadFile(IdBook, "I", ProcessId, "IconFileImage", UserInitials, IconPath)
            End If
        End Function

        ''' <summary>
        ''' Reads the icon stored by UploadIconImageFile under the same key; unlike the upload,
        ''' ProcessId is not checked and goes to GetFileData as given.
        ''' </summary>
        Public Function DownloadIconImageFile(ProcessId As Integer) As Byte()

            Dim bookDAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
            Dim IdBook As Integer = bookDAL.GetId(BookName)
            If IdBook <= 0 Then
                Throw New Exception(String.Format("Book {0} does not exist, Create Process Book or Send File to Input Data Form", BookName))
            End If
            Dim ffaBAL As New CLS_FileFieldAttachmentBAL
            Return ffaBAL.GetFileData(IdBook, "I", ProcessId, "IconFileImage")
        End Function

#End Region

#Region " Validations "

        ''' <summary>
        ''' Returns True or throws. A Nothing argument passes, so callers must check for Nothing
        ''' themselves, as Save does.
        ''' </summary>
        Private Function Validate(ByVal Process As CLS_ButtonInfo) As Boolean

            ''Turn On/Off Validations Here...
            Try

                If Not Process Is Nothing Then

                    With Process
                        ' The fields are checked in this order and only the first empty one is
                        ' reported; a record with both ProgramName and Prompt empty reports only
                        ' Program Name.
                        If String.IsNullOrEmpty(.ProgramName) Then
                            Throw New Exception("Field : [ Program Name ] is MANDATORY...!")
                        ElseIf String.IsNullOrEmpty(.ProgramSectionName) Then
                            Throw New Exception("Field : [ Program Section Name ] is MANDATORY...!")
                        ElseIf String.IsNullOrEmpty(.Prompt) Then
                            Throw New Exception("Field : [ Prompt ] is MANDATORY...!")
                        End If
                    End With

                End If
                Return True

            Catch ex As Exception
                Dim sb As String = String.Format("CLS_Button, Error: {0}", ex.Message())
                Console.WriteLine(sb)
                Throw New Exception(sb)
            End Try

        End Function

#End Region

#Region " Find By "

        ''' <summary>
        ''' The criteria are whatever is set on ProcessInfo; how they are matched is up to the data
        ''' layer.
        ''' </summary>
        Public Function FindBy(ByVal ProcessInfo As CLS_ButtonInfo) As Generic.List(Of CLS_ButtonInfo)
            Return ButtonDAL.FindBy(ProcessInfo)
        End Function

#End Region

#Region " Copy "

        ''' <summary>
        ''' Returns Nothing for a Nothing argument, otherwise the object
        ''' CLS_Reflection.CopyPropertyValues builds from ProcessInfo; Resp is only reached on the
        ''' Nothing path.
        ''' </summary>
        Public Function Copy(ByVal ProcessInfo As CLS_ButtonInfo) As CLS_ButtonInfo

            Dim Resp As CLS_ButtonInfo = Nothing
            Try

                If Not ProcessInfo Is Nothing Then

                    Dim NewMenu As CLS_ButtonInfo = CLS_Reflection.CopyPropertyValues(ProcessInfo)

                    Return NewMenu

                End If

            Catch ex As Exception
                Dim sb As String = String.Format("CLS_Button, Error: {0}", ex.Message())
                Console.WriteLine(sb)
                Throw New Exception(sb)
            End Try

            Return Resp

        End Function

#End Region

        ''' <summary>
        ''' A fixed literal, whereas CLS_CatalogoConfigBAL returns a named constant.
        ''' </summary>
        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return "0.0.0.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                ''Will use Fixed/Default Table Name
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Each field is a new CLS_Template_Fields added to FieldsColl in rising TabIndex order.
        ''' Most sit in one column at X 5 with rows 20 units apart (Y 5, 25, 45 up to 285).
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim ResponseTemplate As CLS_Template_Field_Collection = Nothing
            Try

                Dim FieldsColl As New CLS_Template_Field_Collection
                Dim FieldInfo As New CLS_Template_Fields
                With FieldInfo
                    ' Only this first field sets BaseField; every other field here leaves it at
                    ' its initial value.
                    .BaseField = 1
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Program Name"
                    .FieldName = "ProgramName"
                    .FieldType = "C"
                    .isMandatory = True
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                    .Width = 100
                End With

                FieldsColl.Add(FieldInfo)

                Dim FieldInfo2 As New CLS_Template_Fields
                With FieldInfo2
                    ' Priority shares the Program Name row (Y 5) but sits to its right at X 150;
                    ' TabIndex 2 puts it between Program Name (0) and Section Name (4) in tab
                    ' order.
                    .Coord_X = 150
                    .Coord_Y = 5
                    .Description = "Priority"
                    .FieldName = "Priority"
                    .FieldType = "N"
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 2
                    .Width = 50
                End With

                FieldsColl.Add(FieldInfo2)

                Dim FieldInfo3 As New CLS_Template_Fields
                With FieldInfo3
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Section Name"
                    .FieldName = "ProgramSectionName"
                    .FieldType = "C"

                    .isMandatory = True
                    .Length = 100

                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 100
                End With

                FieldsColl.Add(FieldInfo3)

                Dim FieldInfo4 As New CLS_Template_Fields
                With FieldInfo4
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Iconmap"
                    .FieldName = "ButtonMap"
                    .FieldType = "N"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "B" ''Bold
                    ' The only field in this layout set read-only explicitly.
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                FieldsColl.Add(FieldInfo4)

                Dim FieldInfo5 As New CLS_Template_Fields
                With FieldInfo5
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Group Desc"
                    .FieldName = "GroupName"
                    .FieldType = "C"
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                    .Width = 300
                End With

                FieldsColl.Add(FieldInfo5)

                Dim FieldInfo6 As New CLS_Template_Fields
                With FieldInfo6
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Cmd Line Arg"
                    .FieldName = "CmdLineArg"
                    .FieldType = "C"
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 500
                End With

                FieldsColl.Add(FieldInfo6)

                Dim FieldInfo7 As New CLS_Template_Fields
                With FieldInfo7
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Module Desc"
                    .FieldName = "Module"
                    .FieldType = "N"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "B" ''Bold
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With

                FieldsColl.Add(FieldInfo7)

                Dim FieldInfo8 As New CLS_Template_Fields
                With FieldInfo8
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Path Ejec LOCAL"
                    .FieldName = "PathPrgmExec"
                    .FieldType = "C"
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24
                    .Width = 500
                End With

                FieldsColl.Add(FieldInfo8)

                Dim FieldInfo9 As New CLS_Template_Fields
                With FieldInfo9
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "URL Program"
                    .FieldName = "URLProgram"
                    .FieldType = "C"

                    .isMandatory = False
                    .Length = 500

                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 28
                    .Width = 200
                End With

                FieldsColl.Add(FieldInfo9)

                ' From here on the variable FieldInfo is reused, but each field gets a New
                ' instance before its With block. Setting properties without New would change the
                ' object already added to FieldsColl.
                FieldInfo = New CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Icon File Name"
                    ' Must match the field name the icon upload and download pass to
                    ' CLS_FileFieldAttachmentBAL.
                    .FieldName = "IconFileImage"
                    .FieldType = "C"

                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 32
                    .Width = 500

                End With

                FieldsColl.Add(FieldInfo)

                FieldInfo = New CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Section Desc"
                    .FieldName = "ProgramSectionNameDesc"
                    .FieldType = "C"
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 36
                    .Width = 300
                End With

                FieldsColl.Add(FieldInfo)

                FieldInfo = New CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 205
                    .Description = "Launch?"
                    ' Documentation records the allowed Launchable codes; nothing in this class
                    ' checks the value.
                    .Documentation = "Launchable ? 0=No, 1=Desktop Window, 2=SCU.NET Form"
                    .FieldName = "Launchable"
                    .FieldType = "N"
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 40
                    .Width = 50
                End With

                FieldsColl.Add(FieldInfo)
                FieldInfo = New CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 225
                    .Description = "Record Title"
                    .FieldName = "RecordTitle"
                    .FieldType = "N"
                    .isMandatory = False
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 44
                    .Width = 50
                End With

                FieldsColl.Add(FieldInfo)

                FieldInfo = New CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 245
                    .Description = "Button Group"
                    .FieldName = "ButtonGroup"
                    .FieldType = "C"
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 46
                    .Width = 300
                End With

                FieldsColl.Add(FieldInfo)

                FieldInfo = New CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 265
                    ' This field and the next set neither isMandatory nor Read_Only, so they keep
                    ' whatever CLS_Template_Fields starts with.
                    .Description = "Last Upd Date"
                    .FieldName = "LastUpdDate"
                    .FieldType = "N"
                    .Length = 50
                    .Letter = String.Empty
                    .SectionType = "E"c
                    .TabIndex = 48
                End With
                FieldsColl.Add(FieldInfo)

                FieldInfo = New CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 285
                    .Description = "Last Upd Time"
                    .FieldName = "LastUpdTime"
                    .FieldType = "N"
                    .Length = 50
                    .Letter = String.Empty
                    .SectionType = "E"c
                    .TabIndex = 54
                End With
                FieldsColl.Add(FieldInfo)

                ' Assigned only after every Add has run; the catch logs and rethrows, so a partly
                ' built collection is never returned.
                ResponseTemplate = FieldsColl

            Catch ex As Exception
                Console.WriteLine(String.Format("Error on CLS_Button getTemplateStruvture: {0}", ex.Message()))
                Throw ex
            End Try
            Return ResponseTemplate
        End Function

    End Class

End Namespace
