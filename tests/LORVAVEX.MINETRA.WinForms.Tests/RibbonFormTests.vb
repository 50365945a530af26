Imports LORVAVEX.MINETRA.WinForms

''' <summary>
''' The ribbon windows of the programs: the status message and the common exit button.
''' </summary>
Public Class RibbonFormTests

    Public Class BookForm
        Inherits eBookGeneralRibbonForm

        Public ExitHandledWhileOpen As Boolean

        Private Sub ExitBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarButtonItem.ItemClick
            ExitHandledWhileOpen = Not IsDisposed AndAlso Visible
        End Sub

        Public Sub ClickExit()
            ExitBarButtonItem.PerformClick()
        End Sub

        Public ReadOnly Property StatusMessage As String
            Get
                Return ProgramMessageBarStaticItem.Caption
            End Get
        End Property
    End Class

    <Fact>
    Public Sub ExitButtonClosesTheFormAfterTheFormsOwnHandler()
        Dim form As New BookForm()
        Dim closed As Boolean
        AddHandler form.FormClosed, Sub() closed = True
        form.Show()
        form.ClickExit()
        Assert.True(form.ExitHandledWhileOpen)
        Application.DoEvents()
        Assert.True(closed)
    End Sub

    <Fact>
    Public Sub ProgramMessageShowsInTheStatusBar()
        Using form As New BookForm()
            form.Show()
            form.SetProgramMessage("Cargando comprobantes")
            Assert.Equal("Cargando comprobantes", form.StatusMessage)
            form.SetProgramMessage(String.Empty)
            Assert.Equal(String.Empty, form.StatusMessage)
            form.Close()
        End Using
    End Sub

End Class
