Imports LORVAVEX.MinetraData.My.Resources
Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Describes the configuration-template book. It has fixed Spanish name and description
    ''' literals, takes its version from the shared CLS_Version value and has a four-field layout
    ''' that is built anew on every call to GetTemplateFieldStruct.
    ''' </summary>
    Public Class CLS_CommonTemplateConfigBook
        Inherits CLS_InternalBook
        Implements IInternalBook
        ''' <summary>
        ''' Shadows hides any base-class member named m_FixedTableName, but only for code that holds
        ''' this type. Code reaching the member through a CLS_InternalBook reference sees the base
        ''' member instead. FixedHeaderTable returns this constant, so the book always reports True.
        ''' </summary>
        Public Shadows Const m_FixedTableName As Boolean = True


        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return "Modelo de Configuración"
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "Modelos de Configuración"
            End Get
        End Property

        ''' <summary>
        ''' The value is read from CLS_Version.CurrentVersion on every access, so this book follows
        ''' that shared value and does not hold a literal of its own.
        ''' </summary>
        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return CLS_Version.CurrentVersion
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Each call builds a new collection, so a caller can change the result without affecting
        ''' later calls. The fields stack in one column at X 5, with Y rising by 20 and TabIndex by
        ''' 4. Field n, counting from 0, sits at Y 5+20n with tab 4n: the fourth field (n=3) lands
        ''' at Y 65, tab 12. The method either returns the full collection or lets the exception
        ''' out; it never returns Nothing, because the catch rethrows.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim myTemplateCollection As CLS_Template_Field_Collection = Nothing
            Try

                ' Fields are added to this local list, which is copied to myTemplateCollection
                ' only after the last Add. A failure part-way therefore never hands out a partial
                ' layout.
                Dim mycollection As CLS_Template_Field_Collection
                mycollection = New CLS_Template_Field_Collection
                Dim myFields As New CLS_Template_Fields
                With myFields
                    .Coord_X = 5
                    .Coord_Y = 5
                    ' Description comes from the Columns resource while FieldName is a literal, so
                    ' the label shown and the key used are set independently.
                    .Description = Columns.Module_Name
                    .FieldName = "Modulo"
                    .FieldType = Definition.FieldTypeText
                    .isMandatory = True
                    .Length = 50
                    ' Text fields get an empty Letter. In all three layouts only combo fields
                    ' carry a Letter value.
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 0

                End With
                mycollection.Add(myFields)
                Dim myFields1 As New CLS_Template_Fields
                With myFields1
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Nombre del Modelo de configuración"
                    .FieldName = "TemplateName"
                    ' The first combo of the layout takes Definition.FieldTypeEditableText as its
                    ' Letter. The other two layouts follow the same pattern before their lettered
                    ' combos.
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = Definition.FieldTypeEditableText
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                mycollection.Add(myFields1)
                Dim myFields2 As New CLS_Template_Fields
                With myFields2
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = Columns.Reports_type
                    ' Here the label and the field key are the same Columns.Reports_type text.
                    ' Changing that resource therefore changes both at once.
                    .FieldName = Columns.Reports_type
                    .FieldType = Definition.FieldTypeText
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 8

                End With
                mycollection.Add(myFields2)
                Dim myFields3 As New CLS_Template_Fields
                With myFields3
                    .Coord_X = 5
                    .Coord_Y = 65
                    ' The label is taken from Columns.Modulo, but the key is the literal
                    ' "TemplateCategory". Renaming one does not touch the other.
                    .Description = Columns.Modulo
                    .FieldName = "TemplateCategory"
                    .FieldType = Definition.FieldTypeText
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 12

                End With
                mycollection.Add(myFields3)
                myTemplateCollection = mycollection
            Catch ex As Exception
                ' The message is written to the console with the class name as prefix, then the
                ' exception is rethrown so the caller still sees the failure.
                Console.WriteLine("CLS_CommonTemplateConfigBook->ERROR: " & ex.Message)
                Throw ex

            End Try
            Return myTemplateCollection
        End Function


    End Class

    ''' <summary>
    ''' Describes the process-run book, with literal name and description and the shared version.
    ''' Its layout lists nine header fields, and every field except the last is a lettered combo.
    ''' </summary>
    Public Class CLS_CommonTemplateReportBook

        Inherits CLS_InternalBook
        Implements IInternalBook
        ''' <summary>
        ''' This constant hides the base member of the same name in the same way as in the
        ''' configuration book. FixedHeaderTable always returns True here.
        ''' </summary>
        Public Shadows Const m_FixedTableName As Boolean = True


        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return "Run Reports"
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "Ejecucion de procesos"
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return CLS_Version.CurrentVersion
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Builds nine fields in one column at X 5, with Y = 5+20n and TabIndex = 4n. For example,
        ''' "Trimester" is field n=6 and sits at Y 125, tab 24, letter G. The first combo uses
        ''' FieldTypeEditableText as its Letter, the next seven use the literals B through H in
        ''' field order, and the closing text field has an empty Letter. The exception handling
        ''' matches the configuration book: either the whole list is returned or the exception
        ''' propagates.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim myTemplateCollection As CLS_Template_Field_Collection = Nothing
            Try


                Dim mycollection As CLS_Template_Field_Collection
                mycollection = New CLS_Template_Field_Collection
                Dim myFields As New CLS_Template_Fields
                With myFields
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Nombre del proceso"
                    .FieldName = "ProcessName"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = Definition.FieldTypeEditableText
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 0

                End With
                mycollection.Add(myFields)
                Dim myFields1 As New CLS_Template_Fields
                With myFields1
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Descripción del Proceso"
                    .FieldName = Columns.Description
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    ' Each Letter is a literal, so inserting a field in the middle does not shift
                    ' the letters of the fields after it; they must be edited by hand.
                    .Letter = "B"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                mycollection.Add(myFields1)
                Dim myFields2 As New CLS_Template_Fields
                With myFields2
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Nombre del Programa"
                    .FieldName = Columns.BussinessFile
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 8

                End With
                mycollection.Add(myFields2)
                Dim myFields3 As New CLS_Template_Fields
                With myFields3
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Nombre del reporte"
                    .FieldName = Columns.ReportName
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "D"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 12

                End With
                mycollection.Add(myFields3)
                Dim myFields4 As New CLS_Template_Fields
                With myFields4
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Nombre de la tarea"
                    .FieldName = Columns.TaskName
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "E"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 16

                End With
                mycollection.Add(myFields4)
                Dim myFields5 As New CLS_Template_Fields
                With myFields5
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Id de la Tarea"
                    ' This key is a literal, while its neighbours take their keys from Columns
                    ' resources.
                    .FieldName = "task_id"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "F"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 20

                End With
                mycollection.Add(myFields5)
                Dim myFields6 As New CLS_Template_Fields
                With myFields6
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Trimestre"
                    .FieldName = "Trimester"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "G"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 24

                End With
                mycollection.Add(myFields6)
                Dim myFields7 As New CLS_Template_Fields
                With myFields7
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "year"
                    .FieldName = "year"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "H"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 28

                End With
                mycollection.Add(myFields7)
                Dim myFields8 As New CLS_Template_Fields
                With myFields8
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = Columns.Reports_type
                    ' This is the same Reports_type text field as in the configuration layout.
                    ' Here it comes last, at Y 165, tab 32, with an empty Letter.
                    .FieldName = Columns.Reports_type
                    .FieldType = Definition.FieldTypeText
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 32

                End With
                mycollection.Add(myFields8)

                myTemplateCollection = mycollection
            Catch ex As Exception
                ' The message is logged with this class's prefix, and then the exception is passed
                ' on unchanged to the caller.
                Console.WriteLine("CLS_CommonTemplateReportBook->ERROR: " & ex.Message)
                Throw ex

            End Try
            Return myTemplateCollection
        End Function
    End Class

    ''' <summary>
    ''' Business wrapper for complementary template controls. It owns one data-layer object, passes
    ''' connection string, load, find and save calls through to it, resolves a control's source name
    ''' through the book, view and report business classes, and defines a two-section field layout.
    ''' </summary>
    Public Class CLS_ComplementaryTemplateControls
        Inherits CLS_InternalBook
        Implements IInternalBook
        ''' <summary>
        ''' These are instance fields rather than constants. BookName and BookDescription return
        ''' them, and nothing in this class assigns them after construction.
        ''' </summary>
        Dim m_BookName As String = "Controles del libro complementario"
        Dim m_BookDescription As String = "Libro Complementario"

        ''' <summary>
        ''' This field is created in the constructor and never replaced. Every data call and the
        ''' connection string therefore go through this one instance per wrapper, and separate
        ''' wrappers do not share state.
        ''' </summary>
        Dim m_DataLayer As DataLayer.InternalBooks.CLS_ComplementaryTemplateControls
        Public Shadows Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Creating the data layer here means every delegating member can use m_DataLayer without a
        ''' null check.
        ''' </summary>
        Public Sub New()
            m_DataLayer = New DataLayer.InternalBooks.CLS_ComplementaryTemplateControls
        End Sub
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
        ''' <summary>
        ''' No value is kept in this class. The connection string is stored on and read back from
        ''' the owned data layer, so it takes effect for all later data calls made through this
        ''' wrapper.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(ByVal value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' The Id goes straight to the data layer. Whatever that returns for an unknown Id is
        ''' passed back unchanged, because no check is made here.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo
            Return m_DataLayer.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' The Id passes straight through, and the list the data layer returns is handed back as
        ''' is.
        ''' </summary>
        Public Function GetControlRelations(ByVal Id As Integer) As List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlRelationInfo)
            Return m_DataLayer.GetControlRelations(Id)
        End Function
        ''' <summary>
        ''' An Id of exactly 0 marks a new record and goes to Insert. Any other value, negative ones
        ''' included, goes to Update. The integer the data layer returns is passed back unchanged.
        ''' Passing Nothing raises a NullReferenceException when .Id is read, because nothing checks
        ''' for it first.
        ''' </summary>
        Public Function Save(ByVal ComplementaryControlInfo As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo) As Integer
            If ComplementaryControlInfo.Id = 0 Then
                Return m_DataLayer.Insert(ComplementaryControlInfo)
            Else
                Return m_DataLayer.Update(ComplementaryControlInfo)
            End If
        End Function

        ''' <summary>
        ''' Returns a display name for the control's source, or an empty string when no lookup
        ''' applies. For example, SourceId 7 with ControlType eControl and SourceType Views builds
        ''' CLS_View(7) and returns its Description, while SourceId 0 returns an empty string
        ''' without touching any lookup.
        ''' </summary>
        Public Function GetSourceName(ByVal ComplementaryControlInfo As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo) As String
            Dim m_retString As String = String.Empty
            Try
                With ComplementaryControlInfo
                    ' A SourceId of zero or below skips every lookup, so such a control always
                    ' gets an empty name.
                    If .SourceId > 0 Then
                        ' Only the eControl control type resolves a name. Every other type falls
                        ' out of the Select and leaves the empty string.
                        Select Case .ControlType
                            Case EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo.eTemplateComplementaryControlTypes.eControl
                                ' Source types other than Book, Views and Reports also leave the
                                ' result empty, because there is no Case Else.
                                Select Case .SourceType
                                    Case EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo.eControlSourceTypes.Book
                                        ' Each branch creates a new business object for every
                                        ' call, so no name is cached between calls.
                                        Dim myBooks As New CLS_Book
                                        m_retString = myBooks.GetBookName(.SourceId)
                                    Case EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo.eControlSourceTypes.Views
                                        ' The view is loaded through its constructor with the id,
                                        ' and its Description is used. Books and reports are
                                        ' resolved through a name-lookup method instead.
                                        Dim myView As New CLS_View(.SourceId)
                                        m_retString = myView.Description
                                    Case EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo.eControlSourceTypes.Reports
                                        Dim myReport As New CLS_ReportBAL
                                        m_retString = myReport.GetReportName(.SourceId)

                                End Select

                        End Select
                    End If

                End With
            Catch ex As Exception
                ' A Nothing argument also ends up here, since reading .SourceId on it raises a
                ' NullReferenceException. That exception is logged and rethrown like any other.
                Console.WriteLine("BLL_ComplementaryTemplateControls->ERROR: " & ex.Message)
                Throw ex
            End Try
            Return m_retString
        End Function

        ''' <summary>
        ''' The given control acts as the search criteria and is passed through unchanged. The rules
        ''' for which records match are decided entirely by the data layer.
        ''' </summary>
        Public Function FindBy(ByVal Control As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo) As System.Collections.Generic.List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo)
            Return m_DataLayer.FindBy(Control)
        End Function
        ''' <summary>
        ''' This book returns a fixed literal, unlike the other two books, which read
        ''' CLS_Version.CurrentVersion.
        ''' </summary>
        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "1.0.0.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Builds twelve header fields of section "E" in one column at X 5, with Y = 5+20n and
        ''' TabIndex = 4n up to n=10. For example, "Sourceid" is n=5 and sits at Y 105, tab 20,
        ''' letter E. After them come two fields of section "D", listed after the 'detalles'
        ''' comment. On failure the exception is logged and rethrown, so a partial list is never
        ''' returned.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim myTemplateCollection As CLS_Template_Field_Collection = Nothing
            Try


                Dim mycollection As CLS_Template_Field_Collection
                mycollection = New CLS_Template_Field_Collection
                Dim myFields As New CLS_Template_Fields
                With myFields
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Plantilla"
                    .FieldName = "Template"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    ' The first combo again uses FieldTypeEditableText as its Letter, and the
                    ' combos after it take the letters B through J in field order.
                    .Letter = Definition.FieldTypeEditableText
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                mycollection.Add(myFields)
                Dim myFields1 As New CLS_Template_Fields
                With myFields1
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Módulo"
                    .FieldName = "Module"
                    ' This is a text field, so its Letter stays empty and the letter sequence
                    ' continues at the next combo.
                    .FieldType = Definition.FieldTypeText
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                mycollection.Add(myFields1)
                Dim myFields2 As New CLS_Template_Fields
                With myFields2
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Control Type"
                    .FieldName = "ControlType"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "B"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 8

                End With
                mycollection.Add(myFields2)


                Dim myFields3 As New CLS_Template_Fields
                With myFields3
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = Columns.SourceType
                    .FieldName = "Sourcetype"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 12

                End With
                mycollection.Add(myFields3)


                Dim myFields4 As New CLS_Template_Fields
                With myFields4
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = Columns.Module_Name
                    ' The key "Modulo" matches the key of the configuration book's first field,
                    ' but here the field is a combo lettered D rather than a read-only text field.
                    .FieldName = "Modulo"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "D"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 16
                End With
                mycollection.Add(myFields4)
                Dim myFields5 As New CLS_Template_Fields
                With myFields5
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Source Id"
                    .FieldName = "Sourceid"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "E"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 20
                End With
                mycollection.Add(myFields5)
                Dim myFields6 As New CLS_Template_Fields
                With myFields6
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Tipo de Datos"
                    .FieldName = "SourceDataType"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "F"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 24

                End With
                mycollection.Add(myFields6)
                Dim myFields7 As New CLS_Template_Fields
                With myFields7
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Campo Fuente"
                    .FieldName = "SourceField"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "G"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 28

                End With
                mycollection.Add(myFields7)
                'Si tiene ABM
                Dim myFields8 As New CLS_Template_Fields
                With myFields8
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = Columns.HasABM
                    .FieldName = "HasAbm"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "H"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 32
                End With
                mycollection.Add(myFields8)


                Dim myFields9 As New CLS_Template_Fields
                With myFields9
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Campo de Valor"
                    .FieldName = Columns.SourceValueField
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = True
                    .Length = 50
                    .Letter = "I"
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 36
                End With
                mycollection.Add(myFields9)
                Dim myFields10 As New CLS_Template_Fields
                With myFields10
                    .Coord_X = 5
                    .Coord_Y = 205
                    .Description = "Query de Control"
                    .FieldName = "Query"
                    ' Query is the only field with Length 1000. It is one of the two header fields
                    ' marked optional and editable, the other being version.
                    .FieldType = Definition.FieldTypeText
                    .isMandatory = False
                    .Length = 1000
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                End With
                mycollection.Add(myFields10)
                Dim myFields11 As New CLS_Template_Fields
                With myFields11
                    .Coord_X = 5
                    .Coord_Y = 225
                    .Description = "Version"
                    ' TabIndex is 45 instead of the 44 the step of 4 would give, which still
                    ' places it after Query's 40.
                    .FieldName = "version"
                    .FieldType = Definition.FieldTypeCombo
                    .isMandatory = False
                    .Length = 100
                    .Letter = "J"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 45
                End With
                mycollection.Add(myFields11)

                'detalles
                Dim myFields12 As New CLS_Template_Fields
                ' The detail fields sit at coordinates 0,0 and restart TabIndex at 0 and 4, so
                ' they share tab values with the first header fields. Only SectionType "D" sets
                ' them apart.
                With myFields12
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = Columns.BookName
                    .FieldName = "BookName"
                    .FieldType = Definition.FieldTypeText
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "D"
                    .TabIndex = 0

                End With
                mycollection.Add(myFields12)
                Dim myFields13 As New CLS_Template_Fields
                With myFields13
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = Columns.Field_label
                    ' Label and key are both Columns.Field_label, so renaming that resource
                    ' changes both.
                    .FieldName = Columns.Field_label
                    .FieldType = Definition.FieldTypeText
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "D"
                    .TabIndex = 4
                End With
                mycollection.Add(myFields13)
                myTemplateCollection = mycollection
            Catch ex As Exception
                ' This prefix is the same as the one in GetSourceName, so console messages from
                ' both methods carry the same label.
                Console.WriteLine("BLL_ComplementaryTemplateControls->ERROR: " & ex.Message)
                Throw ex

            End Try
            Return myTemplateCollection
        End Function

    End Class
End Namespace
