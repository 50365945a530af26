''' <summary>
''' Names of the interface configuration books and their field types; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class LNG_Consts
    Public NotInheritable Class eBook
        Public NotInheritable Class AccessType
            Public Const Editable As String = "Editable"
        End Class
        Public NotInheritable Class BookName
            Public Const InterfazDradaLinCfg As String = "InterfazDradaLinCfg"
            Public Const InterfazMsDynamicsGPCfg As String = "InterfazMsDynamicsGPCfg"
        End Class
        Public NotInheritable Class FieldTypes
            Public Const [String] As String = "String"
        End Class
    End Class
End Class
