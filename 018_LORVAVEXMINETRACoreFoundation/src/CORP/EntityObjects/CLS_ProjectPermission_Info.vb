' Plain data record for a permission keyed by ProjectKey and Iniciales. It carries a permit flag,
' a license, Nivel and a replicated flag, and FieldName gives each property's stored field name.
Namespace CORP.EntityObjects
Public Class CLS_ProjectPermission_Info
    Public Property Id As Integer
    Public Property ProjectKey As String
    Public Property Iniciales As String
    Public Property Permit As Boolean
    Public Property License As String
    Public Property Nivel As Integer
    Public Property Replicated As Boolean

    Public Class FieldName
        ''' <summary>
        ''' As in the project group permission record, Id is stored under NUM_DOC.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const ProjectKey As String = "PROJECTKEY"
        Public Const Iniciales As String = "INICIALES"
        Public Const Permit As String = "PERMIT"
        Public Const License As String = "LICENSE"
        Public Const Nivel As String = "NIVEL"
        Public Const Replicated As String = "REPLICATED"
    End Class
End Class
End Namespace
