Imports LORVAVEX.EVRERA.Classes

Namespace Forms
    ''' <summary>
    ''' F1 help of a control. Given a message, it shows the message. Given the help folder, it shows
    ''' the file Ayuda\&lt;form&gt;.&lt;control or index&gt;.txt of that folder.
    ''' </summary>
    Public Class AyudaF1
        Inherits Form

        Private ReadOnly txtAyuda As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}

        Private Sub New(ByVal xControl As Control)
            Text = "Ayuda" & If(xControl Is Nothing, String.Empty, " - " & xControl.Name)
            Size = New Size(420, 300)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(txtAyuda)
        End Sub

        Public Sub New(ByVal xControl As Control, ByVal cMsg As String)
            Me.New(xControl)
            txtAyuda.Text = cMsg
        End Sub

        Public Sub New(ByVal Path As String, ByVal xControl As Control)
            Me.New(Path, xControl, String.Empty, Nothing)
        End Sub

        Public Sub New(ByVal Path As String, ByVal xControl As Control, ByVal xIndex As String, ByVal xUser As CLS_USUARIO)
            Me.New(xControl)
            Dim Forma As Form = xControl.FindForm()
            Dim Archivo As String = IO.Path.Combine(Funciones.mod_path_(Path) & "Ayuda",
                                                    String.Format("{0}.{1}.txt", If(Forma Is Nothing, String.Empty, Forma.Name), If(String.IsNullOrEmpty(xIndex), xControl.Name, xIndex)))
            txtAyuda.Text = If(IO.File.Exists(Archivo), IO.File.ReadAllText(Archivo), "No hay ayuda para este campo.")
        End Sub
    End Class
End Namespace
