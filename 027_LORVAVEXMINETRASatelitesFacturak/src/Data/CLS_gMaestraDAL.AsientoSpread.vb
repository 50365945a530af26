' Builds one long statement text from fixed pieces and a few runtime values, saves a copy through
' CLS_FileAccess.WriteTextFile and returns it to the caller. The values come from three header
' table names and two book Ids looked up by label, the caller's FP and Tipo_Tram, and the login of
' the current global user. Tipo chooses between arms at many points: some tests single out
' CLIENTE, others ACREEDOR or PROVEEDOR, and two large sections are added only for the latter
' pair. All lookups finish before any text is appended, because the appends reuse those values
' many times. A failed save is only shown in a dialog, while any earlier failure is shown and then
' rethrown.
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data
Partial Public Class CLS_gMaestraDAL

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Returns the text for one FP and Tipo; connectionString only configures the two lookup
    ''' objects, and nothing here runs the text against a database. Tipo is compared with the names
    ''' of TipoComprobanteFenreVik members, so a caller passes the ToString of CLIENTE, ACREEDOR or
    ''' PROVEEDOR. Any other value, Nothing included, matches none of them and takes the
    ''' non-matching arm of every test, a mix of pieces that none of the three named types produces.
    ''' </summary>
    Private Function ObtenerSentencia_AsientoSpread(ByVal FP As String, ByVal Tipo As String, ByVal connectionString As String, ByVal Tipo_Tram As String) As String
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        ' This Try covers the table and book lookups as well as the text building. A failed
        ' lookup, including a Nothing result from GetBook, ends in the message box below, after
        ' which the exception is rethrown to the caller.
        Try

            ' SentenciaSQL only ever grows by appending, so the order of the appends below is the
            ' order of the final text, and moving a group of appends moves its piece in the
            ' result.
            Dim SentenciaSQL As String
            ' MyDCHeader turns a book label into that book's header table name. It gets the same
            ' connection string as MyBLBook, so the table names and the book Ids are read through
            ' one connection setting.
            Dim MyDCHeader As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = connectionString}

            ' Each of the three table names is fetched once per call and then reused at every
            ' place it is formatted in, so all of its uses in one call carry the same value.
            Dim Libro_CxP As String
            Dim Libro_CxC As String
            Dim Libro_Tram As String

            ' The header lookups run in a fixed order: "CUENTAS POR PAGAR", then "CUENTAS POR
            ' COBRAR", then "TRAMITADOR". If one of them fails, the ones after it never run and no
            ' text is appended.
            Libro_CxP = MyDCHeader.GetHeaderTableName("CUENTAS POR PAGAR")
            Libro_CxC = MyDCHeader.GetHeaderTableName("CUENTAS POR COBRAR")
            Libro_Tram = MyDCHeader.GetHeaderTableName("TRAMITADOR")

            ' MyBLBook is asked for the same labels as the header lookups above, so each table
            ' name and its matching Id come from one label string. Each Id is read straight off
            ' the returned record.
            Dim MyBLBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = connectionString}
            Dim MyeBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            ' Both Ids are fetched for every Tipo, but ID_Libro_CxC and Libro_CxC enter the text
            ' only inside the ACREEDOR/PROVEEDOR sections. The "CUENTAS POR COBRAR" book must
            ' therefore resolve even when Tipo is CLIENTE, or the call ends in the outer Catch.
            Dim ID_Libro_CxP As Integer = MyBLBook.GetBook("CUENTAS POR PAGAR").Id
            Dim ID_Libro_CxC As Integer = MyBLBook.GetBook("CUENTAS POR COBRAR").Id

            ' The text starts from a fresh value here. In the opening pieces Libro_CxP is the only
            ' runtime value.
            SentenciaSQL = ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            ' Each String.Format call below gets zero to three arguments, numbered from index 0 in
            ' the order written. A placeholder whose index is not below the argument count makes
            ' String.Format throw FormatException, which the outer Catch shows and rethrows, so
            ' keep format strings and argument lists in step.
            SentenciaSQL &= String.Format("", Libro_CxP) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""

            ' First Tipo split. Both arms pass the same arguments in the same positions: FP, then
            ' Libro_CxP, then FP with Tipo_Tram. Any difference between CLIENTE and the rest at
            ' this point lies only in the format strings, and a new argument has to be added to
            ' both arms to keep them aligned.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString() Then
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                ' Where FP and Tipo_Tram go in together, FP is index 0 and Tipo_Tram index 1. This
                ' pairing keeps the same order at every place it appears in the method.
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            End If

            ' From here up to the CLIENTE-only piece the appended text is the same for every Tipo.
            ' Only two values vary it: the current login and Libro_Tram.
            SentenciaSQL &= ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            ' The login is read from the global user object at this point instead of being passed
            ' in. Two calls with equal arguments can therefore return different text when
            ' different users are logged in. Each later use reads the global again rather than
            ' keeping a local copy.
            SentenciaSQL &= String.Format("", LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            ' Libro_Tram is the "TRAMITADOR" table name fetched once at the top. It appears in
            ' eleven format calls across the method, five of them inside the ACREEDOR/PROVEEDOR
            ' sections, and all of them use that one value.
            SentenciaSQL &= String.Format("", Libro_Tram) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            ' This piece is appended only for CLIENTE. ACREEDOR, PROVEEDOR and any other Tipo go
            ' straight on to the Libro_CxP/FP piece, so their text is one piece shorter here.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString() Then
                SentenciaSQL &= String.Format("") & ""
            End If
            ' Here the table name comes first: Libro_CxP is index 0 and FP index 1. That is the
            ' reverse of where FP sits in the FP/Tipo_Tram pairs, so keep this order if the format
            ' string is edited.
            SentenciaSQL &= String.Format("", Libro_CxP, FP) & ""
            ' This test names ACREEDOR and PROVEEDOR, so CLIENTE falls into the Else together with
            ' any unrecognised Tipo. Example: "PROVEEDOR" takes the Else of the CLIENTE test above
            ' but the first arm here, while "CLIENTE" takes the first arm above and the Else here.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            End If
            ' Both arms pass FP, then Libro_CxP, then Libro_CxP with Tipo_Tram. Unlike the first
            ' CLIENTE split, the last call here pairs Tipo_Tram with the table name rather than
            ' with FP, again with the table name at index 0.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString() Then
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            End If
            ' In this section Libro_CxP appears once at the start and Libro_Tram twice further on.
            ' Every other piece takes no arguments, so it adds the same characters on every call.
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            SentenciaSQL &= String.Format("", Libro_CxP) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("", Libro_Tram) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("", Libro_Tram) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            ' Neither arm passes an argument, so only the chosen fixed piece differs between
            ' ACREEDOR/PROVEEDOR and the rest. On every path FP follows right after it.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("") & ""
            Else
                SentenciaSQL &= String.Format("") & ""
            End If
            SentenciaSQL &= String.Format("", FP) & ""
            ' Both arms take Libro_CxP at index 0 and Tipo_Tram at index 1.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            ' Payables triple: ID_Libro_CxP at index 0, the login at 1 and Libro_CxP at 2. This
            ' triple comes back several times in the same order. The receivables triples further
            ' down use the order table, Id, login instead, so copying a format string from one
            ' kind to the other would put the wrong value in each slot.
            SentenciaSQL &= String.Format("", ID_Libro_CxP, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, Libro_CxP) & ""
            ' Right after each payables triple comes a Tipo split whose arms both take FP and
            ' Tipo_Tram. The same split follows every triple in the method.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            End If
            ' The Id of the "CUENTAS POR PAGAR" book closes this group on its own. It is the
            ' Integer from GetBook, turned into text by String.Format.
            SentenciaSQL &= String.Format("", ID_Libro_CxP) & ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            ' This large section is appended only for ACREEDOR and PROVEEDOR. CLIENTE and any
            ' other Tipo get the short Else at its end instead. Here the receivables values
            ' Libro_CxC and ID_Libro_CxC are used for the first time. Example trace: "ACREEDOR"
            ' appends everything down to this section's Libro_CxP/FP/Tipo_Tram tail, while
            ' "CLIENTE" appends only the five Else pieces.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' The section opens with FP, then Libro_CxP, then Libro_CxP with Tipo_Tram, the
                ' same argument layout as the CLIENTE splits in the shared part.
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' After Libro_CxP, a long run follows in which Libro_Tram is the only value
                ' inserted. All the other pieces are fixed.
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' Within this section Libro_Tram appears three times, each time from the single
                ' lookup made at the top.
                SentenciaSQL &= String.Format("", Libro_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' This group takes FP, then Libro_CxP with Tipo_Tram, and then, after two fixed
                ' pieces, the payables triple with its Id, all in the argument orders described
                ' for the shared part.
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", ID_Libro_CxP, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, Libro_CxP) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxP) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' Another run of FP, Libro_CxP, then Libro_CxP with Tipo_Tram, with the same
                ' layout as this section's opening group.
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
                SentenciaSQL &= ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' The second login in this section. As elsewhere, it is read from the global at
                ' this point in the build.
                SentenciaSQL &= String.Format("", LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' The argument order matches the shared part: table name before FP in the first
                ' pair, FP before Tipo_Tram in the second, then Libro_CxP on its own.
                SentenciaSQL &= String.Format("", Libro_CxP, FP) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' Libro_Tram again, in the third long fixed run of this section.
                SentenciaSQL &= String.Format("", Libro_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' This group takes FP, then Libro_CxP with Tipo_Tram, then the payables triple,
                ' its Tipo split and the payables Id. The two receivables groups after it reuse
                ' the same shape with the receivables values.
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", ID_Libro_CxP, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, Libro_CxP) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxP) & ""
                SentenciaSQL &= String.Format("") & ""
                ' First of three receivables groups. Each one formats Libro_CxC, then FP with
                ' Tipo_Tram, then a receivables triple, then an FP/Tipo_Tram split, then
                ' ID_Libro_CxC on its own. The third group differs only in its fixed pieces: one
                ' before its table name and one fewer before its triple.
                SentenciaSQL &= String.Format("", Libro_CxC) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' Receivables triple: Libro_CxC at index 0, ID_Libro_CxC at 1 and the login at 2.
                ' This is not the Id, login, table order of the payables triples.
                SentenciaSQL &= String.Format("", Libro_CxC, ID_Libro_CxC, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxC) & ""
                ' Second receivables group. It passes the same arguments in the same positions as
                ' the first.
                SentenciaSQL &= String.Format("", Libro_CxC) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxC, ID_Libro_CxC, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxC) & ""
                SentenciaSQL &= String.Format("") & ""
                ' Third receivables group, with the same argument positions as the two before it.
                SentenciaSQL &= String.Format("", Libro_CxC) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxC, ID_Libro_CxC, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxC) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' Tail of the ACREEDOR/PROVEEDOR section. The Else below ends with the same
                ' sequence of argument lists: Libro_CxP, FP, a fixed piece, then FP with
                ' Tipo_Tram. Both paths therefore close this part with the same values, and only
                ' the number of fixed pieces before them differs.
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            Else
                ' For CLIENTE and any other Tipo, these five appends take the place of the whole
                ' section above, so neither receivables value is formatted on this path.
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= ""
            ' Another CLIENTE split. Both arms pass FP, then Libro_CxP, then Libro_CxP with
            ' Tipo_Tram.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString() Then
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            ' Shared section again, appended for every Tipo. It has Libro_CxP at its start and
            ' Libro_Tram once further on, and all its other pieces are fixed.
            SentenciaSQL &= String.Format("", Libro_CxP) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("", Libro_Tram) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            ' From here the layout repeats the earlier shared section: a split with no arguments,
            ' FP, a Libro_CxP/Tipo_Tram split, then the payables triple followed by its Tipo split
            ' and the payables Id.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("") & ""
            Else
                SentenciaSQL &= String.Format("") & ""
            End If
            SentenciaSQL &= String.Format("", FP) & ""
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= ""
            ' Payables triple again, in the order ID_Libro_CxP, login, Libro_CxP.
            SentenciaSQL &= String.Format("", ID_Libro_CxP, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, Libro_CxP) & ""
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= String.Format("", ID_Libro_CxP) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            ' Unlike the earlier CLIENTE splits, the Else here has one more piece than the CLIENTE
            ' arm, so the text for ACREEDOR, PROVEEDOR and other values grows by an extra piece at
            ' this point.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString() Then
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
            End If
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            ' A long shared run whose only values are the login and Libro_Tram, the same pattern
            ' as the first run after the opening.
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            ' The login enters once in this run, read from the global as before.
            SentenciaSQL &= String.Format("", LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("", Libro_Tram) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            ' As in the first shared section, CLIENTE alone gets an extra piece before the
            ' Libro_CxP/FP pair.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString() Then
                SentenciaSQL &= String.Format("") & ""
            End If
            SentenciaSQL &= String.Format("", Libro_CxP, FP) & ""
            ' This time the ACREEDOR/PROVEEDOR arm appends one more piece after FP and Tipo_Tram,
            ' while the Else has only the pair.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
            Else
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            ' Another CLIENTE split with FP, then Libro_CxP, then Libro_CxP with Tipo_Tram in both
            ' arms.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString() Then
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            ' A shared run appended for every Tipo. Libro_CxP appears at its start and Libro_Tram
            ' once near the end.
            SentenciaSQL &= String.Format("", Libro_CxP) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("", Libro_Tram) & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= String.Format("") & ""
            ' The same sequence as the two earlier shared tails: a no-argument split, FP, a
            ' table/Tipo_Tram split, the payables triple, its split and the payables Id.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("") & ""
            Else
                SentenciaSQL &= String.Format("") & ""
            End If
            SentenciaSQL &= String.Format("", FP) & ""
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= ""
            SentenciaSQL &= String.Format("", ID_Libro_CxP, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, Libro_CxP) & ""
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            Else
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
            End If
            SentenciaSQL &= String.Format("", ID_Libro_CxP) & ""
            ' Second section only for ACREEDOR and PROVEEDOR. It has no Else, so for CLIENTE and
            ' any other Tipo nothing is added here and the text goes straight to the closing
            ' pieces. Like the first such section, it ends with three receivables groups.
            If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                SentenciaSQL &= ""
                SentenciaSQL &= ""
                ' It opens with FP, then Libro_CxP, then Libro_CxP with Tipo_Tram, followed by
                ' Libro_CxP alone at the start of a long run.
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
                SentenciaSQL &= ""
                SentenciaSQL &= ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' The login, then Libro_Tram, are the only values in this run. Both are read the
                ' same way as in the shared sections.
                SentenciaSQL &= String.Format("", LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' The same pair orders as in the first ACREEDOR/PROVEEDOR section: Libro_CxP
                ' before FP, then FP before Tipo_Tram, then Libro_CxP on its own.
                SentenciaSQL &= String.Format("", Libro_CxP, FP) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' FP, then Libro_CxP with Tipo_Tram, then the payables triple, its split and the
                ' payables Id, in the same positions used throughout.
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", ID_Libro_CxP, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login, Libro_CxP) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxP) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' One more FP, Libro_CxP, Libro_CxP with Tipo_Tram group before the receivables
                ' groups start.
                SentenciaSQL &= String.Format("", FP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP) & ""
                SentenciaSQL &= String.Format("", Libro_CxP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                ' Three receivables groups follow, with the same argument layout as in the first
                ' section: table name, FP with Tipo_Tram, the triple in table, Id, login order, a
                ' split, then ID_Libro_CxC.
                SentenciaSQL &= String.Format("", Libro_CxC) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxC, ID_Libro_CxC, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxC) & ""
                SentenciaSQL &= String.Format("", Libro_CxC) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxC, ID_Libro_CxC, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxC) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxC) & ""
                SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                SentenciaSQL &= String.Format("") & ""
                SentenciaSQL &= String.Format("", Libro_CxC, ID_Libro_CxC, LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) & ""
                If Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.ACREEDOR.ToString() Or Tipo = CLS_gMaestraInfo.TipoComprobanteFenreVik.PROVEEDOR.ToString() Then
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                Else
                    SentenciaSQL &= String.Format("", FP, Tipo_Tram) & ""
                End If
                SentenciaSQL &= String.Format("", ID_Libro_CxC) & ""
            End If
            ' Closing pieces appended for every Tipo. None of them takes a runtime value.
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            SentenciaSQL &= String.Format("") & ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""
            SentenciaSQL &= ""

            ' The save has its own Try so that a failed write is only reported. The text built so
            ' far is still returned. Only failures before this point reach the outer Catch.
            Try
                ' The file write gets the same complete text that is returned below. When the
                ' write succeeds, the saved copy and the result are identical.
                CLS_FileAccess.WriteTextFile("", SentenciaSQL.ToString())
            Catch ex As Exception
                ' The dialog shows the exception message and execution then reaches the Return.
                ' The caller gets no sign that the save failed.
                MessageBox.Show("" & ex.Message.ToString(), "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ' ToString on a String yields that string's value, so the result is exactly the text
            ' appended above.
            Return SentenciaSQL.ToString()

        Catch ex As Exception
            ' After this dialog the exception is rethrown, so the caller learns of the failure
            ' and does not go on without the text.
            MessageBox.Show(ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Throw
        End Try

    End Function

End Class
End Namespace
