Namespace CHK_NET.EntityObjects

    ''' <summary>
    ''' Action of a rule of a product version's installation: run the installation program given
    ''' in the rule's parameters, require the product the parameters name, or skip the backup of
    ''' the project's databases.
    ''' </summary>
    Public Enum EnumActionType As Integer
        Install
        DependenceSatellite
        NoBackup
    End Enum

End Namespace
