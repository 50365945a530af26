''' <summary>
''' Names of the per-platform reports and their procedures, each holding its own name; the reports' attached templates (LoadFile) are not in the first commit and are blank placeholders.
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
                    Public Shared ReadOnly LoadFile As Byte() = {}
                End Class
                Public NotInheritable Class FileAttachmentImport
                    Public Const FileName As String = "FileName"
                    Public Shared ReadOnly LoadFile As Byte() = {}
                End Class
                Public NotInheritable Class PlantillaAdjunt
                    Public Const FileName As String = "FileName"
                    Public Shared ReadOnly LoadFile As Byte() = {}
                End Class
                Public NotInheritable Class PlantillaAdjunta
                    Public Const FileName As String = "FileName"
                    Public Shared ReadOnly LoadFile As Byte() = {}
                End Class
                Public NotInheritable Class PlantillaSinImagenAdjunta
                    Public Const FileName As String = "FileName"
                    Public Shared ReadOnly LoadFile As Byte() = {}
                End Class
                Public NotInheritable Class PlantillaxclienteMayor
                    Public Const FileName As String = "FileName"
                    Public Shared ReadOnly LoadFile As Byte() = {}
                End Class
                Public NotInheritable Class Plantillaxprod
                    Public Const FileName As String = "FileName"
                    Public Shared ReadOnly LoadFile As Byte() = {}
                End Class
            End Class
        End Class
    End Class
End Class
