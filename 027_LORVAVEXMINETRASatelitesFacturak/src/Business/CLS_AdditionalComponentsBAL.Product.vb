' Turns the line items (conceptos) of a comprobante XML file into new rows for the product
' catalog, and then saves them or merges them into another dataset. GetProductFromXML reads the
' file text and picks the 3.2 or the 3.3/4.0 object model by searching that text for namespaces
' and a version attribute. It then loads the file and adds one header-table row for each item code
' that is neither in the catalog nor already in the result. Each SaveProduct overload calls the
' matching GetProductFromXML and then either writes the rows through the dataset's Update or
' merges them into a caller's dataset. The overloads that take a transaction run their catalog
' lookups and their write inside it, while the others use the inherited connection string.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace Business
    Partial Public Class CLS_AdditionalComponentsBAL


        Partial Public Class eProduct
            Inherits CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL

            ''' <summary>
            ''' Builds a dataset of the products in the file at XmlPath that the catalog lacks,
            ''' looking up all codes in one FindByCodes call. It returns Nothing when the text
            ''' matches none of the known namespaces or when the path is empty. Any failure during
            ''' loading or lookup is rethrown as a plain Exception that carries only the original
            ''' message.
            ''' </summary>
            Public Function GetProductFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim CLS_ComprobanteInfo As New CLS_ComprobanteInfo
                ' The text is read only to choose the object model; the model itself is loaded
                ' again from the path by LoadFromFile.
                Dim str As String = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)
                CLS_ComprobanteInfo.CFDXML = str
                Dim CFDXML As String = CLS_ComprobanteInfo.CFDXML


                ' 3.2 and 3.3 share the namespace, so a text with it is read as 3.2 only when it
                ' carries no 3.3 version attribute.
                If InStr(1, CFDXML, cfdv3_2.Comprobante.Namespace) > 0 AndAlso InStr(1, CFDXML, "Version=""3.3""") = 0 AndAlso InStr(1, CFDXML, "Version='3.3'") = 0 Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' New rows go into this dataset's HeaderTable, and nothing is written
                            ' to the database inside this method.
                            Dim BookDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(eProduct.HEADER_TABLE_NAME, eProduct.SubsetCode, Nothing, MyBase.ConnectionString)
                            Dim ComprobanteConcepto As cfdv3_2.ComprobanteConcepto
                            Dim noIdentificacion As String

                            ' Holds the distinct escaped codes, with an empty code standing as
                            ' "No.Id.", so the catalog is queried once for the whole file.
                            ' Contains is case-sensitive, so "ab" and "AB" are both sent.
                            Dim AllCodes As New List(Of String)

                            For Each cc As cfdv3_2.ComprobanteConcepto In Comprobante.Conceptos
                                Dim escapedId As String = Funciones.sqlEscape(cc.noIdentificacion)
                                noIdentificacion = If(Not String.IsNullOrEmpty(escapedId), escapedId, "No.Id.")

                                If Not AllCodes.Contains(noIdentificacion) Then
                                    AllCodes.Add(noIdentificacion)
                                End If
                            Next

                            ' A separate catalog object that gets only this instance's connection
                            ' string runs the lookup.
                            Dim Producto As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = MyBase.ConnectionString}
                            Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo)
                            ' One query covers every code, and the returned list is matched in
                            ' memory by the loop below.
                            Productos = Producto.FindByCodes(AllCodes)


                            For Each cc As cfdv3_2.ComprobanteConcepto In Comprobante.Conceptos
                                ComprobanteConcepto = cc
                                ' The escaped code is written back into the item, so the stored
                                ' row, the filter string and the comparison all use the same text
                                ' that was sent to FindByCodes.
                                ComprobanteConcepto.noIdentificacion = Funciones.sqlEscape(ComprobanteConcepto.noIdentificacion)
                                Dim noIdentificacioncMostrar As String = If(Not String.IsNullOrEmpty(ComprobanteConcepto.noIdentificacion), ComprobanteConcepto.noIdentificacion, "No.Id.")
                                ' The catalog match ignores case by comparing upper-cased codes,
                                ' so an item coded "a1" is skipped when the catalog holds "A1".
                                If Not Productos.Exists(Function(x) x.Code.ToUpper = noIdentificacioncMostrar.ToUpper) Then
                                    Dim dr As DataRow()
                                    ' Guards against items that repeat a code within one file,
                                    ' because the later item finds the row added by the earlier
                                    ' one. Example: items coded "X", "", "X", "" with an empty
                                    ' catalog give two rows, "X" and "No.Id.", each filled from
                                    ' the first item that carries that code.
                                    dr = BookDataSet.HeaderTable.Select("Codigo = '" & noIdentificacioncMostrar & "'")
                                    If dr Is Nothing OrElse dr.Count <= 0 Then
                                        Dim Row As DataRow
                                        Row = BookDataSet.HeaderTable.NewRow
                                        Row("Codigo") = noIdentificacioncMostrar
                                        Row("Unidad") = ComprobanteConcepto.unidad
                                        Row("Descripcion") = ComprobanteConcepto.descripcion
                                        Row("Precio") = ComprobanteConcepto.valorUnitario
                                        BookDataSet.HeaderTable.Rows.Add(Row)
                                    End If

                                End If
                            Next

                            Return BookDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, CFDXML, cfdv3_3.Comprobante.Namespace) Or InStr(1, CFDXML, cfdv4.Comprobante.Namespace) Then

                    ' Reached when the text has the 3.3 or the 4.0 namespace, or has the 3.2
                    ' namespace together with a 3.3 version attribute. The two InStr positions are
                    ' combined with the integer Or, which is non-zero, and therefore True, when
                    ' either namespace is found. Files with the 4.0 namespace are also loaded
                    ' through the 3.3 model.
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim BookDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(eProduct.HEADER_TABLE_NAME, eProduct.SubsetCode, Nothing, MyBase.ConnectionString)
                            Dim ComprobanteConcepto As cfdv3_3.ComprobanteConcepto
                            Dim noIdentificacion As String

                            Dim AllCodes As New List(Of String)

                            For Each cc As cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos
                                Dim escapedId As String = Funciones.sqlEscape(cc.NoIdentificacion)
                                noIdentificacion = If(Not String.IsNullOrEmpty(escapedId), escapedId, "No.Id.")
                                If Not AllCodes.Contains(noIdentificacion) Then
                                    AllCodes.Add(noIdentificacion)
                                End If
                            Next

                            Dim Producto As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = MyBase.ConnectionString}
                            Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo)
                            Productos = Producto.FindByCodes(AllCodes)

                            For Each cc As cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos
                                ComprobanteConcepto = cc
                                ' Same in-place escape as in the 3.2 branch, so row, filter and
                                ' lookup share one form of the code.
                                ComprobanteConcepto.NoIdentificacion = Funciones.sqlEscape(ComprobanteConcepto.NoIdentificacion)
                                Dim noIdentificacioncMostrar As String = If(Not String.IsNullOrEmpty(ComprobanteConcepto.NoIdentificacion), ComprobanteConcepto.NoIdentificacion, "No.Id.")
                                If Not Productos.Exists(Function(x) x.Code.ToUpper = noIdentificacioncMostrar.ToUpper) Then
                                    Dim dr As DataRow()
                                    dr = BookDataSet.HeaderTable.Select("Codigo = '" & noIdentificacioncMostrar & "'")
                                    If dr Is Nothing OrElse dr.Count <= 0 Then
                                        ' Items whose ClaveProdServ is exactly "SIN IMPUESTOS"
                                        ' never become products. The 3.2 branch and the
                                        ' transactional overload do not apply this filter.
                                        If ComprobanteConcepto.ClaveProdServ <> "SIN IMPUESTOS" Then
                                            Dim Row As DataRow
                                            Row = BookDataSet.HeaderTable.NewRow
                                            Row("Codigo") = noIdentificacioncMostrar
                                            Row("Unidad") = ComprobanteConcepto.Unidad
                                            Row("Descripcion") = ComprobanteConcepto.Descripcion
                                            Row("Precio") = ComprobanteConcepto.ValorUnitario
                                            BookDataSet.HeaderTable.Rows.Add(Row)
                                        End If
                                    End If

                                End If
                            Next

                            Return BookDataSet
                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                ' Reached when no namespace matched or when XmlPath was empty.
                Return Nothing
            End Function

            ''' <summary>
            ''' Gives the same kind of result as the overload above, but each item is looked up by
            ''' its own FindBy call inside Transaction. A file with n items therefore makes n
            ''' queries, repeated codes included. Whether a catalog match ignores case depends on
            ''' FindBy rather than on code here, and this overload does not skip "SIN IMPUESTOS"
            ''' items.
            ''' </summary>
            Public Function GetProductFromXML(ByVal XmlPath As String, ByVal Transaction As DataAccess.CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim CLS_ComprobanteInfo As New CLS_ComprobanteInfo
                Dim str As String = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)
                CLS_ComprobanteInfo.CFDXML = str
                Dim CFDXML As String = CLS_ComprobanteInfo.CFDXML


                If InStr(1, CFDXML, cfdv3_2.Comprobante.Namespace) > 0 AndAlso InStr(1, CFDXML, "Version=""3.3""") = 0 AndAlso InStr(1, CFDXML, "Version='3.3'") = 0 Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' Built without a connection string, unlike the other overload;
                            ' SaveProduct later hands Update the transaction instead.
                            Dim BookDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(eProduct.HEADER_TABLE_NAME, eProduct.SubsetCode)
                            Dim ComprobanteConcepto As cfdv3_2.ComprobanteConcepto
                            Dim noIdentificacion As String = String.Empty
                            For Each cc As cfdv3_2.ComprobanteConcepto In Comprobante.Conceptos
                                ComprobanteConcepto = cc
                                ComprobanteConcepto.noIdentificacion = Funciones.sqlEscape(ComprobanteConcepto.noIdentificacion)
                                noIdentificacion = If(Not String.IsNullOrEmpty(ComprobanteConcepto.noIdentificacion), ComprobanteConcepto.noIdentificacion, "No.Id.")
                                ' A new product object is made for each item, and its FindBy
                                ' result counts as no match when it is Nothing or empty.
                                Dim Producto As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL

                                Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo)
                                Productos = Producto.FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = noIdentificacion}, Transaction)

                                If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                    Dim dr As DataRow()
                                    ' Same duplicate guard within the file as above, so a code
                                    ' already added for an earlier item is not added again.
                                    dr = BookDataSet.HeaderTable.Select("Codigo = '" & noIdentificacion & "'")
                                    If dr Is Nothing OrElse dr.Count <= 0 Then
                                        Dim Row As DataRow
                                        Row = BookDataSet.HeaderTable.NewRow
                                        Row("Codigo") = noIdentificacion
                                        Row("Unidad") = ComprobanteConcepto.unidad
                                        Row("Descripcion") = ComprobanteConcepto.descripcion
                                        Row("Precio") = ComprobanteConcepto.valorUnitario
                                        BookDataSet.HeaderTable.Rows.Add(Row)
                                    End If
                                End If
                            Next
                            Return BookDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, CFDXML, cfdv3_3.Comprobante.Namespace) Or InStr(1, CFDXML, cfdv4.Comprobante.Namespace) Then
                    ' Handles 3.3 and 4.0 files through the 3.3 model and follows the same
                    ' per-item steps as the 3.2 branch above.
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim Comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim BookDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(eProduct.HEADER_TABLE_NAME, eProduct.SubsetCode)
                            Dim ComprobanteConcepto As cfdv3_3.ComprobanteConcepto
                            Dim noIdentificacion As String = String.Empty
                            For Each cc As cfdv3_3.ComprobanteConcepto In Comprobante.Conceptos
                                ComprobanteConcepto = cc
                                ComprobanteConcepto.NoIdentificacion = Funciones.sqlEscape(ComprobanteConcepto.NoIdentificacion)
                                noIdentificacion = If(Not String.IsNullOrEmpty(ComprobanteConcepto.NoIdentificacion), ComprobanteConcepto.NoIdentificacion, "No.Id.")
                                Dim Producto As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL

                                Dim Productos As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo)
                                Productos = Producto.FindBy(New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = noIdentificacion}, Transaction)

                                If Productos Is Nothing OrElse Productos.Count <= 0 Then
                                    Dim dr As DataRow()
                                    dr = BookDataSet.HeaderTable.Select("Codigo = '" & noIdentificacion & "'")
                                    If dr Is Nothing OrElse dr.Count <= 0 Then
                                        Dim Row As DataRow
                                        Row = BookDataSet.HeaderTable.NewRow
                                        Row("Codigo") = noIdentificacion
                                        Row("Unidad") = ComprobanteConcepto.Unidad
                                        Row("Descripcion") = ComprobanteConcepto.Descripcion
                                        Row("Precio") = ComprobanteConcepto.ValorUnitario
                                        BookDataSet.HeaderTable.Rows.Add(Row)
                                    End If
                                End If
                            Next
                            Return BookDataSet
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Writes the new-product set with Update only when it holds at least one row. A file
            ''' whose codes are all in the catalog, or a file in no recognised namespace, therefore
            ''' writes nothing.
            ''' </summary>
            Public Function SaveProduct(ByVal XmlPath As String) As Integer

                Dim BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductFromXML(XmlPath)

                If Not BookDataSet Is Nothing Then
                    If Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                        BookDataSet.Update()
                    End If
                End If

            End Function

            ''' <summary>
            ''' Transactional form, in which both the catalog lookups and the Update run inside
            ''' Transaction, so the caller's commit or rollback decides whether the rows persist.
            ''' </summary>
            Public Function SaveProduct(ByVal XmlPath As String, ByVal Transaction As DataAccess.CLS_SqlCommandWithTransaction) As Integer

                Dim BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductFromXML(XmlPath, Transaction)

                If Not BookDataSet Is Nothing Then
                    If Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                        BookDataSet.Update(Transaction)
                    End If
                End If

            End Function

            ''' <summary>
            ''' Merges the file's new products into the caller's dataset instead of saving them, and
            ''' writes nothing to the database. When the caller's set is Nothing or has no rows, the
            ''' reference is replaced by the new set, which may itself be Nothing. Returns True on
            ''' every path.
            ''' </summary>
            Public Function SaveProduct(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean

                Dim New_BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductFromXML(XmlPath)

                If Not BookDataSet Is Nothing AndAlso Not (BookDataSet.HeaderTable Is Nothing OrElse BookDataSet.HeaderTable.Rows.Count = 0) Then
                    If Not (New_BookDataSet Is Nothing OrElse New_BookDataSet.HeaderTable Is Nothing OrElse New_BookDataSet.HeaderTable.Rows.Count = 0) Then
                        ' Every row of the new set is copied.
                        For Each NewRow As DataRow In New_BookDataSet.HeaderTable.Rows
                            ' The row comes from the caller's table but is filled by the new
                            ' table's column names, so each of those columns must exist in the
                            ' caller's table.
                            Dim Row As DataRow = BookDataSet.HeaderTable.NewRow
                            For Each c As DataColumn In New_BookDataSet.HeaderTable.Columns
                                Row(c.ColumnName) = NewRow(c.ColumnName)
                            Next
                            ' The check runs before the row is added, against the caller's rows
                            ' and against those already merged in this loop, and a skipped row
                            ' stays detached and is dropped. Example: if the caller holds "A" and
                            ' the file yields "A" and "B", only "B" is added.
                            Dim dr() As DataRow = BookDataSet.HeaderTable.Select("Codigo = '" + Row("Codigo") + "'")
                            ' A code that is already present is skipped.
                            If Not dr Is Nothing AndAlso dr.Count >= 1 Then Continue For
                            BookDataSet.HeaderTable.Rows.Add(Row)
                        Next
                    End If
                Else
                    BookDataSet = New_BookDataSet
                End If

                Return True

            End Function

        End Class

        Partial Public Class eProductSupplier
            Inherits CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier
            ''' <summary>
            ''' Plain constant strings shared by every instance; no code in this file reads them.
            ''' </summary>
            Public Const eProductSupplier_Zalrevik As String = "eProductSupplier_Zalrevik_View"
            Public Const SubsetCode As String = "eProductSupplier_Zalrevik_Subset"
        End Class

    End Class

End Namespace
