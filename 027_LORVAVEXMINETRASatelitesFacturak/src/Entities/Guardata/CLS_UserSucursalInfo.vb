' Links a user to a branch under a num_doc key, with the strings starting empty. FieldName holds
' the column names.
Namespace Entities.Guardata
    Public Class CLS_UserSucursalInfo
        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const Usuario As String = "AsignadoAUsuario"
            Public Const Sucursal As String = "Sucursal"
        End Class

        Public Property Id As Integer
        Public Property Usuario As String = String.Empty
        Public Property Sucursal As String = String.Empty
        ''' <summary>
        ''' These constants hold their own identifiers as values, not the column names in FieldName.
        ''' </summary>
        Public Const m_FieldName_Id As String = "m_FieldName_Id"
        Public Const m_FieldName_Sucursal As String = "m_FieldName_Sucursal"
        Public Const m_FieldName_Usuario As String = "m_FieldName_Usuario"
    End Class
End Namespace
