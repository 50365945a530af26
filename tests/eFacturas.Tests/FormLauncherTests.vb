Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' eFacturas' windows as its options open them: the daily cash close after its day is chosen, and the
''' code that the hash window generates.
''' </summary>
Public Class FormLauncherTests

    <Fact>
    Public Sub The_daily_close_does_not_open_when_its_day_is_cancelled()
        Dim Launcher As Type = GetType(MainRibbonForm).Assembly.GetType("LORVAVEX.MINETRA.Satelites.Facturak.FormLauncher")
        Using Closer As New DialogCloser()
            ' The closer cancels the day's dialog, as the user closing it.
            Launcher.GetMethod("RunDailyCloseDateSelection").Invoke(Nothing, {Nothing})
            Assert.Equal({"SimpleDateSelection"}, Closer.Windows)
        End Using
    End Sub

    <Fact>
    Public Sub The_hash_window_generates_the_code_with_its_number_part()
        Using Window As New HashForm()
            Window.Show()
            DirectCast(Window.Controls.Find("btngenerar", True).Single(), DevExpress.XtraEditors.SimpleButton).PerformClick()
            Assert.Equal("33596201011000", Window.Controls.Find("TextBox1", True).Single().Text)
        End Using
    End Sub

End Class
