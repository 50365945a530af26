Namespace EntityObjects
    ''' <summary>
    ''' The general configuration book of Guardata as the report scripts name it; its record is
    ''' eFacturasCore's CLS_GeneralConfigInfo. Written from its one caller, which reads the book's name.
    ''' </summary>
    Public NotInheritable Class CLS_gGeneralConfigInfo
        Private Sub New()
        End Sub

        ''' <summary>The book's name, whose header table the scripts read.</summary>
        Public Const TableName As String = "gGeneralConfig"
    End Class
End Namespace
