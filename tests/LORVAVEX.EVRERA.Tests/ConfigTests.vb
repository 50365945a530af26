Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' CLS_Config99: the configuration file that every program writes and reads at start.
''' </summary>
Public Class ConfigTests
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "evrera-config-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Private Function NewConfig() As CLS_Config99
        Return New CLS_Config99("Lorvavex", Folder)
    End Function

    <Fact>
    Public Sub SavedConfigurationReadsBack()
        Dim Written = NewConfig()
        Written.Server = "127.0.0.1,14330"
        Written.Username = "sa"
        Written.Password = "secreto"
        Written.DbSystem = "System"
        Written.DbPass = "Pass"
        Written.DbEstuder = "Estuder"
        Written.ProjectCode = "7"
        Written.Read()
        Written.ProjectName = "Demo"
        Written.Save()

        Dim Read = NewConfig()
        Read.Read()

        Assert.Equal("127.0.0.1,14330", Read.Server)
        Assert.Equal("sa", Read.Username)
        Assert.Equal("7", Read.ProjectCode)
        Assert.Equal("Demo", Read.ProjectName)
        Assert.Equal("Data Source=127.0.0.1,14330;Initial Catalog=System;User Id=sa;Password=secreto", Read.SystemConnectionString)
        Assert.Equal(Read.EstuderConnectionString, Read.WelraviaConnectionString)
    End Sub

    <Fact>
    Public Sub WithoutUserTheConnectionsUseWindowsAuthentication()
        Dim Config = NewConfig()
        Config.Server = "srv"
        Config.DbSystem = "System"
        Config.DbPass = "Pass"
        Assert.Equal("Data Source=srv;Initial Catalog=System;Integrated Security=True", Config.SystemConnectionString)
        Assert.Equal("Data Source=srv;Initial Catalog=Pass;Integrated Security=True", Config.PassConnectionString)
    End Sub

    <Fact>
    Public Sub FileIsEncryptedAndPlainXmlIsAcceptedThenEncrypted()
        Dim Written = NewConfig()
        Written.Server = "srv"
        Written.Read()
        Dim Encrypted As String = File.ReadAllText(Written.ConfigFileName)
        Assert.DoesNotContain("<config>", Encrypted)

        ' A plain XML file (for example one written by hand from a decrypted copy) is read as it
        ' is and then rewritten encrypted.
        File.WriteAllText(Written.ConfigFileName, CLS_Encryption.AES256_Decrypt(Encrypted))
        Dim Read = NewConfig()
        Read.Read()
        Assert.Equal("srv", Read.Server)
        Assert.True(LORVAVEX.EVRERA.Funciones.IsBase64String(File.ReadAllText(Written.ConfigFileName)))
    End Sub

    <Fact>
    Public Sub UnreadableValueBecomesEmptyAndTheRestLoads()
        Dim Written = NewConfig()
        Written.Server = "srv"
        Written.Username = "sa"
        Written.Read()
        Dim Xml As New Xml.XmlDocument()
        Xml.LoadXml(CLS_Encryption.AES256_Decrypt(File.ReadAllText(Written.ConfigFileName)))
        Xml.SelectSingleNode("config/settings/add[@key='cs_sist']").Attributes("value").InnerText = "no-cifrado"
        File.WriteAllText(Written.ConfigFileName, Xml.OuterXml)

        Dim Read = NewConfig()
        Read.Read()
        Assert.Equal(String.Empty, Read.Server)
        Assert.Equal("sa", Read.Username)
    End Sub
End Class
