Namespace Common

    ''' <summary>
    ''' Base of each program's menu-option dispatcher. The program names the option, for example
    ''' from its command line "login password OPTION param1 param2", adds the parameters and calls
    ''' PerformOption, which each program writes for its own options.
    ''' </summary>
    Public MustInherit Class BaseMenuOptions

        Protected m_ParameterList As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(ByVal OptionKeys As String)
            Me.OptionKeys = OptionKeys
        End Sub

        ''' <summary>
        ''' The key of the option to run.
        ''' </summary>
        Public Property OptionKeys As String = String.Empty

        ''' <summary>
        ''' The option's parameters, in the order they were given.
        ''' </summary>
        Public ReadOnly Property ParameterList As List(Of String)
            Get
                Return m_ParameterList
            End Get
        End Property

        ''' <summary>
        ''' The window that runs the option: the forms it opens become its MDI children and its
        ''' wait windows are centred on it. Nothing when the option runs from the command line.
        ''' </summary>
        Public Property ParentForm As Form

        Public MustOverride Sub PerformOption()

    End Class

End Namespace
