' Defines the Special Event internal book. It builds the template layout of six input fields for
' this book, reports fixed descriptive values, and passes load, save and search requests for event
' records to the matching data-layer class. Save first runs _ValidateEntity, then uses the
' record's Id to choose between insert and update. Validation and data-layer errors reach the
' caller as new exceptions whose message starts with "ERROR :".
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_BookSpecialEvent
        Inherits CLS_InternalBook
        Implements IInternalBook
        ''' <summary>
        ''' FixedHeaderTable returns its own literal True instead of reading this constant, so
        ''' changing one leaves the other as it is.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Builds a new collection on every call. All fields use section 'E' and X = 5, with Y
        ''' stepping by 20 (5, 25, 45, 65, 85, 105). TabIndex runs 0, 4, 8, 12, 13, 14, so the gaps
        ''' would let fields be inserted between the first three. Only the first and third fields
        ''' are mandatory.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Try
                Dim TemplateFieldCollection As New CLS_Template_Field_Collection
                Dim TemplateField As New CLS_Template_Fields
                With TemplateField
                    ' BaseField is set only on the first two fields. The other four keep whatever
                    ' default CLS_Template_Fields gives them.
                    .BaseField = 1
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Event Type Name"
                    ' This name matches the entity property that _ValidateEntity requires to be
                    ' non-empty, which agrees with isMandatory being True here.
                    .FieldName = "xBookDelegateName"
                    .FieldType = "Input Control"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                    TemplateFieldCollection.Add(TemplateField)
                End With
                ' A fresh instance for each field keeps every added entry a separate object,
                ' because the same variable is reused for the next With block.
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .BaseField = 2
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Event Work Center"
                    .FieldName = "WorkCenterCode"
                    .FieldType = "Input Control"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "Z"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    TemplateFieldCollection.Add(TemplateField)
                End With
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 5
                    .Coord_Y = 45
                    ' The YYYY/MM/DD format appears only in the label. Nothing in this class
                    ' checks the value.
                    .Description = "Event Registered Date (YYYY/MM/DD)"
                    .FieldName = "RegisteredDate"
                    .FieldType = "Input Control"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "BD1"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                    TemplateFieldCollection.Add(TemplateField)
                End With
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Event Reference"
                    .FieldName = "ReferenceCode"
                    .FieldType = "Input Control"
                    .isMandatory = False
                    .Length = 100
                    ' The last three fields carry no Letter.
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                    TemplateFieldCollection.Add(TemplateField)
                End With
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Event Remarks"
                    .FieldName = "RemarksText"
                    .FieldType = "Input Control"
                    .isMandatory = False
                    .Length = 400
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 13
                    TemplateFieldCollection.Add(TemplateField)
                End With
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Event Other"
                    .FieldName = "OtherDescription"
                    .FieldType = "Input Control"
                    .isMandatory = False
                    .Length = 400
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 14
                    TemplateFieldCollection.Add(TemplateField)
                End With
                Return TemplateFieldCollection
            Catch ex As Exception
                ' Logs the class name and the message, then rethrows so the caller still sees the
                ' failure.
                Console.WriteLine($"Error en {Me.GetType().Name}:{ex.Message}")
                Throw ex
            End Try
        End Function

        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return "Special Event"
            End Get
        End Property


        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return "Special Event"
            End Get
        End Property

        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return "v13.10.2018"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

#Region "Metodos de Acceso a Datos"

        ''' <summary>
        ''' Passes the Id through unchecked. The data layer decides what happens for an unknown or
        ''' non-positive Id.
        ''' </summary>
        Public Shared Function GetEntityObject(Id As Integer) As BookSpecialEventInfo
            Return DataLayer.InternalBooks.CLS_BookSpecialEvent.GetEntityObject(Id)
        End Function

        Public Shared Function Save(SpecialEventInfo As BookSpecialEventInfo) As Integer
            ' Stays 0 when the argument is Nothing, because _ValidateEntity either returns True or
            ' throws.
            Dim ReturnValue As Integer = 0
            Try
                If SpecialEventInfo IsNot Nothing AndAlso _ValidateEntity(SpecialEventInfo) Then
                    ' Only Id 0 counts as a new record. Any other value, negative ones included,
                    ' goes to Update.
                    If SpecialEventInfo.Id = 0 Then
                        ReturnValue = DataLayer.InternalBooks.CLS_BookSpecialEvent.Insert(SpecialEventInfo)
                    Else
                        ' CInt turns whatever Update returns into the integer result of Save.
                        ReturnValue = CInt(DataLayer.InternalBooks.CLS_BookSpecialEvent.Update(SpecialEventInfo))
                    End If
                End If
            Catch ex As Exception
                ' A validation failure arrives here already prefixed, so the caller gets, for
                ' example, "ERROR :ERROR :El objeto Libro no fue definido correctamente.". Only
                ' the message is carried forward, not the original exception.
                Dim StrMsg = $"ERROR :{ex.Message}"
                Console.WriteLine(StrMsg)
                Throw New Exception(StrMsg)
            End Try
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Returns True or throws, and never returns False. Checks run in order and stop at the
        ''' first failure: BookId must be at least 1, EventTypeId may be 0 or more, and
        ''' xBookDelegateName must be neither Nothing nor empty, though a whitespace-only name
        ''' passes. A Nothing entity also returns True, but Save never passes one.
        ''' </summary>
        Private Shared Function _ValidateEntity(CurrentEntity As BookSpecialEventInfo) As Boolean
            Try
                If CurrentEntity IsNot Nothing Then
                    With CurrentEntity
                        If .BookId <= 0 Then Throw New Exception("El objeto Libro no fue definido correctamente.")
                        If .EventTypeId < 0 Then Throw New Exception("El tipo de Evento no fue definido correctamente.")
                        If String.IsNullOrEmpty(.xBookDelegateName) Then Throw New Exception("La descripcion del Tipo de Evento es un dato obligatorio...")
                    End With
                End If
                Return True
            Catch ex As Exception
                Dim StrMsg = $"ERROR :{ex.Message}"
                Console.WriteLine(StrMsg)
                Throw New Exception(StrMsg)
            End Try
        End Function

        ''' <summary>
        ''' The same entity type serves as the search filter. Which of its properties are matched is
        ''' decided by the data layer.
        ''' </summary>
        Public Shared Function FindBy(SpecialEventInfo As BookSpecialEventInfo) As List(Of BookSpecialEventInfo)
            Return DataLayer.InternalBooks.CLS_BookSpecialEvent.FindBy(SpecialEventInfo)
        End Function

#End Region

    End Class
End Namespace
