Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common

''' <summary>
''' The programs' main window runs their menu options through their own dispatcher, with itself
''' as the parent of the forms the option opens.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' A program's dispatcher, as the programs write theirs: it runs the option named.
    ''' </summary>
    Public Class RecordingMenuOptions
        Inherits BaseMenuOptions

        Public Shared LastOption As String
        Public Shared LastParameters As List(Of String)
        Public Shared LastParent As Form

        Public Sub New(ByVal OptionKeys As String)
            MyBase.New(OptionKeys)
        End Sub

        Public Overrides Sub PerformOption()
            LastOption = OptionKeys
            LastParameters = New List(Of String)(ParameterList)
            LastParent = ParentForm
        End Sub
    End Class

    Public Class MainWindow
        Inherits MinetraMainMenuRibbonMDIForm

        Public Sub RunOption(ByVal OptionKey As String, ByVal ParamArray Parameters() As String)
            MinetraNewMDIChild(OptionKey, Parameters)
        End Sub

        Public Sub RunRibbonOption(ByVal ItemName As String, ByVal OptionCode As String)
            PerformOption(ItemName, OptionCode)
        End Sub

        Public AlertsActivated As Integer

        Private Sub MainWindow_ActivateControl() Handles MyBase.ActivateControl
            AlertsActivated += 1
        End Sub

        Public Sub ClickAlerts()
            AlertBarStaticItem.PerformClick()
        End Sub
    End Class

    <Fact>
    Public Sub MenuOptionRunsThroughTheProgramsDispatcherWithItsParameters()
        Using window As New MainWindow()
            window.RunOption("GAB", "SUC01", "7")
            Assert.Equal("GAB", RecordingMenuOptions.LastOption)
            Assert.Equal({"SUC01", "7"}, RecordingMenuOptions.LastParameters)
            Assert.Same(window, RecordingMenuOptions.LastParent)
        End Using
    End Sub

    <Fact>
    Public Sub RibbonOptionRunsItsCodeAndLeavesTheWindowReady()
        Using window As New MainWindow()
            window.RunRibbonOption("NewVirtualBookBarButtonItem_ItemClick", "FA")
            Assert.Equal("FA", RecordingMenuOptions.LastOption)
            Assert.True(window.bEnableEvents)
        End Using
    End Sub

    <Fact>
    Public Sub RibbonOptionIsIgnoredWhileAnotherHandlerRuns()
        Using window As New MainWindow()
            RecordingMenuOptions.LastOption = Nothing
            window.bEnableEvents = False
            window.RunRibbonOption("Item", "XEBW100010")
            Assert.Null(RecordingMenuOptions.LastOption)
        End Using
    End Sub

    <Fact>
    Public Sub AlertsNoticeRaisesActivateControl()
        Using window As New MainWindow()
            window.Show()
            window.ClickAlerts()
            Assert.Equal(1, window.AlertsActivated)
            window.Close()
        End Using
    End Sub

End Class
