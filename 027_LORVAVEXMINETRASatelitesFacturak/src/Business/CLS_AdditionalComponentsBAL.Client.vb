' Reads a CFDI invoice XML file, works out from its raw text whether it is version 3.2 or 3.3,
' loads the matching typed Comprobante, and turns its Receptor into a one-row client catalog book
' when no client with that RFC exists yet. The SaveClient overloads feed on GetClientFromXML: two
' persist the returned book through Update, with or without the caller's transaction, and the
' third merges its row into a caller-held dataset while skipping RFCs already present. eProduct
' sets up a product view that shows seven unit and tax fields in one column and hides the rest. It
' also sets up a subset, found by a fixed code or created on first use, whose source is that view.
' GetOrCreateDefaultSubset calls GetOrCreateeProduct_GuardataView only when the subset is not yet
' configured.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    Partial Public Class CLS_AdditionalComponentsBAL

        Partial Public Class eClient
            Inherits DefaultBooks.Client

            ''' <summary>
            ''' Returns Nothing when the receiver's RFC already matches a stored client, or when the
            ''' file text lacks the CFD 3 namespace marker. Otherwise returns a new client catalog
            ''' book holding exactly one header row built from the receiver, which is what the
            ''' SaveClient overloads test for before saving.
            ''' </summary>
            Public Function GetClientFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComp32 As cfdv3_2.Comprobante = Nothing
                Dim oRowToComplete As DataRow
                Dim oResult As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComp33 As cfdv3_3.Comprobante = Nothing
                Dim oClient As List(Of CLS_ClientInfo)
                Dim oException As Exception


                ' The raw text is read first so the version can be detected by plain substring
                ' search before any typed parsing is attempted.
                Dim ComprobanteContent As String = (New CLS_ComprobanteInfo With {.CFDXML = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)}).CFDXML

                ' Namespace marker present and neither quoting style of Version 3.3 found means
                ' the file is handled as 3.2. The search is case-sensitive because of
                ' CompareMethod.Binary. For example, a file containing Version='3.3' fails the
                ' second test and falls through to the 3.3 branch below.
                If InStr(1, ComprobanteContent, "www.sat.gob.mx/cfd/3", CompareMethod.Binary) > 0 AndAlso InStr(1, ComprobanteContent, "Version=""3.3""", CompareMethod.Binary) = 0 AndAlso InStr(1, ComprobanteContent, "Version='3.3'", CompareMethod.Binary) = 0 Then

                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            ' Parses the file into the 3.2 typed model; the receiver data below is
                            ' read from this object, not from the text read above.
                            oComp32 = cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' Looks up existing clients by the receiver's RFC inside the caller's
                            ' transaction, so the check sees rows that transaction has already
                            ' written.
                            oClient = New DefaultBooks.Client().FindBy(New CLS_ClientInfo With {.RFC = oComp32.Receptor.rfc}, Transaction)

                            ' A known RFC yields Nothing rather than the existing client, so
                            ' callers treat "already registered" the same as "nothing to save".
                            If oClient IsNot Nothing AndAlso oClient.Count >= 1 Then
                                Dim oClientBook As CLS_BookDataset
                                oClientBook = Nothing
                                oResult = oClientBook
                            Else

                                ' The new dataset is tied to the client catalog book by its name
                                ' and library name, so its HeaderTable carries that book's
                                ' columns.
                                Dim oBookReturn As New CLS_BookDataset(CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.Books.DF_CatalogClient.GetName, CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.Books.DF_CatalogClient.GetLibraryName)
                                oRowToComplete = oBookReturn.HeaderTable.NewRow

                                ' In the 3.2 model the receiver address is optional, so every
                                ' address access is guarded against a null Domicilio.
                                If oComp32.Receptor.Domicilio IsNot Nothing Then
                                    ' The address reference is stored under the column keyed by
                                    ' Rfc_Cliente.GetName, while the RFC itself goes under the
                                    ' column keyed by Rfc_Cliente.GetFriendlyName on the next
                                    ' line.
                                    oRowToComplete(DefaultBooks.Resources.Client.Rfc_Cliente.GetName) = oComp32.Receptor.Domicilio.referencia
                                End If
                                oRowToComplete(DefaultBooks.Resources.Client.Rfc_Cliente.GetFriendlyName) = oComp32.Receptor.rfc
                                ' The receiver name fills both the legal-name column and the
                                ' trade-name column.
                                oRowToComplete(DefaultBooks.Resources.Client.Razon_Social.GetFriendlyName) = oComp32.Receptor.nombre
                                oRowToComplete(DefaultBooks.Resources.Client.Nombre_Comercial.GetName) = oComp32.Receptor.nombre
                                If oComp32.Receptor.Domicilio IsNot Nothing Then
                                    oRowToComplete(DefaultBooks.Resources.Client.Calle.GetName) = oComp32.Receptor.Domicilio.calle
                                    oRowToComplete(DefaultBooks.Resources.Client.No_Exterior.GetName) = oComp32.Receptor.Domicilio.noExterior
                                    oRowToComplete(DefaultBooks.Resources.Client.No_Interior.GetName) = oComp32.Receptor.Domicilio.noInterior
                                    oRowToComplete(DefaultBooks.Resources.Client.Colonia.GetName) = oComp32.Receptor.Domicilio.colonia
                                    oRowToComplete(DefaultBooks.Resources.Client.Localidad.GetName) = oComp32.Receptor.Domicilio.localidad
                                    oRowToComplete(DefaultBooks.Resources.Client.Municipio.GetName) = oComp32.Receptor.Domicilio.municipio
                                    oRowToComplete(DefaultBooks.Resources.Client.Estado.GetName) = oComp32.Receptor.Domicilio.estado
                                    oRowToComplete(DefaultBooks.Resources.Client.Pais.GetName) = oComp32.Receptor.Domicilio.pais
                                    oRowToComplete(DefaultBooks.Resources.Client.Codigo_Postal.GetName) = oComp32.Receptor.Domicilio.codigoPostal
                                End If
                                ' The row only becomes part of the table once added here; without
                                ' this the HeaderTable would stay empty and SaveClient would save
                                ' nothing.
                                oBookReturn.HeaderTable.Rows.Add(oRowToComplete)

                                oResult = oBookReturn
                            End If
                        End If
                    Catch oException
                        ' Only the message survives the rethrow; the original exception type and
                        ' stack trace are not carried into the new exception.
                        Throw New Exception(oException.Message)
                    End Try

                ElseIf InStr(1, ComprobanteContent, "www.sat.gob.mx/cfd/3", CompareMethod.Binary) Or InStr(1, ComprobanteContent, "www.sat.gob.mx/cfd/3", CompareMethod.Binary) Then

                    ' Reached when the namespace marker is present and a Version 3.3 marker was
                    ' found, since the first branch already took every namespaced file without
                    ' one.
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            oComp33 = cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ' Same RFC lookup as the 3.2 branch, using the 3.3 model's property
                            ' casing.
                            oClient = New DefaultBooks.Client().FindBy(New CLS_ClientInfo With {.RFC = oComp33.Receptor.Rfc}, Transaction)

                            If oClient IsNot Nothing AndAlso oClient.Count >= 1 Then
                                Dim oClientBook As CLS_BookDataset
                                oClientBook = Nothing
                                oResult = oClientBook
                            Else

                                Dim oBookReturn As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.Books.DF_CatalogClient.GetName, CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.Books.DF_CatalogClient.GetLibraryName)
                                oRowToComplete = oBookReturn.HeaderTable.NewRow

                                ' The 3.3 branch reads no receiver address, so every address
                                ' column, and the column the 3.2 branch fills with the address
                                ' reference, is set to an empty string.
                                oRowToComplete(DefaultBooks.Resources.Client.Rfc_Cliente.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.Rfc_Cliente.GetFriendlyName) = oComp33.Receptor.Rfc
                                oRowToComplete(DefaultBooks.Resources.Client.Razon_Social.GetFriendlyName) = oComp33.Receptor.Nombre
                                oRowToComplete(DefaultBooks.Resources.Client.Nombre_Comercial.GetName) = oComp33.Receptor.Nombre
                                oRowToComplete(DefaultBooks.Resources.Client.Calle.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.No_Exterior.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.No_Interior.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.Colonia.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.Localidad.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.Municipio.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.Estado.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.Pais.GetName) = String.Empty
                                oRowToComplete(DefaultBooks.Resources.Client.Codigo_Postal.GetName) = String.Empty

                                ' Adding the row gives the one-row result the callers check for.
                                oBookReturn.HeaderTable.Rows.Add(oRowToComplete)
                                oResult = oBookReturn
                            End If
                        End If
                    Catch ex As Exception
                        ' As in the 3.2 branch, only the message is kept.
                        Throw New Exception(ex.Message)
                    End Try
                Else
                    ' Text without the CFD 3 namespace marker is not treated as an invoice, and
                    ' the caller gets Nothing.
                    oResult = Nothing
                End If

                Return oResult
            End Function

            ''' <summary>
            ''' Saves a new client from the file without a transaction; nothing is written when
            ''' GetClientFromXML returns Nothing or an empty header table.
            ''' </summary>
            Public Function SaveClient(ByVal XmlPath As String) As Integer
                Dim oResultad As Integer

                Dim oProvBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

                oProvBookDataSet = GetClientFromXML(XmlPath)

                If oProvBookDataSet IsNot Nothing AndAlso oProvBookDataSet.HeaderTable IsNot Nothing AndAlso oProvBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oProvBookDataSet.Update()
                End If

                ' oResultad is never assigned, so the result is the Integer default of 0 whether
                ' or not a row was saved.
                Return oResultad
            End Function

            ''' <summary>
            ''' Transactional variant: the RFC lookup and the Update share the same transaction, so
            ''' the existence check and the insert commit or roll back together.
            ''' </summary>
            Public Function SaveClient(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim oResultad As Integer

                Dim oProvBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

                oProvBookDataSet = GetClientFromXML(XmlPath, Transaction)

                If oProvBookDataSet IsNot Nothing AndAlso oProvBookDataSet.HeaderTable IsNot Nothing AndAlso oProvBookDataSet.HeaderTable.Rows.Count > 0 Then
                    ' Update receives the transaction so the new client row is written inside the
                    ' caller's unit of work.
                    oProvBookDataSet.Update(Transaction)
                End If

                Return oResultad
            End Function

            ''' <summary>
            ''' Merges the client parsed from XmlPath into the caller's dataset instead of saving
            ''' it. When the caller's dataset is Nothing or has no header rows, the variable is
            ''' replaced outright. The function returns True on every path, including when nothing
            ''' was merged.
            ''' </summary>
            Public Function SaveClient(ByVal XmlPath As String,
                           ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim tmpBookDS As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim newRowHd As DataRow
                tmpBookDS = GetClientFromXML(XmlPath)


                ' A populated caller dataset is extended in place; an empty or missing one is
                ' handled by the Else below.
                If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then


                    ' A Nothing result here (client already stored, or an unrecognised file)
                    ' leaves the caller's dataset unchanged.
                    If tmpBookDS IsNot Nothing AndAlso tmpBookDS.HeaderTable IsNot Nothing AndAlso tmpBookDS.HeaderTable.Rows.Count > 0 Then

                        newRowHd = BookDataSet.HeaderTable.NewRow

                        For Each column As DataColumn In tmpBookDS.HeaderTable.Columns
                            ' Values are copied by column name from the single parsed row, so the
                            ' caller's table must contain every column of the client book or the
                            ' DataRow indexer throws.
                            newRowHd(column.ColumnName) = tmpBookDS.HeaderTable.Rows(0).Item(column.ColumnName)
                        Next

                        ' Builds a filter comparing the friendly-name RFC column to the new row's
                        ' RFC in single quotes. For example, RFC ABC010101XYZ gives the expression
                        ' column='ABC010101XYZ'.
                        Dim oClienteRowsFilter As DataRow() = BookDataSet.HeaderTable.Select(DefaultBooks.Resources.Client.Rfc_Cliente.GetFriendlyName + "='" + newRowHd(DefaultBooks.Resources.Client.Rfc_Cliente.GetFriendlyName) + "'")

                        ' DataTable.Select returns an empty array when nothing matches, so the
                        ' count test is what prevents adding a second row for an RFC already in
                        ' the caller's dataset.
                        If oClienteRowsFilter Is Nothing OrElse oClienteRowsFilter.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(newRowHd)
                        End If
                    End If
                Else
                    ' Because the parameter is ByRef, the caller's variable now points at the
                    ' parsed dataset, or at Nothing if the client already exists or the file was
                    ' not recognised.
                    BookDataSet = tmpBookDS
                End If

                Return True
            End Function
        End Class

        Partial Public Class eProduct
            Inherits CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL

            ''' <summary>
            ''' Used as both the view description and the template name looked up below, and reused
            ''' as the subset title.
            ''' </summary>
            Public Const eProduct_Guardata As String = "eProduct_Guardata_View"
            ''' <summary>
            ''' Key under which GetOrCreateDefaultSubset looks up and stores its subset
            ''' configuration.
            ''' </summary>
            Public Const SubsetCode As String = "eProduct_Guardata_Subset"

            ''' <summary>
            ''' Builds a view over the products book's template that shows only seven fields, then
            ''' saves it and returns its id. When a template named eProduct_Guardata already has a
            ''' positive Id, that Id is set on the view before saving, so repeated calls pass Save
            ''' an existing id instead of zero.
            ''' </summary>
            Public Function GetOrCreateeProduct_GuardataView() As Integer
                Dim oComptemplate As CoreFoundation.eBook.BusinessLayer.CLS_Template
                Dim oFieldComponent As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields


                Dim oView As CoreFoundation.eBook.BusinessLayer.CLS_View

                oView = New CoreFoundation.eBook.BusinessLayer.CLS_View With {.ConnectionString = ConnectionString}
                Dim oBook = New CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = ConnectionString}
                Dim oProductBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo

                ' The products book supplies both the BookId and the template whose field list the
                ' view starts from.
                oProductBookInfo = oBook.GetBook(CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.GetName)

                Dim oTemplate = New CoreFoundation.eBook.BusinessLayer.CLS_Template(oProductBookInfo.TemplateId)

                oComptemplate = New CoreFoundation.eBook.BusinessLayer.CLS_Template(eProduct_Guardata)

                oView.Description = eProduct_Guardata
                ' The view begins with the full product template field list; the loop below
                ' decides which of those fields stay visible and where they sit.
                oView.Fields = oTemplate.Fields

                oView.BookId = oProductBookInfo.Id
                oView.ParentTemplate = oTemplate.Id

                If oComptemplate IsNot Nothing Then
                    If oComptemplate.Id > 0 Then
                        oView.Id = oComptemplate.Id
                    End If
                End If

                Dim FielNamesToFilter As String()
                ' The seven fields kept visible; every other template field is hidden by the Else
                ' branch of the loop.
                FielNamesToFilter = {CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.ClaveUnidad,
                                 CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Reteniva86,
                                 CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Reteisr10,
                                 CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Reten6,
                                 CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Iva,
                                 CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Ieps,
                                 CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.DescGlobal}

                For Each oFieldComponent In oView.Fields

                    If FielNamesToFilter.Contains(oFieldComponent.FieldName) Then

                        Select Case oFieldComponent.FieldName

                            ' Visible fields are stacked 20 units apart starting at Y 5, with
                            ' TabIndex following the same order. For example, Iva is fifth, so it
                            ' gets Y = 5 + 4 × 20 = 85 and TabIndex 5.
                            Case CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.ClaveUnidad

                                oFieldComponent.Coord_Y = 5
                                oFieldComponent.TabIndex = 1
                                oFieldComponent.Hide = False

                            Case CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Reteniva86

                                oFieldComponent.Coord_Y = 25
                                oFieldComponent.TabIndex = 2
                                oFieldComponent.Hide = False


                            Case CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Reteisr10

                                oFieldComponent.Coord_Y = 45
                                oFieldComponent.TabIndex = 3
                                oFieldComponent.Hide = False
                                ' Reteisr10 is the only field given an explicit width; the others
                                ' keep the width from the template.
                                oFieldComponent.Width = 112

                            Case CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Reten6

                                oFieldComponent.Coord_Y = 65
                                oFieldComponent.TabIndex = 4
                                oFieldComponent.Hide = False

                            Case CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Iva

                                oFieldComponent.Coord_Y = 85
                                oFieldComponent.TabIndex = 5
                                oFieldComponent.Hide = False

                            Case CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Ieps

                                oFieldComponent.Coord_Y = 105
                                oFieldComponent.TabIndex = 6
                                oFieldComponent.Hide = False

                            Case CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.DescGlobal

                                oFieldComponent.Coord_Y = 125
                                oFieldComponent.TabIndex = 7
                                oFieldComponent.Hide = False

                            Case Else

                        End Select

                        ' All visible fields share X 5, so they form a single column ordered by
                        ' the Y values set above.
                        oFieldComponent.Coord_X = 5

                        ' ClaveUnidad and Reteisr10 are shown but locked against editing in this
                        ' view.
                        If oFieldComponent.FieldName = CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.ClaveUnidad OrElse
                        oFieldComponent.FieldName = CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.Reteisr10 Then
                            oFieldComponent.Read_Only = True
                        End If

                    Else
                        ' Si no es un campo importante, ocultarlo.
                        oFieldComponent.Hide = True
                    End If
                Next

                ' Save returns the stored id, which is written back so the returned value matches
                ' what was persisted.
                oView.Id = oView.Save()

                Return oView.Id
            End Function

            ''' <summary>
            ''' Returns the subset stored under SubsetCode when it exists. Otherwise it creates one
            ''' backed by the eProduct_Guardata view, or returns Nothing when the products book
            ''' cannot be found.
            ''' </summary>
            Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim oNewSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                Dim oSubsetBAL As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet

                oSubsetBAL = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = ConnectionString}

                Dim oSubSet As CLS_SubsetInfo

                ' An existing configuration is returned as is; the view is not rebuilt in that
                ' case.
                oSubSet = oSubsetBAL.GetSubSetConfiguration(SubsetCode)

                If oSubSet IsNot Nothing Then
                    oNewSubSet = oSubSet
                Else
                    Dim oBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
                    ' A non-positive id means the products book is missing, and the method returns
                    ' Nothing without creating a view or subset.
                    Dim oProductBookId = oBook.GetId(CoreFoundation.eBook.BusinessLayer.DefaultBooks.Resources.Library.DF_Products.GetName)

                    If oProductBookId > 0 Then
                        ' The view is created or updated first because its id becomes the subset's
                        ' SourceId.
                        Dim oProductsBookSourceViewSubSetId As Integer = GetOrCreateeProduct_GuardataView()

                        ' The subset reads from a view, not a book, and allows editing, deleting
                        ' and in-grid editing along with the email, Excel and preview buttons.
                        oSubSet = New CLS_SubsetInfo With
                            {.AllowEdit = True,
                             .AllowDelete = True,
                             .Code = SubsetCode,
                             .DisplayEmailButton = True,
                             .DisplayExcelButton = True,
                             .DisplayPreviewButton = True,
                             .SourceId = oProductsBookSourceViewSubSetId,
                             .AllowEditOnGrid = True,
                             .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.View,
                             .Title = eProduct_Guardata}

                        ' The id returned by Save is stored on the object so the caller receives a
                        ' subset carrying its persisted id.
                        oSubSet.Id = oSubsetBAL.Save(oSubSet)

                        oNewSubSet = oSubSet
                    Else
                        oNewSubSet = Nothing
                    End If
                End If

                Return oNewSubSet

            End Function
        End Class
    End Class


End Namespace
