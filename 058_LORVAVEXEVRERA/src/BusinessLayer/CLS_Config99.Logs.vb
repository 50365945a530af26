Namespace BusinessLayer
    Partial Public Class CLS_Config99
        ''' <summary>
        ''' The file where the ribbon configuration writes the statement that drops the menu
        ''' options no longer present (in the configuration's working folder).
        ''' </summary>
        Public ReadOnly Property File_Log_DropMissingOptions As String
            Get
                Return IO.Path.Combine(PATH_STRING, "DropMissingOptions.log")
            End Get
        End Property
    End Class
End Namespace
