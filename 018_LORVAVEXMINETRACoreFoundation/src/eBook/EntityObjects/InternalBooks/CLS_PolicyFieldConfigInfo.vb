' Describes one field of a policy configuration: its name, type and section, plus flags for the
' group, charge, credit and capture-id roles. ConfigurationId ties the field to its configuration,
' and DBFieldName supplies the column name for each property.
Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Clase que define los campos a capturar o relacionar en las configuraciones de las polizas (Hecha para polizas pero comparte campo con movientos)
    ''' </summary>
    Public Class CLS_PolicyFieldConfigInfo

#Region "Members"

        Public Property Id As Integer
        Public Property ConfigurationId As Integer
        Public Property FieldName As String = String.Empty
        Public Property FieldType As String = String.Empty
        Public Property SectionType As String = String.Empty
        Public Property IsGroup As Boolean
        Public Property IsCharge As Boolean
        Public Property IsCredit As Boolean
        Public Property IsIdCaptura As Boolean
#End Region

#Region "Enums"
        ''' <summary>
        ''' Several constant names differ from their properties, such as IsGroupField for IsGroup,
        ''' and ConfigurationId reads "IdCaptura". As Const values they are compiled into calling
        ''' code, so changing one means rebuilding those callers.
        ''' </summary>
        Public Class DBFieldName
            Public Const Id As String = "Num_doc"
            Public Const ConfigurationId As String = "IdCaptura"
            Public Const FieldName As String = "NombreCampo"
            Public Const FieldType As String = "TipoCampo"
            Public Const SectionType As String = "Seccion"
            Public Const IsGroupField As String = "IsGrupo"
            Public Const IsChargeField As String = "IsCargo"
            Public Const IsCreditField As String = "IsAbono"
            Public Const IsIdCaptura As String = "IsIdCaptura"
        End Class
#End Region

    End Class
End Namespace
