''' <summary>
''' Names of the per-platform reports and their procedures; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class BasicReportsByPlaform
    Public NotInheritable Class Platforms
        Public NotInheritable Class Istmo
            Public NotInheritable Class Clientes
                Public NotInheritable Class DIOTScript
                    Public Const spGetImportResult As String = "spGetImportResult"
                    Public Const spGetResultFile As String = "spGetResultFile"
                    Public Const SPImportResultName As String = "SPImportResultName"
                    Public Const SPResultName As String = "SPResultName"
                End Class
                Public NotInheritable Class FileAttachment
                    Public Const FileName As String = "FileName"
                    Public Const LoadFile As String = "LoadFile"
                End Class
                Public NotInheritable Class FileAttachmentImport
                    Public Const FileName As String = "FileName"
                    Public Const LoadFile As String = "LoadFile"
                End Class
                Public NotInheritable Class PlantillaAdjunt
                    Public Const FileName As String = "FileName"
                    Public Const LoadFile As String = "LoadFile"
                End Class
                Public NotInheritable Class PlantillaAdjunta
                    Public Const FileName As String = "FileName"
                    Public Const LoadFile As String = "LoadFile"
                End Class
                Public NotInheritable Class PlantillaSinImagenAdjunta
                    Public Const FileName As String = "FileName"
                    Public Const LoadFile As String = "LoadFile"
                End Class
                Public NotInheritable Class PlantillaxclienteMayor
                    Public Const FileName As String = "FileName"
                    Public Const LoadFile As String = "LoadFile"
                End Class
                Public NotInheritable Class Plantillaxprod
                    Public Const FileName As String = "FileName"
                    Public Const LoadFile As String = "LoadFile"
                End Class
            End Class
        End Class
    End Class
End Class
