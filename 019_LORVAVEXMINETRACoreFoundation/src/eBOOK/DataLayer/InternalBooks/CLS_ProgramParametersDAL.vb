Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>Parameters of the database procedures a program runs (book ProgramParameters).</summary>
    Public Class CLS_ProgramParametersDAL
        Inherits CLS_BookDAL(Of CLS_ProgramParametersInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL.m_BookName
            End Get
        End Property

        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_ProgramParametersInfo
            Return FromRow(Row)
        End Function

        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_ProgramParametersInfo
            Return GetById(Id)
        End Function

        Public Function GetEntityObjects(ByVal Name As String, ByVal ProcedureId As Integer) As CLS_ProgramParametersInfo
            Return Record(String.Format("{0} = @p0 AND {1} = @p1", Column("Name"), Column("ProcedureId")), Name, ProcedureId)
        End Function

        Public Function GetEntityObjects() As List(Of CLS_ProgramParametersInfo)
            Return GetAll()
        End Function

        ''' <summary>The parameters of one procedure.</summary>
        Public Function GetEntityObjectsList(ByVal Id As Integer) As List(Of CLS_ProgramParametersInfo)
            Return Records(Column("ProcedureId") & " = @p0", Nothing, {Id})
        End Function

        Public Function Insert(ByVal ProgramParameterInfo As CLS_ProgramParametersInfo) As Integer
            Return InsertRecord(ProgramParameterInfo)
        End Function

        Public Function Update(ByVal ProgramParameterInfo As CLS_ProgramParametersInfo) As Integer
            Return UpdateRecord(ProgramParameterInfo)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return DeleteRecord(Id)
        End Function

        Public Function GetSimpleTableHelp() As DataTable
            Return HelpTable("Name", "Description", "ProcedureId")
        End Function
    End Class
End Namespace
