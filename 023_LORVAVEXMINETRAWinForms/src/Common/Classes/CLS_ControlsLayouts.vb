Imports System.IO

Namespace Common.Classes

    ''' <summary>
    ''' Default layouts of the controls of a form, one per control and key (for example the
    ''' capture grid of each document type of the download center), kept as files beside the grid
    ''' layouts of CLS_xtraGridControl (Layouts folder of the user's application data).
    ''' </summary>
    Public Class CLS_ControlsLayouts

        Public Shared Sub SaveLayout(ByVal FormName As String, ByVal ControlName As String, ByVal Key As String, ByVal Layout As String)
            Dim name As String = String.Format("{0}_{1}_{2}", FormName, ControlName, Key)
            For Each invalid As Char In Path.GetInvalidFileNameChars()
                name = name.Replace(invalid, "_"c)
            Next
            Dim fileName As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Layouts", name & ".xml")
            Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            File.WriteAllText(fileName, Layout)
        End Sub

    End Class

End Namespace
