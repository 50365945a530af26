' Holds one company entry of a multi-company configuration: a project number, RFC, business name
' and directory. Every FieldName constant matches its property except Id, which maps to NUM_DOC.
Namespace Entities.Guardata
    Public Class CLS_gConfigMultiempresa_Info

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const IdProject As String = "IdProject"
            Public Const RFC As String = "RFC"
            Public Const RazonSocial As String = "RazonSocial"
            Public Const Directory As String = "Directory"

        End Class

        Public Property Id As Integer

        Public Property IdProject As Integer

        Public Property RFC As String

        Public Property RazonSocial As String

        Public Property Directory As String

    End Class

End Namespace
