' Builds two pieces of script text from entity objects: a payment header row built from a
' CLS_InterphasePago, and a detail line built from a CLS_OperacionDetalleInfo. Each method first
' appends a list of column-name pieces, then a list of value pieces in exactly the same order, so
' the two lists must stay paired position by position. All fixed text, both the format strings and
' the names, is obtained through p.a calls keyed by numbers, while the values come from the
' entity's properties, most of the text ones routed through sqlEscape. Both methods share the same
' error shape: a Nothing argument raises an exception inside the Try, and every failure is caught,
' written to the console and rethrown as a new Exception with a reformatted message.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA

Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO

#Region "Pago"

        ''' <summary>
        ''' Takes one payment object and returns the finished header text; it needs no prior calls
        ''' or shared state beyond the p.a and sqlEscape members of this partial class.
        ''' </summary>
        Public Function GetInsertHeaderScriptPago(ByVal SQLOperationInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_InterphasePago) As String

            Dim operacion As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_InterphasePago
            Try

                ' A Nothing argument skips all building and goes to the Throw in the Else branch,
                ' which the Catch below then rewraps like any other failure.
                If Not SQLOperationInfo Is Nothing Then
                    ' The builder is local to each call, so repeated or concurrent calls do not
                    ' share partial output.
                    Dim resultado As New StringBuilder
                    operacion = SQLOperationInfo
                    ' The first name uses a different format from the rest, so it can carry the
                    ' opening text of the name list; every later name reuses one shared format, so
                    ' they can be reordered among themselves without changing the punctuation.
                    resultado.Append(String.Format(p.a(917432746), p.a(917056441)))
                    ' This block appends 59 name pieces counting the first one, and the value
                    ' block below also appends 59 pieces; inserting a column means adding one name
                    ' here and one value at the matching position below.
                    resultado.Append(String.Format(p.a(917375521), p.a(917233795)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917233889)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917064480)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917074375)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917074385)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917143092)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917062241)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917062257)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917062210)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917063221)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917211641)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917062188)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917062193)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917062151)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917063146)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917063167)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917063109)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917063083)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917063101)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917063050)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917063064)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917062224)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917376220)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917432707)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917432727)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917376164)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917376136)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917376156)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917376103)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917431901)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917432688)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917143064)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917077148)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917004775)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917056170)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917056177)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917056132)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917056107)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917364648)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917364671)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917364610)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917364585)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917364604)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917357186)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917357206)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917357181)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917357120)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917357143)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917357114)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917357057)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917357076)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917358075)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917358030)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917376073)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917035965)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917035935)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917128156)))
                    resultado.Append(String.Format(p.a(917375521), p.a(917434479)))
                    ' Appended once with no format arguments, this fixed piece separates the name
                    ' list from the value list.
                    resultado.Append(p.a(917431854))

                    ' Text values share one format and, except NoDeControl, pass through sqlEscape
                    ' first; numeric values further down use a different format and are formatted
                    ' directly.
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Version)))
                    resultado.Append(String.Format(p.a(917431870), operacion.NoDeControl))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.CuentaPago)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.EmisorRFC)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.RFC)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.RazonSocial)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.ReceptorEmail)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.FechaPago)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.FormaDePagoP)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.MonedaP)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.TipoCambioP)))
                    ' IdSucursal is converted with CStr so it can go through sqlEscape and the
                    ' text format like the string properties around it.
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(CStr(operacion.IdSucursal))))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.NumOperacion)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.RfcEmisorCtaOrd)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.NomBancoOrdExt)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.CtaOrdenante)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.RfcEmisorCtaBen)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.CtaBeneficiario)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.TipoCadPago)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.CertPago)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.CadPago)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.SelloPago)))
                    ' Monto is the first value to use the numeric format; the entries after it
                    ' with literal 0 or String.Empty fill columns this object does not carry, so
                    ' their positions still line up with the name list.
                    resultado.Append(String.Format(p.a(917377660), operacion.Monto))
                    ' These fixed values are written on every call whatever the payment object
                    ' holds, for example 0 for the saldo and payment-number columns named in the
                    ' trailing comments.
                    resultado.Append(String.Format(p.a(917377660), 0)) '@PagoPadreAplicacionSaldo
                    resultado.Append(String.Format(p.a(917377660), 0)) '@NumeroPago
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(String.Empty))) '@ID_Pago       
                    resultado.Append(String.Format(p.a(917377660), 0))  ''@IdOperacionRecepcionPago
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(String.Empty))) ''@Automatica
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(String.Empty))) ''@Cancelable
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(String.Empty))) ''@CancelableCancelados
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(String.Empty))) ''@EstatusCancelación
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(String.Empty))) ''@AcuseCancelación
                    ' The file name, status and ten observation fields are escaped text, in the
                    ' same order as their names in the list above.
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.FacturakFileNameTXT)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Estatus)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones2)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones3)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones4)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones5)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones6)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones7)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones8)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones9)))
                    resultado.Append(String.Format(p.a(917431870), sqlEscape(operacion.Observaciones10)))
                    ' The ten Extranumerico properties are formatted directly with the numeric
                    ' format, numbered 1 to 10 in step with their column names.
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico)) ''@Extranumerico
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico2)) ''@Extranumerico2
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico3)) ''@Extranumerico3
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico4)) ''@Extranumerico4
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico5)) ''@Extranumerico5
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico6)) ''@Extranumerico6
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico7)) ''@Extranumerico7
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico8)) ''@Extranumerico8
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico9)) ''@Extranumerico9
                    resultado.Append(String.Format(p.a(917377660), operacion.Extranumerico10)) ''@Extranumerico10
                    ' ERPProcesado has its own format string, different from both the text and the
                    ' numeric ones.
                    resultado.Append(String.Format(p.a(917252432), operacion.ERPProcesado)) ''@ERPProcesado
                    ' The two related-CFDI values share a format of their own, separate from the
                    ' general text format, though both still go through sqlEscape.
                    resultado.Append(String.Format(p.a(917432667), sqlEscape(operacion.TipoRelacionCFDIRelacionado))) ''@TipoRelacionCFDIRelacionado
                    resultado.Append(String.Format(p.a(917432667), sqlEscape(operacion.UUIDCFDIRelacionado)))
                    resultado.Append(String.Format(p.a(917377660), operacion.IDCliente))
                    ' The last value uses its own format, which may carry trailing text; If maps
                    ' the esEditable flag to the Integer 1 or 0, so True is written as 1.
                    resultado.Append(String.Format(p.a(917377608),
                    If(operacion.esEditable, 1, 0)))

                    ' Closes the value list; the header ends with this piece, whereas the detail
                    ' method ends with a literal closing parenthesis.
                    resultado.Append(p.a(917434388))
                    ' Clearing the local only drops this method's reference; the caller's object
                    ' is not changed.
                    operacion = Nothing

                    Return resultado.ToString
                Else
                    ' Because this is inside the Try, the message is reformatted by the Catch
                    ' before it reaches the caller.
                    Throw New Exception(p.a(916992397))
                End If

            Catch ex As Exception
                ' The original message is embedded in a new text, printed, and thrown as a plain
                ' Exception, so callers see only that message and not the original exception type.
                Dim errorText As String = String.Format(p.a(917432662), ex.Message)
                Console.WriteLine(errorText)
                Throw New Exception(errorText)
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Builds one detail line; Order is not read from the detail object but is written as the
        ''' line number, so callers choose the numbering, for example 1, 2, 3 for successive lines.
        ''' </summary>
        Public Function GetInsertDetailScript(ByVal Detalle As CLS_OperacionDetalleInfo, ByVal Order As Integer) As String
            Dim ValuesList As StringBuilder
            Dim Det As CLS_OperacionDetalleInfo
            Try
                ' A Nothing detail goes to the Throw below and is rewrapped by the Catch.
                If Not Detalle Is Nothing Then

                    ValuesList = New StringBuilder
                    Det = Detalle
                    ' The first name piece has its own format; the rest share another.
                    ValuesList.Append(String.Format(p.a(917432592), p.a(917068675)))

                    ' The six names in this branch (product key, unit key and the IVA and ISR
                    ' retention fields) are written only when ClaveProdServ is set, and the value
                    ' block repeats the same test, so a detail either has all six names and values
                    ' or none of them.
                    If Det.ClaveProdServ IsNot Nothing Then
                        ValuesList.Append(String.Format(p.a(917132666), p.a(917070336)))
                        ValuesList.Append(String.Format(p.a(917132666), p.a(917070848)))
                        ValuesList.Append(String.Format(p.a(917132666), p.a(917432073)))
                        ValuesList.Append(String.Format(p.a(917132666), p.a(917432085)))
                        ValuesList.Append(String.Format(p.a(917132666), p.a(917432060)))
                        ValuesList.Append(String.Format(p.a(917132666), p.a(917432000)))
                    End If
                    ' These 40 names are always written; with ClaveProdServ set the name list
                    ' holds 1 + 6 + 40 = 47 entries, otherwise 41.
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917435242)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917010986)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917074906)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917376271)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917376293)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917435289)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917067757)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917351848)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917001861)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917364508)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917001833)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917178346)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917435258)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917179259)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917074767)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917056170)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917056177)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917056132)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917056107)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917364648)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917364671)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917364610)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917364585)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917364604)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917332751)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917332730)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917332649)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917332612)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917332595)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917333318)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917333301)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917333216)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917333215)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917333133)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917033142)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917033094)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917033067)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917333139)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917432019)))
                    ValuesList.Append(String.Format(p.a(917132666), p.a(917332146))) 'cfdirelacionado

                    ' Cantidad takes the first value slot with its own format, matching the first
                    ' name written above.
                    ValuesList.Append(String.Format(p.a(917432566), Det.Cantidad))
                    ' Must use the same condition as the name block; when ClaveProdServ is
                    ' Nothing, ClaveUnidad and the retention amounts are left out even if they
                    ' hold values.
                    If Det.ClaveProdServ IsNot Nothing Then
                        ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.ClaveProdServ)))
                        ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.ClaveUnidad)))
                        ValuesList.Append(String.Format(p.a(917045834), Det.IVARetPorcentaje))
                        ValuesList.Append(String.Format(p.a(917045834), Det.IVARetImporte))
                        ValuesList.Append(String.Format(p.a(917045834), Det.ISRRetPorcentaje))
                        ValuesList.Append(String.Format(p.a(917045834), Det.ISRRetImporte))
                    End If
                    ' From here the values follow the 40 always-present names in order, starting
                    ' with the line number taken from Order.
                    ValuesList.Append(String.Format(p.a(917045834), Order)) 'Linea
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Codigo)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Descripcion)))
                    ValuesList.Append(String.Format(p.a(917045834), Det.DescuentoImporte))
                    ValuesList.Append(String.Format(p.a(917045834), Det.DescuentoPorciento))
                    ' Unlike its neighbours this piece is fixed text with no detail property;
                    ' counting it as one entry, the always-written values come to 40, the same as
                    ' the always-written names.
                    ValuesList.Append(p.a(917432540))
                    ' Amounts and rates are formatted directly, while text properties such as
                    ' Identificacion and Observaciones pass through sqlEscape.
                    ValuesList.Append(String.Format(p.a(917045834), Det.Importe))
                    ValuesList.Append(String.Format(p.a(917045834), Det.IvaImporte))
                    ValuesList.Append(String.Format(p.a(917045834), Det.IvaPorciento))
                    ValuesList.Append(String.Format(p.a(917045834), Det.IepsImporte))
                    ValuesList.Append(String.Format(p.a(917045834), Det.IepsPorcentaje))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Identificacion)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Unidades))) '@Unidad      
                    ValuesList.Append(String.Format(p.a(917045834), Det.ValorUnitario))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones2)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones3)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones4)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones5)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones6)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones7)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones8)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones9)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Observaciones10)))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico1))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico2))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico3))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico4))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico5))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico6))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico7))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico8))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico9))
                    ValuesList.Append(String.Format(p.a(917045834), Det.ExtraNumerico10))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.Pedimento)))
                    ' FhaPedimento is formatted directly by String.Format, not through sqlEscape,
                    ' unlike the pedimento number and customs fields around it.
                    ValuesList.Append(String.Format(p.a(917045834), Det.FhaPedimento))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.AduanaPedimento)))
                    ValuesList.Append(String.Format(p.a(917045834), sqlEscape(Det.CuentaPredial)))
                    ' IIf returns Object and evaluates both branches; either way each flag is
                    ' written as 1 for True and 0 for False.
                    ValuesList.Append(String.Format(p.a(917045834), IIf(Det.ExcluirDelCFD, 1, 0)))
                    ValuesList.Append(String.Format(p.a(917045834), IIf(Det.ExcluirDeImpresion, 1, 0)))
                    ' The closing parenthesis ends the value list, so no further values can be
                    ' appended after this point.
                    ValuesList.Append(")"c)
                    ' Clearing the local leaves the caller's detail object untouched.
                    Det = Nothing
                    Return ValuesList.ToString

                Else
                    ' This throw happens inside the Try, so it reaches the caller rewrapped with
                    ' the detail method's own error format.
                    Throw New Exception(p.a(917432483))
                End If

            Catch ex As Exception
                ' This uses a different format from the header's handler, so the two methods'
                ' failures can be told apart on the console and in the rethrown message.
                Dim errorText As String = String.Format(p.a(917432418), ex.Message)
                Console.WriteLine(errorText)
                Throw New Exception(errorText)
            End Try

        End Function
    End Class

End Namespace
