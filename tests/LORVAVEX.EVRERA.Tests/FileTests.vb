Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.EntityObjects

''' <summary>
''' Zip, XML, JSON and the task-execution records kept on disk.
''' </summary>
Public Class FileTests
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "evrera-files-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    <Fact>
    Public Sub ZipRoundTrip()
        Dim ZipFile As String = Path.Combine(Folder, "factura.zip")
        Assert.True(CLS_Zip.CompressFile("factura.xml", "<cfdi Total=""10.50"" />", ZipFile))
        Dim Target As String = Path.Combine(Folder, "salida")
        CLS_Zip.DecompressFile(ZipFile, Target)
        Assert.Equal("<cfdi Total=""10.50"" />", File.ReadAllText(Path.Combine(Target, "factura.xml")))
    End Sub

    <Fact>
    Public Sub XmlWriteAndRead()
        Dim XmlFile As String = Path.Combine(Folder, "doc.xml")
        CLS_Xml.WriteXMLString(XmlFile, "   <doc Version=""4.0""><a>1</a></doc>")
        Assert.Equal("<doc Version=""4.0""><a>1</a></doc>", CLS_Xml.GetXMLString(XmlFile))

        Dim ErrorMessage As String = String.Empty
        Assert.Null(CLS_Xml.GetXMLString(Path.Combine(Folder, "missing.xml"), ErrorMessage))
        Assert.NotEmpty(ErrorMessage)
        Assert.ThrowsAny(Of Exception)(Function() CLS_Xml.WriteXMLString(XmlFile, "<doc>"))
    End Sub

    <Fact>
    Public Sub JsonRoundTrip()
        Dim Info As New LORVAVEX.EVRERA.EntityObjects.TcpSocket.ClientInfo With {.Id = "7", .Name = "Guardata", .Alias = "G1"}
        Dim Back = CType(CLS_Json.DeserializeObject(CLS_Json.SerializeObject(Info), Info.GetType()), LORVAVEX.EVRERA.EntityObjects.TcpSocket.ClientInfo)
        Assert.Equal("Guardata", Back.Name)
        Assert.Equal("G1", Back.Alias)
    End Sub

    <Fact>
    Public Sub TaskExecutionIsKeptOnDisk()
        Dim Bal As New CLS_Execution_BAL("Evrera", "Application")
        Dim Key As String = "TEST-" & Guid.NewGuid().ToString("N")
        Dim Task As New CLS_ScheduledTask_Info With {.Key = Key, .MonitorTime = 5}

        ' The first check seeds the last run with now, so the task waits a whole interval.
        Dim First = Bal.IsTimeToExecuteMonitoringTask(Task)
        Assert.False(First.IsTimeToExecute)

        Dim Saved = Bal.LoadFile(Key)
        Saved.LastExecution = Date.Now.AddMinutes(-6)
        Assert.True(Bal.SaveFile(Saved))
        Assert.True(Bal.IsTimeToExecuteMonitoringTask(Task).IsTimeToExecute)
    End Sub
End Class
