' Two business classes manage a tree-view configuration kept as internal books.
' CLS_BookTreeStructCfg handles the header record: the book, the name of its parent field and a
' list of fields. CLS_BookTreeStructField handles each child field row. Saving a header runs in
' this order: validate it, make sure the book's template has a hidden parent-id field (creating it
' and a lookup help entry when absent), insert or update the header, then delete and reinsert
' every child row through the field class's shared Save. Both classes describe themselves through
' IInternalBook and return fixed template layouts. Failures are written to the console and
' rethrown as a new Exception carrying a fixed message prefix.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace eBook.BusinessLayer.InternalBooks
''' <summary>
''' Business object for the tree header configuration. Most members pass straight through to the
''' data-layer object held in gm. Save adds the template, help and child-row work around the header
''' write.
''' </summary>
Public Class CLS_BookTreeStructCfg
    Inherits CLS_InternalBook
    Implements IInternalBook

    ''' <summary>
    ''' Data-layer counterpart that performs every header read and write, and holds the connection
    ''' string. It is created in the constructor, so every forwarding member can rely on it being
    ''' set.
    ''' </summary>
    Private WithEvents gm As DataLayer.InternalBooks.CLS_BookTreeStructCfg
    Public Const m_FixedTableName As Boolean = True

    ''' <summary>
    ''' Builds the data-layer object before any property or method can reach it. Each assignment
    ''' creates a new instance, so only the last one is kept.
    ''' </summary>
    Sub New()
        gm = New DataLayer.InternalBooks.CLS_BookTreeStructCfg()
        gm = New DataLayer.InternalBooks.CLS_BookTreeStructCfg()
    End Sub

    ''' <summary>
    ''' Fixed identifier through which IInternalBook callers recognise this book.
    ''' </summary>
    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return "Book_TreeStructCfg"
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return "Configuration for the new tree view structure"
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes pass straight to gm and nothing is stored here, so the value set is the one
    ''' the data layer uses for every later call.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return gm.ConnectionString
        End Get
        Set(ByVal value As String)
            gm.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards the lookup by Id to the data layer and returns whatever entity it produces.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_BookTreeStructCfgInfo
        Return gm.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' Returns the header Id after a successful save. It returns 0 when TreeCfg is Nothing, because
    ''' nothing runs and ElementId keeps its default. Any failure inside ends in a thrown Exception
    ''' rather than a return value.
    ''' </summary>
    Public Function Save(ByVal TreeCfg As CLS_BookTreeStructCfgInfo) As Integer
        Dim ErrorMsg As String
        Dim ElementId As Integer

        Try
            If Not TreeCfg Is Nothing Then
                With TreeCfg
                    ' Validation comes first, so the template, help and database writes happen
                    ' only for a header with a code, a title, a positive BookId, a parent field
                    ' name and at least one field. ValidateBook throws on the first check that
                    ' fails.
                    If Me.ValidateBook(TreeCfg) Then

                        '----------------------------------------------------------
                        '   Check if the ParentId is in the TemplateCfg
                        '----------------------------------------------------------
                        Dim oBook1 As New CLS_Book
                        ' The book is loaded only to obtain its TemplateId, which decides the
                        ' template where the parent-id field is looked for or created.
                        Dim oBook As CLS_BookInfo = oBook1.GetBook(.BookId)

                        ' The same object is used first as the search filter and then, if no match
                        ' is found, as the new template field. The filter values (template, parent
                        ' field name, section E, type C) therefore become the stored field's
                        ' values.
                        Dim oTemplateFields As New CLS_Template_Fields
                        With oTemplateFields
                            .TemplateId = oBook.TemplateId
                            .FieldName = TreeCfg.ParentFieldName
                            .SectionType = "E"c
                            .FieldType = "C"
                            Dim oTemplateFieldsCol = CLS_Template_Fields.FindBy(oTemplateFields)
                            ' A Nothing result and an empty collection both mean the parent field
                            ' is missing. Only then is it created, so saving the same header again
                            ' does not add a second parent field.
                            If oTemplateFieldsCol Is Nothing OrElse _
                            (Not oTemplateFieldsCol Is Nothing AndAlso oTemplateFieldsCol.Count = 0) Then
                                .Coord_X = 505
                                .Coord_Y = 5
                                .DefaultValue = String.Empty
                                .Description = "Parent Id Field"
                                ' SaveParentHelp reuses or creates the help entry. It throws when
                                ' FieldCfg is empty, which cannot happen here because ValidateBook
                                ' has already required at least one field.
                                .HelpId = Me.SaveParentHelp(TreeCfg)
                                .Hide = True
                                .isMandatory = False
                                .Letter = "ParentId"
                                .Read_Only = False
                                .TabIndex = 0
                                .Save()
                                ' The template is loaded again by its Id after the new field is
                                ' saved. Its related book structure is then checked, so this step
                                ' must come after the Save call above.
                                Dim oTemplate As New DataLayer.CLS_Template(.TemplateId)
                                oTemplate.CheckRelatedBookStruct()
                            End If
                        End With

                        ' An Id of 0 marks a new header. Insert returns the new Id, which is
                        ' written back onto TreeCfg so the caller's object holds it and the child
                        ' rows below can point to it.
                        If .Id = 0 Then
                            .Id = gm.Insert(TreeCfg)
                        Else
                            gm.Update(TreeCfg)
                        End If

                        '---------------------------------------------------------------------------------------
                        '   Saving Fields Config
                        '-------------------------------------------------------
                        DataLayer.InternalBooks.CLS_BookTreeStructFields.ClearPreviousFields(.Id)

                        If Not .FieldCfg Is Nothing AndAlso .FieldCfg.Count > 0 Then
                            For Each oField In .FieldCfg
                                ' The field class's validation rejects a TreeCfgId of zero or
                                ' less, so each field must receive the header Id before it is
                                ' saved.
                                oField.TreeCfgId = .Id
                                ' The previous rows were cleared above, so every field is inserted again.
                                oField.Id = 0
                                ' The Id returned by the field class is written back onto the
                                ' field object, so the caller's list reflects the new rows.
                                oField.Id = CLS_BookTreeStructField.Save(oField)
                            Next
                        End If

                        ' ElementId is assigned only on this path. Every other path returns 0 or
                        ' throws.
                        ElementId = .Id
                    Else
                        .Id = Nothing
                    End If

                End With
            End If
        Catch ex As Exception
            ' Only the inner message is kept; the original exception type and stack are not passed
            ' on. A header with an empty title therefore fails with the prefix twice, once from
            ' ValidateBook and once here.
            ErrorMsg = String.Format("Error while trying to save the configuration of this book: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try

        Save = ElementId
    End Function

    ''' <summary>
    ''' Forwards deletion of the header Id to the data layer and returns its Boolean result.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Boolean
        Return gm.Delete(Id)
    End Function

    ''' <summary>
    ''' Finds or creates the help entry used by the parent-id field. Entries are matched on the
    ''' description "Tree_Node_" followed by the first 20 characters of the book name. For a book
    ''' named CustomerAccountsRegionalView that gives Tree_Node_CustomerAccountsRegi. Names shorter
    ''' than 20 characters are used whole.
    ''' </summary>
    Private Function SaveParentHelp(ByVal TreeCfg As CLS_BookTreeStructCfgInfo) As Integer
        Dim SimpleHelp As CLS_TabEstInfo
        Dim SimpleHelpList As List(Of CLS_TabEstInfo)
        Dim SimpleHelpId As Integer

        ' Requires a non-Nothing header with at least one field. Otherwise it throws, which makes
        ' the header Save fail before anything is inserted or updated.
        If Not TreeCfg Is Nothing AndAlso Not TreeCfg.FieldCfg Is Nothing AndAlso TreeCfg.FieldCfg.Count > 0 Then
            Dim oBook As New CLS_Book
            Dim BookInfo As CLS_BookInfo = oBook.GetBook(TreeCfg.BookId)
            Dim Desc As String = $"Tree_Node_{Mid(BookInfo.Name, 1, 20)}"
            Dim HelpMgr As New DataLayer.CLS_HELP

            SimpleHelp = New CLS_TabEstInfo

            With SimpleHelp
                .Description = Desc
            End With

            ' The search filters on the description alone. The same SimpleHelp object is later
            ' filled in and inserted, so the new entry keeps that description and a later save
            ' will find it.
            SimpleHelpList = HelpMgr.FindBy(SimpleHelp)

            If Not SimpleHelpList Is Nothing AndAlso SimpleHelpList.Count > 0 Then
                ' When several entries share the description, the first one returned is used and
                ' the rest are ignored.
                SimpleHelpId = SimpleHelpList(0).Id
            Else
                With SimpleHelp
                    ' The code is built from the book Id; for example, BookId 12 gives
                    ' HELP_TREE_12.
                    .Code = $"HELP_TREE_{TreeCfg.BookId}"
                    ' Only the first three configured fields become help columns. Column 1 is
                    ' always filled, while columns 2 and 3 are filled only when those fields
                    ' exist. With five fields, the fourth and fifth are left out of the help.
                    .Field1 = TreeCfg.FieldCfg(0).FieldName
                    .Header1 = TreeCfg.FieldCfg(0).FieldDescription

                    If TreeCfg.FieldCfg.Count > 1 Then
                        .Field2 = TreeCfg.FieldCfg(1).FieldName
                        .Header2 = TreeCfg.FieldCfg(1).FieldDescription
                    End If

                    If TreeCfg.FieldCfg.Count > 2 Then
                        .Field3 = TreeCfg.FieldCfg(2).FieldName
                        .Header3 = TreeCfg.FieldCfg(2).FieldDescription
                    End If

                    .Status = CLS_TabEstInfo.eStatus.Active
                    ' The help is tied to the book's header table, so its columns refer to fields
                    ' of that table.
                    .TableName = BookInfo.HeaderTableName
                    SimpleHelpId = HelpMgr.Insert(SimpleHelp)
                End With
            End If
        Else
            Throw New Exception("We expect to come just one field for the tree structure")
        End If

        Return SimpleHelpId
    End Function

    ''' <summary>
    ''' Returns True when every check passes, and also when TreeCfg is Nothing, since no check runs
    ''' then. A failed check never returns False; it throws instead.
    ''' </summary>
    Private Function ValidateBook(ByVal TreeCfg As CLS_BookTreeStructCfgInfo) As Boolean
        Dim Result As Boolean
        Dim ErrorMsg As String

        Try
            If Not TreeCfg Is Nothing Then
                With TreeCfg
                    ' The code is checked first. When it is empty the remaining checks are
                    ' skipped, and only the code message is reported.
                    If String.IsNullOrEmpty(.Code) Then
                        Throw New Exception("The code of the tree fields configuration can not be empty!")
                    Else
                        If String.IsNullOrEmpty(.Title) Then
                            Throw New Exception("The title of the node can not be empty!")
                        End If

                        ' BookId must be positive because Save and SaveParentHelp both load the
                        ' book by this Id.
                        If .BookId <= 0 Then
                            Throw New Exception("BookId has to be a valid value!")
                        End If

                        If String.IsNullOrEmpty(.ParentFieldName) Then
                            Throw New Exception("ParentFieldName can not be empty!")
                        End If

                        If .FieldCfg Is Nothing OrElse .FieldCfg.Count = 0 Then
                            Throw New Exception("We need at least one field configuration for the tree")
                        End If
                    End If
                End With
            End If

            Result = True
        Catch ex As Exception
            ' Each message is wrapped with the save prefix here. Save then wraps it once more when
            ' it catches the exception.
            ErrorMsg = String.Format("Error while trying to save the configuration of this book: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try

        ValidateBook = Result
    End Function

    ''' <summary>
    ''' Forwards the filter object to the data layer and returns the list of matching headers it
    ''' builds.
    ''' </summary>
    Public Function FindBy(ByVal TreeCfgInfo As CLS_BookTreeStructCfgInfo) As List(Of CLS_BookTreeStructCfgInfo)
        Return gm.FindBy(TreeCfgInfo)
    End Function

    ''' <summary>
    ''' Forwards the book, its parent field name and the field list to the data layer, which builds
    ''' the tree view as a DataTable.
    ''' </summary>
    Public Function GetSimpleTreeView(ByVal BookId As Integer, ByVal ParentFieldName As String, ByVal FieldCfg As List(Of CLS_BookTreeStructFieldInfo)) As DataTable
        Return gm.GetSimpleTreeView(BookId, ParentFieldName, FieldCfg)
    End Function

    ''' <summary>
    ''' Passes the supplied rows, together with the book and parent field name, to the data layer
    ''' and returns its Boolean result.
    ''' </summary>
    Public Function UpdateTreeHierarchy(ByVal BookId As Integer, ByVal ParentFieldName As String, ByVal Rows() As DataRow) As Boolean
        Return gm.UpdateTreeHierarchy(BookId, ParentFieldName, Rows)
    End Function
    ''' <summary>
    ''' Forwards to the data layer and returns its report table unchanged.
    ''' </summary>
    Public Function GetSimpleReport() As DataTable
        Return gm.GetSimpleReport()
    End Function
    ''' <summary>
    ''' Forwards to the data layer and returns its help table unchanged.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Return gm.GetSimpleHelpTable()
    End Function

    ''' <summary>
    ''' Always reports an empty version string to IInternalBook callers.
    ''' </summary>
    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Always True, matching the m_FixedTableName constant declared above.
    ''' </summary>
    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection of thirteen field descriptors on each call, all in section E at X 5,
    ''' with Y rising by 20 from 5 to 245. Every entry is mandatory and has an empty FieldName and
    ''' Description. The first entry is editable and sets no Length, while the rest are read-only
    ''' with Length 50. The second to fourth entries have an empty FieldType and the others use C.
    ''' TabIndex does not rise evenly: it goes 0, 4, 8 up to 32, then 34, 36, 37 and 40.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim oField As CLS_Template_Fields
        Dim Result As CLS_Template_Field_Collection = Nothing

        Try
            Dim oFieldCol As New CLS_Template_Field_Collection

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 5
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Letter = ""
            oField.Read_Only = False
            oField.SectionType = "E"c
            oField.TabIndex = 0
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 25
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = ""
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = String.Empty
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 4
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 45
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = ""
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = String.Empty
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 8
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 65
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = ""
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = String.Empty
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 12
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 85
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 16
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 105
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 20
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 125
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 24
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 145
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 28
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 165
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 32
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 185
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 34
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 205
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 36
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 225
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 37
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 245
            oField.Description = ""
            ' Only the last descriptor carries a default value.
            oField.DefaultValue = CStr(10)
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 40
            oFieldCol.Add(oField)

            Result = oFieldCol
        Catch ex As Exception
            Console.WriteLine(String.Format("", ex.Message))
            Throw ex
        End Try

        Return Result
    End Function

End Class

''' <summary>
''' Business object for the child field rows of a tree configuration. Its data members are shared
''' and keep no instance state, so the header Save can call Save for each field without creating an
''' object.
''' </summary>
Public Class CLS_BookTreeStructField
    Inherits CLS_InternalBook
    Implements IInternalBook
    Public Const m_FixedTableName As Boolean = True

    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return "Book_TreeStructFields"
        End Get

    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return "Fields configuration related child tables for the new tree view structure"
        End Get
    End Property

    ''' <summary>
    ''' Forwards the lookup by Id to the shared data-layer method and returns its entity.
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_BookTreeStructFieldInfo
        Return DataLayer.InternalBooks.CLS_BookTreeStructFields.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' An Id of 0 inserts the row and any other value updates it; ElementId is whatever the data
    ''' layer returns. When called from the header Save the Id has just been set to 0, so that path
    ''' always inserts. A Nothing argument returns 0.
    ''' </summary>
    Public Shared Function Save(ByVal FieldCfg As CLS_BookTreeStructFieldInfo) As Integer
        Dim ErrorMsg As String
        Dim ElementId As Integer

        Try
            If Not FieldCfg Is Nothing Then
                With FieldCfg
                    ' ValidateBook either returns True or throws, so the write runs only for a
                    ' field that passes every check.
                    If ValidateBook(FieldCfg) Then
                        If .Id = 0 Then
                            ElementId = DataLayer.InternalBooks.CLS_BookTreeStructFields.Insert(FieldCfg)
                        Else
                            ElementId = DataLayer.InternalBooks.CLS_BookTreeStructFields.Update(FieldCfg)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            ErrorMsg = String.Format("Error while trying to save the configuration of this book: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try

        Save = ElementId
    End Function

    ''' <summary>
    ''' Checks that FieldName and FieldDescription are filled and that TreeCfgId is positive. This
    ''' is why the header Save sets TreeCfgId before calling Save. An empty FieldName stops the
    ''' remaining checks.
    ''' </summary>
    Private Shared Function ValidateBook(ByVal FieldCfg As CLS_BookTreeStructFieldInfo) As Boolean
        Dim Result As Boolean
        Dim ErrorMsg As String

        Try
            If Not FieldCfg Is Nothing Then
                With FieldCfg
                    If String.IsNullOrEmpty(.FieldName) Then
                        Throw New Exception("The FieldName of the field configuration can not be empty!")
                    Else
                        If String.IsNullOrEmpty(.FieldDescription) Then
                            Throw New Exception("The FieldDescription can not be empty!")
                        End If

                        If .TreeCfgId <= 0 Then
                            Throw New Exception("TreeCfgId has to be a valid value!")
                        End If
                    End If
                End With
            End If

            Result = True
        Catch ex As Exception
            ' Saving a field with an empty FieldDescription through the header Save produces three
            ' prefixes: one from here, one from the field Save and one from the header Save.
            ErrorMsg = String.Format("Error while trying to save the configuration of this book: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try

        ValidateBook = Result
    End Function

    ''' <summary>
    ''' Forwards the filter object to the shared data-layer method and returns the matching field
    ''' rows.
    ''' </summary>
    Public Shared Function FindBy(ByVal FieldCfgInfo As CLS_BookTreeStructFieldInfo) As List(Of CLS_BookTreeStructFieldInfo)
        Return DataLayer.InternalBooks.CLS_BookTreeStructFields.FindBy(FieldCfgInfo)
    End Function

    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Builds a new collection of four descriptors on each call, in section E at X 5 and Y 5, 25,
    ''' 45 and 65, all mandatory. The first is editable and sets no Length, while the others are
    ''' read-only with Length 50. The second and third have an empty FieldType, and the first and
    ''' fourth use C.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim oField As CLS_Template_Fields
        Dim Result As CLS_Template_Field_Collection = Nothing

        Try
            Dim oFieldCol As New CLS_Template_Field_Collection

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 5
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Letter = ""
            oField.Read_Only = False
            oField.SectionType = "E"c
            oField.TabIndex = 0
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 25
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = ""
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = String.Empty
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 4
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 45
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = ""
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = String.Empty
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 8
            oFieldCol.Add(oField)

            oField = New CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = 65
            oField.Description = ""
            oField.FieldName = ""
            oField.FieldType = "C"
            oField.isMandatory = True
            oField.Length = 50
            oField.Letter = ""
            oField.Read_Only = True
            oField.SectionType = "E"c
            oField.TabIndex = 12
            oFieldCol.Add(oField)

            Result = oFieldCol
        Catch ex As Exception
            Console.WriteLine(String.Format("", ex.Message))
            Throw ex
        End Try

        Return Result
    End Function

End Class
End Namespace
