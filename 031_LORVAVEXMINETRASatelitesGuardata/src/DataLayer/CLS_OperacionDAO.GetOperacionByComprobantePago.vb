' Loads one payment header from the PagoEncabezado table by document number, maps its columns onto
' a CLS_OperacionInfo, then attaches its detail lines through GetOperacionDetailPago. A non-blank
' ConnString passed by the caller is used for both the header query and the detail call; otherwise
' both use the class ConnectionString. The result is Nothing when the number does not parse or no
' row matches.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Utils
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Xml.Serialization
Imports System.Globalization
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Integration
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Combustibles

Namespace DataLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Propiedades Generales"

    ''' <summary>
    ''' Shared and read-only with no initializer here; the method below sets BookName on the
    ''' returned object itself instead of reading this property.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String

#End Region

#Region "Metodos para el tipo de Libro COMPLEMENTO DE PAGOS"

    Public Function GetOperacionByComprobantePago(ByVal Num_Doc As String, Optional ByVal ConnString As String = "") As CLS_OperacionInfo
        Try
            Dim lObject As CLS_OperacionInfo = Nothing
            Dim TableName As String = "PagoEncabezado"
            Dim numDocValue As Long
            ' Integer style with the invariant culture allows surrounding whitespace and a leading
            ' sign but rejects separators and decimals, so "1,234" or "12.0" returns Nothing
            ' without querying. Only the parsed Long is written into the SQL text.
            If Not Long.TryParse(Num_Doc, NumberStyles.Integer, CultureInfo.InvariantCulture, numDocValue) Then
                Return lObject
            End If
            ' The num_doc > 0 condition means a parsed zero or negative value, such as "-5", finds
            ' no row and the method returns Nothing.
            Dim sSQL As String = String.Format("select * from {0} where (num_doc > 0) and (num_doc = {1})", TableName, numDocValue.ToString(CultureInfo.InvariantCulture))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSQL, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))


            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' If several rows share the number, only the first is mapped.
                Dim row As DataRow = dt.Rows(0)
                lObject = New CLS_OperacionInfo
                ' Column conversions are not guarded alike: CInt overflows above Int32.MaxValue
                ' and CDate throws on a DBNull date, while ToString on a DBNull text column yields
                ' an empty string.
                lObject.Id = CInt(row("num_doc"))
                lObject.FechaFactura = CDate(row("FechaPago"))
                ' Missing values get different placeholders: "." for the payment form, a single
                ' space for RFC and RazonSocial, and an empty string for the related-CFDI fields.
                lObject.FormaPago = CStr(IIf(Not IsDBNull(row("FormaDePagoP")), row("FormaDePagoP").ToString, "."))
                lObject.Moneda = row("MonedaP").ToString.Trim
                lObject.Paridad = CDec(IIf(Not IsDBNull(row("TipoCambioP")), row("TipoCambioP"), 0))
                ' A null IdSucursal becomes 0; otherwise its text goes through CInt, so "12"
                ' becomes 12.
                lObject.Sucursal.Id = CInt(IIf(Not IsDBNull(row("IdSucursal")), row("IdSucursal").ToString, 0))
                lObject.Receptor.RFC = CStr(IIf(Not IsDBNull(row("RFC")), row("RFC").ToString, " "))
                lObject.Receptor.RazonSocial = CStr(IIf(Not IsDBNull(row("RazonSocial")), row("RazonSocial").ToString, " "))
                lObject.NumCtaPago = CStr(row("CuentaPago").ToString.Trim)
                lObject.BookName = "PagoEncabezado"
                lObject.NumeroControl = row("NoDeControl").ToString.Trim
                lObject.Observaciones1 = row("Observaciones").ToString.Trim
                lObject.Observaciones2 = row("Observaciones2").ToString.Trim
                lObject.Observaciones3 = row("Observaciones3").ToString.Trim
                lObject.Observaciones4 = row("Observaciones4").ToString.Trim
                lObject.Observaciones5 = row("Observaciones5").ToString.Trim
                lObject.Observaciones6 = row("Observaciones6").ToString.Trim
                lObject.Observaciones7 = row("Observaciones7").ToString.Trim
                lObject.Observaciones8 = row("Observaciones8").ToString.Trim
                lObject.Observaciones9 = row("Observaciones9").ToString.Trim
                lObject.Observaciones10 = row("Observaciones10").ToString.Trim
                ' The unsuffixed Extranumerico column feeds ExtraNumerico1; suffixes 2 to 10 map
                ' one to one, each defaulting to 0.
                lObject.ExtraNumerico1 = CDec(IIf(Not IsDBNull(row("Extranumerico")), row("Extranumerico"), 0))
                lObject.ExtraNumerico2 = CDec(IIf(Not IsDBNull(row("Extranumerico2")), row("Extranumerico2"), 0))
                lObject.ExtraNumerico3 = CDec(IIf(Not IsDBNull(row("Extranumerico3")), row("Extranumerico3"), 0))
                lObject.ExtraNumerico4 = CDec(IIf(Not IsDBNull(row("Extranumerico4")), row("Extranumerico4"), 0))
                lObject.ExtraNumerico5 = CDec(IIf(Not IsDBNull(row("Extranumerico5")), row("Extranumerico5"), 0))
                lObject.ExtraNumerico6 = CDec(IIf(Not IsDBNull(row("Extranumerico6")), row("Extranumerico6"), 0))
                lObject.ExtraNumerico7 = CDec(IIf(Not IsDBNull(row("Extranumerico7")), row("Extranumerico7"), 0))
                lObject.ExtraNumerico8 = CDec(IIf(Not IsDBNull(row("Extranumerico8")), row("Extranumerico8"), 0))
                lObject.ExtraNumerico9 = CDec(IIf(Not IsDBNull(row("Extranumerico9")), row("Extranumerico9"), 0))
                lObject.ExtraNumerico10 = CDec(IIf(Not IsDBNull(row("Extranumerico10")), row("Extranumerico10"), 0))
                lObject.Propina = CDec(IIf(Not IsDBNull(row("TotalPropina")), row("TotalPropina"), 0))
                lObject.GranTotal = CDec(IIf(Not IsDBNull(row("GranTotalPago")), row("GranTotalPago"), 0))
                lObject.TipoRelacionCFDIRelacionado = CStr(IIf(Not IsDBNull(row("TipoRelacionCFDIRelacionado")), row("TipoRelacionCFDIRelacionado"), ""))
                lObject.UUIDCFDIRelacionado = CStr(IIf(Not IsDBNull(row("UUIDCFDIRelacionado")), row("UUIDCFDIRelacionado"), ""))

                ' Details are keyed by the Integer Id from num_doc and use the same connection
                ' choice as the header, so both come from one database.
                lObject.Detalle = Me.GetOperacionDetailPago(lObject.Id, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
            End If

            Return lObject

        Catch ex As Exception
            ' Any failure in parsing, querying, mapping or loading details reaches the caller, so
            ' no partly filled object is returned.
            Throw ex
        End Try
    End Function

#End Region

End Class

End Namespace
