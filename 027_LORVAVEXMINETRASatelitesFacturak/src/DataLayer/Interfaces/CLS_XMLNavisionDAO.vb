' Reads and updates a configuration book whose header table name is looked up from BookName
' through CLS_MAESTRA. GetDocumentId increments a counter in the newest header row and returns the
' new value. NavisionConfiguration copies columns from one header row into an info object. Both
' methods resolve the table name the same way and throw if it comes back empty.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.text

Namespace DataLayer.Interfaces

Public Class CLS_XMLNavisionDAO
    Inherits CLS_BaseDataObject

#Region "Metadata"

    ''' <summary>
    ''' Key given to GetHeaderTableName; both methods resolve their header table from it.
    ''' </summary>
    Public Const BookName As String = "NavisionCfg"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Uses Oracle RETURNING to update and read ISH_ACTUAL in a single statement. Only the row with
    ''' the highest ISH_ID is touched, and only while its EB_DOCUMENT_ID is null.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim oMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim lsHeaderTableName As String = oMaestra.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(lsHeaderTableName) Then Throw New Exception(String.Format("No se especificado el BOOK_ID", BookName))
            Dim lsQuery As New StringBuilder()
            ' NVL treats a null counter as 0, so the first call yields 1; a stored 41 becomes 42
            ' and 42 is returned.
            lsQuery.AppendLine(String.Format("UPDATE {0} SET ISH_ACTUAL = NVL(ISH_ACTUAL,0) + 1", lsHeaderTableName))
            lsQuery.AppendLine(String.Format("WHERE ISH_ID = (SELECT MAX(ISH_ID) FROM {0} )", lsHeaderTableName))
            lsQuery.AppendLine("AND EB_DOCUMENT_ID IS NULL")
            lsQuery.AppendLine("RETURNING ISH_ACTUAL INTO :ISH_ACTUAL")

            Return CInt(SqlHelper.ExecuteScalar(lsQuery.ToString(), Me.ConnectionString))
        Catch ex As Exception
            Console.WriteLine(String.Format("Error: CLS_XMLNavision.GetDocumentId, {0}", ex.Message))
            ' The new exception carries the method name and the original message text only.
            Throw New Exception(String.Format("Error: CLS_XMLNavision.GetDocumentId, {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Fills and returns a fresh info object.
    ''' </summary>
    Public Function NavisionConfiguration() As Satelites.Facturak.EntityObjects.Interfaces.CLS_XMLNavisionInfo
        Return NavisionConfiguration(New Satelites.Facturak.EntityObjects.Interfaces.CLS_XMLNavisionInfo())
    End Function
    ''' <summary>
    ''' Fills the caller's object in place and returns that same instance; with no rows it comes
    ''' back unchanged.
    ''' </summary>
    Public Function NavisionConfiguration(ByVal NavisionConfigurationInfo As Satelites.Facturak.EntityObjects.Interfaces.CLS_XMLNavisionInfo) As Satelites.Facturak.EntityObjects.Interfaces.CLS_XMLNavisionInfo
        Try
            Dim oHeadrDataRow As DataRow
            Dim oMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim lsHeaderTable As String = oMaestra.GetHeaderTableName(BookName)
            If String.IsNullOrEmpty(lsHeaderTable) Then Throw New Exception(String.Format("No se especificado el BOOK_ID", BookName))
            Dim laTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} ", lsHeaderTable), Me.ConnectionString)
            Dim loDataTable As DataTable = laTable
            If (Not (loDataTable Is Nothing) And loDataTable.Rows.Count > 0) Then
                ' Only the first row is read; the query has no ORDER BY.
                oHeadrDataRow = loDataTable.Rows(0)
                With NavisionConfigurationInfo

                    ' Column CONSECUTIVO is stored in CondicionesPago.
                    If Not IsDBNull(oHeadrDataRow("CONSECUTIVO")) Then .CondicionesPago = CStr(oHeadrDataRow("CONSECUTIVO"))

                    If Not IsDBNull(oHeadrDataRow("MetodoPago")) Then .MetodoPago = CStr(oHeadrDataRow("MetodoPago"))

                    If Not IsDBNull(oHeadrDataRow("FORMAPAGO")) Then .FormaPago = CStr(oHeadrDataRow("FORMAPAGO"))

                    If Not IsDBNull(oHeadrDataRow("Serie")) Then .Serie = CStr(oHeadrDataRow("Serie"))

                    ' These two columns are converted without a null check, so they must hold
                    ' values or CDbl throws and the error propagates.
                    .ISHPorciento = CDbl(oHeadrDataRow("ISH_PORCIENTO"))
                    .Paridad = CDbl(oHeadrDataRow("PARIDAD"))

                    If Not IsDBNull(oHeadrDataRow("EBSUCU_ID")) Then .Sucursal = CInt(oHeadrDataRow("EBSUCU_ID"))

                    If Not IsDBNull(oHeadrDataRow("DirectoriodeEntradaNav")) Then .DirectorioEntrada = CStr(oHeadrDataRow("DirectoriodeEntradaNav"))

                    If Not IsDBNull(oHeadrDataRow("DirectoriodeSalidaNav")) Then .DirectorioSalida = CStr(oHeadrDataRow("DirectoriodeSalidaNav"))
                End With

            End If
            Return NavisionConfigurationInfo
        Catch ex As Exception
            Throw ex
        End Try


    End Function

#End Region

End Class

End Namespace
