Namespace Business.CFD33
    ' Under Business (where its callers stand), so that elsewhere CFD33 still names CFDLib's CFD33.
    ''' <summary>The version written into the templates of the payroll catalogue books.</summary>
    Public NotInheritable Class Cls_BoxsDefaultTemplate
        Public Const Integration_Version As String = "1.0.0.0"
    End Class
End Namespace
