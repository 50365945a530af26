' Builds the parenthesized, comma-separated value lists used by INSERT statements. One routine
' handles a payment's related-document detail; the other handles a foreign-trade record and its
' merchandise lines. Both fill a StringBuilder strictly by position: long runs of null
' placeholders come first, then the entity's own values, with text fields passed through sqlEscape
' and amounts formatted with the invariant culture. Neither routine opens a connection or keeps
' shared state; each returns a string and leaves running it to the caller. Every failure,
' including a Nothing argument, is printed to the console and rethrown as a plain Exception whose
' message starts with the same "Error en la generacion..." prefix.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text
Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO
#Region "Generate Script"

    ''' <summary>
    ''' Returns one tuple for a payment's related document. Only position ties a value to a column,
    ''' so adding, removing or reordering any Append shifts every later value into a different
    ''' column. A Nothing argument does not yield an empty string; it raises an exception that the
    ''' Catch below rewraps.
    ''' </summary>
    Public Function GetInsertDetailScriptPago(ByVal Detalle As EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado) As String

        Try
            If Detalle IsNot Nothing Then

                Dim sScript As New Text.StringBuilder()
                With Detalle

                    ' The format reuses argument {1} in two slots, so this single line emits the
                    ' four leading values of the tuple before the run of placeholders begins.
                    sScript.Append(String.Format("(null,{0},{1},{1},", "'", "null"))
                    ' This line and the twenty-nine after it each emit one null placeholder for a
                    ' column that the detail object does not supply.
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    ' The format string references only index {1}, so the "null" argument at index
                    ' 0 is ignored and only the escaped IdDocumento is written, followed by a
                    ' comma.
                    sScript.Append(String.Format("{1},", "null", LORVAVEX.EVRERA.Funciones.sqlEscape(.IdDocumento)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.NoDeControl)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Serie)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Folio)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.MonedaDR)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.MetodoDePagoDR)))
                    ' TipoCambioDR goes through sqlEscape like the text fields, unlike the four
                    ' amounts that follow, which are written without escaping.
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.TipoCambioDR)))
                    ' These amounts are formatted with the invariant culture, so 1234.5 is always
                    ' written as "1234.5".
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .NumParcialidad))
                    ' Invariant formatting matters because values are separated by commas. Under a
                    ' culture whose decimal separator is a comma, 1234.5 would become "1234,5" and
                    ' occupy two positions, pushing every later value one column to the right.
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .ImpSaldoAnt))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .ImpPagado))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .ImpSaldoInsoluto))
                    ' The ten Observaciones fields are escaped one by one in numeric order, and
                    ' that order is their column order.
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones2)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones3)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones4)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones5)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones6)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones7)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones8)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones9)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones10)))
                    ' The Extranumerico values are also appended raw, formatted with the invariant
                    ' culture.
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico2))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico3))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico4))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico5))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico6))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico7))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico8))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico9))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .Extranumerico10))

                    ' No separator follows the closing parenthesis, so whoever concatenates
                    ' several detail tuples must add its own.
                    sScript.Append(")")

                End With

                ' The built text is returned only when Detalle was present; the Else branch throws
                ' instead.
                Return sScript.ToString
            Else
                ' This exception is raised inside the Try, so the Catch below catches it at once.
                ' It surfaces as "Error en la generacion de la información de Facturas
                ' FoliosFacPersist: No hay un rango detalle".
                Throw New Exception("No hay un rango detalle")
            End If
        Catch ex As Exception
            ' Every failure is turned into a prefixed message that is written to standard output
            ' first. This includes a NullReferenceException raised while reading a property.
            Dim result As String = String.Format("Error en la generacion de la información de Facturas FoliosFacPersist: {0}", ex.Message)
            Console.WriteLine(result)
            ' The new Exception carries only the message text. The original exception is not
            ' attached as InnerException, so callers see neither its type nor its stack trace.
            Throw New Exception(result)

        End Try

    End Function
    ''' <summary>
    ''' Returns the header tuple for the foreign-trade record, followed by one tuple per merchandise
    ''' line. The header holds 104 positional values and each merchandise tuple holds 23. Emisor,
    ''' Propietario, Receptor, Destinatario, the Domicilio of Emisor, Receptor and Destinatario, and
    ''' Mercancias must all be non-Nothing. Otherwise a NullReferenceException is raised and
    ''' rewrapped by the Catch.
    ''' </summary>
    Public Function GetInsertCCEScript(ByVal CCE As Entity.CLS_ComercioExteriorInfo) As String

        Try
            If CCE IsNot Nothing Then

                Dim sScript As New Text.StringBuilder()
                With CCE
                    ' This opens with the same two values as the merchandise tuples below. Fifty
                    ' null placeholders follow, through the end of this run.
                    sScript.Append(String.Format("(null,{0},", "'"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    ' Upper-case NULL is the same SQL keyword as the lower-case entries around it,
                    ' so these two positions act like the other placeholders.
                    sScript.Append(String.Format("{0},", "NULL"))
                    sScript.Append(String.Format("{0},", "NULL"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    sScript.Append(String.Format("{0},", "null"))
                    ' This is the first entity value of the header. From here the order follows
                    ' the record's own fields, then Emisor, Propietario, Receptor and
                    ' Destinatario.
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Version)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.MotivoTraslado)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.TipoOperacion)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.ClaveDePedimento)))
                    ' CertificadoOrigen is inserted with String.Format under the current culture
                    ' and without sqlEscape, so its text is whatever its own formatting produces.
                    sScript.Append(String.Format("{0},", .CertificadoOrigen))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.NumCertificadoOrigen)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.NumeroExportadorConfiable)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Incoterm)))
                    ' Subdivision is written the same unescaped way as CertificadoOrigen, under
                    ' the current culture.
                    sScript.Append(String.Format("{0},", .Subdivision))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Observaciones)))
                    ' TipoCambioUSD and TotalUSD are formatted with the invariant culture.
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .TipoCambioUSD))
                    sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", .TotalUSD))
                    ' Emisor supplies its Curp, then ten Domicilio parts in the order Calle,
                    ' NumeroExterior, NumeroInterior, Colonia, Localidad, Referencia, Municipio,
                    ' Estado, Pais, CodigoPostal. Receptor and Destinatario repeat that same
                    ' address order below.
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Curp)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.Calle)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.NumeroExterior)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.NumeroInterior)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.Colonia)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.Localidad)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.Referencia)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.Municipio)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.Estado)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.Pais)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Emisor.Domicilio.CodigoPostal)))
                    ' Propietario contributes only two values and no address, so it is the only
                    ' party whose Domicilio is never read.
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Propietario.NumRegIdTrib)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Propietario.ResidenciaFiscal)))
                    ' Receptor writes Curp and NumRegIdTrib before its address, twelve values in
                    ' all.
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Curp)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.NumRegIdTrib)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.Calle)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.NumeroExterior)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.NumeroInterior)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.Colonia)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.Localidad)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.Referencia)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.Municipio)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.Estado)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.Pais)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Receptor.Domicilio.CodigoPostal)))
                    ' Destinatario is the only party whose Rfc and Nombre are written, giving four
                    ' identity values before its address.
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.NumRegIdTrib)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Rfc)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Curp)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Nombre)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.Calle)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.NumeroExterior)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.NumeroInterior)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.Colonia)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.Localidad)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.Referencia)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.Municipio)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.Estado)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.Pais)))
                    sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(.Destinatario.Domicilio.CodigoPostal)))
                    ' The header ends with the literal '0' and no trailing comma, making it the
                    ' last of the 104 values.
                    sScript.Append("'0'")
                    sScript.Append(")")

                    ' Declared outside the loop and used as its control variable; each iteration
                    ' overwrites it with the next merchandise item.
                    Dim Merc As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia
                    ' Each merchandise tuple is appended after the header's closing parenthesis.
                    ' An empty Mercancias collection yields only the header tuple, while a Nothing
                    ' collection makes For Each throw.
                    For Each Merc In .Mercancias
                        sScript.Append(String.Format("(null,{0},", "'"))

                        ' Ten null placeholders come before the merchandise's own values, after
                        ' the two opening values.
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", "null"))
                        sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(Merc.NoIdentificacion)))
                        sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(Merc.FraccionArancelaria)))
                        ' CantidadAduana, ValorUnitarioAduana and ValorDolares are appended raw
                        ' with the invariant culture.
                        sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", Merc.CantidadAduana))
                        ' UnidadAduana sits between CantidadAduana and ValorUnitarioAduana, so it
                        ' is escaped while its neighbours are written raw.
                        sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(Merc.UnidadAduana)))
                        sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", Merc.ValorUnitarioAduana))
                        sScript.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},", Merc.ValorDolares))
                        ' Only the element at index 0 of DescripcionesEspecificas is read, so
                        ' additional descriptions are not written. A merchandise item with no
                        ' description makes this index access throw, and the Catch rewraps that.
                        sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(Merc.DescripcionesEspecificas(0).Marca)))
                        sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(Merc.DescripcionesEspecificas(0).Modelo)))
                        sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(Merc.DescripcionesEspecificas(0).SubModelo)))
                        sScript.Append(String.Format("{0},", LORVAVEX.EVRERA.Funciones.sqlEscape(Merc.DescripcionesEspecificas(0).NumeroSerie)))
                        ' The literal '0' closes each merchandise tuple as it closes the header,
                        ' giving 23 values per merchandise row.
                        sScript.Append("'0'")

                        sScript.Append(")")
                    Next
                End With

                ' The result is the header tuple followed by the merchandise tuples, in the order
                ' For Each enumerates Mercancias.
                Return sScript.ToString
            Else
                ' This uses the same message text as GetInsertDetailScriptPago, so after
                ' rewrapping both routines report a Nothing argument identically.
                Throw New Exception("No hay un rango detalle")
            End If
        Catch ex As Exception
            ' This rewraps the same way as the detail routine: the message goes to the console and
            ' is rethrown as a new Exception carrying only the message.
            Dim msg As String = String.Format("Error en la generacion de la información de Facturas FoliosFacPersist: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)

        End Try

    End Function

#End Region
End Class
End Namespace
