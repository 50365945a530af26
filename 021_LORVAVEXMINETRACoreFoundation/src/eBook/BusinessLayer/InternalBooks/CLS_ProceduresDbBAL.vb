Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data
Imports LORVAVEX.EVRERA.Utilities


Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Business-layer facade for stored-procedure records. It owns one CLS_ProceduresDbDAL created
    ''' in the constructor and forwards reads, saves and the base-procedure update to it. It also
    ''' adds a dependent delete and a guarded execute, both of which consult
    ''' CLS_ProgramParametersBAL.
    ''' </summary>
    Public Class CLS_ProceduresDbBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' These constants back BookName and BookDescription. Version returns its own literal,
        ''' which equals m_Version.
        ''' </summary>
        Public Const m_BookName As String = "ProceduresDb"
        Public Const m_BookDescription As String = "Procedimientos Almacenados"
        Public Const m_Version As String = "4.2.8.1"

        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Created once in New and never replaced, so every member below works through the same DAL
        ''' instance and its connection string.
        ''' </summary>
        Private m_dal As CLS_ProceduresDbDAL
        Private m_ConnectionString As String

        ''' <summary>
        ''' No copy is kept in this class: get and set go straight to the DAL. A value set here is
        ''' therefore what ExecuteProcedureDb later passes to SqlHelper.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_dal.ConnectionString
            End Get
            Set(ByVal value As String)
                m_dal.ConnectionString = value
            End Set
        End Property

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
                Return "4.2.8.1"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

        Public Sub New()
            m_dal = New CLS_ProceduresDbDAL
        End Sub

        ''' <summary>
        ''' All GetEntityObjects overloads and GetEntityLists forward their argument unchanged.
        ''' Lookups by row, Id, code or no argument are resolved entirely in the DAL.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As System.Data.DataRow) As CLS_ProceduresDbInfo
            Return m_dal.GetEntityObjects(Row)
        End Function

        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_ProceduresDbInfo
            Return m_dal.GetEntityObjects(Id)
        End Function


        Public Function GetEntityObjects(ByVal Code As String) As CLS_ProceduresDbInfo
            Return m_dal.GetEntityObjects(Code)
        End Function

        Public Function GetEntityLists(ByVal Code As String) As List(Of CLS_ProceduresDbInfo)
            Return m_dal.GetEntityLists(Code)
        End Function

        Public Function GetEntityObjects() As List(Of CLS_ProceduresDbInfo)
            Return m_dal.GetEntityObjects()
        End Function

        ''' <summary>
        ''' An Id of 0 marks a new record: it goes to Insert, and Insert's result is returned. Any
        ''' other Id is updated and echoed back; for example, Id 7 returns 7 whatever Update does.
        ''' </summary>
        Public Function Save(ByVal ProceduresDbInfo As CLS_ProceduresDbInfo) As Integer
            If ProceduresDbInfo.Id = 0 Then
                Return m_dal.Insert(ProceduresDbInfo)
            Else
                m_dal.Update(ProceduresDbInfo)
                Return ProceduresDbInfo.Id
            End If
        End Function

        ''' <summary>
        ''' Removes program-parameter records for the same Id, through a new
        ''' CLS_ProgramParametersBAL, before deleting the procedure record. Only the DAL delete
        ''' result is returned.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Dim BalBook As New CLS_ProgramParametersBAL

            Dim result As Integer = 0

            ' Runs first, so the parameter records are removed before the procedure row. If this
            ' call throws, the procedure row is left in place.
            result = BalBook.Delete(Id)
            result = m_dal.Delete(Id)
            Return result
        End Function


        Public Function GetSimpleHelpTable() As DataTable
            Return m_dal.GetSimpleTableHelp()
        End Function


        Public Function IsValidForInsert(ByVal ProceduresInfo As CLS_ProceduresDbInfo) As Boolean

            Dim retval As Boolean

            Return retval
        End Function

        ''' <summary>
        ''' Unlike the other books, these entries carry a BaseField number and are editable. The
        ''' collection is built without a Try block, so failures here are not logged to the console.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim Field As CLS_Template_Fields
            Dim campos As New CLS_Template_Field_Collection

            Field = New CLS_Template_Fields
            With Field
                ' BaseField runs 1, 2, 3, 3 and TabIndex runs 0, 5, 15, 15, so the last two
                ' entries share both values. No Length is assigned to this first entry.
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Nombre del Procedimiento"
                .FieldName = "NOMBRE"
                .FieldType = "ALFA"
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                campos.Add(Field)
            End With

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Descripcion del Procedimiento"
                .FieldName = "DESCRIPCION"
                .FieldType = "ALFA"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 200
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                campos.Add(Field)
            End With

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Texto Codigo"
                .FieldName = "TEXTO_CODIGO"
                .FieldType = "ALFA"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .[Read_Only] = False
                .SectionType = "E"
                .TabIndex = 15
                campos.Add(Field)
            End With

            Field = New CLS_Template_Fields
            With Field
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Texto Plantilla"
                .FieldName = "TEXTO_TEMPLATE"
                .FieldType = "ALFA"
                .isMandatory = False
                .Letter = String.Empty
                ' Largest length in this layout, allowing template text of up to 4000 characters.
                .Length = 4000
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                campos.Add(Field)

            End With

            Return campos
        End Function

        Public Function UpdateBaseStoredProcedure(ByVal ProcedureInfo As CLS_ProceduresDbInfo) As Boolean
            ' Returns the DAL's Boolean result unchanged.
            Return m_dal.UpdateBaseStoredProcedure(ProcedureInfo)
        End Function

        ''' <summary>
        ''' Refuses to act on a procedure whose Id already has a program-parameter record. Otherwise
        ''' it executes the procedure by name on this book's connection string when SqlHelper finds
        ''' it, and reports a missing name as an exception. A Nothing argument skips every step.
        ''' </summary>
        Public Function ExecuteProcedureDb(ByVal ProcedureInfo As CLS_ProceduresDbInfo) As Boolean
            Try

                If Not (ProcedureInfo Is Nothing) Then

                    Dim Bal_Prog As New CLS_ProgramParametersBAL, pi As New CLS_ProgramParametersInfo
                    ' The instance created with New is replaced by the lookup result. A
                    ' non-Nothing result means the procedure is already in use and stops the call.
                    pi = Bal_Prog.GetEntityObjects(ProcedureInfo.Id)

                    If Not (pi Is Nothing) Then Throw New Exception("Error al Actualizar el Procedimiento, no se puede modificar un Servicio ya en ejecucin")


                    'Ver que el Procedimiento no exista si, existe ese procedimiento activar la actualizacion
                    If SqlHelper.StoreProcedureExists(ProcedureInfo.Name) Then
                        ' Nothing is passed for the parameters, so the procedure runs with no
                        ' supplied arguments.
                        SqlHelper.ExecuteStoredProcedure(ProcedureInfo.Name, Nothing, ConnectionString)
                        Return True
                    Else
                        Throw New Exception("No existe un Procedimiento Almacenado con el nombre " & ProcedureInfo.Name & " , si desea crear uno nuevo , utilice el argumento Crear.")
                    End If
                End If

            Catch ex As Exception
                ' Every failure, including the guard messages above, is rethrown as a plain
                ' Exception carrying only the message text.
                Throw New Exception(ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Name lookup is resolved by the DAL. This member has no access modifier, so it takes the
        ''' VB default for class members, Public.
        ''' </summary>
        Function GetEntityObjectsByName(ByVal Name As String) As CLS_ProceduresDbInfo
            Return m_dal.GetEntityObjectsByName(Name)
        End Function
    End Class

 
End Namespace
