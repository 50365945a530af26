''' <summary>
''' Facturak's resources under the names its callers use: the assembly name its book structures
''' are built for (the installer's, CLS_eFacturacion.GetAssemblyName), the check images of the
''' interface grid (blank placeholders) and the table of XML entries that OPC121 lists, which
''' is not in the repository (an empty data set).
''' </summary>
Friend Module BookConfigProvider

    Friend Function GetBookConfig() As String
        Return New BusinessLayer.AssemblyStructures.CLS_eFacturacion().GetAssemblyName()
    End Function

    Friend Function GetBookId() As String
        Return GetBookConfig()
    End Function

    Friend Function ConnectionStringName() As String
        Return GetBookConfig()
    End Function

    Friend ReadOnly Property ts As Image = New Bitmap(16, 16)

    Friend ReadOnly Property f As Image = New Bitmap(16, 16)

    Friend Function tt() As String
        Return "<NewDataSet />"
    End Function

End Module
