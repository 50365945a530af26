Imports System.Data.SqlClient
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
            Using conn As New SqlConnection(ConnectionString), cmd As New SqlCommand("SELECT Id, Config FROM SubSets WHERE Code = @Code", conn)
                cmd.Parameters.AddWithValue("@Code", If(Code, String.Empty))
                conn.Open()
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    If Not reader.Read() Then Return Nothing
                    Dim info As CLS_SubsetInfo
                    Using text As New StringReader(reader.GetString(1))
                        info = CType(New XmlSerializer(GetType(CLS_SubsetInfo)).Deserialize(text), CLS_SubsetInfo)
                    End Using
                    info.Id = reader.GetInt32(0)
                    Return info
                End Using
            End Using
        End Function

        ''' <summary>The subset of this Id, or Nothing.</summary>
        Public Function GetSubSetConfiguration(ByVal Id As Integer) As CLS_SubsetInfo
            Using conn As New SqlConnection(ConnectionString), cmd As New SqlCommand("SELECT Code FROM SubSets WHERE Id = @Id", conn)
                cmd.Parameters.AddWithValue("@Id", Id)
                conn.Open()
                Dim code As Object = cmd.ExecuteScalar()
                If code Is Nothing OrElse IsDBNull(code) Then Return Nothing
                Return GetSubSetConfiguration(CStr(code))
            End Using
        End Function

        ''' <summary>The processes the subset of this Id can start (none when there is no such subset).</summary>
        Public Function GetSubsetProcessList(ByVal Id As Integer) As List(Of CLS_SubsetProcessInfo)
            Dim info As CLS_SubsetInfo = GetSubSetConfiguration(Id)
            Return If(info Is Nothing OrElse info.Processes Is Nothing, New List(Of CLS_SubsetProcessInfo), info.Processes)
        End Function

        ''' <summary>Stores the subset under its code (new or replaced) and returns its id.</summary>
        Public Function Save(ByVal Info As CLS_SubsetInfo) As Integer
            Dim config As New StringWriter()
            Call New XmlSerializer(GetType(CLS_SubsetInfo)).Serialize(config, Info)
            Using conn As New SqlConnection(ConnectionString)
                conn.Open()
                Using update As New SqlCommand("UPDATE SubSets SET Config = @Config WHERE Code = @Code", conn)
                    update.Parameters.AddWithValue("@Config", config.ToString())
                    update.Parameters.AddWithValue("@Code", If(Info.Code, String.Empty))
                    If update.ExecuteNonQuery() = 0 Then
                        Using insert As New SqlCommand("INSERT INTO SubSets (Code, Config) VALUES (@Code, @Config)", conn)
                            insert.Parameters.AddWithValue("@Config", config.ToString())
                            insert.Parameters.AddWithValue("@Code", If(Info.Code, String.Empty))
                            insert.ExecuteNonQuery()
                        End Using
                    End If
                End Using
                Using id As New SqlCommand("SELECT Id FROM SubSets WHERE Code = @Code", conn)
                    id.Parameters.AddWithValue("@Code", If(Info.Code, String.Empty))
                    Return Convert.ToInt32(id.ExecuteScalar())
                End Using
            End Using
        End Function

    End Class

End Namespace
