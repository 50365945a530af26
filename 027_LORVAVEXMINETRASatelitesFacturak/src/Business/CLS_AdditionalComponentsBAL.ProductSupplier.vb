' Reads an electronic invoice (CFDI) XML file and turns each invoice line whose product code is
' not yet stored for the issuing supplier into a row of a product-per-supplier book, then saves
' those rows; it also sets up the grid view and subset used to browse that book. On the import
' path, SaveProductSupplier calls GetProductSupplierFromXML, which detects the schema version from
' the raw text, loads the file with the matching cfdv3_2 or cfdv3_3 classes, and returns an
' unsaved CLS_BookDataset for Update to write. Each public method comes in two overloads: one
' works through the inherited ConnectionString, the other through a caller-owned
' CLS_SqlCommandWithTransaction. On the setup path, GetOrCreateDefaultSubset calls
' GetOrCreateeProductSupplier_GuardataView to get the view id it stores as SourceId.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports ClosedXML
Imports ClosedXML.Excel
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace Business

    Partial Public Class CLS_AdditionalComponentsBAL
        Partial Public Class eProductSupplier
            Inherits eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier
            ' Constants this class reads whose declarations the first commit lacks: the products-per-supplier book, its
            ' empty-set filter, columns, view and subset; the four view fields nothing names hold their own names.
            Private Const KFiscalDefaultSubset As String = "eProductSupplier_Zalrevik_Subset"
            ''' <summary>
            ''' Passed as the first argument to every CLS_BookDataset constructor in the loaders
            ''' below.
            ''' </summary>
            Private Const KFiscalModuleAlias As String = "eProductSupplier"
            Private Const KProductSupplierAppliedCurrencyCode As String = "KProductSupplierAppliedCurrencyCode"
            ''' <summary>
            ''' Passed as the second argument to every CLS_BookDataset constructor, next to
            ''' KFiscalModuleAlias.
            ''' </summary>
            Private Const KProductSupplierBookAlias As String = "1 > 2"
            ''' <summary>
            ''' Column name for the product code. It is used when writing new rows, in the
            ''' DataTable.Select filter that skips repeats within one file, and as the first field
            ''' placed in the view.
            ''' </summary>
            Private Const KProductSupplierCode As String = "Clave"
            Private Const KProductSupplierCurrencyCode As String = "KProductSupplierCurrencyCode"
            Private Const KProductSupplierDescInt As String = "KProductSupplierDescInt"
            Private Const KProductSupplierDescription As String = "Descripcion"
            Private Const KProductSupplierDocumentNumber As String = "KProductSupplierDocumentNumber"
            Private Const KProductSupplierSupplierName As String = "RazonSocialProveedor"
            Private Const KProductSupplierSupplierTaxId As String = "RFCProveedor"
            Private Const KProductSupplierUnit As String = "Medida"
            Private Const KProductSupplierUnitPrice As String = "ValorUnitario"
            ''' <summary>
            ''' Used both as the description of the view being saved and as the name for looking up
            ''' an earlier saved template. Because of this, later calls reuse the id of the existing
            ''' view.
            ''' </summary>
            Private Const KProductSupplierView As String = "eProductSupplier_Zalrevik_View"

