Namespace EntityObjects.Clientes.ValroNor
    ''' <summary>
    ''' The NH client's settings of the received-CFD import (its internal validation, the adjusted
    ''' answers to suppliers, the text search in the PDF's images), read from NHConfig.xml beside
    ''' the program; Nothing when the file is absent.
    ''' </summary>
    Public Class CLS_NHConfig_Info

        Public Class GeneralConfig
            Public Property EnableValInterna As Boolean
            Public Property AdjustMessajes As Boolean
            Public Property PdfSearchTextInImages As Boolean
        End Class

        Public Shared Function LoadConfig() As GeneralConfig
            Dim ConfigPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NHConfig.xml")
            If Not IO.File.Exists(ConfigPath) Then Return Nothing
            Using Reader As IO.Stream = IO.File.OpenRead(ConfigPath)
                Return CType(New Xml.Serialization.XmlSerializer(GetType(GeneralConfig)).Deserialize(Reader), GeneralConfig)
            End Using
        End Function

    End Class
End Namespace
