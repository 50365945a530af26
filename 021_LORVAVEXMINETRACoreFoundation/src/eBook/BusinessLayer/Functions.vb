Imports LORVAVEX.EVRERA.BusinessLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Business-layer helpers: the log the services and the risk centre write to, the amount in
    ''' words printed on vouchers, and the book look-ups of the data layer.
    ''' </summary>
    Public NotInheritable Class Functions
        Private Sub New()
        End Sub

        ''' <summary>Writes the message to the console and to the Application event log (source Minetra).</summary>
        Public Shared Sub Log(ByVal Message As String, ByVal EventType As EventLogEntryType, ByVal EventId As Integer)
            Console.WriteLine(Message)
            CLS_EventLog.Log("Minetra", "Application", Message, EventType, EventId)
        End Sub

        ''' <summary>
        ''' The amount in Spanish words with its cents, as printed on vouchers: 1234.5 gives
        ''' "mil doscientos treinta y cuatro PESOS CON 50/100 M.N.".
        ''' </summary>
        Public Shared Function NumeroALetra(ByVal Amount As Double) As String
            Dim total As Decimal = Math.Round(CDec(Amount), 2)
            Dim whole As Decimal = Decimal.Truncate(total)
            Dim cents As Integer = CInt((total - whole) * 100)
            Return CLS_Numeric.Num2Text(CLng(whole)) & " PESOS CON " & Math.Abs(cents).ToString("00") & "/100 M.N."
        End Function

        Public Shared Function getTableSchema(ByVal TableName As String) As DataTable
            Return eBOOK.DataLayer.Functions.getTableSchema(TableName)
        End Function

        Public Shared Function GetSimpleQueryTable(ByVal Fields As String(), ByVal TableName As String, ByVal Filter As String) As DataTable
            Return eBOOK.DataLayer.Functions.GetSimpleQueryTable(Fields, TableName, Filter)
        End Function

        Public Shared Function GetHeaderTableName(ByVal BookName As String) As String
            Return eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
        End Function
    End Class
End Namespace
