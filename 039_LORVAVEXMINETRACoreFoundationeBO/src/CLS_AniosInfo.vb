' Holds three String constants, each equal to its own name; the outer class has no instance
' members.
Namespace eBOOK.EntityObjects.InternalBooks
Public Class CLS_AniosInfo
    Public Class FieldNames
        Public Const NumeroAnio As String = "NumeroAnio"
        Public Const ClaveAnio As String = "ClaveAnio"
        Public Const DescripcionAnio As String = "DescripcionAnio"
    End Class
End Class
End Namespace
