Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace CHK_NET.DataLayer
    ''' <summary>
    ''' Satellite programs registered in the project (table Satelites of the Estuder database),
    ''' with their serial key, expiry and the result of the last licence check.
    ''' </summary>
    Public Class CLS_SatelliteDAL
        Public Const TableName As String = "Satelites"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.EstuderConnectionString

        Public Function GetSatellite(ByVal ProgramCode As String) As CLS_SatelliteInfo
            Return FirstOrNothing(Of CLS_SatelliteInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [ProgramCode] = @p0", TableName), ProgramCode))
        End Function

        ''' <summary>The satellites registered and active.</summary>
        Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
            Return GetSatellites(ConnectionString)
        End Function

        Public Function GetSatellites(ByVal ConnectionString As String) As List(Of CLS_SatelliteInfo)
            Return ToList(Of CLS_SatelliteInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [IsActive] = 1", TableName)))
        End Function

        ''' <summary>Every satellite ever registered, active or not.</summary>
        Public Function GetAllSatellites() As List(Of CLS_SatelliteInfo)
            Return ToList(Of CLS_SatelliteInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}]", TableName)))
        End Function

        ''' <summary>Registers the program, or activates it again with this version.</summary>
        Public Function RegisterSatellite(ByVal ProgramCode As String, ByVal Version As String) As Boolean
            If Execute(ConnectionString, String.Format("UPDATE [{0}] SET [IsActive] = 1, [Version] = @p1 WHERE [ProgramCode] = @p0", TableName), ProgramCode, Version) > 0 Then Return True
            Dim Satellite As New CLS_SatelliteInfo With {.ProgramCode = ProgramCode, .SerialKey = String.Empty, .CreationDate = Now, .IsActive = True, .Version = Version}
            InsertEntity(ConnectionString, TableName, Satellite, Nothing)
            Return True
        End Function

        Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [SerialKey] = @p1 WHERE [ProgramCode] = @p0", TableName), ProgramCode, SerialKey) > 0
        End Function

        Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal ExpirationDate As Date) As Boolean
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [SerialKey] = @p1, [ExpirationDate] = @p2 WHERE [ProgramCode] = @p0", TableName), ProgramCode, SerialKey, ExpirationDate) > 0
        End Function

        Public Function UnRegisterSatellite(ByVal ProgramCode As String) As Boolean
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [IsActive] = 0 WHERE [ProgramCode] = @p0", TableName), ProgramCode) > 0
        End Function

        ''' <summary>Records the outcome of a licence check of the program.</summary>
        Public Function UpdateSatellite(ByVal ProgramCode As String, ByVal ExpirationDate As Date, ByVal VerificationDate As Date, ByVal LicenseEnabled As Boolean) As Integer
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [ExpirationDate] = @p1, [VerificationDate] = @p2, [LicenseEnabled] = @p3 WHERE [ProgramCode] = @p0", TableName),
                           ProgramCode, ExpirationDate, VerificationDate, LicenseEnabled)
        End Function
    End Class
End Namespace
