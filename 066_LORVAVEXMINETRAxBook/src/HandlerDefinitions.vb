''' <summary>
''' The catalogue of the event handlers: HandlerDefinitions.xml, built into the assembly.
''' </summary>
Public NotInheritable Class HandlerDefinitions

    ''' <summary>The catalogue as XML text: one HANDLER element per handler.</summary>
    Public Shared Function GetNames() As String
        Using reader As New IO.StreamReader(GetResourceStream("HandlerDefinitions.xml"))
            Return reader.ReadToEnd()
        End Using
    End Function

End Class
