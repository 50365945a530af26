' Reads and writes product tax records of the "gImpuestoProducto" book. Insert and Update map a
' CLS_ImpuestoProducto_Info onto field/value lists for the generic book routines.
' GuardaImpuestosDeLosProductos walks a table of invoice rows, loads each row's stored XML, groups
' each concept's Traslados and Retenciones per matched detail line, and collects conditional
' insert fragments. EjecutaInserciones wraps those fragments in one transaction that hands out
' sequential Num_Doc values from the book's folio counter, so the fragments only run inside it.
' GetXMLs yields the Num_Doc and UUID rows the bulk process reads, and UpdateIdDetalle links
' records left with IdDetalle 0 to detail lines.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Namespace DataLayer
Public Class CLS_ImpuestoProducto_DAL

    ''' <summary>
    ''' Book identifier passed to the table-name lookups, the generic insert and the folio counter
    ''' row in dbconf_bloq (des_bloq).
    ''' </summary>
    Public Const m_BookName As String = "gImpuestoProducto"
    ''' <summary>
    ''' Created in the constructor with the connection string known at that moment; a later
    ''' assignment to ConnectionString does not reach this instance.
    ''' </summary>
    Dim MaestraDAL As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
    ''' <summary>
    ''' Physical header table of the book, resolved once in the constructor and again by Insert and
    ''' Update when still empty; UpdateIdDetalle uses it as it stands.
    ''' </summary>
    Dim HeaderTableName As String = String.Empty

    ''' <summary>
    ''' Overridable, so a derived class returning another book name redirects every lookup, insert
    ''' and folio update made through BookName, including the one in the constructor.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get
    End Property

    Public Property ConnectionString As String
    Property CallBack As CLS_BackgroundCallBack

    ''' <summary>
    ''' The auto-property is still empty when New runs, so the configured system connection string
    ''' is always taken here; values set in an object initializer only apply after the header table
    ''' name was resolved.
    ''' </summary>
    Public Sub New()
        If String.IsNullOrEmpty(ConnectionString) Then
            If CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                    ConnectionString = CONFIG.SystemConnectionString
                End If
            End If
        End If
        MaestraDAL = New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With
        {
            .ConnectionString = ConnectionString
        }

        ' An empty result is not rejected here; Insert and Update retry the lookup before writing.
        HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
    End Sub

    ''' <summary>
    ''' Returns the value of InsertinBook; a Nothing argument returns Nothing, which an Integer
    ''' function turns into 0.
    ''' </summary>
    Public Function Insert(ByVal ImpuestoProducto As CLS_ImpuestoProducto_Info) As Integer
        Try
            ' In a function returning Integer, Nothing becomes 0, so callers see 0 for a missing
            ' record.
            If ImpuestoProducto Is Nothing Then Return Nothing

            ' Id and Num_Doc are not part of the field list; only the tax columns are passed to
            ' the book routine.
            Dim Data As New List(Of CLS_FieldValues)

            With ImpuestoProducto
                Data.Add(New CLS_FieldValues("IdDetalle", .IdDetalle, ModEnums.FieldType.Numeric))
                Data.Add(New CLS_FieldValues("Importe", .Importe, ModEnums.FieldType.Decimal))
                Data.Add(New CLS_FieldValues("Impuesto", .Impuesto, ModEnums.FieldType.Alfanumerico))
                Data.Add(New CLS_FieldValues("Base", .Base, ModEnums.FieldType.Decimal))
                Data.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, ModEnums.FieldType.Decimal))
                Data.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.Alfanumerico))
                Data.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, ModEnums.FieldType.Alfanumerico))
                Data.Add(New CLS_FieldValues("ClaveGuidDet", .ClaveGuidDet, ModEnums.FieldType.Alfanumerico))
            End With

            If String.IsNullOrEmpty(HeaderTableName) Then
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
            End If

            ' Receives the book name rather than HeaderTableName, so the refresh just above does
            ' not feed this call.
            Return Functions.InsertinBook(BookName, Data, Nothing, ConnectionString)
        Catch ex As Exception
            ' Only the message survives, prefixed with the method name; the original exception is
            ' not attached.
            Throw New Exception(String.Format("Insert: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same field list as Insert, applied to the record identified by ImpuestoProducto.Id.
    ''' </summary>
    Public Function Update(ByVal ImpuestoProducto As CLS_ImpuestoProducto_Info) As Integer
        Try
            If ImpuestoProducto Is Nothing Then Return Nothing

            Dim Data As New List(Of CLS_FieldValues)

            With ImpuestoProducto
                Data.Add(New CLS_FieldValues("IdDetalle", .IdDetalle, ModEnums.FieldType.Numeric))
                Data.Add(New CLS_FieldValues("Importe", .Importe, ModEnums.FieldType.Decimal))
                Data.Add(New CLS_FieldValues("Impuesto", .Impuesto, ModEnums.FieldType.Alfanumerico))
                Data.Add(New CLS_FieldValues("Base", .Base, ModEnums.FieldType.Decimal))
                Data.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, ModEnums.FieldType.Decimal))
                Data.Add(New CLS_FieldValues("Tipo", .Tipo, ModEnums.FieldType.Alfanumerico))
                Data.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, ModEnums.FieldType.Alfanumerico))
                Data.Add(New CLS_FieldValues("ClaveGuidDet", .ClaveGuidDet, ModEnums.FieldType.Alfanumerico))
            End With

            If String.IsNullOrEmpty(HeaderTableName) Then
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
            End If

            ' Unlike Insert, this passes the resolved table name plus the record Id.
            Return Functions.UpdateinBook(HeaderTableName, Data, Nothing, ImpuestoProducto.Id, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("Update: {0}", ex.Message))
        End Try
    End Function

    'PROCESO DE LOS PRODUCTOS
    Public Sub GuardaImpuestosDeLosProductos(dt As DataTable)
        ' CallBack must be set before this runs; each step is reported through it in the order
        ' SHOWLOADING, per-row MESSAGE/UPDATEROW/PROGRESS, then FINISHED or ERROR/CANCELLED, and
        ' always HIDELOADING.
        Try
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})
            ' Local instance with the current ConnectionString, hiding the field built in the
            ' constructor.
            Dim MaestraDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim HdrTableName As String = MaestraDAL.GetHeaderTableName(BookName)
            Dim ComprobanteEncTableName As String = MaestraDAL.GetHeaderTableName("gMaestra")

            ' A missing book ends the run through the catch block, which reports ERROR.
            If String.IsNullOrEmpty(HdrTableName) Then Throw New Exception(String.Format("No se encontró el book: {0}", BookName))

            ' Rows need "uuid" and "NUM_DOC" columns, as returned by GetXMLs; an empty, missing or
            ' uuid-less table goes straight to FINISHED.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 AndAlso dt.Columns.Contains("uuid") Then
                ' Batch size for flushing collected inserts; see the flush condition below for the
                ' resulting counts.
                Dim Qty As Integer = 500
                Dim Rows As Integer = 0
                Dim InserScript As New StringBuilder

                For r As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(r)
                    Dim UUID As String = dr("uuid").ToString().Trim()
                    Dim Num_Doc As Integer = Convert.ToInt32(dr("NUM_DOC"))
                    ' Only rows with num_doc > 0 qualify; the UUID is quoted through SqlText.
                    Dim GetXmlScript As String = $"select {"Xml"} from {ComprobanteEncTableName} where {"UUID"} = '{SqlText(UUID)}' and num_doc > 0"
                    ' Convert.ToString turns Nothing and DBNull into an empty string, so a UUID
                    ' with no XML is skipped below.
                    Dim Xmll As String = Convert.ToString(SqlHelper.ExecuteScalar(GetXmlScript, ConnectionString))
                    Dim Xml As String = ""
                    If Xmll IsNot Nothing Then
                        Xml = Xmll.ToString().Trim()
                    End If
                    If Not String.IsNullOrEmpty(Xml) Then
                        ' Deserializes the stored XML into a Comprobante whose Conceptos carry the
                        ' per-item taxes.
                        Dim c1 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.Deserialize(Xml)
                        If c1 IsNot Nothing Then
                            If c1.Conceptos IsNot Nothing Then
                                If c1.Conceptos.Count > 0 Then
                                    For Each concepto As Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto In c1.Conceptos
                                        ' Mutable anonymous-type holder for the detail id, read by
                                        ' the Find lambdas below.
                                        Dim det As New With {.IdDet = 0}
                                        If concepto.Impuestos Is Nothing Then Continue For
                                        If concepto.Impuestos.Traslados Is Nothing AndAlso concepto.Impuestos.Retenciones Is Nothing Then Continue For
                                        ' Skips a concept whose Traslados and Retenciones are both
                                        ' missing or empty.
                                        If (concepto.Impuestos.Traslados Is Nothing OrElse concepto.Impuestos.Traslados.Count <= 0) AndAlso (concepto.Impuestos.Retenciones Is Nothing OrElse concepto.Impuestos.Retenciones.Count <= 0) Then Continue For
                                        Dim compEncTableName = MaestraDAL.GetHeaderTableName("gComprobanteENC")
                                        Dim comDetTableName = MaestraDAL.GetDetailTableName("gComprobanteENC")
                                        ' Finds the detail line of the comprobante whose
                                        ' IdgMaestra equals the row's NUM_DOC, matched on
                                        ' noIdentificacion (or "Sin clasificar" when the concept
                                        ' has none) and Descripcion; ExecuteScalar keeps only the
                                        ' first match.
                                        Dim GetObjectScript As String = $"select Det.iddet from {comDetTableName} Det left outer join {compEncTableName} Enc on (Enc.Num_Doc = Det.Num_doc) where Enc.{"IdgMaestra"} = {Num_Doc} and Det.{"noIdentificacion"} = '{SqlText(IIf(Not String.IsNullOrEmpty(concepto.NoIdentificacion), concepto.NoIdentificacion, "Sin clasificar"))}' and Det.{"Descripcion"} = '{SqlText(concepto.Descripcion)}' and enc.num_doc > 0"

                                        Dim Obj = SqlHelper.ExecuteScalar(GetObjectScript, ConnectionString)

                                        det.IdDet = 0
                                        If Obj IsNot Nothing Then
                                            det.IdDet = Convert.ToInt32(Obj)
                                        End If
                                        ' A concept with no matching detail line contributes no
                                        ' tax records.
                                        If det.IdDet <= 0 Then Continue For
                                        ' Created per concept, so grouping only merges taxes
                                        ' within the same concept.
                                        Dim info As New List(Of CLS_ImpuestoProducto_Info)
                                        If concepto.Impuestos.Traslados IsNot Nothing AndAlso concepto.Impuestos.Traslados.Count > 0 Then
                                            For Each traslado In concepto.Impuestos.Traslados
                                                ' Traslados with equal Impuesto, TasaOCuota and
                                                ' TipoFactor merge: Importe 16.00 and 8.00 become
                                                ' one record of 24.00, keeping the Base of the
                                                ' first.
                                                Dim exits As CLS_ImpuestoProducto_Info = info.Find(Function(x) x.IdDetalle = det.IdDet AndAlso String.Compare(x.Impuesto, traslado.Impuesto.ToString, True) = 0 AndAlso x.TasaOCuota = traslado.TasaOCuota AndAlso String.Compare(x.Tipo, "Traslado", True) = 0 AndAlso String.Compare(x.TipoFactor, traslado.TipoFactor.ToString, True) = 0)
                                                If exits Is Nothing Then
                                                    info.Add(New CLS_ImpuestoProducto_Info With {.Base = traslado.Base,
                                                                                                 .IdDetalle = det.IdDet,
                                                                                                 .Importe = traslado.Importe,
                                                                                                 .Impuesto = traslado.Impuesto.ToString,
                                                                                                 .TasaOCuota = traslado.TasaOCuota,
                                                                                                 .Tipo = "Traslado",
                                                                                                 .TipoFactor = traslado.TipoFactor.ToString
                                                                                                 })
                                                Else
                                                    exits.Importe += traslado.Importe
                                                End If
                                            Next
                                        End If
                                        If concepto.Impuestos.Retenciones IsNot Nothing AndAlso concepto.Impuestos.Retenciones.Count > 0 Then
                                            For Each retenido In concepto.Impuestos.Retenciones
                                                ' Same grouping for Retenciones, kept apart from
                                                ' Traslados by the Tipo value "Retención".
                                                Dim exits As CLS_ImpuestoProducto_Info = info.Find(Function(x) x.IdDetalle = det.IdDet AndAlso String.Compare(x.Impuesto, retenido.Impuesto.ToString, True) = 0 AndAlso x.TasaOCuota = retenido.TasaOCuota AndAlso String.Compare(x.Tipo, "Retención", True) = 0 AndAlso String.Compare(x.TipoFactor, retenido.TipoFactor.ToString, True) = 0)
                                                    If exits Is Nothing Then
                                                        info.Add(New CLS_ImpuestoProducto_Info With {.Base = retenido.Base,
                                                                                                     .IdDetalle = det.IdDet,
                                                                                                     .Importe = retenido.Importe,
                                                                                                     .Impuesto = retenido.Impuesto.ToString,
                                                                                                     .TasaOCuota = retenido.TasaOCuota,
                                                                                                     .Tipo = "Retención",
                                                                                                     .TipoFactor = retenido.TipoFactor.ToString
                                                                                                     })
                                                    Else
                                                        exits.Importe += retenido.Importe
                                                    End If
                                            Next
                                        End If
                                        If info.Count > 0 Then
                                            For Each registro As CLS_ImpuestoProducto_Info In info
                                                Dim inserScriptProducto = New StringBuilder
                                                ' The existence check keys on IdDetalle, Tipo,
                                                ' Impuesto and TipoFactor only, so within one batch
                                                ' two records differing only in TasaOCuota yield
                                                ' just the first insert, and rerunning the process
                                                ' skips rows already stored.
                                                inserScriptProducto.AppendLine($"if not exists(select num_doc from {HdrTableName} where IdDetalle = {registro.IdDetalle} and Tipo = '{registro.Tipo}' and Impuesto = '{registro.Impuesto}' and TipoFactor = '{registro.TipoFactor}')")
                                                inserScriptProducto.AppendLine("begin")
                                                inserScriptProducto.AppendLine($"   insert into {HdrTableName}({"Num_Doc"}, {"IdDetalle"}, {"Tipo"}, {"Impuesto"}, {"TipoFactor"}, {"TasaOCuota"}, {"Base"}, {"Importe"})")
                                                ' @NextFolio is declared and loaded by
                                                ' EjecutaInserciones; this fragment fails if run on
                                                ' its own.
                                                inserScriptProducto.AppendLine($"   values(@NextFolio, {registro.IdDetalle}, '{registro.Tipo}', '{registro.Impuesto}', '{registro.TipoFactor}', {registro.TasaOCuota}, {registro.Base}, {registro.Importe});")
                                                ' Each inserted row consumes one folio; the final
                                                ' value is written back to dbconf_bloq after all
                                                ' fragments.
                                                inserScriptProducto.AppendLine($"   set @NextFolio = @NextFolio + 1;")
                                                inserScriptProducto.AppendLine("end")

                                                InserScript.AppendLine(inserScriptProducto.ToString())
                                            Next
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                    ' Rows is tested before it is incremented: the first flush comes after 500
                    ' rows (r = 0..499), later ones every 499 because Rows restarts at 0 and
                    ' becomes 1 on the same row; the last row always flushes the remainder.
                    If Rows = Qty - 1 OrElse r = dt.Rows.Count - 1 Then
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "MESSAGE", .StrValue = $"Ejecutando Insersiones..."})
                        EjecutaInserciones(InserScript)
                        InserScript = New StringBuilder
                        Rows = 0
                    End If
                    Rows += 1
                    ' Reported after any flush, so a row is marked only once its inserts have been
                    ' sent when it closes a batch.
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEROW", .BoolValue = True, .Obj = dr})
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS", .IntValue = r})
                Next
            End If

            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
        Catch PEx As Exception
            ' Only the message is appended to the local log file before the UI is notified.
            CLS_FileAccess.WriteTextFile("Bitacora.txt", PEx.Message)
            ' A failure while cancellation is pending is reported as CANCELLED instead of ERROR.
            If CallBack.CancellationPending Then
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CANCELLED"})
            Else
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgDet = $"ProcessData: {PEx.Message}"})
            End If
        Finally
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
        End Try

    End Sub

    ''' <summary>
    ''' Runs one batch of fragments as a single transaction so the folio counter and the inserted
    ''' rows stay consistent.
    ''' </summary>
    Private Sub EjecutaInserciones(InsertScript As StringBuilder)
        Try
            Dim EnegiaScript As New StringBuilder
            EnegiaScript.AppendLine("begin tran ")
            EnegiaScript.AppendLine("begin try ")
            EnegiaScript.AppendLine("declare @NextFolio int;")
            ' Reads the current folio of the active (estatus 'A') counter row of this book; with
            ' no such row @NextFolio stays NULL.
            EnegiaScript.AppendLine($"select @NextFolio = fol_act from dbconf_bloq where des_bloq = '{BookName}' and estatus = 'A';")
            ' An empty batch still reads and writes back the counter, leaving fol_act unchanged.
            If Not String.IsNullOrEmpty(InsertScript.ToString()) Then EnegiaScript.AppendLine(InsertScript.ToString())
            ' Stores the folio after the last one consumed, e.g. starting at 100 with three
            ' inserts it becomes 103.
            EnegiaScript.AppendLine($"update dbconf_bloq set fol_act = @NextFolio where des_bloq = '{BookName}' and estatus = 'A';")
            EnegiaScript.AppendLine("commit tran; ")
            EnegiaScript.AppendLine("end try ")
            ' If any statement in the batch fails, the inserts and the folio update are rolled
            ' back together, and the catch then re-raises the error.
            EnegiaScript.AppendLine("begin catch ")
            EnegiaScript.AppendLine("rollback tran; ")
            EnegiaScript.AppendLine("throw; ")
            EnegiaScript.AppendLine("end catch ")
            ' The 999 is passed through to SqlHelper, as in GetXMLs.
            If Not String.IsNullOrEmpty(EnegiaScript.ToString()) Then SqlHelper.ExecuteNonQuery(EnegiaScript.ToString(), ConnectionString, 999)
        Catch ex As Exception
            Throw New Exception(String.Format("EjecutaInserciones: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns Num_Doc and UUID of the gMaestra rows for a year, month and origin, the input
    ''' GuardaImpuestosDeLosProductos expects.
    ''' </summary>
    Public Function GetXMLs(Year As Integer, Month As String, Origin As String) As DataTable

        Try
            ' Created without setting a connection string, unlike the other CLS_MAESTRA instances
            ' here.
            Dim maestraDal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim CECDataTableName As String = maestraDal.GetHeaderTableName("gMaestra")
            Dim sql As New StringBuilder

            sql.Append(String.Format("SELECT {0},{1} ", "Num_Doc", "UUID"))
            sql.Append(String.Format("FROM {0} ", CECDataTableName))
            ' Mes is compared against the Spanish month name, so Month "3" becomes 'Marzo'; Origin
            ' is quoted through SqlText.
            sql.Append(String.Format("WHERE {0} = {1} AND {2} = '{3}' AND {4} = '{5}'", "Anio", Year, "Mes", GetMonth(Month), "Origen", SqlText(Origin)))

            Return SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString, 999)
        Catch Ex As Exception
            Throw New Exception(String.Format("GetXML: {0}", Ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Without an As clause the return type is Object; the string argument is converted to a number
    ''' for the subtraction.
    ''' </summary>
    Public Function GetMonth(Month As String)
        Try
            Dim Months As String() = {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"}

            ' Month "1" maps to index 0 ("Enero"); values outside 1..12 raise an index error that
            ' is rethrown with the method name.
            Return Months(Month - 1)

        Catch ex As Exception
            Throw New Exception(String.Format("GetMonth: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Joins on ClaveGuidDet and fills IdDetalle only where it is still 0, inside the caller's
    ''' transaction.
    ''' </summary>
    Public Sub UpdateIdDetalle(ByVal gComprobanteDetTableName As String, ByRef transacConnection As SqlTransaction)
        Try

            Dim sql As New StringBuilder
            sql.AppendLine(String.Format("UPDATE P SET P.IDDETALLE = C.IDDET FROM {0} P", HeaderTableName))
            ' Both sides are collated to the database default so columns with different collations
            ' can be compared.
            sql.AppendLine(String.Format("INNER JOIN {0} C ON P.CLAVEGUIDDET COLLATE DATABASE_DEFAULT =  C.CLAVEGUIDDET COLLATE DATABASE_DEFAULT", gComprobanteDetTableName))
            sql.AppendLine("WHERE P.IDDETALLE = 0")
            sql.AppendLine("")

            ' The returned table is discarded; the call is used for its update effect.
            SqlHelper.ExecuteDatatable(sql.ToString(), transacConnection)
        Catch Ex As Exception
            Throw New Exception(String.Format("CLS_ImpuestoProductoDAL.UpdateIdDetalle: {0}", Ex.Message))
        End Try
    End Sub

    'Texto para una literal SQL entre comillas simples
    Private Shared Function SqlText(Value As Object) As String
        ' Doubles single quotes, so O'Brien becomes O''Brien; Nothing becomes an empty string.
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

End Class
End Namespace
