''' <summary>
'''  Texts of the training window, kept in MessagesResources.resx.
''' </summary>
Friend NotInheritable Class MessagesResources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Sub New()
    End Sub

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("MessagesResources", GetType(MessagesResources).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

    Friend Shared ReadOnly Property Error_reading_data() As String
        Get
            Return ResourceManager.GetString("Error_reading_data", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property Exporting_and_opening_data_in_excel() As String
        Get
            Return ResourceManager.GetString("Exporting_and_opening_data_in_excel", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property In_this_version__0__training_program_is_not_avaliable() As String
        Get
            Return ResourceManager.GetString("In_this_version__0__training_program_is_not_avaliable", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property License() As String
        Get
            Return ResourceManager.GetString("License", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property Loading_training_programs() As String
        Get
            Return ResourceManager.GetString("Loading_training_programs", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property No_training_programs_avaliable() As String
        Get
            Return ResourceManager.GetString("No_training_programs_avaliable", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property Opening_training_video() As String
        Get
            Return ResourceManager.GetString("Opening_training_video", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property Reports() As String
        Get
            Return ResourceManager.GetString("Reports", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property Training_videos() As String
        Get
            Return ResourceManager.GetString("Training_videos", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property Updating_configuration_file_values() As String
        Get
            Return ResourceManager.GetString("Updating_configuration_file_values", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property Warning() As String
        Get
            Return ResourceManager.GetString("Warning", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property Your_free_training_program_is_version__0__and_the_last_estuder_version_is__1____would_you_like_to_upgrade_now_Y_N() As String
        Get
            Return ResourceManager.GetString("Your_free_training_program_is_version__0__and_the_last_estuder_version_is__1____would_you_like_to_upgrade_now_Y_N", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property eStuder_has_an_update() As String
        Get
            Return ResourceManager.GetString("eStuder_has_an_update", Culture)
        End Get
    End Property

    Friend Shared ReadOnly Property printing_report() As String
        Get
            Return ResourceManager.GetString("printing_report", Culture)
        End Get
    End Property

End Class
