Namespace My
    Partial Friend Module MyProject
        Partial Friend NotInheritable Class MyForms

            ''' <summary>
            ''' The window the program starts with: the main menu (its handlers are the
            ''' xESM100010 ones).
            ''' </summary>
            Public ReadOnly Property GetStartUpFrm As MainMenuForm
                Get
                    Return MainMenuForm
                End Get
            End Property

        End Class
    End Module
End Namespace