#Region "Set Default ProductSupplier Template"

            ''' <summary>
            ''' Builds the view from the book's default template: eight named fields are placed in
            ''' one column, and all other fields are hidden. Returns the id that Save gives back.
            ''' GetOrCreateDefaultSubset calls this only after it has confirmed that the book id is
            ''' above zero, because ProductInfo is used below without a null check.
            ''' </summary>
            Public Function GetOrCreateeProductSupplier_GuardataView() As Integer
                Dim TemplateBL As New eBook.BusinessLayer.CLS_View With {.ConnectionString = ConnectionString}
                ' The book's TemplateId selects the default template to copy fields from, and its
                ' Id ties the new view to that book.
                Dim ProductInfo As eBook.EntityObjects.CLS_BookInfo = (New eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}).GetBook(eKFiscalModuleConfig.KFiscalModuleAlias)
                Dim DefaultTemplate As New eBook.BusinessLayer.CLS_Template(ProductInfo.TemplateId)
                Dim CustomTemplate As New eBook.BusinessLayer.CLS_Template(KProductSupplierView)

                With TemplateBL
                    .Description = KProductSupplierView
                    ' The view takes the field list of the default template. The loop below sets
                    ' the position, label, visibility and read-only flag on each entry of this
                    ' list.
                    .Fields = DefaultTemplate.Fields
                    .BookId = ProductInfo.Id
                    ' Records the default template as the parent, so the view is linked to the
                    ' template whose fields it reuses.
                    .ParentTemplate = DefaultTemplate.Id

                    If CustomTemplate IsNot Nothing Then
                        If CustomTemplate.Id > 0 Then
                            ' An Id above zero means a template with the view's name is already
                            ' stored. Copying that Id makes Save target the same view instead of
                            ' leaving Id unset.
                            .Id = CustomTemplate.Id
                        End If
                    End If

                End With
                ' These are the eight fields kept visible. Their order in this array does not
                ' matter; the Select Case below sets the vertical position and tab order of each
                ' one.
                Dim campos() As String = {KProductSupplierCode, KProductSupplierSupplierTaxId, KProductSupplierSupplierName, KProductSupplierDescription, KProductSupplierDescInt, KProductSupplierCurrencyCode, KProductSupplierDocumentNumber, KProductSupplierAppliedCurrencyCode}
                Dim mTemplateFields As eBook.BusinessLayer.CLS_Template_Fields
                For Each te As eBook.BusinessLayer.CLS_Template_Fields In TemplateBL.Fields
                    mTemplateFields = te
                    ' A field name in the list is positioned and shown. Any other field falls to
                    ' the Else branch and is hidden.
                    If campos.Contains(mTemplateFields.FieldName) Then
                        With mTemplateFields
                            Dim campo As String = .FieldName
                            Select Case campo
                                Case KProductSupplierCode
                                    ' Rows are stacked 20 units apart, starting at 5, so TabIndex
                                    ' n sits at Y = 5 + 20 × (n − 1). For example, TabIndex 8
                                    ' gives 5 + 140 = 145.
                                    mTemplateFields.Coord_Y = 5
                                    mTemplateFields.TabIndex = 1
                                    mTemplateFields.Hide = False

                                Case KProductSupplierSupplierTaxId
                                    mTemplateFields.Coord_Y = 25
                                    mTemplateFields.TabIndex = 2
                                    ' Only the supplier tax id and supplier name fields get a new
                                    ' label here. The other six keep the description they already
                                    ' have in the template.
                                    mTemplateFields.Description = "Producto/Servicio"
                                    mTemplateFields.Hide = False

                                Case KProductSupplierSupplierName
                                    mTemplateFields.Coord_Y = 45
                                    mTemplateFields.TabIndex = 3
                                    mTemplateFields.Description = "Numero de identificacion"
                                    mTemplateFields.Hide = False

                                Case KProductSupplierDescription
                                    mTemplateFields.Coord_Y = 65
                                    mTemplateFields.TabIndex = 4
                                    mTemplateFields.Hide = False

                                Case KProductSupplierDescInt
                                    mTemplateFields.Coord_Y = 85
                                    mTemplateFields.TabIndex = 5
                                    mTemplateFields.Hide = False

                                Case KProductSupplierCurrencyCode
                                    mTemplateFields.Coord_Y = 105
                                    mTemplateFields.TabIndex = 6
                                    mTemplateFields.Hide = False

                                Case KProductSupplierDocumentNumber
                                    mTemplateFields.Coord_Y = 125
                                    mTemplateFields.TabIndex = 7
                                    mTemplateFields.Hide = False

                                Case KProductSupplierAppliedCurrencyCode
                                    mTemplateFields.Coord_Y = 145
                                    mTemplateFields.TabIndex = 8
                                    mTemplateFields.Hide = False
                            End Select
                            ' Every kept field shares X = 5, so the eight fields form a single
                            ' column ordered by Coord_Y.
                            mTemplateFields.Coord_X = 5

                            ' Code, description, supplier tax id and supplier name are locked.
                            ' These are the four kept fields that the XML import fills. The other
                            ' four kept fields stay editable on the view.
                            If mTemplateFields.FieldName = KProductSupplierCode _
                            Or mTemplateFields.FieldName = KProductSupplierDescription _
                            Or mTemplateFields.FieldName = KProductSupplierSupplierTaxId _
                            Or mTemplateFields.FieldName = KProductSupplierSupplierName Then
                                mTemplateFields.Read_Only = True
                            End If
                        End With
                    Else
                        ' Fields outside the list are hidden, including the unit and unit price
                        ' columns that the XML import writes.
                        mTemplateFields.Hide = True
                    End If
                Next

                ' The id returned by Save is kept on TemplateBL and handed back, becoming the
                ' subset's SourceId.
                TemplateBL.Id = TemplateBL.Save()
                Return TemplateBL.Id
            End Function

            ''' <summary>
            ''' Returns the subset stored under KFiscalDefaultSubset. If none is stored, it creates
            ''' one only when the book exists, and otherwise returns Nothing.
            ''' </summary>
            Public Function GetOrCreateDefaultSubset() As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim SubSetName As String = KFiscalDefaultSubset
                Dim SubsetBL As New eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = ConnectionString}
                Dim existinSubset As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubsetBL.GetSubSetConfiguration(SubSetName)

                ' An existing subset is returned as stored. Its flags are not refreshed, and the
                ' view is not rebuilt on this path.
                If existinSubset IsNot Nothing Then
                    Return existinSubset
                End If

                ' GetId above zero means the book exists. Without the book, no subset or view is
                ' created, and the method ends at Return Nothing.
                If (New eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}).GetId(eKFiscalModuleConfig.KFiscalModuleAlias) > 0 Then


                    ' The new subset enables editing, deletion, in-grid editing and the email,
                    ' Excel and preview buttons, and uses the subset name as its code.
                    existinSubset = New eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {
                    .AllowEdit = True,
                    .AllowDelete = True,
                    .Code = SubSetName,
                    .DisplayEmailButton = True,
                    .DisplayExcelButton = True,
                    .DisplayPreviewButton = True,
                    .SourceId = GetOrCreateeProductSupplier_GuardataView(),
                    .AllowEditOnGrid = True,
                    .SourceType = eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.GuardataView,
                    .Title = eKProductIInfo.KProductSupplierAlias
                }

                    ' The id from Save is written onto the returned object, so callers get a
                    ' subset that carries its stored id.
                    existinSubset.Id = SubsetBL.Save(existinSubset)
                    Return existinSubset
                End If
                ' Reached only when the book id is not above zero, so callers must handle Nothing.
                Return Nothing

            End Function
