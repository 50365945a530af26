Namespace Terra

    ''' <summary>
    ''' Installer of the books of the Terra interface (OPC139). Which books it creates is not in
    ''' the repository, so running it says so and changes nothing.
    ''' </summary>
    Public Class CHK_Terra
        Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

        Public Overrides Function GetAssemblyName() As String
            Return BookConfigProvider.GetBookConfig()
        End Function

        Public Overrides Function GetDefaultBookStruct() As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
            Throw New NotSupportedException("Los libros de la interfaz Terra no están disponibles en esta versión.")
        End Function

    End Class

End Namespace
