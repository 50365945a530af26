Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>Registration series and their next folio (book iMatriculaConfig).</summary>
    Public Class CLS_MatriculaDal
        Inherits CLS_BookDAL(Of CLS_MatriculaInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.InternalBooks.CLS_MatriculaBAL.m_BookName
            End Get
        End Property

        Public Function GetMatriculas(ByVal Id As Integer) As CLS_MatriculaInfo
            Return GetById(Id)
        End Function

        Public Function GetMatriculas(ByVal Serie As String) As CLS_MatriculaInfo
            Return Record(Column("Serie") & " = @p0", Serie)
        End Function

        Public Function GetMatriculas(ByVal Row As DataRow) As CLS_MatriculaInfo
            Return FromRow(Row)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return HelpTable("Serie", "Descripcion", "NextFol")
        End Function

        Public Function Insert(ByVal MatriculaInfo As CLS_MatriculaInfo) As Integer
            Return InsertRecord(MatriculaInfo)
        End Function

        Public Function Update(ByVal MatriculaInfo As CLS_MatriculaInfo) As Integer
            Return UpdateRecord(MatriculaInfo)
        End Function

        ''' <summary>The next folio of the series (0 when the series does not exist).</summary>
        Public Function GetFolio(ByVal Serie As String) As Integer
            Dim Matricula As CLS_MatriculaInfo = GetMatriculas(Serie)
            Return If(Matricula Is Nothing, 0, Matricula.NextFol)
        End Function

        ''' <summary>Moves the series to its following folio; returns the new next folio.</summary>
        Public Function UpdateFol(ByVal Serie As String) As Integer
            Return MoveFolio(Serie, 1)
        End Function

        ''' <summary>Gives back the last folio taken from the series; returns the new next folio.</summary>
        Public Function DescuentaFolio(ByVal Serie As String) As Integer
            Return MoveFolio(Serie, -1)
        End Function

        Private Function MoveFolio(ByVal Serie As String, ByVal Steps As Integer) As Integer
            Dim Matricula As CLS_MatriculaInfo = GetMatriculas(Serie)
            If Matricula Is Nothing Then Return 0
            Matricula.NextFol += Steps
            UpdateRecord(Matricula)
            Return Matricula.NextFol
        End Function
    End Class
End Namespace
