Namespace BusinessLayer
    ''' <summary>Texts the programs share in their notices: the subject of the mail a process sends when it ends.</summary>
    Public NotInheritable Class CLS_Constantes
        Public Const C_Finalizacion As String = "Finalización del proceso"
    End Class
End Namespace
