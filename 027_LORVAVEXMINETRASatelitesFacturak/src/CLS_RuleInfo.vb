''' <summary>
''' A print rule: which print format a receipt takes, chosen by the values of its fields.
''' </summary>
Public Class CLS_RuleInfo

    ''' <summary>One condition of a print rule: a field and the value it must hold.</summary>
    Public Class CLS_RuleFieldsInfo
    End Class
End Class
