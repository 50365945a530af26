' Holds one book's settings as a plain data object: each public property reads and writes its own
' private field with no checks, conversion or side effects, so an instance carries whatever a
' caller last assigned. Defaults come from the field initializers, which run when an instance is
' built: empty text for most strings, the day of construction for the three dates, folio 1 for
' both folios and Active status. The nested eStatus enumeration gives several names to the same
' status value, and the nested FieldName class holds text constants for three of the properties.
Namespace eBook.EntityObjects
    Public Class CLS_BookInfo
        Private m_Id As Integer
        Private m_Name As String = String.Empty
        Private m_Description As String = String.Empty
        Private m_TemplateId As Integer
        ''' <summary>
        ''' Today is read when the instance is constructed, so the value is the calendar day of
        ''' creation with a midnight time, not the moment of any later save; the same holds for
        ''' m_CloseDate and m_LastModification.
        ''' </summary>
        Private m_CreateDate As Date = Today
        Private m_CloseDate As Date = Today
        ''' <summary>
        ''' Both folios start at 1 rather than 0, and nothing in this class relates the two, so
        ''' either one can be set on its own to any Integer.
        ''' </summary>
        Private m_InitialFolio As Integer = 1
        Private m_ActualFolio As Integer = 1
        Private m_Status As eStatus = eStatus.Active
        Private m_LastUser As String = String.Empty
        Private m_LastModification As Date = Today
        Private m_Report1 As String = String.Empty
        Private m_Position As Integer
        Private m_IsMonthlyBook As Boolean = False
        Private m_Report2 As String = String.Empty
        Private m_OptionalProcess As String = String.Empty
        Private m_OptionalParameters As String = String.Empty
        Private m_MandatoryProcess As String = String.Empty
        Private m_MandatoryParameters As String = String.Empty
        Private m_IsVirtualBook As Boolean = False
        Private m_IsWorkSpace As Boolean = False
        Private m_IsInternalBook As Boolean = False
        Private m_IsExcelBook As Boolean = False
        Private m_PartialName1 As String = String.Empty
        Private m_PartialName2 As String = String.Empty
        Private m_PartialName3 As String = String.Empty
        Private m_PartialName4 As String = String.Empty
        Private m_PartialName5 As String = String.Empty
        Private m_TaskList1 As Integer
        Private m_TaskList2 As Integer
        Private m_Folder As String = String.Empty
        Private m_HeaderTableName As String = String.Empty
        ''' <summary>
        ''' Unlike the strings above, this field and m_ModuleName have no initializer and start as
        ''' Nothing, so a caller reading DetailTableName or ModuleName from a fresh instance gets a
        ''' null reference rather than empty text.
        ''' </summary>
        Private m_DetailTableName As String
        Private m_IsForModule As Boolean
        Private m_ModuleName As String
        Private m_IdObjetoObligatorio As Integer

        ''' <summary>
        ''' Backed by Integer: Active is 0 and Inactive is 1, and every alias below that is set to
        ''' one of them shares that number, so Status = eStatus.Closed is True for a book set to
        ''' Inactive or Inactivo as well, and a stored number cannot tell which alias was used.
        ''' </summary>
        Public Enum eStatus
            Active
            Inactive
            ''' <summary>A closed book, as the satellites create theirs: an inactive one.</summary>
            Closed = Inactive
            ' Members the callers name that this enumeration lacked.
            ' Other names of an active book.
            Activo = Active
            ''' <summary>
            ''' Because these names all equal Active, calling ToString on an active status returns
            ''' one of the names with value 0, and .NET does not define which one, so comparing the
            ''' enumeration values, not their text, gives the same result for every alias.
            ''' </summary>
            Normal = Active
            Open = Active
            Published = Active
            Producccion = Active
            vgActive = Active
            Empty = Active
            ' Other names of an inactive book.
            Inactivo = Inactive
            Disables = Inactive
            ''' <summary>
            ''' Numbering is set explicitly to 2 here, and each following member without a value
            ''' takes the previous one plus one, giving Desarrollo 3, Draft 4, Hidden 5, Imprimiendo
            ''' 6 and Libro_Registrado 7; inserting a member inside this run would shift the numbers
            ''' after it and change what an already stored number means.
            ''' </summary>
            ABIERTO_DIGITALIZACION = 2
            Desarrollo
            Draft
            Hidden
            Imprimiendo
            Libro_Registrado
            ' A book being created (the ERP payments' book) is an active one; one in design, a book in development.
            [New] = Active
            ''' <summary>
            ''' Disenio takes Desarrollo's value, 3, so as an explicit alias at the end it adds no
            ''' new number.
            ''' </summary>
            Disenio = Desarrollo
        End Enum

        Public Property Id As Integer
            Get
                Return Me.m_Id
            End Get
            Set(ByVal value As Integer)
                Me.m_Id = value
            End Set
        End Property
        Public Property Name As String
            Get
                Return Me.m_Name
            End Get
            Set(ByVal value As String)
                Me.m_Name = value
            End Set
        End Property
        Public Property Description As String
            Get
                Return Me.m_Description
            End Get
            Set(ByVal value As String)
                Me.m_Description = value
            End Set
        End Property
        Public Property TemplateId As Integer
            Get
                Return Me.m_TemplateId
            End Get
            Set(ByVal value As Integer)
                Me.m_TemplateId = value
            End Set
        End Property
        Public Property CreateDate As Date
            Get
                Return Me.m_CreateDate
            End Get
            Set(ByVal value As Date)
                Me.m_CreateDate = value
            End Set
        End Property
        Public Property CloseDate As Date
            Get
                Return Me.m_CloseDate
            End Get
            Set(ByVal value As Date)
                Me.m_CloseDate = value
            End Set
        End Property
        Public Property InitialFolio As Integer
            Get
                Return Me.m_InitialFolio
            End Get
            Set(ByVal value As Integer)
                Me.m_InitialFolio = value
            End Set
        End Property
        Public Property ActualFolio As Integer
            Get
                Return Me.m_ActualFolio
            End Get
            Set(ByVal value As Integer)
                Me.m_ActualFolio = value
            End Set
        End Property
        ''' <summary>
        ''' Any Integer can be converted to eStatus and stored here, including a number with no
        ''' named member such as 9, because the setter passes the value through unchanged.
        ''' </summary>
        Public Property Status As eStatus
            Get
                Return Me.m_Status
            End Get
            Set(ByVal value As eStatus)
                Me.m_Status = value
            End Set
        End Property
        Public Property LastUser As String
            Get
                Return Me.m_LastUser
            End Get
            Set(ByVal value As String)
                Me.m_LastUser = value
            End Set
        End Property
        Public Property LastModification As Date
            Get
                Return Me.m_LastModification
            End Get
            Set(ByVal value As Date)
                Me.m_LastModification = value
            End Set
        End Property
        Public Property Report1 As String
            Get
                Return Me.m_Report1
            End Get
            Set(ByVal value As String)
                Me.m_Report1 = value
            End Set
        End Property
        Public Property Position As Integer
            Get
                Return Me.m_Position
            End Get
            Set(ByVal value As Integer)
                Me.m_Position = value
            End Set
        End Property

        ''' <summary>
        ''' The lower-case first letter is the property's real name; Visual Basic callers may write
        ''' IsMonthlyBook because names are case-insensitive, but reflection, data binding or
        ''' serialization that matches names by exact case sees isMonthlyBook.
        ''' </summary>
        Public Property isMonthlyBook As Boolean
            Get
                Return Me.m_IsMonthlyBook
            End Get
            Set(value As Boolean)
                Me.m_IsMonthlyBook = value
            End Set
        End Property

        Public Property Report2 As String
            Get
                Return Me.m_Report2
            End Get
            Set(ByVal value As String)
                Me.m_Report2 = value
            End Set
        End Property

        Public Property OptionalProcess As String
            Get
                Return Me.m_OptionalProcess
            End Get
            Set(ByVal value As String)
                Me.m_OptionalProcess = value
            End Set
        End Property

        Public Property OptionalParameters As String
            Get
                Return Me.m_OptionalParameters
            End Get
            Set(ByVal value As String)
                Me.m_OptionalParameters = value
            End Set
        End Property

        Public Property MandatoryProcess As String
            Get
                Return Me.m_MandatoryProcess
            End Get
            Set(ByVal value As String)
                Me.m_MandatoryProcess = value
            End Set
        End Property

        Public Property MandatoryParameters As String
            Get
                Return Me.m_MandatoryParameters
            End Get
            Set(ByVal value As String)
                Me.m_MandatoryParameters = value
            End Set
        End Property

        Public Property IsVirtualBook As Boolean
            Get
                Return Me.m_IsVirtualBook
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsVirtualBook = value
            End Set
        End Property

        Public Property IsWorkSpace As Boolean
            Get
                Return Me.m_IsWorkSpace
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsWorkSpace = value
            End Set
        End Property

        Public Property IsInternalBook As Boolean
            Get
                Return Me.m_IsInternalBook
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsInternalBook = value
            End Set
        End Property

        Public Property IsExcelBook As Boolean
            Get
                Return Me.m_IsExcelBook
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsExcelBook = value
            End Set
        End Property

        ''' <summary>
        ''' The five partial names are separate fields with no combining logic in this class, and
        ''' each starts as empty text.
        ''' </summary>
        Public Property PartialName1 As String
            Get
                Return Me.m_PartialName1
            End Get
            Set(ByVal value As String)
                Me.m_PartialName1 = value
            End Set
        End Property

        Public Property PartialName2 As String
            Get
                Return Me.m_PartialName2
            End Get
            Set(ByVal value As String)
                Me.m_PartialName2 = value
            End Set
        End Property

        Public Property PartialName3 As String
            Get
                Return Me.m_PartialName3
            End Get
            Set(ByVal value As String)
                Me.m_PartialName3 = value
            End Set
        End Property

        Public Property PartialName4 As String
            Get
                Return Me.m_PartialName4
            End Get
            Set(ByVal value As String)
                Me.m_PartialName4 = value
            End Set
        End Property

        Public Property PartialName5 As String
            Get
                Return Me.m_PartialName5
            End Get
            Set(ByVal value As String)
                Me.m_PartialName5 = value
            End Set
        End Property

        ''' <summary>
        ''' Both task list properties start at 0 and hold a plain Integer that this class never
        ''' looks up or checks.
        ''' </summary>
        Public Property TaskList1 As Integer
            Get
                Return Me.m_TaskList1
            End Get
            Set(ByVal value As Integer)
                Me.m_TaskList1 = value
            End Set
        End Property

        Public Property TaskList2 As Integer
            Get
                Return Me.m_TaskList2
            End Get
            Set(ByVal value As Integer)
                Me.m_TaskList2 = value
            End Set
        End Property

        Public Property Folder As String
            Get
                Return Me.m_Folder
            End Get
            Set(ByVal value As String)
                Me.m_Folder = value
            End Set
        End Property

        Public Property HeaderTableName As String
            Get
                Return Me.m_HeaderTableName
            End Get
            Set(ByVal value As String)
                Me.m_HeaderTableName = value
            End Set
        End Property
        ''' <summary>
        ''' Returns Nothing until set, because m_DetailTableName has no default, while
        ''' HeaderTableName starts as empty text; code that treats the two alike has to test for
        ''' both.
        ''' </summary>
        Public Property DetailTableName As String
            Get
                Return Me.m_DetailTableName
            End Get
            Set(ByVal value As String)
                Me.m_DetailTableName = value
            End Set
        End Property
        Public Property IsForModule As Boolean
            Get
                Return Me.m_IsForModule
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsForModule = value
            End Set
        End Property
        Public Property ModuleName As String
            Get
                Return Me.m_ModuleName
            End Get
            Set(ByVal value As String)
                Me.m_ModuleName = value
            End Set
        End Property
        ''' <summary>
        ''' Starts at 0 when never assigned, since m_IdObjetoObligatorio has no initializer.
        ''' </summary>
        Public Property IdObjetoObligatorio As Integer
            Get
                Return Me.m_IdObjetoObligatorio
            End Get
            Set(ByVal value As Integer)
                Me.m_IdObjetoObligatorio = value
            End Set
        End Property

#Region " FieldName Class "
        ''' <summary>
        ''' Each constant's text equals the name of the matching property, and only IsForModule,
        ''' ModuleName and IdObjetoObligatorio have one; being literals, they do not change when a
        ''' property is renamed, so a rename needs the matching constant edited to keep the two in
        ''' step.
        ''' </summary>
        Public Class FieldName
            Public Const IsForModule As String = "IsForModule"
            Public Const ModuleName As String = "ModuleName"
            Public Const IdObjetoObligatorio As String = "IdObjetoObligatorio"
        End Class
#End Region
    End Class
End Namespace
