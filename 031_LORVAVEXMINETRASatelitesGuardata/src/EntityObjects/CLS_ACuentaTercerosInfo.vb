Namespace EntityObjects
    ''' <summary>
    ''' The third party a CFDI is issued on behalf of (book ACuentaTerceros), written from its callers: AuditaNETCore's
    ''' SAT column names override its FieldNames.
    ''' </summary>
    Public Class CLS_ACuentaTercerosInfo

        ''' <summary>Column names of the book; a satellite with other column names overrides them.</summary>
        Public Class FieldNames
            Public Overridable ReadOnly Property Id As String
                Get
                    Return "Num_Doc"
                End Get
            End Property
            Public Overridable ReadOnly Property MaestraId As String
                Get
                    Return "MaestraId"
                End Get
            End Property
            Public Overridable ReadOnly Property RfcACuentaTerceros As String
                Get
                    Return "RfcACuentaTerceros"
                End Get
            End Property
            Public Overridable ReadOnly Property NombreACuentaTerceros As String
                Get
                    Return "NombreACuentaTerceros"
                End Get
            End Property
            Public Overridable ReadOnly Property RegimenFiscalACuentaTerceros As String
                Get
                    Return "RegimenFiscalACuentaTerceros"
                End Get
            End Property
            Public Overridable ReadOnly Property DomicilioFiscalACuentaTerceros As String
                Get
                    Return "DomicilioFiscalACuentaTerceros"
                End Get
            End Property
        End Class
    End Class
End Namespace
