''' <summary>
''' An operation type (row of eFact_TipoOperacion): its description and the CFD type it issues.
''' </summary>
Public Class CLS_TipoOperacionInfo
    Public Property Id As Integer
    Public Property TypeDescription As String = String.Empty
    Public Property CFDType As Integer
    ''' <summary>Fits Predicate(Of CLS_TipoOperacionInfo): the stored operation type with this one's description.</summary>
    Public Function FindBy(ByVal TipoInfo As CLS_TipoOperacionInfo) As Boolean
        Return TipoInfo.TypeDescription = TypeDescription
    End Function
End Class
