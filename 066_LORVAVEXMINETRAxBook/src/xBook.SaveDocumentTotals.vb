' Shared helpers of xBook that read and write fields of Book.Detalle_ITEM; each takes the book and
' a sender, never reads sender, and returns True to let processing go on or False to stop it.
' SaveDocumentTotals works out a discount, a tax amount and an accumulated total from the item's
' fields, writes them back, and then subtracts five deduction fields from that total.
' FillDocumentHeader and EnsureDocumentFields look up a header row for a name held in the item,
' keyed by the folio of document 1 of a fixed book, and copy columns of that row into the item.
' One column that FillDocumentHeader copies is the same field SaveDocumentTotals reads into
' tneto_no_iva, so a value copied there becomes the tax percentage. Book is typed Object, so every
' member call is resolved at run time.
#Region "Imports"

Imports LORVAVEX.MINETRA.CoreFoundation.libDATA.BusinessLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.tools
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation


#End Region

Partial Public Class xBook
#Region "Metodos_de_Acceso_a_Datos_Catalogos"


    ''' <summary>
    ''' Works only through the item's fields. It returns True after all writes succeed, and False
    ''' after showing a message if any step throws.
    ''' </summary>
    Private Shared Function SaveDocumentTotals(ByVal Book As Object, ByVal sender As Object) As Boolean
        Try
            Dim tas_dscto As Double = 0
            Dim tas_imp As Double = 0
            Dim ttas_tas_dscto_importeacumulado As Double = 0
            Dim tneto_iva As Double = 0
            Dim tneto_no_iva As Double = 0
            Dim tineto_no_iva As Double = 0
            ' as_dscto_tipo picks the discount branch below, and as_imp_t picks how tas_imp is
            ' obtained.
            Dim tas_dscto_tipo As String = Book.Detalle_ITEM.GetFieldValue("as_dscto_tipo").ToString.Trim
            Dim ttas_dscto_cantidad As Double = 0
            ' This conversion has no Try of its own, so a blank or non-numeric as_dscto_cantidad
            ' goes to the outer Catch and nothing is written.
            ttas_dscto_cantidad = CDbl(Book.Detalle_ITEM.GetFieldValue("as_dscto_cantidad").ToString.Trim)
            Dim tas_imp_t As String = Book.Detalle_ITEM.GetFieldValue("as_imp_t").ToString.Trim
            ' Each numeric field is read inside its own Try, so a blank or unparsable value counts
            ' as 0 instead of aborting the whole save.
            Try
                tas_dscto = CDbl(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699753)).ToString.Trim)
            Catch
                tas_dscto = 0
            End Try


            Try
                tineto_no_iva = CDbl(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078658510)).ToString.Trim)
            Catch
                tineto_no_iva = 0
            End Try

            Try
                tneto_no_iva = CDbl(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078705788)).ToString.Trim)
            Catch
                tneto_no_iva = 0
            End Try

            ' The tas_imp read here is kept only when as_imp_t is not "PORCIENTO"; the "PORCIENTO"
            ' branch replaces it.
            Try
                tas_imp = CDbl(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078705747)).ToString.Trim)
            Catch
                tas_imp = 0
            End Try

            ' A tipo matching none of the three branches leaves tneto_iva at 0, the same result as
            ' the first branch.
            If (tas_dscto_tipo = StringLookup.dc(1078657395)) Then
                'TYPE 1
                tneto_iva = 0

            ElseIf (tas_dscto_tipo = "PORCIENTO") Then
                ' For example, tas_dscto 200 with as_dscto_cantidad 10 gives 200 * 0.10 = 20.
                tneto_iva = tas_dscto * (ttas_dscto_cantidad / 100)

            ElseIf (tas_dscto_tipo = StringLookup.dc(1078701405)) Then
                'TYPE 3
                tneto_iva = ttas_dscto_cantidad
            End If


            If (tas_imp_t = "PORCIENTO") Then


                ' The rate applies to the amount left after the discount: (200 - 20) * (16 / 100)
                ' = 28.8 when tneto_no_iva is 16.
                tas_imp = (tas_dscto - tneto_iva) * (tneto_no_iva / 100)

                ' Calls a method named by the looked-up string on Detalle_ITEM at run time,
                ' passing the tas_imp field key and True; the "VALOR" branch passes False instead.
                CallByName(Book.Detalle_ITEM, StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078705747), True)


            ElseIf (tas_imp_t = "VALOR") Then
                CallByName(Book.Detalle_ITEM, StringLookup.dc(1078657877), CallType.Method, StringLookup.dc(1078705747), False)
            End If


            ' With the figures above and tineto_no_iva at 0, the total is 200 + 28.8 - 20 + 0 =
            ' 208.8.
            ttas_tas_dscto_importeacumulado = tas_dscto + tas_imp - tneto_iva + tineto_no_iva

            ' Each value is rounded to 5 decimals and stored as text.
            Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078699753), Math.Round(tas_dscto, 5).ToString)
            Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078699669), Math.Round(tneto_iva, 5).ToString)
            Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078705747), Math.Round(tas_imp, 5).ToString)
            Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078699711), Math.Round(ttas_tas_dscto_importeacumulado, 5).ToString)


            ' Reads back the stored total, so the deductions start from the rounded value rather
            ' than the unrounded variable.
            Dim rSubtotal As Double = CDbl(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699711)))
            ' A blank deduction field counts as 0. IIf evaluates both arguments, but CDbl only
            ' converts the chosen one.
            Dim rDeduccion1 As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699690)))), 0, Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699690))))
            Dim rDeduccion2 As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699615)))), 0, Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699615))))
            Dim rDeduccion3 As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699600)))), 0, Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699600))))
            Dim rDeduccion4 As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699587)))), 0, Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699587))))
            Dim rDeduccion5 As Double = CDbl(IIf(String.IsNullOrEmpty(CStr(Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699630)))), 0, Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078699630))))
            ' This result is not rounded; for example, 208.8 minus deductions totalling 8.8 gives
            ' 200.
            Dim rIva As Double = rSubtotal - rDeduccion1 - rDeduccion2 - rDeduccion3 - rDeduccion4 - rDeduccion5
            Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078699549), rIva.ToString)


            Return (True)

        Catch ex As Exception
            ' No Return follows, so after the message the function ends and returns False.
            MsgBox(String.Format(StringLookup.dc(1078712394), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns True without any lookup when the name field is blank. It returns False when no
    ''' header row matches or when an error occurs.
    ''' </summary>
    Private Shared Function FillDocumentHeader(ByVal Book As Object, ByVal sender As Object) As Boolean
        Try


            Dim documentName As String = Book.Detalle_ITEM.GetFieldValue(StringLookup.dc(1078708795)).ToString.Trim

            If (documentName <> String.Empty) Then

                Dim doc As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim clsDoc As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(doc.GetBook(StringLookup.dc(1078658196)))
                ' Reads the folio from the first row of dtEnc for document 1; an empty table
                ' throws and ends in the Catch.
                clsDoc.SetNumDocto(1)
                Dim current_folio As Integer = CInt(clsDoc.dtEnc.Rows(0).Item(StringLookup.dc(1078658222)))

                ' Single quotes in the name are doubled so that it stays inside a quoted literal
                ' in the formatted text.
                Dim clsHead As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(StringLookup.dc(1078712346), String.Format(StringLookup.dc(1078712321), documentName.Replace("'", "''"), current_folio.ToString))
                If (clsHead.HeaderTable IsNot Nothing AndAlso clsHead.HeaderTable.Rows.Count > 0) Then

                    ' Copies five columns from the first matching row into item fields of the same
                    ' names; existing values are overwritten.
                    Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078698062), clsHead.HeaderTable.Rows(0).Item(StringLookup.dc(1078698062)))
                    Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078705852), clsHead.HeaderTable.Rows(0).Item(StringLookup.dc(1078705852)))
                    Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078713297), clsHead.HeaderTable.Rows(0).Item(StringLookup.dc(1078713297)))
                    Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078658280), clsHead.HeaderTable.Rows(0).Item(StringLookup.dc(1078658280)))
                    Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078705788), clsHead.HeaderTable.Rows(0).Item(StringLookup.dc(1078705788)))

                    Return (True)

                Else
                    ' When no row matches, the item is left unchanged and False stops processing.
                    MsgBox(StringLookup.dc(1078713283))
                    Return (False)
                End If


            Else
                Return (True)
            End If


        Catch ex As Exception
            MsgBox(String.Format(StringLookup.dc(1078713235), ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same lookup pattern as FillDocumentHeader, keyed by as_part. It fills as_part1 and one more
    ''' field only when as_part1 is still blank.
    ''' </summary>
    Private Shared Function EnsureDocumentFields(ByVal Book As Object, ByVal sender As Object) As Boolean
        Try


            Dim partidaName As String = Book.Detalle_ITEM.GetFieldValue("as_part").ToString.Trim
            Dim partidaName1 As String = Book.Detalle_ITEM.GetFieldValue("as_part1").ToString.Trim()

            If (partidaName <> String.Empty) Then

                Dim doc As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim clsDoc As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(doc.GetBook(StringLookup.dc(1078658196)))
                clsDoc.SetNumDocto(1)
                ' Here the folio column is named literally rather than looked up.
                Dim current_folio As Integer = CInt(clsDoc.dtEnc.Rows(0).Item("f_lorvavex"))

                Dim clsHead As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(StringLookup.dc(1078712346), String.Format(StringLookup.dc(1078713167), partidaName.Replace("'", "''"), current_folio))
                If (clsHead.HeaderTable IsNot Nothing AndAlso clsHead.HeaderTable.Rows.Count > 0) Then

                    ' A value already present in as_part1 is kept. The method returns True whether
                    ' or not it copies anything.
                    If (partidaName1.Trim() = String.Empty) Then
                        Book.Detalle_ITEM.SetFieldValue("as_part1", clsHead.HeaderTable.Rows(0).Item("as_part1"))
                        Book.Detalle_ITEM.SetFieldValue(StringLookup.dc(1078713116), clsHead.HeaderTable.Rows(0).Item(StringLookup.dc(1078713116)))
                    End If

                    Return (True)

                Else
                    ' No matching row means the partida is not open, so False is returned.
                    MsgBox("La partida no esta Abierta.")
                    Return (False)
                End If


            Else
                Return (True)
            End If


        Catch ex As Exception
            MsgBox(String.Format("Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Matches the other helpers' signature and accepts unconditionally.
    ''' </summary>
    Private Shared Function AlwaysAccept(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return (True)
    End Function


#End Region

End Class
