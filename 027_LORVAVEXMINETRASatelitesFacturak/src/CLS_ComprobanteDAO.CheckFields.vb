' Brings a book's header table up to a fixed set of columns. It counts the book's template rows
' and reads the header table's schema. Each expected column the schema lacks adds a definition
' fragment to one comma-joined list, which is applied in a single statement. Every column in the
' fixed order is also passed to CheckFieldinTemplate with a running position number, the row count
' and a resource text. The SQL Server version string picks between alternative definition
' templates for some columns. After the column pass it runs data updates based on the schema as it
' was before the pass, then drops and re-creates three procedures named from the header table;
' nothing runs unless the schema has columns and the count is above zero.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports System.Text
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.ComponentModel
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess


Partial Public Class CLS_ComprobanteDAO
  Inherits CLS_BaseDataObject

  ''' <summary>
  ''' BookName feeds the count query, the schema read and the table-name lookup. The method returns
  ''' result, which is never assigned after its declaration, so every normal return yields the
  ''' Integer default 0. Failures reach the caller as exceptions instead.
  ''' </summary>
  Public Function CheckFields(BookName As String) As Integer
    Dim dtt As DataTable
    ' Holds SQLIsLowerThan2005's answer for SQLVersion. Where a column has two definition
    ' templates, True selects the first one.
    Dim ok As Boolean
    Dim sql As String
    ' The template row count from the check query. It is the gate for the whole column pass and an
    ' argument to every CheckFieldinTemplate call.
    Dim lines As Integer
    ' Nothing assigned to an Integer is 0, and that is the value the method returns.
    Dim result As Integer = Nothing
    Dim SQLVersion As String
    ' Collects the definition fragments of missing columns. It starts empty so that the first
    ' fragment is taken without a separator.
    Dim campos As String = String.Empty
    Dim colName As String
    ' The current column's definition fragment. It is built for every column but only appended
    ' when the column is absent.
    Dim cadena As String
    ' Resource text handed to CheckFieldinTemplate for the current column. It is read even when
    ' the column already exists.
    Dim referencia As String

    Try
      ' BookName fills placeholder {0} of the count query.
      sql = String.Format(My.Resources.QRY_CheckXmlTemplate, BookName)

      ' The scalar is converted to Integer on assignment. A value that cannot convert raises an
      ' exception, which the outer handler rethrows.
      lines = DataAccess.SqlHelper.ExecuteScalar(sql, ConnectionString)
      ' Schema snapshot taken before any column is added. Every Contains test below reads this
      ' snapshot, and so do the Notas and PuntoEmision checks that run after the update. Columns
      ' added during this call therefore still count as absent there.
      dtt = GetHeaderTableSchema(BookName)

      ' sql is reused here for the version query; the count query has already run.
      sql = My.Resources.QRY_GetSqlVersion_basic

      ' The resource default is set first so that a failed version query still leaves a value to
      ' test.
      SQLVersion = My.Resources.CONST_SQLVERSION
      ' Any exception from the version query is swallowed. SQLVersion keeps the resource default
      ' and the rest of the method runs with it.
      Try
        ' This query runs on the system connection from [GLOBAL].CONFIG, not on this object's
        ' ConnectionString, and passes 999 as the extra argument.
        SQLVersion = DataAccess.SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString, 999)
      Catch ex As Exception

      End Try
      ' Computed once and reused by every column that has alternative templates.
      ok = SQLIsLowerThan2005(SQLVersion)

      'Revision de los campos que pudieran faltar...
      If dtt IsNot Nothing Then
        ' An empty schema or a count of zero or less skips all checks, the table update, the data
        ' updates and the procedure rebuild, and the method still returns 0.
        If dtt.Columns.Count > 0 AndAlso lines > 0 Then
          ' Position counter, raised by one before each later column. Serie gets 0, Comprobante 1,
          ' PuntoEmision 2 and Secuencial 3, and NumOrdenColegio ends at 72. Positions are also
          ' consumed by columns that get no CheckFieldinTemplate call, so the numbers passed in
          ' are not consecutive.
          Dim no As Integer = 0
          colName = "Serie"
          ' Format form: the template's {0} receives the column name. A template with a
          ' placeholder above {0} would throw FormatException, since only one argument is
          ' supplied.
          cadena = String.Format(My.Resources.CONST_AUXSERIE, colName)
          referencia = My.Resources.CONST_CTMAXSERIE
          ' Contains on a DataColumnCollection matches names case-insensitively unless two columns
          ' differ only by case. A column named "serie" therefore counts as present.
          If Not dtt.Columns.Contains(colName) Then
            ' IIf returns the bare fragment while campos is still blank and otherwise prefixes
            ' CONST_MentaComa. With Serie and Monto both missing, campos becomes the Serie
            ' fragment and then the Serie fragment, the separator and the Monto fragment. Both IIf
            ' arms are evaluated each time, which has no side effects here.
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' Short overload: position, field type, column name, row count, resource text and a
          ' size, 10 here. It runs whether or not the column exists, so an existing column still
          ' goes through the template check.
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 10)

          no = no + 1
          colName = "Comprobante"
          ' Concatenated form: CONST_AUXSINGLEVAR, then the column name, then a type suffix.
          ' Comprobante and CodigoFiscal share the CONST_AUXCOMPROBANTE suffix, so editing it
          ' changes both definitions.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXCOMPROBANTE
          referencia = My.Resources.CONST_CTCOMPROBANTE
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' Long overload: the column name twice, then the row count, resource text, size 10, 112,
          ' True, 0 and a resource key given as a string literal. The literal is separate from the
          ' resource read into referencia, so renaming one does not update the other.
          CheckFieldinTemplate(no, FieldType.Texto, colName, colName, lines, referencia, 10, 112, True, 0, "CONST_CTCOMPROBANTE")

          no = no + 1
          colName = "PuntoEmision"
          ' CONST_AUXDBLQUOTE is the suffix for thirteen columns: PuntoEmision, Secuencial,
          ' DocumentoId, FechaAnio, FechaMes, FechaDia, Monto, Workflowstate, IdDetraccion,
          ' Enviando, IsLoteSin, PColegio and NumOrdenColegio.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTPUNTOEMISION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' A PuntoEmision column added here is not retyped later in this call. The conversion
          ' further down only sees columns that were in the snapshot.
          CheckFieldinTemplate(no, FieldType.Numero, colName, colName, lines, referencia, 0, 112, False, 0, "CONST_CTPUNTOEMISION")

          no = no + 1
          colName = "Secuencial"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTSECUENCIAL
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' Secuencial is position 3 and passes size 0, as every FieldType.Numero call in the
          ' short form does except TotalNetoXML, Header_SysKeyId, Status_ERP, DuplicateCheck and
          ' RetryCount, which pass 50.
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "DocumentoId"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTDOCUMENTOID
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' DocumentoId takes position 4.
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "CodigoFiscal"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXCOMPROBANTE
          referencia = My.Resources.CONST_CTCODIGOFISCAL
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' CodigoFiscal is position 5 and passes size 20, the same size as MotivoAnulacion.
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 20)

          no = no + 1
          colName = "ClienteCodigo"
          ' True selects CONST_AUXNUMERODOOZ and False selects CONST_AUXNUMERO. The same pair
          ' serves ProveedorCodigo, SelloCertificado, messageERP, CUFD, NumAprobAsignado,
          ' TransaccionSAP and AIU16OR18.
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXNUMERO, colName)
          End If
          referencia = My.Resources.CONST_CTNUMERO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' ClienteCodigo passes size 8000, like ClienteDescripcion and ProveedorCodigo.
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 8000)

          no = no + 1
          colName = "ClienteDescripcion"
          ' ClienteDescripcion is the only column built with the CONST_QUERVISUALIZACION suffix.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_QUERVISUALIZACION
          referencia = My.Resources.CONST_CTQUERVISUALIZACION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 8000)

          no = no + 1
          colName = "ProveedorCodigo"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXNUMERO, colName)
          End If
          referencia = My.Resources.CONST_CTPROVEEDORCODIGO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 8000)

          no = no + 1
          colName = "Fecha"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXFECHA
          referencia = My.Resources.CONST_CTFECHA
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' Fecha is position 9. Date columns pass size 0, except AIUI, which passes 400.
          CheckFieldinTemplate(no, FieldType.Fecha, colName, lines, referencia, 0)

          no = no + 1
          colName = "FechaAnio"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTFECHAANIO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' FechaAnio, FechaMes and FechaDia take positions 10, 11 and 12.
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "FechaMes"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTFECHAMES
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "FechaDia"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTFECHADIA
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "Monto"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTMONTO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "Original"
          ' CONST_AUXORIGINAL is the suffix for ten columns: Original, Anulado, ImpuestoTotal,
          ' DescuentoMonto, DescuentoPorciento, TipoComprobante, Pedimento, TotalNetoXML,
          ' Header_SysKeyId and Status_ERP.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTORIGINAL
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' FieldType.SINO is used by Original, Anulado and TipoComprobante.
          CheckFieldinTemplate(no, FieldType.SINO, colName, lines, referencia, 0)

          no = no + 1
          colName = "Notas"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNOTAS
          referencia = My.Resources.CONST_CTNOTAS
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' Notas is position 15 and passes size 120. The Notas data updates after the column pass
          ' run only if Notas was already in the snapshot.
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 120)

          no = no + 1
          colName = "Anulado"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTANULADO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.SINO, colName, lines, referencia, 0)

          no = no + 1
          colName = "FechaAnulacion"
          ' CONST_AUXFECHAANULACION is shared by FechaAnulacion, PFechaTraslado and FechaProceso.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXFECHAANULACION
          referencia = My.Resources.CONST_CTFECHAANULACION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Fecha, colName, lines, referencia, 0)

          no = no + 1
          colName = "MotivoAnulacion"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_MOTIVOANULACION
          referencia = My.Resources.CONST_CTMOTIVOANULACION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 20)

          no = no + 1
          colName = "Pendiente"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXPENDIENTE
          ' referencia comes from CONST_CTQuerModificar, while the call below passes the literal
          ' "CONST_CTPENDIENTE" as its key.
          referencia = My.Resources.CONST_CTQuerModificar
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' Pendiente is position 19 and uses the long overload with size 200, 400 in place of
          ' 112, and False.
          CheckFieldinTemplate(no, FieldType.Texto, colName, colName, lines, referencia, 200, 400, False, 0, "CONST_CTPENDIENTE")

          no = no + 1
          colName = "NumeroComprobante"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMEROCOMPROBANTE
          referencia = My.Resources.CONST_CTNUMEROCOMPROBANTE
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' NumeroComprobante is position 20. Its literal key "CONST_CTNROCOMPROBANTE" differs
          ' from the CONST_CTNUMEROCOMPROBANTE resource read into referencia.
          CheckFieldinTemplate(no, FieldType.Numero, colName, colName, lines, referencia, 0, 112, True, 0, "CONST_CTNROCOMPROBANTE")

          no = no + 1
          colName = "Retencion"
          ' CONST_AUXNUMEROCOMPROBANTE is the suffix for eight columns: NumeroComprobante,
          ' Retencion, ComprobantePadre_Id, Status, Bandera, SolicitudEnvio, IGV_Retenido and
          ' ReferenciaNo.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMEROCOMPROBANTE
          referencia = My.Resources.CONST_CTRETENCION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "ComprobantePadre_Id"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMEROCOMPROBANTE
          referencia = My.Resources.CONST_CTCOMPROBANTEPADRE_ID
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "Status"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMEROCOMPROBANTE
          referencia = My.Resources.CONST_CTSTATUS
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "Bandera"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMEROCOMPROBANTE
          referencia = My.Resources.CONST_CTBANDERA
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "SolicitudEnvio"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMEROCOMPROBANTE
          referencia = My.Resources.CONST_CTSOLICITUDENVIO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "IGV_Retenido"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMEROCOMPROBANTE
          referencia = My.Resources.CONST_CTIGV_RETENIDO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' IGV_Retenido is position 26. Its literal key "CONST_CTIGVRETENIDO" differs from the
          ' CONST_CTIGV_RETENIDO resource used for referencia.
          CheckFieldinTemplate(no, FieldType.Numero, colName, colName, lines, referencia, 0, 112, True, 0, "CONST_CTIGVRETENIDO")

          no = no + 1
          colName = "RUCDescazado"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXRUCDESCAZADO
          referencia = My.Resources.CONST_CTRUCDESCAZADO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "CadenaOriginal"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXCADENAORIGINAL
          referencia = My.Resources.CONST_CTCADENAORIGINAL
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' CadenaOriginal, CadenaSelloCertificado and SelloCertificado all pass size 1000.
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 1000)

          no = no + 1
          colName = "CadenaSelloCertificado"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXCADENASELLOCERTIFICADO
          referencia = My.Resources.CONST_CTCADENASELLOCERTIFICADO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 1000)

          no = no + 1
          colName = "SelloCertificado"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXNUMERO, colName)
          End If
          referencia = My.Resources.CONST_CTSELLOCERTIFICADO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 1000)

          no = no + 1
          colName = "ProveedorDescripcion"
          ' ProveedorDescripcion reuses CadenaOriginal's suffix, CONST_AUXCADENAORIGINAL, but
          ' passes size 4000.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXCADENAORIGINAL
          referencia = My.Resources.CONST_CTPROVEEDORDESCRIPCION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 4000)

          ' ImpuestoTotal, position 32, is only added to the table; no CheckFieldinTemplate call
          ' follows, yet its position is still consumed.
          no = no + 1
          colName = "ImpuestoTotal"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTIMPUESTOTOTAL
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If

          ' DescuentoMonto, position 33, is likewise only added to the table, and the counter
          ' moves past it.
          no = no + 1
          colName = "DescuentoMonto"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTDESCUENTOMONTO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If

          no = no + 1
          colName = "PFechaTraslado"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXFECHAANULACION
          referencia = My.Resources.CONST_CTPFECHATRASLADO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' PFechaTraslado is position 34.
          CheckFieldinTemplate(no, FieldType.Fecha, colName, lines, referencia, 0)

          no = no + 1
          colName = "PEmailTraslado"
          ' CONST_AUXPEMAILTRASLADO is a Format template, also used by RetryCount when ok is
          ' False.
          cadena = String.Format(My.Resources.CONST_AUXPEMAILTRASLADO, colName)
          referencia = My.Resources.CONST_CTPEMAILTRASLADO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 500)

          no = no + 1
          colName = "FechaPreaprobacionCole"
          ' CONST_AUXFECHAPREAPROBACIONCOLE also serves AIUI under both values of ok.
          cadena = String.Format(My.Resources.CONST_AUXFECHAPREAPROBACIONCOLE, colName)
          referencia = My.Resources.CONST_CTFECHAPREAPROBACIONCOLE
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Fecha, colName, lines, referencia, 0)

          no = no + 1
          colName = "PMotivoTraslado"
          ' CONST_AUXPMOTIVOTRASLADO also serves IGV18 and AIUU.
          cadena = String.Format(My.Resources.CONST_AUXPMOTIVOTRASLADO, colName)
          referencia = My.Resources.CONST_CTPMOTIVOTRASLADO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 50)

          no = no + 1
          colName = "NumAprobacionImpresion"
          ' CONST_AUXNUMAPROBACIONIMPRESION is the suffix for seven columns:
          ' NumAprobacionImpresion, NumControl, NumAprobacion, NumSerieEquipo, IGV17, RefSAT and
          ' Mode.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMAPROBACIONIMPRESION
          referencia = My.Resources.CONST_CTNUMAPROBACIONIMPRESION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 50)

          no = no + 1
          colName = "NumControl"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMAPROBACIONIMPRESION
          referencia = My.Resources.CONST_CTNUMCONTROL
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 50)

          no = no + 1
          colName = "NumAprobacion"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMAPROBACIONIMPRESION
          referencia = My.Resources.CONST_CTNUMAPROBACION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 50)

          no = no + 1
          colName = "NumSerieEquipo"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMAPROBACIONIMPRESION
          referencia = My.Resources.CONST_CTNUMSERIEEQUIPO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 50)

          no = no + 1
          colName = "ErrorLog"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXERRORLOG
          referencia = My.Resources.CONST_CTERRORLOG
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' ErrorLog is position 42 and passes size 500, the same as PEmailTraslado.
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 500)

          no = no + 1
          colName = "DescuentoPorciento"
          ' DescuentoPorciento, position 43, starts a run of four columns through AIU at 46 that
          ' are only added to the table. DescuentoPorciento and IGV17 are later passed by name to
          ' the revert procedure.
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTDESCUENTOPORCIENTO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If

          no = no + 1
          colName = "IGV17"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMAPROBACIONIMPRESION
          referencia = My.Resources.CONST_CTIGV17
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If

          no = no + 1
          colName = "IGV18"
          cadena = String.Format(My.Resources.CONST_AUXPMOTIVOTRASLADO, colName)
          referencia = My.Resources.CONST_CTIGV18
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If

          no = no + 1
          colName = "AIU"
          ' AIU is the only column built from CONST_AUXAIU, and it gets no template check.
          cadena = String.Format(My.Resources.CONST_AUXAIU, colName)
          referencia = My.Resources.CONST_CTAIU
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If

          no = no + 1
          colName = "TipoComprobante"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTTIPOCOMPROBANTE
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' TipoComprobante is position 47, the first template check after the four table-only
          ' columns.
          CheckFieldinTemplate(no, FieldType.SINO, colName, lines, referencia, 0)

          no = no + 1
          colName = "FechaProceso"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXFECHAANULACION
          referencia = My.Resources.CONST_CTFECHAPROCESO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Fecha, colName, lines, referencia, 0)

          no = no + 1
          colName = "RefSAT"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMAPROBACIONIMPRESION
          referencia = My.Resources.CONST_CTREFSAT
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 50)

          no = no + 1
          colName = "Pedimento"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTPEDIMENTO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 50)

          no = no + 1
          colName = "TotalNetoXML"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTTOTALNETOXML
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 50)

          no = no + 1
          colName = "Header_SysKeyId"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTHEADER_SYSKEYID
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' Header_SysKeyId is position 52 and passes size 50 with FieldType.Numero.
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 50)

          no = no + 1
          colName = "Mode"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMAPROBACIONIMPRESION
          referencia = My.Resources.CONST_CTMODE
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 50)

          no = no + 1
          colName = "ErrorMessage"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXERRORMESSAGE
          referencia = My.Resources.CONST_CTERRORMESSAGE
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' ErrorMessage passes size 2000, and Error_MessageX below passes 4000.
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 2000)

          no = no + 1
          colName = "Error_MessageX"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXERROR_MESSAGEX
          referencia = My.Resources.CONST_CTERROR_MESSAGEX
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 4000)

          no = no + 1
          colName = "ReferenciaNo"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXNUMEROCOMPROBANTE
          referencia = My.Resources.CONST_CTREFERENCIANO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "messageERP"
          ' messageERP, CUFD, NumAprobAsignado and TransaccionSAP take positions 57 to 60 and all
          ' pass Texto with size 4000.
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXNUMERO, colName)
          End If
          referencia = My.Resources.CONST_CTMESSAGEERP
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 4000)

          no = no + 1
          colName = "CUFD"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXNUMERO, colName)
          End If
          referencia = My.Resources.CONST_CTCUFD
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 4000)

          no = no + 1
          colName = "NumAprobAsignado"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXNUMERO, colName)
          End If
          referencia = My.Resources.CONST_CTNUMAPROBASIGNADO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 4000)

          no = no + 1
          colName = "TransaccionSAP"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXNUMERO, colName)
          End If
          referencia = My.Resources.CONST_CTTRANSACCIONSAP
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 4000)

          no = no + 1
          colName = "AIUI"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXFECHAPREAPROBACIONCOLE, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXFECHAPREAPROBACIONCOLE, colName)
          End If
          referencia = My.Resources.CONST_CTAIUI
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' AIUI is position 61, with FieldType.Fecha and size 400.
          CheckFieldinTemplate(no, FieldType.Fecha, colName, lines, referencia, 400)

          no = no + 1
          colName = "AIUU"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXPMOTIVOTRASLADO, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXPMOTIVOTRASLADO, colName)
          End If
          referencia = My.Resources.CONST_CTAIUU
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' AIUU, position 62, is the only column checked with FieldType.Clave.
          CheckFieldinTemplate(no, FieldType.Clave, colName, lines, referencia, 50)

          no = no + 1
          colName = "AIU16OR18"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXNUMERO, colName)
          End If
          referencia = My.Resources.CONST_CTAIU16OR18
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Texto, colName, lines, referencia, 4000)

          no = no + 1
          colName = "Status_ERP"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXORIGINAL
          referencia = My.Resources.CONST_CTSTATUS_ERP
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 50)

          no = no + 1
          colName = "DuplicateCheck"
          ' When ok is False, DuplicateCheck uses its own CONST_AUXDUPLICATECHECK template instead
          ' of CONST_AUXNUMERO.
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            cadena = String.Format(My.Resources.CONST_AUXDUPLICATECHECK, colName)
          End If
          referencia = My.Resources.CONST_CTDUPLICATECHECK
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 50)

          no = no + 1
          colName = "RetryCount"
          If ok = True Then
            cadena = String.Format(My.Resources.CONST_AUXNUMERODOOZ, colName)
          Else
            ' When ok is False, RetryCount takes the CONST_AUXPEMAILTRASLADO template, the same
            ' one PEmailTraslado uses.
            cadena = String.Format(My.Resources.CONST_AUXPEMAILTRASLADO, colName)
          End If
          referencia = My.Resources.CONST_CTRETRYCOUNT
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 50)

          no = no + 1
          colName = "Workflowstate"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTWORKFLOWSTATE
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "IdDetraccion"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTIDDETRACCION
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "Enviando"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTENVIANDO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "IsLoteSin"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTISLOTESIN
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "PColegio"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTPCOLEGIO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          no = no + 1
          colName = "NumOrdenColegio"
          cadena = My.Resources.CONST_AUXSINGLEVAR & colName & My.Resources.CONST_AUXDBLQUOTE
          referencia = My.Resources.CONST_CTNUMORDENCOLEGIO
          If Not dtt.Columns.Contains(colName) Then
            campos = campos & IIf(campos.Trim = String.Empty, cadena, My.Resources.CONST_MentaComa & cadena)
          End If
          ' NumOrdenColegio, position 72, is the last column checked. Seventy-three names are
          ' tested against the snapshot in all.
          CheckFieldinTemplate(no, FieldType.Numero, colName, lines, referencia, 0)

          ' The table name is resolved only now, through a new CLS_MAESTRA that is given this
          ' object's connection string. Every statement below is formatted with it.
          Dim tabla As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)

          ' When no column is missing, the update statement is skipped. The template checks above
          ' have already run regardless.
          If campos.Trim <> String.Empty Then
            ' All missing columns go in one statement: tabla fills {0} and the joined fragments
            ' fill {1}.
            sql = String.Format(My.Resources.QRY_UpdateXmlTemplate, tabla, campos)
            DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString, 9999)
          End If

          Dim qrys As New StringBuilder
          ' Keyed on the pre-update snapshot, so a Notas column created in this same call does not
          ' get these two updates until a later call.
          If dtt.Columns.Contains("Notas") Then

            qrys = New StringBuilder
            ' The two statements are sent as one batch, one per line, with tabla at {0}.
            qrys.AppendLine(String.Format(My.Resources.QRY_UpdateNotasTXTNULL, tabla))
            qrys.AppendLine(String.Format(My.Resources.QRY_UpdateNotasSYSTEMNULL, tabla))
            DataAccess.SqlHelper.ExecuteNonQuery(qrys.ToString, ConnectionString, 9999)
          End If


          If dtt.Columns.Contains("PuntoEmision") Then
            ' DataType is the .NET type the schema read reported. A column read as Int32 triggers
            ' the conversion query, and one read as String skips it.
            If GetType(String).Equals(dtt.Columns("PuntoEmision").DataType) = False Then
              sql = String.Format(My.Resources.QRY_UpdateXMLCTCOLUMNACONCAT, tabla, "PuntoEmision")
              DataAccess.SqlHelper.ExecuteNonQuery(sql, ConnectionString, 9999)
            End If
          End If

          ' A fresh builder so that the Notas statements are not sent again with the procedure
          ' batch.
          qrys = New StringBuilder

          ' Three drop-and-create pairs are sent in one batch, each drop followed by its create.
          ' This runs after the column update, so the procedures are created while the added
          ' columns exist. It runs on every call that passes the gate, even when nothing was
          ' added.
          qrys.AppendLine(String.Format(My.Resources.QRY_DropProcedureXmlTemplate, tabla))
          qrys.AppendLine(String.Format(My.Resources.QRY_CreateProcedureXmlTemplate_basic, tabla, "Comprobante", "PuntoEmision"))
          qrys.AppendLine(String.Format(My.Resources.QRY_DropProcedureXmlTemplate_Copy, tabla))
          ' Copy receives tabla at {0} and seven names at {1} to {7}. Revert receives the same
          ' seven plus IGV17 and DescuentoPorciento, at {1} to {9}.
          qrys.AppendLine(String.Format(My.Resources.QRY_CreateProcedureXmlTemplate_Copy, tabla, "Comprobante", "PuntoEmision", "Estado", "Fecha", "FechaDia", "Monto", "Original"))
          qrys.AppendLine(String.Format(My.Resources.QRY_DropProcedureXmlTemplate_revert, tabla))
          qrys.AppendLine(String.Format(My.Resources.QRY_CreateProcedureXmlTemplate_revert, tabla, "Comprobante", "PuntoEmision", "Estado", "Fecha", "FechaDia", "Monto", "Original", "IGV17", "DescuentoPorciento"))

          ' The procedure batch also passes 9999 as the extra argument, as the other statements
          ' built on tabla do.
          DataAccess.SqlHelper.ExecuteNonQuery(qrys.ToString, ConnectionString, 9999)
        End If
      End If

    Catch ex As Exception
      ' Every failure except one from the version query reaches the caller through this rethrow.
      ' Statements already executed before the failure are not undone by this method.
      Throw ex
    End Try

    ' Reached with result still 0, whether or not any columns or procedures were changed.
    Return result
  End Function

End Class
