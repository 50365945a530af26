Namespace AccessLayer
    ''' <summary>
    ''' The folder of the foreign-trade catalogues' books; the first commit lacks its declaration, so it holds its own name.
    ''' </summary>
    Public NotInheritable Class CLS_Access_Layer
        Public Const m_FieldSerieName As String = "m_FieldSerieName"
    End Class
End Namespace
