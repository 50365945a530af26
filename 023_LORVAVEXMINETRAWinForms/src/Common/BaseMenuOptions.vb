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
        ''' The option's parameters, in the order they were given; a caller may hand in its own list.
        ''' </summary>
        Public Property ParameterList As List(Of String)
            Get
                Return m_ParameterList
            End Get
            Set(ByVal value As List(Of String))
                m_ParameterList = value
            End Set
        End Property

        ''' <summary>
        ''' The window that runs the option: the forms it opens become its MDI children and its
        ''' wait windows are centred on it. Nothing when the option runs from the command line.
        ''' </summary>
        Public Property ParentForm As Form

        Public MustOverride Sub PerformOption()

        ''' <summary>
        ''' Runs an option through the dispatcher of a program: the class of its assembly that
        ''' inherits BaseMenuOptions, made with the option key and the parameters, the forms it opens
        ''' owned by ParentForm.
        ''' </summary>
        Public Shared Sub Perform(ByVal Program As System.Reflection.Assembly, ByVal OptionKey As String, ByVal ParentForm As Form, ByVal ParamArray Parameters() As String)
            Dim dispatcherType As Type = Program.GetTypes().FirstOrDefault(Function(t) GetType(BaseMenuOptions).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
            If dispatcherType Is Nothing Then
                Throw New InvalidOperationException(String.Format("El programa no tiene opciones de menú para ejecutar {0}.", OptionKey))
            End If

            Dim menuOption As BaseMenuOptions
            If dispatcherType.GetConstructor({GetType(String)}) IsNot Nothing Then
                menuOption = CType(Activator.CreateInstance(dispatcherType, OptionKey), BaseMenuOptions)
            Else
                menuOption = CType(Activator.CreateInstance(dispatcherType), BaseMenuOptions)
                menuOption.OptionKeys = OptionKey
            End If
            If Parameters IsNot Nothing Then menuOption.ParameterList.AddRange(Parameters)
            menuOption.ParentForm = ParentForm
            menuOption.PerformOption()
        End Sub

    End Class

End Namespace
