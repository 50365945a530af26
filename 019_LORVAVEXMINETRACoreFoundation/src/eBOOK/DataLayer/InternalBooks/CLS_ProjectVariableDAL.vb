Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>Project variables (book ProjectVariable), named by program, section and variable.</summary>
    Public Class CLS_ProjectVariableDAL
        Inherits CLS_BookDAL(Of CLS_ProjectVariableInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "ProjectVariable"
            End Get
        End Property

        Public Function GetProjectVariable(ByVal Id As Integer) As CLS_ProjectVariableInfo
            Return GetById(Id)
        End Function

        Public Function GetProjectVariable(ByVal ProgramName As String, ByVal SectionName As String, ByVal VariableName As String) As CLS_ProjectVariableInfo
            Return Record(String.Format("{0} = @p0 AND {1} = @p1 AND {2} = @p2", Column("ProgramName"), Column("SectionName"), Column("VariableName")), ProgramName, SectionName, VariableName)
        End Function

        Public Function GetAllProjectVariables() As List(Of CLS_ProjectVariableInfo)
            Return GetAll()
        End Function

        Public Function Insert(ByVal ProjectVariableInfo As CLS_ProjectVariableInfo) As Integer
            Return InsertRecord(ProjectVariableInfo)
        End Function

        Public Function Update(ByVal ProjectVariableInfo As CLS_ProjectVariableInfo) As Integer
            Return UpdateRecord(ProjectVariableInfo)
        End Function

        Public Function DeleteProjectVariable(ByVal Id As Integer) As Integer
            Return DeleteRecord(Id)
        End Function
    End Class
End Namespace
