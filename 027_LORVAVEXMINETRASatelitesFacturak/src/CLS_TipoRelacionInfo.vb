''' <summary>
''' A kind of relation between CFDIs (SAT c_TipoRelacion): its code, description and note.
''' </summary>
Public Class CLS_TipoRelacionInfo
    Public Property Id As Integer
    Public Property Code As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property Note As String = String.Empty
    ''' <summary>Fits Predicate(Of CLS_TipoRelacionInfo): the stored relation with this one's code.</summary>
    Public Function FindBy(ByVal TipoInfo As CLS_TipoRelacionInfo) As Boolean
        Return TipoInfo.Code = Code
    End Function
End Class
