' Updates one stored record from a CLS_gMaestraInfo by turning its properties into a list of
' CLS_FieldValues entries, each pairing a Global.p.a value with a property value and a
' ModEnums.FieldType, and handing that list to UpdateinBook with the record's ID. Before saving,
' it asks CLS_MAESTRA for a header table name, keeps it in the class field _bookTable, and saves
' only when that name is not blank. Date properties are sent only when they pass a year cut-off,
' and Boolean properties are sent as 1 or 0. Option Strict Off lets the Object results of IIf and
' the CDate conversions pass into CLS_FieldValues without explicit casts.
Option Strict Off
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace Data
Partial Public Class CLS_gMaestraDAL



    ''' <summary>
    ''' Returns UpdateinBook's result when a save happens and 0 otherwise, so a caller cannot tell a
    ''' null argument from a blank table name by the return value alone.
    ''' </summary>
    Public Overridable Function Update(gMaestraInfo As CLS_gMaestraInfo) As Integer
        Try
            ' A Nothing argument skips all work and falls through to the final Return 0 without
            ' raising an error.
            If gMaestraInfo IsNot Nothing Then
                With gMaestraInfo
                    ' The order of entries follows the Add calls, and optional date entries are
                    ' simply left out of the list rather than sent as empty values.
                    Dim fields As New List(Of CLS_FieldValues)
                    ' The test is strictly greater than 1 Jan 1901, so that exact date is skipped,
                    ' while a value such as 5 Mar 2020 is added.
                    If gMaestraInfo.FechaTimbrado > #1/1/1901# Then fields.Add(New CLS_FieldValues(Global.p.a(917064432), CDate(gMaestraInfo.FechaTimbrado), ModEnums.FieldType.TypeDateTime))
                    fields.Add(New CLS_FieldValues(Global.p.a(917062968), gMaestraInfo.Folio, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917064388), gMaestraInfo.Iva, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917076109), gMaestraInfo.Origen, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102529), gMaestraInfo.IdPDF, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917056412), gMaestraInfo.RazonSocialEmisor, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917056356), gMaestraInfo.RazonSocialReceptor, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917056334), gMaestraInfo.RFCEmisor, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917056350), gMaestraInfo.RFCReceptor, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917062956), gMaestraInfo.Serie, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917065071), gMaestraInfo.Subtotal, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917065084), gMaestraInfo.Total, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917077756), gMaestraInfo.uuid, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917055540), gMaestraInfo.XML, ModEnums.FieldType.TypeString))
                    ' ID travels twice: as an entry in the field list and as the separate key
                    ' argument passed to UpdateinBook below.
                    fields.Add(New CLS_FieldValues(Global.p.a(917142529), gMaestraInfo.ID, ModEnums.FieldType.TypeInteger))
                    fields.Add(New CLS_FieldValues(Global.p.a(917076120), gMaestraInfo.TipoComprobante, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102588), gMaestraInfo.AgrupacionId, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917050734), gMaestraInfo.Año, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917059410), gMaestraInfo.Mes, ModEnums.FieldType.TypeString))
                    ' IIf evaluates both branches and returns Object, so True becomes 1 and False
                    ' becomes 0 for a numeric column; IsValid and CanceladoContabilizado use the
                    ' same pattern.
                    fields.Add(New CLS_FieldValues(Global.p.a(917055255), IIf(gMaestraInfo.Cancelado, 1, 0), ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917066874), gMaestraInfo.Moneda, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917056288), gMaestraInfo.TipoDeCambio, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102557), gMaestraInfo.Informacion, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917050747), IIf(gMaestraInfo.IsValid, 1, 0), ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917056307), gMaestraInfo.ClaveNomina, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917056261), gMaestraInfo.TipoNomina, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917075520), gMaestraInfo.PeriodicidadPago, ModEnums.FieldType.TypeString))
                    ' This cut-off differs from FechaTimbrado's: any date in 1901 passes here but
                    ' not there. CDate of Nothing yields the default Date, whose year is 1, so
                    ' that case is skipped instead of failing.
                    If CDate(gMaestraInfo.FechaPago).Year > 1900 Then fields.Add(New CLS_FieldValues(Global.p.a(917062241), CDate(gMaestraInfo.FechaPago), ModEnums.FieldType.TypeDateTime))
                    If CDate(gMaestraInfo.FechaFacturacion).Year > 1900 Then fields.Add(New CLS_FieldValues(Global.p.a(917056439), CDate(gMaestraInfo.FechaFacturacion), ModEnums.FieldType.TypeDateTime))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102511), IIf(gMaestraInfo.CanceladoContabilizado, 1, 0), ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102474), gMaestraInfo.AcuseCancelado, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102481), gMaestraInfo.ISHPorcentaje, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102437), gMaestraInfo.ISHImporte, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917067194), gMaestraInfo.Descuento, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917050920), gMaestraInfo.Sucursal, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917056441), gMaestraInfo.VersionCFDI, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917071562), gMaestraInfo.FormaDePago, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917076435), gMaestraInfo.MetodoDePago, ModEnums.FieldType.TypeString))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102389), gMaestraInfo.MontoPago, ModEnums.FieldType.TypeNumeric))
                    fields.Add(New CLS_FieldValues(Global.p.a(917102325), gMaestraInfo.LugarExpedicion, ModEnums.FieldType.TypeString))
                    ' A fresh CLS_MAESTRA is created on every call, so no lookup state is carried
                    ' over between updates except _bookTable.
                    Dim gMaestraTable As New CLS_MAESTRA
                    ' The same _lookupConnectionString string is used for the table-name lookup and for the save.
                    gMaestraTable.ConnectionString = _lookupConnectionString
                    ' _bookTable is a class field, so each call overwrites it with the latest lookup
                    ' result.
                    _bookTable = gMaestraTable.GetHeaderTableName(Global.p.a(917102267))
                    ' A blank or whitespace-only table name means nothing is written and the
                    ' method returns 0.
                    If Not String.IsNullOrWhiteSpace(_bookTable) Then
                        ' The same Global.p.a key used for the table-name lookup is passed again
                        ' here, together with the connection string used for the lookup.
                        Return UpdateinBook(Global.p.a(917102267), fields, Nothing, gMaestraInfo.ID, _lookupConnectionString)
                    End If
                End With
            End If
        Catch ex As System.Exception
            ' Only the message survives the rethrow. The original exception type, such as
            ' SqlException, its inner exception and its stack trace are not passed to callers.
            Throw New Exception(ex.Message)
        End Try
        ' Reached when the argument is Nothing or the table lookup returned a blank name.
        Return 0
    End Function
End Class
End Namespace
