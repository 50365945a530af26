' Reduces the result of ImportCfdEx_MultiRFC to a Boolean success flag for callers.
Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL


        Public Function ImportCFD_MultiRFC(ByVal XMLPath As String, ByVal Version As String, ByVal Row As DataRow) As Boolean
            ' Any non-Nothing return counts as success, and Nothing yields False.
            Return IIf(ImportCfdEx_MultiRFC(XMLPath, Version, Row) IsNot Nothing, True, False)
        End Function

    End Class
End Namespace
