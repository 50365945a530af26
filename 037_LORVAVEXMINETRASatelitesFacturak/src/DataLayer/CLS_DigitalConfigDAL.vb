' Loads the digital-configuration record, holding an input directory and a file extension, from
' the table behind the "Digital_Config" book. The parameterless GetEntityObject looks up the
' physical table name from BookName, reads one row with num_doc above zero over the global system
' connection, and passes it to the DataRow overload for mapping. Both methods write any failure to
' the console and then throw a new Exception whose message is prefixed with the method name.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer
Public Class CLS_DigitalConfigDAL
    Inherits CLS_BaseDataObject

#Region "Constants"
    ''' <summary>
    ''' Book key passed to Functions.GetHeaderTableName, which supplies the actual table name.
    ''' </summary>
    Public Const BookName As String = "Digital_Config"
#End Region

#Region "Search Functions"
    ''' <summary>
    ''' Obtiene el objeto del erp relacionado
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetEntityObject() As CLS_DigitalConfigInfo
        Dim digitalConfigInfo As CLS_DigitalConfigInfo = Nothing
        Try
            'Obtengo la tabla de encabezado
            Dim headerTable As String = Functions.GetHeaderTableName(CLS_DigitalConfigDAL.BookName)
            If Not String.IsNullOrEmpty(headerTable) Then
                'Creo el query para el encabezado
                Dim query As String = String.Format("Select Top(1) * From {0} Where num_doc > 0", headerTable)
                'Obtengo el detalle
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.SystemConnectionString)
                ' An empty result returns Nothing rather than raising an error.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    'Regreso el objeto
                    digitalConfigInfo = CLS_DigitalConfigDAL.GetEntityObject(dt.Rows(0))
                End If
            Else
                Throw New Exception(String.Format("No encontré la tabla de encabezado del book {0}", CLS_DigitalConfigDAL.BookName))
            End If
        Catch ex As Exception
            ' Errors from the row overload are wrapped a second time here, so a missing column
            ' yields "CLS_DigitalConfigDAL.GetEntityObject: CLS_DigitalConfigDAL.GetEntityObject:
            ' ...".
            Dim errorMsg As String = String.Format("CLS_DigitalConfigDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try
        Return digitalConfigInfo
    End Function
#End Region

#Region "Shared Functions"
    ''' <summary>
    ''' Obtiene el objeto del erp relacionado
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetEntityObject(Row As DataRow) As CLS_DigitalConfigInfo
        Try
            If Row IsNot Nothing Then
                Dim obj As New CLS_DigitalConfigInfo
                With obj
                    'num_doc
                    If Not IsDBNull(Row("num_doc")) Then .Id = CInt(Row("num_doc"))
                    ' DBNull.ToString returns an empty string, so null text columns map to "". The
                    ' source column here is DirectorioEntra.
                    .DirectorioEntrada = Row("DirectorioEntra").ToString().Trim()
                    .FileExtension = Row("FileExtension").ToString().Trim()
                End With
                Return obj
            Else
                Throw New Exception("No recibí el parámetro correctamente.")
            End If
        Catch ex As Exception
            Dim errorMsg As String = String.Format("CLS_DigitalConfigDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(errorMsg)
            Throw New Exception(errorMsg)
        End Try
    End Function
#End Region

End Class
End Namespace
