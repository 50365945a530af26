Namespace EntityObjects

    ''' <summary>
    ''' The folder of the cancellation's settings files (CANCELACIONCFDI_&lt;project&gt;.xml): _tmp beside
    ''' the program, as the other satellites keep theirs, ending in the separator its users append to.
    ''' </summary>
    Public NotInheritable Class Config
        Public Shared ReadOnly Property PhysicalPath_TemporalPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "_tmp") & IO.Path.DirectorySeparatorChar
    End Class

End Namespace
