Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' The readers and writers of the file interfaces (DataLayer.Interfaces): a stray file in the
''' CFD 2.2 input folder, and the Velrazo feedback file of a stamped invoice.
''' </summary>
Public Class InterfaseReadersTests

    ''' <summary>A file that is no XML is reported on its own, and the next file is still read.</summary>
    <Fact>
    Public Sub AFileThatIsNoXmlIsReportedAndTheNextFileIsStillRead()
        Dim Input As String = Path.Combine(Path.GetTempPath(), "efcx_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Input)
        File.WriteAllText(Path.Combine(Input, "leeme.txt"), "Facturas de marzo")
        File.WriteAllText(Path.Combine(Input, "notas.txt"), "Pendientes")
        MOD_General.gSystemConfig.InputDirectory = Input
        MOD_Interfase.InitMessageLogTable()
        Try
            Call New DataLayer.Interfaces.CLS_XmlCfdV22(String.Empty).ImportDocuments()

            Assert.Equal(2, MOD_Interfase.dtMENSAJES.Rows.Count)
        Finally
            Directory.Delete(Input, True)
        End Try
    End Sub

    ''' <summary>The feedback file goes into the output folder, with one line per invoice line, and the count of lines comes back.</summary>
    <Fact>
    Public Sub TheFeedbackFileIsWrittenInTheOutputFolder()
        Dim Output As String = Path.Combine(Path.GetTempPath(), "efco_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Output)
        MOD_General.gSystemConfig.OutputDirectory = Output
        Dim Operacion As New EntityObjects.CLS_InterfaseGenericOperationInfo With {.NumeroControl = "4512-7"}
        Operacion.Detalle.AddRange({New CLS_OperacionDetalleInfo With {.Descripcion = "Tornillo", .Importe = 100},
                                    New CLS_OperacionDetalleInfo With {.Descripcion = "Tuerca", .Importe = 16}})
        Try
            Dim Lines As Integer = New DataLayer.Interfaces.CLS_VelrazoDAO().ExecuteFeedBackProcess(Operacion, New CLS_ComprobanteInfo With {.FolioNumber = "FT0098"})

            Assert.Equal(2, Lines)
            Assert.Equal(2, File.ReadAllLines(Path.Combine(Output, "45120098.txt")).Length)
        Finally
            Directory.Delete(Output, True)
        End Try
    End Sub
End Class
