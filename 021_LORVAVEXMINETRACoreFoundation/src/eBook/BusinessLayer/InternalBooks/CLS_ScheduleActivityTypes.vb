' Exposes the schedule activity type catalogue through the IInternalBook interface, passing every
' data operation to one data-access object held in a field. The connection string set on this
' class is stored on that same object, so it applies to every later read, search, insert and
' update. CreateInitialCatalog seeds a fixed set of names only when the help table comes back
' empty. Save checks an entity with ConfigurationIsValid and then inserts or updates it.
' GetTemplateFieldStruct describes the single field this book shows.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Web

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_ScheduleActivityTypes
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' BookName returns its own literal rather than this constant, so a change to one does not
        ''' carry over to the other.
        ''' </summary>
        Public Const m_BookName As String = "TiposAct_Sistema"
        Public Const m_BookDescription As String = "Tipos de Actividades de la Agenda"

        ''' <summary>
        ''' One data-access instance per book object; the ConnectionString property reads and writes
        ''' its value directly.
        ''' </summary>
        Private m_DAL As New CLS_ScheduleActivityTypeDAL

        ''' <summary>
        ''' FixedHeaderTable returns its own literal True and does not read this constant.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

#Region " IInternalBook "

        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return "TiposAct_Sistema"
            End Get
        End Property

        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return "Tipos de Actividades de la Agenda"
            End Get
        End Property

        Public Property ConnectionString() As String Implements IInternalBook.ConnectionString
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                m_DAL.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Seeds the catalogue in a fixed order, one entity per name. For each name it searches
        ''' with only Name set and inserts the entity only if nothing comes back, so a second run
        ''' skips any name already found.
        ''' </summary>
        Public Function CreateInitialCatalog() As Integer
            Try
                Dim m_DataTable As DataTable = m_DAL.GetSimpleHelpTable
                Dim m_ActTypeInfo As CLS_ScheduleActivityTypeInfo
                Dim m_ActTypeInfoList As List(Of CLS_ScheduleActivityTypeInfo)

                ' Seeding is all-or-nothing at this level: if the help table has even one row,
                ' none of the names below are checked or inserted.
                If m_DataTable Is Nothing OrElse m_DataTable.Rows.Count <= 0 Then
                    'Cargamos catalogo inicial
                    m_ActTypeInfo = New CLS_ScheduleActivityTypeInfo
                    m_ActTypeInfo.Name = "Llamada"
                    m_ActTypeInfoList = m_DAL.FindBy(m_ActTypeInfo)
                    ' A Nothing result and an empty list both count as no match, so either one
                    ' leads to an insert.
                    If m_ActTypeInfoList Is Nothing OrElse m_ActTypeInfoList.Count = 0 Then
                        m_DAL.Insert(m_ActTypeInfo)
                    End If

                    m_ActTypeInfo = New CLS_ScheduleActivityTypeInfo
                    m_ActTypeInfo.Name = "Reunión"
                    m_ActTypeInfoList = m_DAL.FindBy(m_ActTypeInfo)
                    If m_ActTypeInfoList Is Nothing OrElse m_ActTypeInfoList.Count = 0 Then
                        m_DAL.Insert(m_ActTypeInfo)
                    End If

                    m_ActTypeInfo = New CLS_ScheduleActivityTypeInfo
                    m_ActTypeInfo.Name = "Evento"
                    m_ActTypeInfoList = m_DAL.FindBy(m_ActTypeInfo)
                    If m_ActTypeInfoList Is Nothing OrElse m_ActTypeInfoList.Count = 0 Then
                        m_DAL.Insert(m_ActTypeInfo)
                    End If

                    m_ActTypeInfo = New CLS_ScheduleActivityTypeInfo
                    m_ActTypeInfo.Name = "Visita"
                    m_ActTypeInfoList = m_DAL.FindBy(m_ActTypeInfo)
                    If m_ActTypeInfoList Is Nothing OrElse m_ActTypeInfoList.Count = 0 Then
                        m_DAL.Insert(m_ActTypeInfo)
                    End If

                    m_ActTypeInfo = New CLS_ScheduleActivityTypeInfo
                    m_ActTypeInfo.Name = ""
                    m_ActTypeInfoList = m_DAL.FindBy(m_ActTypeInfo)
                    If m_ActTypeInfoList Is Nothing OrElse m_ActTypeInfoList.Count = 0 Then
                        m_DAL.Insert(m_ActTypeInfo)
                    End If
                End If
            Catch ex As Exception
                ' The message goes to the console and the exception is thrown again, so callers
                ' still see the failure and nothing after the failing step runs.
                Console.WriteLine("Error al cargar el catalogo inicial en el libro : " & ex.Message)
                Throw ex
            End Try
        End Function

        Public Function GetSimpleHelpTable() As System.Data.DataTable Implements IInternalBook.GetSimpleHelpTable
            Return m_DAL.GetSimpleHelpTable
        End Function

        ''' <summary>
        ''' Obtenemos la ActivityType de la agenda
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetActivityType(ByVal Id As Integer) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleActivityTypeInfo
            Return m_DAL.GetActivityType(Id)
        End Function

        ''' <summary>
        ''' Buscamos las ActivityTypes
        ''' </summary>
        ''' <param name="ActivityTypeInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindBy(ByVal ActivityTypeInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleActivityTypeInfo) As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleActivityTypeInfo)
            Return m_DAL.FindBy(ActivityTypeInfo)
        End Function

        ''' <summary>
        ''' Chooses the operation by Id. For example, Id 0 with Name "Visita" calls Insert and
        ''' returns its result. Id 7 calls Update and returns 7.
        ''' </summary>
        Public Function Save(ByVal ActivityTypeInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleActivityTypeInfo) As Integer
            ' ConfigurationIsValid never returns False; it throws instead. An invalid entity
            ' therefore ends Save with an exception before any database call.
            If ConfigurationIsValid(ActivityTypeInfo) Then
                If ActivityTypeInfo.Id = 0 Then
                    Return m_DAL.Insert(ActivityTypeInfo)
                Else
                    Call m_DAL.Update(ActivityTypeInfo)
                    Return ActivityTypeInfo.Id
                End If
            End If
        End Function

        ''' <summary>
        ''' Rejects a null entity and a null or empty Name by throwing System.Exception with a
        ''' message. A name made only of spaces passes this check.
        ''' </summary>
        Public Function ConfigurationIsValid(ByVal ActivityTypeInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleActivityTypeInfo) As Boolean
            If ActivityTypeInfo Is Nothing Then Throw New System.Exception("Configuración Invalida del Tipo de Actividad de Agenda: El objeto de configuración no puede nulo")
            If String.IsNullOrEmpty(ActivityTypeInfo.Name) Then Throw New System.Exception("El nombre del tipo de actividad no puede quedar vacío")
            Return True
        End Function

        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return "1.0"
            End Get
        End Property
        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Builds a collection with exactly one field: position 5,5, tab index 0, length 1000,
        ''' mandatory and read-only. Its FieldType and SectionType codes are passed through as
        ''' written.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct

            Dim m_FieldList As CLS_Template_Field_Collection = Nothing
            Dim m_TemplateField As CLS_Template_Fields

            Try
                m_FieldList = New CLS_Template_Field_Collection
                m_TemplateField = New CLS_Template_Fields
                With m_TemplateField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Nombre del tipo de actividad en la agenda"
                    .FieldName = "Nombre"
                    .FieldType = "S"
                    .isMandatory = True
                    .Length = 1000
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                m_FieldList.Add(m_TemplateField)
            Catch ex As Exception
                ' Any failure is logged and thrown again, so the Nothing set at the start is never
                ' returned from this path.
                Console.WriteLine("GeTemplateStruct : " & ex.Message)
                Throw ex
            End Try

            Return m_FieldList
        End Function

#End Region

    End Class
End Namespace
