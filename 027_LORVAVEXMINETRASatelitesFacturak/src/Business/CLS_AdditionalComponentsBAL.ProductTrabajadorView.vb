' Merges supplier rows read from XML into a book dataset, and sets up a stored view and subset for
' a book. SaveProductSupplier loads the XML dataset first, then either appends rows not already
' present to the caller's header table or replaces the caller's dataset reference with the XML
' one. GetOrCreateDefaultSubset returns a subset stored under SubsetCode; otherwise, when the book
' exists, it builds one whose source is the view saved by
' GetOrCreateeProductTrabajador_GuardataView. That view is always saved before the subset that
' points to it.
Imports System.Data.OleDb
Imports MinetraBlock = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports MinetraBlockInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports eBookEntityObjects = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace Business
Partial Public Class CLS_AdditionalComponentsBAL

#Region "eBooks Overridable Class's"
    Partial Public Class eProductSupplier
        Inherits MinetraBlock.CLS_ProductSupplier

        ''' <summary>
        ''' BookDataSet is ByRef so the caller's variable can be replaced outright. Returns True on
        ''' every path, even when the XML yields no dataset.
        ''' </summary>
        Public Function SaveProductSupplier(ByVal XmlPath As String, ByRef BookDataSet As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
            Dim xmlProductSupplier As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = Me.GetProductSupplierFromXML(XmlPath)


            If Not BookDataSet Is Nothing Then
                If Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    ' When the XML has no header rows, the caller's dataset is left exactly as it
                    ' was.
                    If Not xmlProductSupplier Is Nothing AndAlso Not xmlProductSupplier.HeaderTable Is Nothing AndAlso xmlProductSupplier.HeaderTable.Rows.Count > 0 Then
                        ' Each row is built from the target table, so every column in the XML
                        ' header table must also exist there or the assignment throws. Every XML
                        ' row is copied.
                        For Each xmlRow As DataRow In xmlProductSupplier.HeaderTable.Rows
                            ' NewRow takes the target table's schema, but the row joins the table
                            ' only at Rows.Add.
                            Dim dr As DataRow = BookDataSet.HeaderTable.NewRow()
                            For Each col As DataColumn In xmlProductSupplier.HeaderTable.Columns
                                dr(col.ColumnName) = xmlRow(col.ColumnName)
                            Next

                            Dim rows() As DataRow
                            ' The product and fiscal codes are escaped by doubling single quotes, so
                            ' O'Neil becomes 'O''Neil' and cannot break the DataTable.Select filter. A
                            ' match means the supplier's product is already listed, and the row is dropped.
                            rows = BookDataSet.HeaderTable.Select(Me.Fields.SupplierCode + "='" + dr(Me.Fields.SupplierCode).ToString().Replace("'", "''") + "' AND " + Me.Fields.SupplierFiscalCode + "='" + dr(Me.Fields.SupplierFiscalCode).ToString().Replace("'", "''") + "'")
                            ' Each added row is already in the table when the next XML row is
                            ' checked. So if two XML rows share code A1 and fiscal code X9, only
                            ' the first is kept.
                            If rows Is Nothing OrElse rows.Count < 1 Then
                                BookDataSet.HeaderTable.Rows.Add(dr)
                            End If
                        Next

                    End If
                Else
                    ' A dataset with a missing or empty header table is swapped for the XML
                    ' dataset as a whole. This drops its other contents, and the new value may be
                    ' Nothing if the XML load returned Nothing.
                    BookDataSet = xmlProductSupplier
                End If
            Else
                BookDataSet = xmlProductSupplier
            End If
            Return True
        End Function
    End Class

    Partial Public Class eProductTrabajador
        Inherits MinetraBlock.CLS_ProductTrabajadorBAL

        ''' <summary>
        ''' Both constants are lookup keys for stored objects. Renaming either means the existing
        ''' view or subset is no longer found, and a new one is built.
        ''' </summary>
        Public Const eProductTrabajador_Guardata As String = "eProductTrabajador_Guardata_View"
        Public Const SubsetCode As String = "eProductTrabajador_Guardata_Subset"

        ''' <summary>
        ''' Builds the view from the book's own template and saves it. Returns the saved Id.
        ''' </summary>
        Public Function GetOrCreateeProductTrabajador_GuardataView() As Integer
            Dim tpl As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View() With {.ConnectionString = Me.ConnectionString}

            Dim book As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}).GetBook(eProductTrabajador.Table)

            ' tplinst is the book's base template. created is looked up by the view's name to see
            ' whether this view was saved before.
            Dim tplinst As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(book.TemplateId)
            Dim created As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(eProductTrabajador_Guardata)
            tpl.Description = eProductTrabajador_Guardata
            tpl.Fields = tplinst.Fields
            tpl.BookId = book.Id
            tpl.ParentTemplate = tplinst.Id


            ' Reusing an Id above zero makes Save act on the stored view, so repeated calls don't
            ' add a new view each time.
            If Not created Is Nothing Then
                If created.Id > 0 Then
                    tpl.Id = created.Id
                End If
            End If


            ' These nine fields are laid out. Every other template field is hidden.
            Dim fields As String() = New String() {Me.Fields.SupplierFiscalCode, Me.Fields.SupplierName, Me.Fields.SupplierAddress, Me.Fields.SupplierDistrict, Me.Fields.SupplierZone, Me.Fields.SupplierCountry, Me.Fields.SupplierCode, Me.Fields.SupplierEmail, Me.Fields.SupplierPhone}
            For Each field As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In tpl.Fields
                If fields.Contains(field.FieldName) Then
                    ' Y positions step by 20 from 5 in tab order: tab n sits at 5 + 20·(n−1), so
                    ' SupplierCode at tab 7 gets 125.
                    Select Case field.FieldName
                        Case Me.Fields.SupplierFiscalCode
                            field.Coord_Y = 5
                            field.TabIndex = 1
                            field.Hide = False
                        Case Me.Fields.SupplierName
                            field.Coord_Y = 25
                            field.TabIndex = 2
                            field.Hide = False
                            field.Width = 112
                        Case Me.Fields.SupplierAddress
                            field.Coord_Y = 45
                            field.TabIndex = 3
                            field.Description = "Dirección"
                            field.Hide = False
                        Case Me.Fields.SupplierDistrict
                            field.Coord_Y = 65
                            field.TabIndex = 4
                            ' District keeps its slot at Y 65 but stays hidden, leaving a 20-unit
                            ' gap between address and zone.
                            field.Hide = True
                            field.Width = 112
                            field.Description = "Distrito"
                        Case Me.Fields.SupplierZone
                            field.Coord_Y = 85
                            field.TabIndex = 5
                            field.Hide = False
                            field.Width = 112
                        Case Me.Fields.SupplierCountry
                            field.Coord_Y = 105
                            field.TabIndex = 6
                            field.Hide = False
                        Case Me.Fields.SupplierCode
                            field.Coord_Y = 125
                            field.TabIndex = 7
                            field.Hide = False
                        Case Me.Fields.SupplierEmail
                            field.Coord_Y = 145
                            field.TabIndex = 8
                            field.Hide = False
                        Case Me.Fields.SupplierPhone
                            field.Coord_Y = 165
                            field.TabIndex = 9
                            field.Hide = False
                    End Select
                    ' All listed fields share X 5, so they form a single column.
                    field.Coord_X = 5
                    ' Fiscal code, name, zone, district and address become read-only. Country,
                    ' code, email and phone keep the setting they came with.
                    If field.FieldName = Me.Fields.SupplierFiscalCode Or field.FieldName = Me.Fields.SupplierName Or field.FieldName = Me.Fields.SupplierZone Or field.FieldName = Me.Fields.SupplierDistrict Or field.FieldName = Me.Fields.SupplierAddress Then
                        field.Read_Only = True
                    End If
                Else
                    field.Hide = True
                End If
            Next

            ' The Id from Save is what the subset later stores as its SourceId.
            tpl.Id = tpl.Save()
            Return tpl.Id


        End Function

        ''' <summary>
        ''' Returns Nothing only when no subset is stored and the book id lookup gives zero or less.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As eBookEntityObjects.InternalBooks.CLS_SubsetInfo
            Dim subsetBAL As New CLS_SubSet() With {.ConnectionString = Me.ConnectionString}
            Dim created As eBookEntityObjects.InternalBooks.CLS_SubsetInfo = subsetBAL.GetSubSetConfiguration(SubsetCode)

            If Not created Is Nothing Then
                ' A stored subset is returned as-is, and its view is not rebuilt or re-saved.
                Return created
            Else
                ' The subset is built only when the book exists.
                If (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}).GetId(Me.Table) > 0 Then
                    created = New eBookEntityObjects.InternalBooks.CLS_SubsetInfo()
                    created.AllowEdit = True
                    created.AllowDelete = True
                    created.Code = SubsetCode
                    created.DisplayEmailButton = True
                    created.DisplayExcelButton = True
                    created.DisplayPreviewButton = True
                    ' Calling the view method here saves the view first, so SourceId, read
                    ' together with SourceType View, points to a stored view.
                    created.SourceId = GetOrCreateeProductTrabajador_GuardataView()
                    created.AllowEditOnGrid = True
                    created.SourceType = eBookEntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.View
                    created.Title = "Trabajadores"
                    ' The Id from Save is written back onto the returned object.
                    created.Id = subsetBAL.Save(created)
                    Return created
                End If
            End If
            Return Nothing
        End Function
    End Class
#End Region

End Class
End Namespace
