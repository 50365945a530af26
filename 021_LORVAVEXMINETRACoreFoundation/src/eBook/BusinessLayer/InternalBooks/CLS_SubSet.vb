Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.IO
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Subset configurations, kept by code in the SubSets table of the system database (the
    ''' configuration as XML).
    ''' </summary>
    Public Class CLS_SubSet

        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        ''' <summary>The subset stored under this code, or Nothing.</summary>
        Public Function GetSubSetConfiguration(ByVal Code As String) As CLS_SubsetInfo
            Dim Rows As DataTable = GetTable(ConnectionString, "SELECT Id, Config FROM SubSets WHERE Code = @p0", If(Code, String.Empty))
            If Rows.Rows.Count = 0 Then Return Nothing
            Dim info As CLS_SubsetInfo
            Using text As New StringReader(CStr(Rows.Rows(0)("Config")))
                info = CType(New XmlSerializer(GetType(CLS_SubsetInfo)).Deserialize(text), CLS_SubsetInfo)
            End Using
            info.Id = Convert.ToInt32(Rows.Rows(0)("Id"))
            Return info
        End Function

        ''' <summary>The subset of this Id, or Nothing.</summary>
        Public Function GetSubSetConfiguration(ByVal Id As Integer) As CLS_SubsetInfo
            Dim code As Object = GetValue(ConnectionString, "SELECT Code FROM SubSets WHERE Id = @p0", Id)
            If code Is Nothing Then Return Nothing
            Return GetSubSetConfiguration(CStr(code))
        End Function

        ''' <summary>The processes the subset of this Id can start (none when there is no such subset).</summary>
        Public Function GetSubsetProcessList(ByVal Id As Integer) As List(Of CLS_SubsetProcessInfo)
            Dim info As CLS_SubsetInfo = GetSubSetConfiguration(Id)
            Return If(info Is Nothing OrElse info.Processes Is Nothing, New List(Of CLS_SubsetProcessInfo), info.Processes)
        End Function

        ''' <summary>
        ''' Stores the subset under its code (new or replaced) and returns its id; inside an installer's
        ''' transaction (SqlHelper.CHKConnections) it writes on that transaction, as the engine's other data classes do.
        ''' </summary>
        Public Function Save(ByVal Info As CLS_SubsetInfo) As Integer
            Dim config As New StringWriter()
            Call New XmlSerializer(GetType(CLS_SubsetInfo)).Serialize(config, Info)
            Dim code As String = If(Info.Code, String.Empty)
            If Execute(ConnectionString, "UPDATE SubSets SET Config = @p0 WHERE Code = @p1", config.ToString(), code) = 0 Then
                Execute(ConnectionString, "INSERT INTO SubSets (Code, Config) VALUES (@p1, @p0)", config.ToString(), code)
            End If
            Return Convert.ToInt32(GetValue(ConnectionString, "SELECT Id FROM SubSets WHERE Code = @p0", code))
        End Function

    End Class

End Namespace
