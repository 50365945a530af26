Imports System.Reflection

''' <summary>
''' Closes the modal windows (message boxes, dialogs) that a job opens while a test runs on the
''' window thread, and keeps their texts and the names of their classes so the test can read what
''' the user would have seen.
''' </summary>
Public NotInheritable Class DialogCloser
    Implements IDisposable

    Private ReadOnly Ticker As New Windows.Forms.Timer() With {.Interval = 100}
    Public ReadOnly Texts As New List(Of String)
    Public ReadOnly Windows As New List(Of String)
    Public ReadOnly Contents As New List(Of String)

    Public Sub New()
        AddHandler Ticker.Tick, AddressOf CloseDialogs
        Ticker.Start()
    End Sub

    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each Dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            ' Mono's message box paints its text itself; the text is in a field of the window.
            Dim TextField As FieldInfo = Dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Texts.Add(If(TextField IsNot Nothing, CStr(TextField.GetValue(Dialog)), Dialog.Text))
            Windows.Add(Dialog.GetType().Name)
            ' What its text boxes show, such as a viewer's document.
            Contents.AddRange(Dialog.Controls.OfType(Of TextBoxBase)().Select(Function(Box) Box.Text))
            Dialog.DialogResult = DialogResult.Cancel
            Dialog.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Stop()
        Ticker.Dispose()
    End Sub
End Class
