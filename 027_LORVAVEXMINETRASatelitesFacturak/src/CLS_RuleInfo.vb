''' <summary>
''' A print rule: which print format a receipt takes, chosen by the values of its fields.
''' </summary>
Public Class CLS_RuleInfo

    ''' <summary>One condition of a print rule: a field and the value it must hold.</summary>
    Public Class CLS_RuleFieldsInfo
        Public Property RuleFieldName As String = String.Empty
        Public Property RuleFieldValue As String = String.Empty
    End Class
    Public Property Id As Integer
    Public Property Nombre As String = String.Empty
    Public Property Orden As Integer
    Public Property Prioridad As Integer
    Public Property Copias As Integer
    Public Property PrinterName As String = String.Empty
    Public Property TemplateId As Integer
    Public Property PrintTemplate As CLS_PrintTemplateInfo
    Public Property Rules As List(Of CLS_RuleFieldsInfo) = New List(Of CLS_RuleFieldsInfo)
End Class
