' Writes staging data into SQL Server and reads tax lines out of comprobante objects. BulkInsG and
' UpdbloqG work out the destination table from a book name and type in the same way. BulkInsG then
' bulk-copies a DataTable into that table, and UpdbloqG links the copied rows to processing blocks
' through saeit_Bloq_pro. InsertBitacoraG calls GetFolioG, BulkInsG and UpdbloqG in that order to
' write log rows. The four GetImpuestos functions turn the transferred and withheld taxes of
' cfdv3_2 and cfdv3_3 comprobantes into lists of info entities.
Imports fNewProceso.FuncionesModular
Imports fNewProceso.CONTPAQ
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.EntidadesNegocio
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Library
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity.Reportes
Namespace Data
Partial Public Class CLS_gMaestraDAL

#Region "GUARDATA"
    Public Sub BulkInsG(ByVal BookName As String, tipo As String, dt As DataTable)
        ' BL is typed Object, so PreparaRollBack and GetDataBase are bound at run time on the
        ' CLS_MAESTRA instance.
        Dim BL As Object = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableResp As String = String.Empty
        ' For TABLA and REPORTE the table name comes from CLS_MAESTRA. For TABLA_NOODBC and any
        ' other type, BookName itself is used as the table name.
        Select Case tipo
            Case CONSTANTES.TABLA
                TableResp = BL.PreparaRollBack(BookName)
            Case CONSTANTES.REPORTE
                TableResp = BL.GetDataBase(BookName)
            Case CONSTANTES.TABLA_NOODBC
                TableResp = BookName
            Case Else
                TableResp = BookName
        End Select
        Using blkR As New SqlBulkCopy(ConnectionString)
        blkR.DestinationTableName = TableResp
        ' Rows go to the server 300 at a time, and the copy may run up to 9999 seconds before it
        ' times out. No column mappings are set, so dt's columns match the destination columns by
        ' position.
        blkR.BatchSize = 300
        blkR.BulkCopyTimeout = 9999
        blkR.WriteToServer(dt)
        blkR.Close()
        End Using
    End Sub

    Public Sub UpdbloqG(ByVal BookName As String, tipo As String)
        Dim BL As Object = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableResp As String = String.Empty
        ' TableResp is resolved exactly as in BulkInsG, so calls with the same arguments act on
        ' the same table.
        Select Case tipo
            Case CONSTANTES.TABLA
                TableResp = BL.PreparaRollBack(BookName)
            Case CONSTANTES.REPORTE
                TableResp = BL.GetDataBase(BookName)
            Case CONSTANTES.TABLA_NOODBC
                TableResp = BookName
            Case Else
                TableResp = BookName
        End Select
        Dim query As String = String.Empty
        ' Each row whose Bloque_Asig matches an Id_Bloq in saeit_Bloq_pro takes that block's
        ' Id_Proc_Log. Rows with no matching block are left unchanged.
        query = "UPDATE " + TableResp + " SET Id_Proc_Log = saeit_Bloq_pro.Id_Proc_Log FROM " + TableResp + ",saeit_Bloq_pro WHERE Bloque_Asig = saeit_Bloq_pro.Id_Bloq;"
        ' Only the comprobante table also copies its block's status with a suffix, so a block
        ' status of Procesado gives 'Procesado (TOTAL)'. Both statements are sent to the server as
        ' one batch.
        If BookName = CONSTANTES.COMPROBANTE_TABLE Then
            query += "UPDATE " + TableResp + " SET Estatus_Factura = CONCAT(saeit_Bloq_pro.Estatus_Bloque, ' (TOTAL)') FROM " + TableResp + ",saeit_Bloq_pro WHERE Bloque_Asig = saeit_Bloq_pro.Id_Bloq;"
        End If
        SqlHelper.ExecuteScalar(query, ConnectionString, 999)
    End Sub

    ''' <summary>
    ''' Returns, converted to Integer, the Folio_Prox that is stored for company numdoc in BookName.
    ''' </summary>
    Public Function GetFolioG(ByVal BookName As String, numdoc As Integer) As Integer
        ' max(Fecha) is taken per company, so each company reads the row of its own latest date.
        Return SqlHelper.ExecuteScalar("SELECT Folio_Prox FROM " + BookName + " WHERE IdEmpresas=" + numdoc.ToString() + " AND Fecha in(SELECT max(Fecha) FROM " + BookName + " WHERE IdEmpresas=" + numdoc.ToString() + ")", ConnectionString, 999)
    End Function

    Public Sub InsertBitacoraG(ByVal Mssg As String)
        ' The empty Catch swallows any failure, including Find returning Nothing when no BIT book
        ' exists, so the caller gets no sign that logging failed.
        Try
            ' The current IdBitacora is passed as the IdEmpresas filter and is then replaced by
            ' the Folio_Prox found for it.
            IdBitacora = GetFolioG(CONSTANTES.BIT, IdBitacora)
            For Each Row As DataRow In BooksList.Find(Function(J) J.BookName = CONSTANTES.BIT).DataContent.Rows
                ' Existing BIT_ID values act as offsets from the folio: with folio 500, rows
                ' holding 1 and 2 become 501 and 502. The rows are changed in place, so a second
                ' call adds the new folio on top of these values.
                Row(CONSTANTES.BIT_ID) = IdBitacora + Convert.ToInt32(Row(CONSTANTES.BIT_ID).ToString())
                Row(CONSTANTES.BIT_DESCRIPCION) = Mssg
            Next
            ' The insert has to come before UpdbloqG, because that update only touches rows
            ' already in the table.
            BulkInsG(CONSTANTES.BIT, CONSTANTES.TABLA, BooksList.Find(Function(J) J.BookName = CONSTANTES.BIT).DataContent)
            UpdbloqG(CONSTANTES.BIT, CONSTANTES.TABLA)
        Catch
        End Try
    End Sub

    Public Function GetImpuestosTrasladados32G(ByVal comprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of Entity.CLS_gTrasladosInfo)
        Try
            Dim listaTraslados As New List(Of Entity.CLS_gTrasladosInfo)
            Dim trasladosInfo As New Entity.CLS_gTrasladosInfo
            ' An empty Traslados gives an empty list. A null Impuestos or Traslados, or a value
            ' that cannot be converted, throws, and the function then returns Nothing rather than
            ' a partial list.
            For i As Integer = 0 To comprobante.Impuestos.Traslados.Count - 1
                Dim nombreImp As String = comprobante.Impuestos.Traslados(i).impuesto.ToString()
                ' tasa and importe pass through ToString and are converted implicitly to Decimal,
                ' so the text is parsed with the current culture.
                Dim tasa As Decimal = comprobante.Impuestos.Traslados(i).tasa.ToString()
                Dim importe As Decimal = comprobante.Impuestos.Traslados(i).importe.ToString()
                ' A new object is made for each entry so that list items never share one instance.
                ' The object created before the loop is never added.
                trasladosInfo = New Entity.CLS_gTrasladosInfo
                trasladosInfo.Id = 0
                trasladosInfo.IdComprobante = 0
                trasladosInfo.impuesto = nombreImp
                trasladosInfo.tasa = tasa
                trasladosInfo.importe = importe
                listaTraslados.Add(trasladosInfo)
            Next
            Return listaTraslados
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetImpuestosRetenidos32G(ByVal comprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of Entity.CLS_gRetencionesInfo)
        Try
            Dim listaRet As New List(Of Entity.CLS_gRetencionesInfo)
            Dim retInfo As New Entity.CLS_gRetencionesInfo
            ' Follows the same flow as GetImpuestosTrasladados32G, without a rate, and returns
            ' Nothing on any exception.
            For i As Integer = 0 To comprobante.Impuestos.Retenciones.Count - 1
                Dim nombreImp As String = comprobante.Impuestos.Retenciones(i).impuesto.ToString()
                Dim importe As Decimal = comprobante.Impuestos.Retenciones(i).importe.ToString()
                retInfo = New Entity.CLS_gRetencionesInfo
                retInfo.Id = 0
                retInfo.IdComprobante = 0
                retInfo.impuesto = nombreImp
                retInfo.importe = importe
                listaRet.Add(retInfo)
            Next
            Return listaRet
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetImpuestosTrasladados33G(ByVal comprobante As EntityObjects.cfdv3_3.Comprobante) As List(Of Entity.CLS_gTrasladosInfo)
        Try
            Dim listaTraslados As New List(Of Entity.CLS_gTrasladosInfo)
            Dim trasladosInfo As New Entity.CLS_gTrasladosInfo
            For i As Integer = 0 To comprobante.Impuestos.Traslados.Count - 1
                Dim nombreImp As String = String.Empty
                ' Catalog codes are mapped to names: 002 to IVA, 001 to ISR and 003 to IEPS. Any
                ' other code leaves impuesto as an empty string.
                Select Case comprobante.Impuestos.Traslados(i).Impuesto.ToString()
                    Case "002"
                        nombreImp = "IVA"
                    Case "001"
                        nombreImp = "ISR"
                    Case "003"
                        nombreImp = "IEPS"
                End Select
                Dim tipoFactor As String = comprobante.Impuestos.Traslados(i).TipoFactor.ToString()
                ' TasaOCuota fills the same tasa field that the rate fills in
                ' GetImpuestosTrasladados32G. TipoFactor is kept as text only here.
                Dim tasa As Decimal = comprobante.Impuestos.Traslados(i).TasaOCuota.ToString()
                Dim importe As Decimal = comprobante.Impuestos.Traslados(i).Importe.ToString()
                trasladosInfo = New Entity.CLS_gTrasladosInfo
                trasladosInfo.Id = 0
                trasladosInfo.IdComprobante = 0
                trasladosInfo.impuesto = nombreImp
                trasladosInfo.tasa = tasa
                trasladosInfo.importe = importe
                trasladosInfo.TipoFactor = tipoFactor
                listaTraslados.Add(trasladosInfo)
            Next
            Return listaTraslados
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetImpuestosRetenidos33G(ByVal comprobante As EntityObjects.cfdv3_3.Comprobante) As List(Of Entity.CLS_gRetencionesInfo)
        Try
            Dim listaRet As New List(Of Entity.CLS_gRetencionesInfo)
            Dim retInfo As New Entity.CLS_gRetencionesInfo
            For i As Integer = 0 To comprobante.Impuestos.Retenciones.Count - 1
                Dim nombreImp As String = String.Empty
                ' Uses the same code-to-name mapping as GetImpuestosTrasladados33G, so an unknown
                ' code gives an empty name.
                Select Case comprobante.Impuestos.Retenciones(i).Impuesto.ToString()
                    Case "002"
                        nombreImp = "IVA"
                    Case "001"
                        nombreImp = "ISR"
                    Case "003"
                        nombreImp = "IEPS"
                End Select
                Dim importe As Decimal = comprobante.Impuestos.Retenciones(i).Importe.ToString()
                retInfo = New Entity.CLS_gRetencionesInfo
                retInfo.Id = 0
                retInfo.IdComprobante = 0
                retInfo.impuesto = nombreImp
                retInfo.importe = importe
                listaRet.Add(retInfo)
            Next
            Return listaRet
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

End Class
End Namespace
