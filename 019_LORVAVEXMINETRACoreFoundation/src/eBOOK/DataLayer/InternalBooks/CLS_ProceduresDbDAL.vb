Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Database procedures a program may run (book ProceduresDb): each record's StoredProcedure
    ''' holds the body of procedure usp_Name.
    ''' </summary>
    Public Class CLS_ProceduresDbDAL
        Inherits CLS_BookDAL(Of CLS_ProceduresDbInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL.m_BookName
            End Get
        End Property

        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_ProceduresDbInfo
            Return FromRow(Row)
        End Function

        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_ProceduresDbInfo
            Return GetById(Id)
        End Function

        Public Function GetEntityObjects(ByVal Code As String) As CLS_ProceduresDbInfo
            Return Record(Column("Code") & " = @p0", Code)
        End Function

        Public Function GetEntityObjects() As List(Of CLS_ProceduresDbInfo)
            Return GetAll()
        End Function

        Public Function GetEntityLists(ByVal Code As String) As List(Of CLS_ProceduresDbInfo)
            Return Records(Column("Code") & " = @p0", Nothing, {Code})
        End Function

        Public Function GetEntityObjectsByName(ByVal Name As String) As CLS_ProceduresDbInfo
            Return Record(Column("Name") & " = @p0", Name)
        End Function

        Public Function Insert(ByVal ProceduresDbInfo As CLS_ProceduresDbInfo) As Integer
            Return InsertRecord(ProceduresDbInfo)
        End Function

        Public Function Update(ByVal ProceduresDbInfo As CLS_ProceduresDbInfo) As Integer
            Return UpdateRecord(ProceduresDbInfo)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return DeleteRecord(Id)
        End Function

        Public Function GetSimpleTableHelp() As DataTable
            Return HelpTable("Code", "Name", "Description")
        End Function

        ''' <summary>
        ''' Creates again the procedure usp_Name with the record's body, its parameters those of the
        ''' record (a "SALIDA" one an output).
        ''' </summary>
        Public Function UpdateBaseStoredProcedure(ByVal ProcedureInfo As CLS_ProceduresDbInfo) As Boolean
            Dim Procedure As String = "usp_" & ProcedureInfo.Name
            Execute(ConnectionString, String.Format("IF OBJECT_ID('{0}') IS NOT NULL DROP PROCEDURE [{1}]", Procedure.Replace("'", "''"), Procedure))
            Dim Parameters = New CLS_ProgramParametersDAL With {.ConnectionString = ConnectionString}.GetEntityObjectsList(ProcedureInfo.Id).
                Select(Function(p) Tuple.Create(p.Name, p.FieldType, String.Equals(p.Type, "SALIDA", StringComparison.OrdinalIgnoreCase)))
            Execute(ConnectionString, ProcedureDefinition(Procedure, Parameters, ProcedureInfo.StoredProcedure))
            Return True
        End Function
    End Class
End Namespace