#End Region

            ''' <summary>
            ''' Returns a dataset of new product rows that is still unsaved. It returns Nothing when
            ''' the text matches neither Case, or when XmlPath is empty. Duplicates are filtered
            ''' twice: against products already stored for the supplier, and against rows already
            ''' added from the same file.
            ''' </summary>
            Public Function GetProductSupplierFromXML(ByVal XmlPath As String) As eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ' The raw text is read only to pick the schema version. The matching LoadFromFile
                ' call reads the file again to build the typed object.
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)
                Select Case True
                    ' Select Case True takes the first case that holds. A text containing
                    ' "cfdi:Comprobante" without a 3.3 version attribute matches here and is loaded
                    ' with the 3.2 classes. InStr gives a position or 0, and Or of two positions
                    ' stays nonzero when either tag is found, e.g. 40 Or 0 = 40.
                    Case (InStr(1, ComprobanteInfo.CFDXML, "cfdi:Comprobante", CompareMethod.Binary) Or InStr(1, ComprobanteInfo.CFDXML, "cfd:Comprobante", CompareMethod.Binary)) <> 0 AndAlso InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3""", CompareMethod.Binary) = 0 AndAlso InStr(1, ComprobanteInfo.CFDXML, "Version='3.3'", CompareMethod.Binary) = 0
                        Try
                            ' With an empty path the Try body is skipped, and control leaves the
                            ' Select to return Nothing.
                            If Not String.IsNullOrEmpty(XmlPath) Then
                                Dim ComprobanteXML As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                                ' This dataset is built on ConnectionString with Nothing as the
                                ' third argument. Rows are only added in memory here; nothing is
                                ' written until SaveProductSupplier calls Update.
                                Dim ProductSupplierBk As New eBook.BusinessLayer.CLS_BookDataset(
                                    KFiscalModuleAlias,
                                    KProductSupplierBookAlias,
                                    Nothing,
                                    ConnectionString)
                                Dim ProductSupplierCode As String = String.Empty
                                For Each concepto As cfdv3_2.ComprobanteConcepto In ComprobanteXML.Conceptos
                                    ' The identifier is escaped before the empty check. Every line
                                    ' without an identifier gets the shared
                                    ' SinNumeroIdentificacion code, so after the first such line
                                    ' from a supplier, later ones are skipped as repeats.
                                    concepto.noIdentificacion = sqlEscape(concepto.noIdentificacion)
                                    If String.IsNullOrEmpty(concepto.noIdentificacion) Then
                                        concepto.noIdentificacion = CLS_ListProductsInToDoListBAL.SinNumeroIdentificacion
                                    End If

                                    ProductSupplierCode = concepto.noIdentificacion

                                    ' Looks up stored products by both code and issuing RFC. The
                                    ' same code is therefore treated as new when it comes from a
                                    ' different supplier.
                                    Dim prodList = (New eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier With {.ConnectionString = ConnectionString}).
                                FindBy(New eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ProductSupplierCode,
                                                                                                                      .RFCProveedor = ComprobanteXML.Emisor.rfc})

                                    If prodList Is Nothing OrElse prodList.Count <= 0 Then
                                        ' The in-memory filter catches repeats within the file.
                                        ' For example, with two lines coded A, the first adds a
                                        ' row, and the second finds that row and is skipped. The
                                        ' code is quoted in single quotes inside the filter
                                        ' expression.
                                        Dim ProductRows As System.Data.DataRow() = ProductSupplierBk.HeaderTable.Select(KProductSupplierCode & " = '" & sqlEscape(concepto.noIdentificacion) & "'")
                                        If ProductRows Is Nothing OrElse ProductRows.Count <= 0 Then
                                            Dim RowData As System.Data.DataRow = ProductSupplierBk.HeaderTable.NewRow
                                            RowData(KProductSupplierCode) = sqlEscape(ProductSupplierCode)
                                            RowData(KProductSupplierUnit) = sqlEscape(concepto.unidad)
                                            RowData(KProductSupplierDescription) = sqlEscape(concepto.descripcion)
                                            ' The unit price is the only column written without
                                            ' sqlEscape in this branch.
                                            RowData(KProductSupplierUnitPrice) = concepto.valorUnitario
                                            RowData(KProductSupplierSupplierTaxId) = sqlEscape(ComprobanteXML.Emisor.rfc)
                                            RowData(KProductSupplierSupplierName) = sqlEscape(ComprobanteXML.Emisor.nombre)
                                            ProductSupplierBk.HeaderTable.Rows.Add(RowData)
                                        End If
                                    End If
                                Next
                                ' Returned from inside the Try, after every invoice line has been
                                ' checked.
                                Return ProductSupplierBk
                            End If
                        Catch ex As Exception
                            ' Only the message is carried over, so callers see a plain Exception
                            ' without the original type or stack trace.
                            Throw New Exception(ex.Message)
                        End Try
                    ' This case takes the 3.3 files that the case above leaves, and a text with
                    ' "cfdv3_3:Comprobante".
                    Case (InStr(1, ComprobanteInfo.CFDXML, "cfdi:Comprobante", CompareMethod.Binary) Or InStr(1, ComprobanteInfo.CFDXML, "cfdv3_3:Comprobante", CompareMethod.Binary)) <> 0
                        Try
                            If Not String.IsNullOrEmpty(XmlPath) Then
                                ' The 3.3 classes expose capitalized property names
                                ' (NoIdentificacion, Rfc, Nombre) in place of the 3.2 lowercase
                                ' ones.
                                Dim ComprobanteXML As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                                Dim ProductSupplierBk As New eBook.BusinessLayer.CLS_BookDataset(
                                    KFiscalModuleAlias,
                                    KProductSupplierBookAlias,
                                    Nothing,
                                    ConnectionString)
                                Dim ProductSupplierCode As String = String.Empty
                                For Each concepto As cfdv3_3.ComprobanteConcepto In ComprobanteXML.Conceptos
                                    ' As in the 3.2 branch, the escaped identifier is what gets
                                    ' compared, stored and defaulted when empty.
                                    concepto.NoIdentificacion = sqlEscape(concepto.NoIdentificacion)
                                    If String.IsNullOrEmpty(concepto.NoIdentificacion) Then
                                        concepto.NoIdentificacion = CLS_ListProductsInToDoListBAL.SinNumeroIdentificacion
                                    End If

                                    ProductSupplierCode = concepto.NoIdentificacion

                                    Dim prodList = (New eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier With {.ConnectionString = ConnectionString}).
                                FindBy(New eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ProductSupplierCode,
                                                                                                                      .RFCProveedor = ComprobanteXML.Emisor.Rfc})

                                    If prodList Is Nothing OrElse prodList.Count <= 0 Then
                                        ' Here the identifier goes into the filter without a
                                        ' second sqlEscape, and the row values below are stored as
                                        ' read from the file.
                                        Dim ProductRows As System.Data.DataRow() = ProductSupplierBk.HeaderTable.Select(KProductSupplierCode & " = '" & concepto.NoIdentificacion & "'")
                                        If ProductRows Is Nothing OrElse ProductRows.Count <= 0 Then
                                            Dim RowData As System.Data.DataRow = ProductSupplierBk.HeaderTable.NewRow
                                            RowData(KProductSupplierCode) = ProductSupplierCode
                                            RowData(KProductSupplierUnit) = concepto.Unidad
                                            RowData(KProductSupplierDescription) = concepto.Descripcion
                                            RowData(KProductSupplierUnitPrice) = concepto.ValorUnitario
                                            RowData(KProductSupplierSupplierTaxId) = ComprobanteXML.Emisor.Rfc
                                            RowData(KProductSupplierSupplierName) = ComprobanteXML.Emisor.Nombre
                                            ProductSupplierBk.HeaderTable.Rows.Add(RowData)
                                        End If
                                    End If
                                Next
                                Return ProductSupplierBk
                            End If
                        Catch ex As Exception
                            Throw New Exception(ex.Message)
                        End Try
                End Select
                ' Reached when the text holds none of the tags tested, or when XmlPath is empty.
                Return Nothing
            End Function

            ''' <summary>
            ''' Same detection and duplicate rules as the overload above, but the dataset and every
            ''' FindBy lookup run on the caller's transaction. This lets the caller group the
            ''' lookups and the later Update with other work.
            ''' </summary>
            Public Function GetProductSupplierFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As eBook.BusinessLayer.CLS_BookDataset
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                ' The detection read takes Nothing as its second argument, so it does not use
                ' Transaction.
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)
                Select Case True
                    ' Same conditions as the first overload. Any text with a 3.3 version attribute
                    ' is left for the next Case.
                    Case (InStr(1, ComprobanteInfo.CFDXML, "cfdi:Comprobante", CompareMethod.Binary) Or InStr(1, ComprobanteInfo.CFDXML, "cfd:Comprobante", CompareMethod.Binary)) <> 0 AndAlso InStr(1, ComprobanteInfo.CFDXML, "Version=""3.3""", CompareMethod.Binary) = 0 AndAlso InStr(1, ComprobanteInfo.CFDXML, "Version='3.3'", CompareMethod.Binary) = 0
                        Try
                            If Not String.IsNullOrEmpty(XmlPath) Then
                                Dim ComprobanteXML As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                                ' Built from Transaction instead of ConnectionString, so later
                                ' Update(Transaction) writes through that same transaction.
                                Dim ProductSupplierBk As New eBook.BusinessLayer.CLS_BookDataset(
                                    KFiscalModuleAlias,
                                    KProductSupplierBookAlias, Transaction)
                                Dim ProductSupplierCode As String = String.Empty
                                For Each concepto As cfdv3_2.ComprobanteConcepto In ComprobanteXML.Conceptos
                                    ' Unlike the first overload, the identifier is not escaped
                                    ' before the empty check. ProductSupplierCode, and so the
                                    ' FindBy code, keeps the value as read.
                                    If String.IsNullOrEmpty(concepto.noIdentificacion) Then
                                        concepto.noIdentificacion = CLS_ListProductsInToDoListBAL.SinNumeroIdentificacion
                                    End If

                                    ProductSupplierCode = concepto.noIdentificacion

                                    ' The CLS_ProductSupplier is created without a
                                    ' ConnectionString, and the lookup gets Transaction directly.
                                    Dim prodList = New eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier().
                                FindBy(New eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ProductSupplierCode,
                                                                                                                      .RFCProveedor = ComprobanteXML.Emisor.rfc},
                                                                                                                      Transaction)

                                    If prodList Is Nothing OrElse prodList.Count <= 0 Then
                                        ' The filter uses the escaped identifier, and the code
                                        ' column at the next step also stores the escaped value.
                                        Dim ProductRows As System.Data.DataRow() = ProductSupplierBk.HeaderTable.Select(KProductSupplierCode & " = '" & sqlEscape(concepto.noIdentificacion) & "'")
                                        If ProductRows Is Nothing OrElse ProductRows.Count <= 0 Then
                                            Dim RowData As System.Data.DataRow = ProductSupplierBk.HeaderTable.NewRow
                                            RowData(KProductSupplierCode) = sqlEscape(ProductSupplierCode)
                                            RowData(KProductSupplierUnit) = sqlEscape(concepto.unidad)
                                            RowData(KProductSupplierDescription) = sqlEscape(concepto.descripcion)
                                            RowData(KProductSupplierUnitPrice) = concepto.valorUnitario
                                            RowData(KProductSupplierSupplierTaxId) = sqlEscape(ComprobanteXML.Emisor.rfc)
                                            RowData(KProductSupplierSupplierName) = sqlEscape(ComprobanteXML.Emisor.nombre)
                                            ProductSupplierBk.HeaderTable.Rows.Add(RowData)
                                        End If
                                    End If
                                Next
                                Return ProductSupplierBk
                            End If
                        Catch ex As Exception
                            Throw New Exception(ex.Message)
                        End Try
                    ' As in the overload above, this case takes the 3.3 files.
                    Case (InStr(1, ComprobanteInfo.CFDXML, "cfdi:Comprobante", CompareMethod.Binary) Or InStr(1, ComprobanteInfo.CFDXML, "cfdv3_3:Comprobante", CompareMethod.Binary)) <> 0
                        Try
                            If Not String.IsNullOrEmpty(XmlPath) Then
                                ' Loads with the 3.3 classes, under the same conditions as the
                                ' second Case of the first overload.
                                Dim ComprobanteXML As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                                Dim ProductSupplierBk As New eBook.BusinessLayer.CLS_BookDataset(
                                    KFiscalModuleAlias,
                                    KProductSupplierBookAlias, Transaction)
                                Dim ProductSupplierCode As String = String.Empty
                                For Each concepto As cfdv3_3.ComprobanteConcepto In ComprobanteXML.Conceptos
                                    If String.IsNullOrEmpty(concepto.NoIdentificacion) Then
                                        concepto.NoIdentificacion = CLS_ListProductsInToDoListBAL.SinNumeroIdentificacion
                                    End If

                                    ProductSupplierCode = concepto.NoIdentificacion

                                    Dim prodList = New eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier().
                                FindBy(New eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = ProductSupplierCode,
                                                                                                                      .RFCProveedor = ComprobanteXML.Emisor.Rfc},
                                                                                                                      Transaction)

                                    If prodList Is Nothing OrElse prodList.Count <= 0 Then
                                        ' The filter escapes the identifier, while the row values
                                        ' set below are stored exactly as read.
                                        Dim ProductRows As System.Data.DataRow() = ProductSupplierBk.HeaderTable.Select(KProductSupplierCode & " = '" & sqlEscape(concepto.NoIdentificacion) & "'")
                                        If ProductRows Is Nothing OrElse ProductRows.Count <= 0 Then
                                            Dim RowData As System.Data.DataRow = ProductSupplierBk.HeaderTable.NewRow
                                            RowData(KProductSupplierCode) = ProductSupplierCode
                                            RowData(KProductSupplierUnit) = concepto.Unidad
                                            RowData(KProductSupplierDescription) = concepto.Descripcion
                                            RowData(KProductSupplierUnitPrice) = concepto.ValorUnitario
                                            RowData(KProductSupplierSupplierTaxId) = ComprobanteXML.Emisor.Rfc
                                            RowData(KProductSupplierSupplierName) = ComprobanteXML.Emisor.Nombre
                                            ProductSupplierBk.HeaderTable.Rows.Add(RowData)
                                        End If
                                    End If
                                Next
                                Return ProductSupplierBk
                            End If
                        Catch ex As Exception
                            Throw New Exception(ex.Message)
                        End Try
                End Select
                ' Reached when no Case matches or XmlPath is empty, as in the first overload.
                Return Nothing
            End Function

            ''' <summary>
            ''' Imports one file on the inherited ConnectionString. The file is parsed, and the
            ''' dataset is saved only when it holds at least one new row.
            ''' </summary>
            Public Function SaveProductSupplier(ByVal XmlPath As String) As Integer

                Dim ProductSupplierBk As eBook.BusinessLayer.CLS_BookDataset = GetProductSupplierFromXML(XmlPath)

                If ProductSupplierBk IsNot Nothing Then
                    ' Update is skipped when the loader returns Nothing or no rows, so a file
                    ' whose products are all stored already writes nothing.
                    If ProductSupplierBk.HeaderTable IsNot Nothing _
                    AndAlso ProductSupplierBk.HeaderTable.Rows.Count > 0 Then
                        ProductSupplierBk.Update()
                    End If
                End If
            End Function

            ''' <summary>
            ''' Same as above, but both the lookups and the write go through Transaction, so
            ''' committing or rolling back stays with the caller.
            ''' </summary>
            Public Function SaveProductSupplier(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer

                Dim ProductSupplierBk As eBook.BusinessLayer.CLS_BookDataset = GetProductSupplierFromXML(XmlPath, Transaction)

                If ProductSupplierBk IsNot Nothing Then
                    If ProductSupplierBk.HeaderTable IsNot Nothing _
                    AndAlso ProductSupplierBk.HeaderTable.Rows.Count > 0 Then
                        ' Writes the new rows through the caller's transaction. They are not
                        ' committed until that transaction is.
                        ProductSupplierBk.Update(Transaction)
                    End If
                End If
            End Function

        End Class

    End Class

End Namespace
