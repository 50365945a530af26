Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase

Partial Public NotInheritable Class InterfaceForm

    ''' <summary>
    ''' Log of the interface's runs that the grid shows, with the grid's columns.
    ''' </summary>
    Private dtMENSAJES As DataTable

    ''' <summary>
    ''' Sets up the grid and the thread that runs the file interface (CLS_InterfaseBAL.ProcessFacturas)
    ''' when the start button is pressed.
    ''' </summary>
    Private Sub InterfaceForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        InitGrilla()
        interfaceBal = New CLS_InterfaseBAL()
        processThread = New Threading.Thread(AddressOf interfaceBal.ProcessFacturas) With {.IsBackground = True}
        SetNewMensaje(Text)
    End Sub

    Private Sub InitMessageLogTable()
        dtMENSAJES = New DataTable("MENSAJES")
        dtMENSAJES.Columns.Add("NROCAE", GetType(String))
        dtMENSAJES.Columns.Add("ARCHIVOSALIDA", GetType(String))
        dtMENSAJES.Columns.Add("FECHAPROCESO", GetType(Date))
        dtMENSAJES.Columns.Add("TOTDECLARADOSC", GetType(Integer))
        For Each column As String In {"TOTDECLARADOSPC", "TOTOTORGADOS", "TOTPENDIENTES", "ERRORES"}
            dtMENSAJES.Columns.Add(column, GetType(Boolean))
        Next
    End Sub

    Private Sub SetNewMensaje(ByVal message As String)
        StatusItem.Caption = message
    End Sub

End Class
