''' <summary>
''' CancelaNet.exe &lt;login&gt; &lt;password&gt; &lt;OPTIONKEY&gt; [parameters], as ValidaNET starts it
''' (PCAN): reads Lorvavex.config beside the program, signs the user in and runs the option through
''' CancellationMenuOptions.
''' </summary>
Friend Module Program

    <STAThread()>
    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        PROCNASA.[GLOBAL].SateliteProductName = "CancelaNET"
        PROCNASA.[GLOBAL].CONFIG = New PROCNASA.BusinessLayer.CLS_Config99("Lorvavex")
        With PROCNASA.[GLOBAL].CONFIG
            .Read()
            .CONN_STRING_SIST = .EstuderConnectionString
            .CONN_STRING_PASS = .PassConnectionString
            .CONN_STRING_BOOK = .SystemConnectionString
        End With
        If args.Length < 3 Then
            MessageBox.Show("CancelaNet <usuario> <contraseña> <opción> [parámetros]", "CancelaNET")
        ElseIf Not PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(args(0), args(1)) Then
            MessageBox.Show("No existe el usuario", "CancelaNET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            PROCNASA.[GLOBAL].gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(args(0))
            Dim menuOption As New CancellationMenuOptions With {.OptionKeys = args(2)}
            menuOption.ParameterList.AddRange(args.Skip(3))
            menuOption.PerformOption()
        End If
    End Sub

End Module
