' Turns invoice and payroll receipt XML files into new rows for six catalog books, and skips any
' key a book already holds. The outer class picks which nested book classes run from an origin
' text, and gives each one its own connection string. Each nested reader reads the file as text,
' picks the 3.2 or 3.3 typed parse from a version marker, looks the key up in its book, and fills
' a dataset that starts with no stored rows. The Save methods then write that dataset to the
' database, write it on a caller's transaction, or merge it into a dataset the caller holds. Each
' book class can also build a fixed form layout view and a subset that points at it, and reuses
' either one when it is already stored under its fixed name.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports CLS_BookInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports System.IO
Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos

Namespace BusinessLayer
''' <summary>
''' Imports catalog records from invoice and payroll XML files. Each nested class handles one book
''' and can also create that book's default view and subset.
''' </summary>
Public Class CLS_AdditionalComponentsBAL

    '+++Parametros de conexión+++
    Public Property ConnectionString() As String
    Public Property Transaction As CLS_SqlCommandWithTransaction
    '++++++++++++++++++++++++++++

    Public Sub New()
        ' When no system connection string is configured, ConnectionString stays unset and must be
        ' assigned before any import.
        If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the books from every stored record that has XML. Each file is downloaded, imported
    ''' with all books for its origin, and then deleted.
    ''' </summary>
    Public Sub FillMissingInformation()
        ' The whole batch runs inside one Try, so the first record whose download or import throws
        ' stops the loop. Records after it are not processed, and imports already done for earlier
        ' records are not undone here.
        Try
            ' The same master BAL lists the stored records and turns each record's XML field into
            ' a file path through DownloadXml.
            Dim lBal = New CLS_gMaestraBAL
            ' GetEntityObjects is called with no filter, so every stored record is visited,
            ' including ones already imported. Each book import looks its key up in the book
            ' before adding a row.
            Dim lList = lBal.GetEntityObjects()

            ' When the list is Nothing or empty, the loop and the Throw after it are both skipped,
            ' and the method returns without raising anything.
            If lList IsNot Nothing AndAlso lList.Count > 0 Then

                For Each lMaestra In lList
                    ' Records without XML are skipped.
                    If Not String.IsNullOrEmpty(lMaestra.XML) Then
                        ' The path returned here is used for both the import and the delete in the
                        ' Finally block.
                        Dim lxmlfilePath = lBal.DownloadXml(lMaestra.XML)
                        ' No AutoImport list is passed, so both books for the record's origin are
                        ' imported.
                        Try
                            ' Origen comes from the stored record. A record whose origin text
                            ' matches none of the three cases is downloaded and deleted without
                            ' importing anything.
                            FillAdditionalBooks(lMaestra.Origen, lxmlfilePath)
                        Finally
                            ' The delete sits in Finally, so the downloaded file is removed
                            ' whether the import succeeded or threw. An import error still reaches
                            ' the outer Catch after the delete.
                            Try
                                ' A failed delete is ignored, so one locked temporary file does not
                                ' stop the rest of the batch.
                                IO.File.Delete(lxmlfilePath)
                            Catch ex As Exception

                            End Try
                        End Try
                    End If
                Next

                Throw New Exception("Proceso terminado.")

            End If

        Catch ex As Exception
            ' Only the message survives. The original exception type and stack trace are not kept.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Imports one XML file straight into the database for the two books tied to its origin. Each
    ''' book is written through its own Save method, using this instance's connection string. When
    ''' AutoImport is omitted both books are written. A list lets the caller turn each book off by
    ''' position.
    ''' </summary>
    Public Sub FillAdditionalBooks(Origen As String, xmlPath As String, Optional AutoImport As List(Of Boolean) = Nothing)

        ' The nested BALs receive this instance's connection string, so it must be set before
        ' calling.
        Dim lGeneralConfigBal = New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
        Dim lGeneralConfigInfo As New CLS_GeneralConfigInfo
        lGeneralConfigInfo = lGeneralConfigBal.GetGeneralConfig

        ' Origen must match these texts exactly, including case and the accent in Nómina. Any
        ' other value imports nothing and raises no error.
        Select Case Origen
            ' For the Clientes origin, the Receptor is stored as a client and each concept as a
            ' product with no supplier data.
            Case "Clientes"

                ' Both BALs get the same connection string, but they are written by separate Save
                ' calls and no transaction is passed between them. If the product import fails,
                ' the client row has already been saved.
                Dim eClient = New eClient With {.ConnectionString = Me.ConnectionString}
                Dim eProduct = New eProduct With {.ConnectionString = Me.ConnectionString}

                ' AutoImport is read by position: 0 clients, 1 suppliers, 2 employees, 3 products,
                ' 4 supplier products, 5 payroll concepts. For example, Recibos de Nómina reads
                ' indexes 2 and 5, so that origin needs at least six entries or the indexer
                ' throws.
                If AutoImport IsNot Nothing Then
                    ' SaveClient runs before SaveProduct. Each one reads and parses the file again
                    ' by itself, so the file is parsed twice for this origin.
                    If AutoImport(0) Then eClient.SaveClient(xmlPath)
                    If AutoImport(3) Then eProduct.SaveProduct(xmlPath)
                Else
                    ' With no list, both imports always run for this origin.
                    eClient.SaveClient(xmlPath)
                    eProduct.SaveProduct(xmlPath)
                End If
            ' For the Proveedores origin, the Emisor is stored as a supplier and each concept as a
            ' supplier product tied to that Emisor's RFC.
            Case "Proveedores"
                Dim eSupplier = New eSupplier With {.ConnectionString = Me.ConnectionString}
                Dim eProductSupplier = New eProductSupplier With {.ConnectionString = Me.ConnectionString}

                If AutoImport IsNot Nothing Then
                    If AutoImport(1) Then eSupplier.SaveSupplier(xmlPath)
                    If AutoImport(4) Then eProductSupplier.SaveProductSupplier(xmlPath)
                Else
                    eSupplier.SaveSupplier(xmlPath)
                    eProductSupplier.SaveProductSupplier(xmlPath)
                End If
            ' Payroll receipts go to the worker classes. SaveTrabajador fills the employee book
            ' from the payroll complement, and SaveProductTrabajador fills the payroll concept
            ' book.
            Case "Recibos de Nómina"

                Dim eEmployee = New eTrabajador With {.ConnectionString = Me.ConnectionString}
                ' The payroll concept import reads perceptions, deductions, overtime and
                ' disabilities from the same file that the employee import reads.
                Dim eProductEmployee = New eProductTrabajador With {.ConnectionString = Me.ConnectionString}

                If AutoImport IsNot Nothing Then
                    If AutoImport(2) Then eEmployee.SaveTrabajador(xmlPath)
                    If AutoImport(5) Then eProductEmployee.SaveProductTrabajador(xmlPath)
                Else
                    eEmployee.SaveTrabajador(xmlPath)
                    eProductEmployee.SaveProductTrabajador(xmlPath)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Nothing is written to the database here. The ByRef Save methods only add rows to the
    ''' caller's datasets, which are stored only if the caller updates them.
    ''' </summary>
    Public Sub FillAdditionalBooks(Origen As String, xmlPath As String, ByRef ClientsBookDataSet As CLS_BookDataset, ByRef SuppliersBookDataSet As CLS_BookDataset, ByRef TrabajadoresBookDataSet As CLS_BookDataset, ByRef ProductBookDataSet As CLS_BookDataset, ByRef SupplierProductBookDataSet As CLS_BookDataset, ByRef TrabajadorProductBookDataSet As CLS_BookDataset)
        ' If the first Save of a pair throws, the second is not attempted. The caller's first
        ' dataset may already hold the merged row, because the ByRef change was made before the
        ' error.
        Try
            ' All six BALs are created on every call, even though only the two for the given
            ' Origen are used.
            Dim eClient = New eClient With {.ConnectionString = Me.ConnectionString}
            Dim eProduct = New eProduct With {.ConnectionString = Me.ConnectionString}
            Dim eSupplier = New eSupplier With {.ConnectionString = Me.ConnectionString}
            Dim eProductSupplier = New eProductSupplier With {.ConnectionString = Me.ConnectionString}
            Dim eTrabajador = New eTrabajador With {.ConnectionString = Me.ConnectionString}
            Dim eProductTrabajador = New eProductTrabajador With {.ConnectionString = Me.ConnectionString}

            ' There is no AutoImport list here, so both datasets of the matched origin are always
            ' offered rows. The four datasets of other origins are left as passed in, and an
            ' unknown Origen leaves all six untouched.
            Select Case Origen
                Case "Clientes"
                    ' A Save call may replace a ByRef variable with a new dataset, or with
                    ' Nothing, when the caller passed Nothing or an empty dataset. Callers should
                    ' read the six variables back after this method returns.
                    eClient.SaveClient(xmlPath, ClientsBookDataSet)
                    eProduct.SaveProduct(xmlPath, ProductBookDataSet)
                Case "Proveedores"
                    eSupplier.SaveSupplier(xmlPath, SuppliersBookDataSet)
                    eProductSupplier.SaveProductSupplier(xmlPath, SupplierProductBookDataSet)
                Case "Recibos de Nómina"
                    eTrabajador.SaveTrabajador(xmlPath, TrabajadoresBookDataSet)
                    eProductTrabajador.SaveProductTrabajador(xmlPath, TrabajadorProductBookDataSet)
            End Select
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

#Region "e-Client - Busines Logic"
    ''' <summary>
    ''' Client book built from the Receptor of invoices. A client is identified by RFC.
    ''' </summary>
    Public Class eClient : Inherits DefaultBooks.Client

        ''' <summary>
        ''' The view is both looked up and saved under this description. Renaming it makes the next
        ''' call build a separate view instead of updating the one saved earlier.
        ''' </summary>
        Public Const eClient_Guardata As String = "eClient_Guardata_View"
        ''' <summary>
        ''' The subset's Title is Clientes, but lookups of the default client subset use only this
        ''' code.
        ''' </summary>
        Public Const SubsetCode As String = "eClient_Guardata_Subset"

        ''' <summary>
        ''' Lays out a client form over the eClient book template and saves it as a view, returning
        ''' the view's Id for use as a subset source. Each call starts again from the book
        ''' template's fields, so layout edits made to the saved view are replaced by the fixed
        ''' positions set below.
        ''' </summary>
        Public Function GetOrCreateeClient_GuardataView() As Integer
            Dim bookInfo As CLS_BookInfo
            Dim template As CLS_Template
            Dim currentTemplate As CLS_Template
            ' The CLS_View is handled as a CLS_Template in the With block below, so its
            ' description, fields, book and parent settings are template properties.
            Dim view As New CLS_View With {.ConnectionString = Me.ConnectionString}
            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            ' The book record supplies both the template whose fields are copied and the BookId
            ' the view is attached to.
            bookInfo = bookBL.GetBook("eClient")
            template = New CLS_Template(bookInfo.TemplateId)
            ' Views are found by their fixed description, so a view created on an earlier run is
            ' loaded here.
            currentTemplate = New CLS_Template(eClient_Guardata)

            With CType(view, CLS_Template)
                .Description = eClient_Guardata
                ' The loop below changes the field objects in this list in place, before Save
                ' stores them with the view.
                .Fields = template.Fields
                .BookId = bookInfo.Id
                ' ParentTemplate links the view back to the book's own template.
                .ParentTemplate = template.Id
                ' Taking the Id of the existing view makes Save below overwrite it, so repeated
                ' calls keep one view per book instead of adding copies.
                If currentTemplate IsNot Nothing AndAlso currentTemplate.Id > 0 Then
                    .Id = currentTemplate.Id
                End If

                ' Only these fields are shown, in this order. Every other field of the book
                ' template is hidden.
                Dim FieldsToConsider As String() = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                ' Every template field goes through the loop. The six listed fields get fixed
                ' positions and stay visible. Any other field, including one added to the book
                ' template later, is hidden.
                For Each Field As CLS_Template_Fields In .Fields
                    ' Contains here is the array extension with the default string comparer, so a
                    ' name must match exactly, including case.
                    If FieldsToConsider.Contains(Field.FieldName) Then
                        Select Case Field.FieldName
                            Case "RFC"
                                ' The rows are 20 units apart, starting at 5, so Coord_Y = 5 + 20
                                ' × (TabIndex − 1). For example, DescDepartamento with TabIndex 6
                                ' sits at 105.
                                Field.Coord_Y = 5
                                ' TabIndex follows the same top-to-bottom order as Coord_Y, so
                                ' tabbing moves down the form.
                                Field.TabIndex = 1
                                Field.Hide = False
                            Case "RazonSocial"
                                Field.Coord_Y = 25
                                Field.TabIndex = 2
                                Field.Hide = False
                                ' RazonSocial is the only field given an explicit width of 112.
                                ' The others keep the width they have in the book template.
                                Field.Width = 112
                            Case "CveCtaContable"
                                Field.Coord_Y = 45
                                Field.TabIndex = 3
                                Field.Hide = False
                            Case "DescCtaContable"
                                Field.Coord_Y = 65
                                Field.TabIndex = 4
                                Field.Hide = False
                            Case "Departamento"
                                Field.Coord_Y = 85
                                Field.TabIndex = 5
                                Field.Hide = False
                            Case "DescDepartamento"
                                Field.Coord_Y = 105
                                Field.TabIndex = 6
                                Field.Hide = False
                        End Select
                        ' All visible fields share X = 5, so the form is a single left-aligned
                        ' column.
                        Field.Coord_X = 5

                        ' RFC and RazonSocial come from the XML and are locked. The account and
                        ' department fields stay editable.
                        If Field.FieldName = "RFC" OrElse Field.FieldName = "RazonSocial" Then
                            Field.Read_Only = True
                        End If
                    Else
                        ' Unlisted fields are only hidden. Their position and tab settings from
                        ' the template are left as they were.
                        Field.Hide = True
                    End If
                Next

                ' Save returns the Id, which is kept on the view and returned to the caller as the
                ' subset's source.
                .Id = .Save()
            End With

            ' The Id read here is the one Save has just returned.
            Return CType(view, CLS_Template).Id
        End Function

        ''' <summary>
        ''' An existing subset with this code is returned unchanged, and its view is not rebuilt.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            ' The subset BAL gets this book's connection string, and both the lookup and the Save
            ' below go through it.
            Dim subSetBL = New InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
            ' On a first run nothing is stored under the code, so the method goes on to create the
            ' view and the subset. On later runs this lookup ends the call.
            Dim subSetInfo = subSetBL.GetSubSetConfiguration(SubsetCode)

            If subSetInfo IsNot Nothing Then
                Return subSetInfo
            End If

            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            ' GetId is compared with zero, so an Id of zero or below is treated as no book, and
            ' neither a view nor a subset is created.
            Dim intCurrentBookId As Integer = bookBL.GetId("eClient")

            ' A subset is created only when the eClient book exists. Otherwise the method returns
            ' Nothing.
            If intCurrentBookId > 0 Then
                ' The new subset allows editing, deleting and in-grid editing, and turns on the
                ' e-mail, Excel and preview buttons.
                Dim newSubSetInfo As New CLS_SubsetInfo
                With newSubSetInfo
                    .AllowEdit = True
                    .AllowDelete = True
                    .Code = SubsetCode
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    ' The view is created or refreshed only as part of creating a new subset.
                    .SourceId = GetOrCreateeClient_GuardataView()
                    .AllowEditOnGrid = True
                    ' SourceType View marks SourceId as a view Id, which is what the view method
                    ' returns.
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .Title = "Clientes"
                End With

                ' The value returned by Save is copied into Id, so the caller gets the stored
                ' subset's Id along with its settings.
                newSubSetInfo.Id = subSetBL.Save(newSubSetInfo)

                Return newSubSetInfo
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a one-row dataset for the invoice's Receptor. Returns Nothing when the RFC is
        ''' already in the book or the version is neither 3.2 nor 3.3.
        ''' </summary>
        Public Function GetClientFromXML(XmlPath As String) As CLS_BookDataset
            ' CLS_ComprobanteInfo only holds the raw text here. None of its other members is used.
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            ' The file is first read as plain text only to look for the version marker. The typed
            ' parse that supplies the values runs later from the same path.
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            ' InStr returns the 1-based position of the text, or 0 when it is absent. Or on two
            ' Integers is bitwise, so the test is true when either spelling occurs. For example, 0
            ' Or 12 = 12 is true and 0 Or 0 = 0 is false.
            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        ' The 3.2 types use lower-case member names such as rfc and nombre, while
                        ' the 3.3 branch below uses Rfc and Nombre.
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        ' A plain DefaultBooks.Client BAL does the lookup, with this instance's
                        ' connection string.
                        Dim ClienteBL As New DefaultBooks.Client With {.ConnectionString = Me.ConnectionString}
                        ' A client with the same Receptor RFC already in the book makes this
                        ' method return Nothing. SaveClient then writes nothing, so importing the
                        ' same invoice twice adds no second client.
                        Dim lClient As List(Of CLS_ClientInfo) = ClienteBL.FindBy(New CLS_ClientInfo With {.RFC = InvoiceData.Receptor.rfc})

                        ' A Nothing result from FindBy is treated like an empty list, so the
                        ' method goes on to build the row.
                        If lClient IsNot Nothing Then
                            If lClient.Count >= 1 Then
                                Return Nothing
                            End If
                        End If

                        ' The criterion 1 > 2 can never hold, so no stored records are loaded. The
                        ' table starts with the book's columns and only gains the row added below.
                        Dim cltDs As New CLS_BookDataset("eClient", "1 > 2", Nothing, Me.ConnectionString)
                        Dim cltDr As DataRow
                        ' NewRow returns a row with the table's columns but does not add it to the
                        ' table.
                        cltDr = cltDs.HeaderTable.NewRow

                        ' Columns are set by name. Each name must exist in the eClient header
                        ' table, or the DataRow indexer throws.
                        cltDr("Referencia") = InvoiceData.Receptor.Domicilio.referencia
                        cltDr("RFC") = InvoiceData.Receptor.rfc
                        cltDr("RazonSocial") = InvoiceData.Receptor.nombre
                        ' The Receptor has no separate trade name, so NombreComercial gets the
                        ' same name as RazonSocial.
                        cltDr("NombreComercial") = InvoiceData.Receptor.nombre
                        cltDr("Calle") = InvoiceData.Receptor.Domicilio.calle
                        cltDr("NoExterior") = InvoiceData.Receptor.Domicilio.noExterior
                        cltDr("NoInterior") = InvoiceData.Receptor.Domicilio.noInterior
                        cltDr("Colonia") = InvoiceData.Receptor.Domicilio.colonia
                        cltDr("Localidad") = InvoiceData.Receptor.Domicilio.localidad
                        cltDr("Municipio") = InvoiceData.Receptor.Domicilio.municipio
                        cltDr("Estado") = InvoiceData.Receptor.Domicilio.estado
                        cltDr("Pais") = InvoiceData.Receptor.Domicilio.pais
                        cltDr("CodigoPostal") = InvoiceData.Receptor.Domicilio.codigoPostal

                        ' Only after this Add does the table contain the row, so the Rows.Count
                        ' test in SaveClient sees one row.
                        cltDs.HeaderTable.Rows.Add(cltDr)
                        Return cltDs
                    End If
                Catch ex As Exception
                    ' Errors from the typed load, the lookup and the row fill all reach the caller
                    ' through this one rethrow.
                    Throw New Exception(ex.Message)
                End Try
            Else
                ' The 3.3 test is reached only when no 3.2 marker was found, so a text that
                ' contains both markers is read as 3.2.
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            ' The 3.3 typed Comprobante is loaded again from the path, not from
                            ' the text read above.
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim ClienteBL As New DefaultBooks.Client With {.ConnectionString = Me.ConnectionString}
                            ' Existence is checked the same way as for 3.2, by the Receptor's Rfc.
                            Dim lClient As List(Of CLS_ClientInfo) = ClienteBL.FindBy(New CLS_ClientInfo With {.RFC = InvoiceData.Receptor.Rfc})

                            If lClient IsNot Nothing Then
                                If lClient.Count >= 1 Then
                                    Return Nothing
                                End If
                            End If

                            Dim cltDs As New CLS_BookDataset("eClient", "1 > 2", Nothing, Me.ConnectionString)
                            Dim cltDr As DataRow
                            cltDr = cltDs.HeaderTable.NewRow

                            ' Only RFC, RazonSocial and NombreComercial carry data in the 3.3 row,
                            ' and this overload does not assign Referencia at all.
                            cltDr("RFC") = InvoiceData.Receptor.Rfc
                            cltDr("RazonSocial") = InvoiceData.Receptor.Nombre
                            cltDr("NombreComercial") = InvoiceData.Receptor.Nombre
                            ' No address is read from a 3.3 Receptor. The address columns are
                            ' stored as empty strings rather than left unset.
                            cltDr("Calle") = ""
                            cltDr("NoExterior") = ""
                            cltDr("NoInterior") = ""
                            cltDr("Colonia") = ""
                            cltDr("Localidad") = ""
                            cltDr("Municipio") = ""
                            cltDr("Estado") = ""
                            cltDr("Pais") = ""
                            cltDr("CodigoPostal") = ""

                            cltDs.HeaderTable.Rows.Add(cltDr)
                            Return cltDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            ' Nothing is also returned when neither the 3.2 nor the 3.3 marker is found in the
            ' text, and when XmlPath is empty.
            Return Nothing
        End Function

        ''' <summary>
        ''' Same as the overload above, but the existence check and the dataset use the caller's
        ''' transaction instead of a connection string.
        ''' </summary>
        Public Function GetClientFromXML(XmlPath As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_BookDataset
            ' Reading the file text does not involve the transaction. Only the database steps
            ' differ from the overload above.
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            ' Version detection uses the same two-spelling text search as the overload above, with
            ' 3.2 tested first.
            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        Dim ClienteBL As New DefaultBooks.Client
                        ' The BAL is created without a connection string. The lookup depends on
                        ' the transaction passed in.
                        Dim lClient As List(Of CLS_ClientInfo) = ClienteBL.FindBy(New CLS_ClientInfo With {.RFC = InvoiceData.Receptor.rfc}, Transaction)

                        If lClient IsNot Nothing Then
                            If lClient.Count >= 1 Then
                                Return Nothing
                            End If
                        End If

                        ' This dataset is opened without a connection string or transaction.
                        Dim cltDs As New CLS_BookDataset("eClient", "1 > 2")
                        Dim cltDr As DataRow
                        cltDr = cltDs.HeaderTable.NewRow

                        ' The 3.2 row is filled as in the connection-string overload: the Receptor
                        ' name twice and the full Domicilio address.
                        cltDr("Referencia") = InvoiceData.Receptor.Domicilio.referencia
                        cltDr("RFC") = InvoiceData.Receptor.rfc
                        cltDr("RazonSocial") = InvoiceData.Receptor.nombre
                        cltDr("NombreComercial") = InvoiceData.Receptor.nombre
                        cltDr("Calle") = InvoiceData.Receptor.Domicilio.calle
                        cltDr("NoExterior") = InvoiceData.Receptor.Domicilio.noExterior
                        cltDr("NoInterior") = InvoiceData.Receptor.Domicilio.noInterior
                        cltDr("Colonia") = InvoiceData.Receptor.Domicilio.colonia
                        cltDr("Localidad") = InvoiceData.Receptor.Domicilio.localidad
                        cltDr("Municipio") = InvoiceData.Receptor.Domicilio.municipio
                        cltDr("Estado") = InvoiceData.Receptor.Domicilio.estado
                        cltDr("Pais") = InvoiceData.Receptor.Domicilio.pais
                        cltDr("CodigoPostal") = InvoiceData.Receptor.Domicilio.codigoPostal

                        cltDs.HeaderTable.Rows.Add(cltDr)
                        Return cltDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim ClienteBL As New DefaultBooks.Client
                            ' The 3.3 existence check also runs on the caller's transaction.
                            Dim lClient As List(Of CLS_ClientInfo) = ClienteBL.FindBy(New CLS_ClientInfo With {.RFC = InvoiceData.Receptor.Rfc}, Transaction)

                            If lClient IsNot Nothing Then
                                If lClient.Count >= 1 Then
                                    Return Nothing
                                End If
                            End If

                            Dim cltDs As New CLS_BookDataset("eClient", "1 > 2")
                            Dim cltDr As DataRow
                            cltDr = cltDs.HeaderTable.NewRow

                            ' This overload gives 3.3 rows an empty Referencia, whereas the
                            ' connection-string overload leaves that column unassigned.
                            cltDr("Referencia") = ""
                            cltDr("RFC") = InvoiceData.Receptor.Rfc
                            cltDr("RazonSocial") = InvoiceData.Receptor.Nombre
                            cltDr("NombreComercial") = InvoiceData.Receptor.Nombre
                            cltDr("Calle") = ""
                            cltDr("NoExterior") = ""
                            cltDr("NoInterior") = ""
                            cltDr("Colonia") = ""
                            cltDr("Localidad") = ""
                            cltDr("Municipio") = ""
                            cltDr("Estado") = ""
                            cltDr("Pais") = ""
                            cltDr("CodigoPostal") = ""

                            cltDs.HeaderTable.Rows.Add(cltDr)
                            Return cltDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            ' This line is reached for an unrecognized version or an empty path. SaveClient with a
            ' transaction then writes nothing.
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the client only when GetClientFromXML returned a row. An existing client leaves
        ''' the book untouched.
        ''' </summary>
        Public Function SaveClient(XmlPath As String) As Integer
            ' The read uses this object's connection string, and Update then writes through the
            ' dataset opened with that same string.
            Dim BookDataset As CLS_BookDataset = GetClientFromXML(XmlPath)

            ' Nothing here means either that the client already exists or that the file was not
            ' recognized. In both cases nothing is written.
            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                ' The dataset holds at most one row, so each call inserts at most one client.
                BookDataset.Update()
            End If
        End Function

        ''' <summary>
        ''' Update runs on the caller's transaction, so the insert commits or rolls back with it.
        ''' </summary>
        Public Function SaveClient(XmlPath As String, Transaction As CLS_SqlCommandWithTransaction) As Integer
            ' The existence check also runs on the caller's transaction, not on a separate
            ' connection.
            Dim BookDataset As CLS_BookDataset = GetClientFromXML(XmlPath, Transaction)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                BookDataset.Update(Transaction)
            End If
        End Function

        ''' <summary>
        ''' The merge reads only row 0, which holds all there is because GetClientFromXML builds at
        ''' most one row. A client whose RFC is already in the caller's dataset is not added again.
        ''' </summary>
        Public Function SaveClient(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            ' The book lookup comes first, so a client already stored never reaches the caller's
            ' dataset, even when that dataset lacks it.
            Dim lNewBookDataset As CLS_BookDataset = GetClientFromXML(XmlPath)
            ' A caller dataset that is Nothing, has no header table or has no rows goes to the
            ' Else branch, where it is replaced rather than extended.
            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If lNewBookDataset IsNot Nothing AndAlso lNewBookDataset.HeaderTable IsNot Nothing AndAlso lNewBookDataset.HeaderTable.Rows.Count > 0 Then
                    ' The row is made from the caller's table, so it has that table's columns.
                    ' Values are then copied across by column name.
                    Dim lDataRow As DataRow = BookDataSet.HeaderTable.NewRow
                    For Each lDataColumn As DataColumn In lNewBookDataset.HeaderTable.Columns
                        ' If the new table has a column that the caller's table lacks, this
                        ' indexer throws.
                        lDataRow(lDataColumn.ColumnName) = lNewBookDataset.HeaderTable.Rows(0)(lDataColumn.ColumnName)
                    Next
                    ' The filter runs on the caller's table, so rows merged by earlier calls in
                    ' the same batch also count. For example, two invoices to the same RFC in one
                    ' batch leave a single row.
                    Dim lDuplicatedRows() As DataRow = BookDataSet.HeaderTable.Select("RFC = '" + lDataRow("RFC") + "'")

                    If lDuplicatedRows Is Nothing OrElse lDuplicatedRows.Count < 1 Then
                        BookDataSet.HeaderTable.Rows.Add(lDataRow)
                    End If
                End If
            Else
                ' When the caller's dataset is Nothing or empty, it is replaced by the new one.
                ' That can be Nothing when the client already exists in the book.
                BookDataSet = lNewBookDataset
            End If
            ' This overload always returns True, whether or not a row was added.
            Return True
        End Function

    End Class
#End Region

#Region "Supplier"
    ''' <summary>
    ''' Supplier book built from the Emisor of invoices. A supplier is identified by RFC.
    ''' </summary>
    Public Class eSupplier : Inherits DefaultBooks.CLS_SupplierBAL

        ''' <summary>
        ''' The supplier layout view is looked up and saved under this description, so renaming it
        ''' makes the next call build a second view.
        ''' </summary>
        Public Const eSupplier_Guardata As String = "eSupplier_Guardata_View"
        ''' <summary>
        ''' The subset's Title is Proveedores, but lookups of the default supplier subset use only
        ''' this code.
        ''' </summary>
        Public Const SubsetCode As String = "eSupplier_Guardata_Subset"

        ''' <summary>
        ''' Builds or refreshes the supplier form layout over the eSupplier book template and
        ''' returns the saved view's Id. The layout matches the client view field for field.
        ''' </summary>
        Public Function GetOrCreateeSupplier_GuardataView() As Integer
            Dim bookInfo As CLS_BookInfo
            Dim template As CLS_Template
            Dim currentTemplate As CLS_Template
            Dim view As New CLS_View With {.ConnectionString = Me.ConnectionString}
            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            ' The eSupplier book record supplies the template to copy and the BookId for the view.
            bookInfo = bookBL.GetBook("eSupplier")
            template = New CLS_Template(bookInfo.TemplateId)
            currentTemplate = New CLS_Template(eSupplier_Guardata)

            With CType(view, CLS_Template)
                .Description = eSupplier_Guardata
                .Fields = template.Fields
                .BookId = bookInfo.Id
                .ParentTemplate = template.Id
                ' Taking the Id of the existing view makes Save overwrite it rather than add a
                ' second view with the same description.
                If currentTemplate IsNot Nothing AndAlso currentTemplate.Id > 0 Then
                    .Id = currentTemplate.Id
                End If

                ' Suppliers show the same six fields as clients, in the same order and at the same
                ' positions.
                Dim FieldsToConsider As String() = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each Field As CLS_Template_Fields In .Fields
                    If FieldsToConsider.Contains(Field.FieldName) Then
                        Select Case Field.FieldName
                            Case "RFC"
                                ' The rows are 20 units apart, starting at 5. For example,
                                ' TabIndex 4 sits at 5 + 20 × 3 = 65.
                                Field.Coord_Y = 5
                                Field.TabIndex = 1
                                Field.Hide = False
                            Case "RazonSocial"
                                Field.Coord_Y = 25
                                Field.TabIndex = 2
                                Field.Hide = False
                                ' RazonSocial is again the only field widened to 112.
                                Field.Width = 112
                            Case "CveCtaContable"
                                Field.Coord_Y = 45
                                Field.TabIndex = 3
                                Field.Hide = False
                            Case "DescCtaContable"
                                Field.Coord_Y = 65
                                Field.TabIndex = 4
                                Field.Hide = False
                            Case "Departamento"
                                Field.Coord_Y = 85
                                Field.TabIndex = 5
                                Field.Hide = False
                            Case "DescDepartamento"
                                Field.Coord_Y = 105
                                Field.TabIndex = 6
                                Field.Hide = False
                        End Select
                        ' X is fixed at 5 for every visible field.
                        Field.Coord_X = 5

                        ' RFC and RazonSocial come from the XML and are locked. The account and
                        ' department fields stay editable.
                        If Field.FieldName = "RFC" OrElse Field.FieldName = "RazonSocial" Then
                            Field.Read_Only = True
                        End If
                    Else
                        Field.Hide = True
                    End If
                Next

                ' The result of Save replaces .Id. A new view receives its stored Id, and an
                ' existing one keeps the Id copied above.
                .Id = .Save()
            End With

            Return CType(view, CLS_Template).Id
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim subSetBL = New InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
            ' If a supplier subset is already stored under the code, the call ends here.
            Dim subSetInfo = subSetBL.GetSubSetConfiguration(SubsetCode)

            If subSetInfo IsNot Nothing Then
                Return subSetInfo
            End If

            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            ' The book is checked by name, and an Id of zero or below skips creation.
            Dim intCurrentBookId As Integer = bookBL.GetId("eSupplier")

            ' A subset is created only when the eSupplier book exists. Otherwise the method
            ' returns Nothing.
            If intCurrentBookId > 0 Then
                Dim newSubSetInfo As New CLS_SubsetInfo
                With newSubSetInfo
                    .AllowEdit = True
                    .AllowDelete = True
                    .Code = SubsetCode
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    ' The view is created or refreshed just before the subset is saved, so a newly
                    ' created subset points at a saved view Id.
                    .SourceId = GetOrCreateeSupplier_GuardataView()
                    .AllowEditOnGrid = True
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .Title = "Proveedores"
                End With

                ' The stored Id is kept on the returned info object.
                newSubSetInfo.Id = subSetBL.Save(newSubSetInfo)

                Return newSubSetInfo
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a one-row dataset for the invoice's Emisor. Returns Nothing when the RFC is
        ''' already in the book or the version is not recognized.
        ''' </summary>
        Public Function GetSupplierFromXML(XmlPath As String) As CLS_BookDataset
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            ' The raw text is read only to detect the version. The typed values come from
            ' LoadFromFile.
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        ' In the 3.2 types, the Emisor's address is in DomicilioFiscal, while the
                        ' Receptor's is in Domicilio.
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        ' The supplier BAL used for the existence check gets this instance's
                        ' connection string.
                        Dim eSupplierBL As New DefaultBooks.CLS_SupplierBAL With {.ConnectionString = Me.ConnectionString}
                        ' A supplier with the same Emisor RFC already in the book makes this
                        ' method return Nothing, so nothing is written.
                        Dim lSupplier As List(Of CLS_SupplierInfo) = eSupplierBL.FindBy(New CLS_SupplierInfo With {.RFC = InvoiceData.Emisor.rfc})

                        ' A Nothing result counts as no match, so a row is built.
                        If lSupplier IsNot Nothing Then
                            If lSupplier.Count >= 1 Then
                                Return Nothing
                            End If
                        End If

                        ' The supplier dataset starts with no stored rows and receives only the
                        ' Emisor row built below.
                        Dim eSupplierDs As New CLS_BookDataset("eSupplier", "1 > 2", Nothing, Me.ConnectionString)
                        Dim eSupplierDr As DataRow
                        eSupplierDr = eSupplierDs.HeaderTable.NewRow

                        ' Values from a 3.2 Emisor pass through sqlEscape before being stored.
                        eSupplierDr("Referencia") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.referencia)
                        eSupplierDr("RFC") = sqlEscape(InvoiceData.Emisor.rfc)
                        eSupplierDr("RazonSocial") = sqlEscape(InvoiceData.Emisor.nombre)
                        ' NombreComercial repeats the Emisor name, because no separate trade name
                        ' is read.
                        eSupplierDr("NombreComercial") = sqlEscape(InvoiceData.Emisor.nombre)
                        eSupplierDr("Calle") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.calle)
                        eSupplierDr("NoExterior") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.noExterior)
                        eSupplierDr("NoInterior") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.noInterior)
                        eSupplierDr("Colonia") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.colonia)
                        eSupplierDr("Localidad") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.localidad)
                        eSupplierDr("Municipio") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.municipio)
                        eSupplierDr("Estado") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.estado)
                        eSupplierDr("Pais") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.pais)
                        eSupplierDr("CodigoPostal") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.codigoPostal)

                        ' After this Add the dataset holds exactly one row, which SaveSupplier
                        ' then writes.
                        eSupplierDs.HeaderTable.Rows.Add(eSupplierDr)
                        Return eSupplierDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                ' 3.3 is tested only when the 3.2 marker is absent.
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim eSupplierBL As New DefaultBooks.CLS_SupplierBAL With {.ConnectionString = Me.ConnectionString}
                            ' Like the 3.2 lookup, the 3.3 lookup passes the Emisor RFC without
                            ' sqlEscape.
                            Dim lSupplier As List(Of CLS_SupplierInfo) = eSupplierBL.FindBy(New CLS_SupplierInfo With {.RFC = InvoiceData.Emisor.Rfc})

                            If lSupplier IsNot Nothing Then
                                If lSupplier.Count >= 1 Then
                                    Return Nothing
                                End If
                            End If

                            Dim eSupplierDs As New CLS_BookDataset("eSupplier", "1 > 2", Nothing, Me.ConnectionString)
                            Dim eSupplierDr As DataRow
                            eSupplierDr = eSupplierDs.HeaderTable.NewRow

                            ' No address is read from a 3.3 Emisor. The address columns are stored
                            ' as empty strings.
                            eSupplierDr("Referencia") = ""
                            ' For 3.3, the RFC and name are stored as read, without the sqlEscape
                            ' applied in the 3.2 branch.
                            eSupplierDr("RFC") = InvoiceData.Emisor.Rfc
                            eSupplierDr("RazonSocial") = InvoiceData.Emisor.Nombre
                            eSupplierDr("NombreComercial") = InvoiceData.Emisor.Nombre
                            eSupplierDr("Calle") = ""
                            eSupplierDr("NoExterior") = ""
                            eSupplierDr("NoInterior") = ""
                            eSupplierDr("Colonia") = ""
                            eSupplierDr("Localidad") = ""
                            eSupplierDr("Municipio") = ""
                            eSupplierDr("Estado") = ""
                            eSupplierDr("Pais") = ""
                            eSupplierDr("CodigoPostal") = ""

                            eSupplierDs.HeaderTable.Rows.Add(eSupplierDr)
                            Return eSupplierDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            ' An empty path, or a text with neither marker, returns Nothing, and SaveSupplier then
            ' writes nothing.
            Return Nothing
        End Function

        ''' <summary>
        ''' Same as the overload above, but the existence check and the dataset use the caller's
        ''' transaction.
        ''' </summary>
        Public Function GetSupplierFromXML(XmlPath As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_BookDataset
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            ' Reading the text does not use the transaction.
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        Dim eSupplierBL As New DefaultBooks.CLS_SupplierBAL
                        ' The BAL is created without a connection string. The lookup depends on
                        ' the transaction passed in.
                        Dim lSupplier As List(Of CLS_SupplierInfo) = eSupplierBL.FindBy(New CLS_SupplierInfo With {.RFC = InvoiceData.Emisor.rfc}, Transaction)

                        If lSupplier IsNot Nothing Then
                            If lSupplier.Count >= 1 Then
                                Return Nothing
                            End If
                        End If
                        ' The dataset is bound to the caller's transaction, so a later Update with
                        ' it joins that transaction.
                        Dim eSupplierDs As New CLS_BookDataset("eSupplier", "1 > 2", Transaction)
                        Dim eSupplierDr As DataRow
                        eSupplierDr = eSupplierDs.HeaderTable.NewRow

                        ' Except for the transaction binding, this 3.2 row is filled the same way
                        ' as in the connection-string overload, with every value passed through
                        ' sqlEscape.
                        eSupplierDr("Referencia") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.referencia)
                        eSupplierDr("RFC") = sqlEscape(InvoiceData.Emisor.rfc)
                        eSupplierDr("RazonSocial") = sqlEscape(InvoiceData.Emisor.nombre)
                        eSupplierDr("NombreComercial") = sqlEscape(InvoiceData.Emisor.nombre)
                        eSupplierDr("Calle") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.calle)
                        eSupplierDr("NoExterior") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.noExterior)
                        eSupplierDr("NoInterior") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.noInterior)
                        eSupplierDr("Colonia") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.colonia)
                        eSupplierDr("Localidad") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.localidad)
                        eSupplierDr("Municipio") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.municipio)
                        eSupplierDr("Estado") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.estado)
                        eSupplierDr("Pais") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.pais)
                        eSupplierDr("CodigoPostal") = sqlEscape(InvoiceData.Emisor.DomicilioFiscal.codigoPostal)

                        eSupplierDs.HeaderTable.Rows.Add(eSupplierDr)
                        Return eSupplierDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim eSupplierBL As New DefaultBooks.CLS_SupplierBAL
                            ' The 3.3 lookup also runs on the caller's transaction, through a BAL
                            ' that has no connection string.
                            Dim lSupplier As List(Of CLS_SupplierInfo) = eSupplierBL.FindBy(New CLS_SupplierInfo With {.RFC = InvoiceData.Emisor.Rfc}, Transaction)

                            If lSupplier IsNot Nothing Then
                                If lSupplier.Count >= 1 Then
                                    Return Nothing
                                End If
                            End If

                            ' The 3.3 dataset is bound to the transaction too, so both branches of
                            ' this overload use it.
                            Dim eSupplierDs As New CLS_BookDataset("eSupplier", "1 > 2", Transaction)
                            Dim eSupplierDr As DataRow
                            eSupplierDr = eSupplierDs.HeaderTable.NewRow

                            eSupplierDr("Referencia") = ""
                            eSupplierDr("RFC") = InvoiceData.Emisor.Rfc
                            eSupplierDr("RazonSocial") = InvoiceData.Emisor.Nombre
                            eSupplierDr("NombreComercial") = InvoiceData.Emisor.Nombre
                            eSupplierDr("Calle") = ""
                            eSupplierDr("NoExterior") = ""
                            eSupplierDr("NoInterior") = ""
                            eSupplierDr("Colonia") = ""
                            eSupplierDr("Localidad") = ""
                            eSupplierDr("Municipio") = ""
                            eSupplierDr("Estado") = ""
                            eSupplierDr("Pais") = ""
                            eSupplierDr("CodigoPostal") = ""

                            eSupplierDs.HeaderTable.Rows.Add(eSupplierDr)
                            Return eSupplierDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the supplier only when GetSupplierFromXML returned a row.
        ''' </summary>
        Public Function SaveSupplier(XmlPath As String) As Integer
            ' Both the read and the write go through this object's connection string.
            Dim BookDataset As CLS_BookDataset = GetSupplierFromXML(XmlPath)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                ' The single Emisor row is inserted only when no supplier with that RFC was found
                ' in the book.
                BookDataset.Update()
            End If
        End Function

        ''' <summary>
        ''' Update runs on the caller's transaction, so the insert commits or rolls back with it.
        ''' </summary>
        Public Function SaveSupplier(XmlPath As String, Transaction As CLS_SqlCommandWithTransaction) As Integer
            ' Existence is checked on the caller's transaction before anything is written.
            Dim BookDataset As CLS_BookDataset = GetSupplierFromXML(XmlPath, Transaction)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                BookDataset.Update(Transaction)
            End If
        End Function

        ''' <summary>
        ''' The merge reads only row 0, and a supplier whose RFC is already in the caller's dataset
        ''' is not added again.
        ''' </summary>
        Public Function SaveSupplier(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Integer
            ' The book lookup comes first, so a supplier stored earlier never reaches the caller's
            ' dataset.
            Dim lNewBookDataset As CLS_BookDataset = GetSupplierFromXML(XmlPath)
            ' Only a dataset that exists, has a header table and holds rows is extended. Anything
            ' else is replaced.
            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If lNewBookDataset IsNot Nothing AndAlso lNewBookDataset.HeaderTable IsNot Nothing AndAlso lNewBookDataset.HeaderTable.Rows.Count > 0 Then
                    ' The new row takes the caller's columns, and values are copied across by
                    ' column name.
                    Dim lDataRow As DataRow = BookDataSet.HeaderTable.NewRow
                    For Each lDataColumn As DataColumn In lNewBookDataset.HeaderTable.Columns
                        lDataRow(lDataColumn.ColumnName) = lNewBookDataset.HeaderTable.Rows(0)(lDataColumn.ColumnName)
                    Next
                    ' RFC is compared inside the caller's table, which also holds rows merged by
                    ' earlier calls in the same batch.
                    Dim lDuplicatedRows() As DataRow = BookDataSet.HeaderTable.Select("RFC = '" + lDataRow("RFC") + "'")

                    If lDuplicatedRows Is Nothing OrElse lDuplicatedRows.Count < 1 Then
                        BookDataSet.HeaderTable.Rows.Add(lDataRow)
                    End If
                End If
            Else
                ' Assigning through ByRef replaces the caller's variable. When the supplier is
                ' already in the book, the variable becomes Nothing.
                BookDataSet = lNewBookDataset
            End If
            ' This overload always returns -1.
            Return -1
        End Function

    End Class
#End Region

#Region "Trabajador"
    ''' <summary>
    ''' Worker book. Its view and subset target eTrabajador, while SaveTrabajador writes to
    ''' eEmployee.
    ''' </summary>
    Public Class eTrabajador : Inherits DefaultBooks.Client

        ''' <summary>
        ''' The worker layout view is looked up and saved under this description.
        ''' </summary>
        Public Const eTrabajador_Guardata As String = "eTrabajador_Guardata_View"
        ''' <summary>
        ''' The worker subset, titled Trabajador, is stored and looked up under this code.
        ''' </summary>
        Public Const SubsetCode As String = "eTrabajador_Guardata_Subset"

        ''' <summary>
        ''' Builds or refreshes the worker form layout over the eTrabajador book template and
        ''' returns the saved view's Id. It uses the same six fields and positions as the client
        ''' view.
        ''' </summary>
        Public Function GetOrCreateeTrabajador_GuardataView() As Integer
            Dim bookInfo As CLS_BookInfo
            Dim template As CLS_Template
            Dim currentTemplate As CLS_Template
            Dim view As New CLS_View With {.ConnectionString = Me.ConnectionString}
            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            ' Only the eTrabajador book is read here. This class builds no view for the eEmployee
            ' book that SaveTrabajador writes.
            bookInfo = bookBL.GetBook("eTrabajador")
            template = New CLS_Template(bookInfo.TemplateId)
            currentTemplate = New CLS_Template(eTrabajador_Guardata)

            With CType(view, CLS_Template)
                .Description = eTrabajador_Guardata
                .Fields = template.Fields
                .BookId = bookInfo.Id
                .ParentTemplate = template.Id
                ' Taking the Id of the existing view makes Save overwrite it rather than add a
                ' second view with the same description.
                If currentTemplate IsNot Nothing AndAlso currentTemplate.Id > 0 Then
                    .Id = currentTemplate.Id
                End If

                Dim FieldsToConsider As String() = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each Field As CLS_Template_Fields In .Fields
                    If FieldsToConsider.Contains(Field.FieldName) Then
                        Select Case Field.FieldName
                            Case "RFC"
                                ' Coord_Y runs 5, 25, 45, 65, 85, 105 for TabIndex 1 to 6, so each
                                ' row sits 20 units below the one before.
                                Field.Coord_Y = 5
                                Field.TabIndex = 1
                                Field.Hide = False
                            Case "RazonSocial"
                                Field.Coord_Y = 25
                                Field.TabIndex = 2
                                Field.Hide = False
                                Field.Width = 112
                            Case "CveCtaContable"
                                Field.Coord_Y = 45
                                Field.TabIndex = 3
                                Field.Hide = False
                            Case "DescCtaContable"
                                Field.Coord_Y = 65
                                Field.TabIndex = 4
                                Field.Hide = False
                            Case "Departamento"
                                Field.Coord_Y = 85
                                Field.TabIndex = 5
                                Field.Hide = False
                            Case "DescDepartamento"
                                Field.Coord_Y = 105
                                Field.TabIndex = 6
                                Field.Hide = False
                        End Select
                        Field.Coord_X = 5

                        ' Or evaluates both sides, unlike the OrElse used in the client and
                        ' supplier views. With two plain string tests, the result is the same.
                        If Field.FieldName = "RFC" Or Field.FieldName = "RazonSocial" Then
                            Field.Read_Only = True
                        End If
                    Else
                        Field.Hide = True
                    End If
                Next

                ' The result of Save becomes the view Id returned below.
                .Id = .Save()
            End With

            Return CType(view, CLS_Template).Id
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim subSetBL = New InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
            Dim subSetInfo = subSetBL.GetSubSetConfiguration(SubsetCode)

            If subSetInfo IsNot Nothing Then
                Return subSetInfo
            End If

            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            ' If the eTrabajador book is missing, no subset is created, even when the eEmployee
            ' book exists.
            Dim intCurrentBookId As Integer = bookBL.GetId("eTrabajador")

            ' A subset is created only when the eTrabajador book exists. Otherwise the method
            ' returns Nothing.
            If intCurrentBookId > 0 Then
                Dim newSubSetInfo As New CLS_SubsetInfo
                With newSubSetInfo
                    .AllowEdit = True
                    .AllowDelete = True
                    .Code = SubsetCode
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .SourceId = GetOrCreateeTrabajador_GuardataView()
                    .AllowEditOnGrid = True
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .Title = "Trabajador"
                End With

                newSubSetInfo.Id = subSetBL.Save(newSubSetInfo)

                Return newSubSetInfo
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a one-row eTrabajador dataset from the Receptor. Returns Nothing when that RFC is
        ''' already in the Trabajador book.
        ''' </summary>
        Public Function GetTrabajadorFromXML(XmlPath As String) As CLS_BookDataset
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        ' The worker lookup uses the Trabajador BAL with a CLS_ClientInfo filter,
                        ' so existence here is decided by RFC. GetEmployeeFromXML decides by
                        ' NumEmpleado instead.
                        Dim TrabajadorBL As New DefaultBooks.Trabajador With {.ConnectionString = Me.ConnectionString}
                        Dim lClient As List(Of CLS_ClientInfo) = TrabajadorBL.FindBy(New CLS_ClientInfo With {.RFC = InvoiceData.Receptor.rfc})

                        If lClient IsNot Nothing Then
                            If lClient.Count >= 1 Then
                                Return Nothing
                            End If
                        End If

                        ' This row targets the eTrabajador book, not eEmployee.
                        Dim trabDs As New CLS_BookDataset("eTrabajador", "1 > 2", Nothing, Me.ConnectionString)
                        Dim trabDr As DataRow
                        trabDr = trabDs.HeaderTable.NewRow

                        ' For 3.2, the Receptor's Domicilio supplies the full address, as in the
                        ' client import.
                        trabDr("Referencia") = InvoiceData.Receptor.Domicilio.referencia
                        trabDr("RFC") = InvoiceData.Receptor.rfc
                        trabDr("RazonSocial") = InvoiceData.Receptor.nombre
                        trabDr("NombreComercial") = InvoiceData.Receptor.nombre
                        trabDr("Calle") = InvoiceData.Receptor.Domicilio.calle
                        trabDr("NoExterior") = InvoiceData.Receptor.Domicilio.noExterior
                        trabDr("NoInterior") = InvoiceData.Receptor.Domicilio.noInterior
                        trabDr("Colonia") = InvoiceData.Receptor.Domicilio.colonia
                        trabDr("Localidad") = InvoiceData.Receptor.Domicilio.localidad
                        trabDr("Municipio") = InvoiceData.Receptor.Domicilio.municipio
                        trabDr("Estado") = InvoiceData.Receptor.Domicilio.estado
                        trabDr("Pais") = InvoiceData.Receptor.Domicilio.pais
                        trabDr("CodigoPostal") = InvoiceData.Receptor.Domicilio.codigoPostal

                        trabDs.HeaderTable.Rows.Add(trabDr)
                        Return trabDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim TrabajadorBL As New DefaultBooks.Trabajador With {.ConnectionString = Me.ConnectionString}
                            ' The 3.3 check also matches on the Receptor's Rfc.
                            Dim lClient As List(Of CLS_ClientInfo) = TrabajadorBL.FindBy(New CLS_ClientInfo With {.RFC = InvoiceData.Receptor.Rfc})

                            If lClient IsNot Nothing Then
                                If lClient.Count >= 1 Then
                                    Return Nothing
                                End If
                            End If

                            Dim trabDs As New CLS_BookDataset("eTrabajador", "1 > 2", Nothing, Me.ConnectionString)
                            Dim trabDr As DataRow
                            trabDr = trabDs.HeaderTable.NewRow

                            trabDr("Referencia") = ""
                            trabDr("RFC") = InvoiceData.Receptor.Rfc
                            trabDr("RazonSocial") = InvoiceData.Receptor.Nombre
                            trabDr("NombreComercial") = InvoiceData.Receptor.Nombre
                            trabDr("Calle") = ""
                            trabDr("NoExterior") = ""
                            trabDr("NoInterior") = ""
                            trabDr("Colonia") = ""
                            trabDr("Localidad") = ""
                            trabDr("Municipio") = ""
                            trabDr("Estado") = ""
                            ' For 3.3 the only location stored is the Receptor's ResidenciaFiscal,
                            ' placed in Pais.
                            trabDr("Pais") = InvoiceData.Receptor.ResidenciaFiscal
                            trabDr("CodigoPostal") = ""

                            trabDs.HeaderTable.Rows.Add(trabDr)
                            Return trabDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            ' This line is reached when neither marker is found or the path is empty.
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a one-row eEmployee dataset from the invoice and its payroll complement. Returns
        ''' Nothing when an employee with the same NumEmpleado exists.
        ''' </summary>
        Public Function GetEmployeeFromXML(XmlPath As String) As CLS_BookDataset
            ' As in the other readers, the text is read first to decide which typed parse to run.
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML
            ' InvoiceData is declared without a type, so it is late bound. The same member
            ' accesses below work on either the 3.2 or the 3.3 Comprobante, as long as both expose
            ' Receptor, Emisor and Complemento.Any.
            Dim InvoiceData

            ' One Try covers both parses, the complement read, the row fill and the employee
            ' lookup, so any failure reaches the caller only as a message.
            Try
                ' The five header values start as String.Empty. Each is overwritten only by a
                ' non-empty value from the Comprobante that is read.
                Dim lRfc As String = String.Empty
                Dim lNombre As String = String.Empty
                Dim lRfcEmisorEmpresa As String = String.Empty
                Dim lRazonSocial As String = String.Empty
                Dim lMetodoDePago As String = String.Empty

                If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                    ' The 3.2 Comprobante goes into the untyped variable, so the property reads
                    ' below are resolved at run time.
                    InvoiceData = cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                    ' Each header value is copied only when it is non-empty. Otherwise the
                    ' variable keeps String.Empty.
                    If Not String.IsNullOrEmpty(InvoiceData.Receptor.rfc) Then lRfc = InvoiceData.Receptor.rfc
                    If Not String.IsNullOrEmpty(InvoiceData.Receptor.nombre) Then lNombre = InvoiceData.Receptor.nombre
                    If Not String.IsNullOrEmpty(InvoiceData.Emisor.rfc) Then lRfcEmisorEmpresa = InvoiceData.Emisor.rfc
                    If Not String.IsNullOrEmpty(InvoiceData.Emisor.nombre) Then lRazonSocial = InvoiceData.Emisor.nombre
                    ' In 3.2 the payment method comes from metodoDePago and is converted to text
                    ' with CStr.
                    If Not String.IsNullOrEmpty(InvoiceData.metodoDePago) Then lMetodoDePago = CStr(InvoiceData.metodoDePago)
                End If

                ' This is a separate If, not an Else. If a file carries both markers, the 3.3
                ' values read here overwrite the 3.2 values read above.
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    ' Loading 3.3 replaces the 3.2 object in InvoiceData, so when both markers
                    ' appear, the complement is read from the 3.3 document.
                    InvoiceData = cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                    ' A blank 3.3 value leaves whatever the 3.2 block stored, which is empty
                    ' unless both markers were found.
                    If Not String.IsNullOrEmpty(InvoiceData.Receptor.Rfc) Then lRfc = InvoiceData.Receptor.Rfc
                    If Not String.IsNullOrEmpty(InvoiceData.Receptor.Nombre) Then lNombre = InvoiceData.Receptor.Nombre
                    If Not String.IsNullOrEmpty(InvoiceData.Emisor.Rfc) Then lRfcEmisorEmpresa = InvoiceData.Emisor.Rfc
                    If Not String.IsNullOrEmpty(InvoiceData.Emisor.Nombre) Then lRazonSocial = InvoiceData.Emisor.Nombre
                    ' In 3.3 the payment method is MetodoPago, and it goes into the same
                    ' MetodoDePago column.
                    If Not String.IsNullOrEmpty(InvoiceData.MetodoPago) Then lMetodoDePago = CStr(InvoiceData.MetodoPago)
                End If

                ' This BAL is used only for the NumEmpleado lookup below.
                Dim lEmployeeBL As New DefaultBooks.CLS_EmployeeBAL With {.ConnectionString = Me.ConnectionString}

                ' The employee row targets the eEmployee book, in a dataset that starts with no
                ' stored rows.
                Dim employeeDs As New CLS_BookDataset("eEmployee", "1 > 2", Nothing, Me.ConnectionString)
                Dim employeeDr As DataRow
                employeeDr = employeeDs.HeaderTable.NewRow

                ' This recibo BAL is created without a connection string. Only its parsing method
                ' is called.
                Dim reciboBAL = New CLS_ReciboBAL
                ' The payroll receptor data comes from the complement nodes, not from the
                ' Comprobante. If neither version marker matched above, InvoiceData is still
                ' Nothing and this line fails; the failure reaches the caller through the catch
                ' below.
                Dim xRecibo As Nomina12.NominaEntity = reciboBAL.CreateReceptorNominaObject(InvoiceData.Complemento.Any)

                ' Each column is set only when the source value is non-empty. A blank attribute
                ' leaves the column unset instead of storing an empty string.
                If Not String.IsNullOrEmpty(lRfc) Then employeeDr("RFC") = lRfc
                If Not String.IsNullOrEmpty(lNombre) Then employeeDr("Nombre") = lNombre
                If Not String.IsNullOrEmpty(xRecibo.Receptor.Curp) Then employeeDr("Curp") = xRecibo.Receptor.Curp
                If Not String.IsNullOrEmpty(xRecibo.Receptor.NumEmpleado) Then employeeDr("NumEmpleado") = xRecibo.Receptor.NumEmpleado
                If Not String.IsNullOrEmpty(xRecibo.Receptor.Departamento) Then employeeDr("Departamento") = xRecibo.Receptor.Departamento
                If Not String.IsNullOrEmpty(xRecibo.Receptor.Puesto) Then employeeDr("Puesto") = xRecibo.Receptor.Puesto
                ' The source property is spelled Antigüedad, while the column is Antiguedad
                ' without the diaeresis.
                If Not String.IsNullOrEmpty(xRecibo.Receptor.Antigüedad) Then employeeDr("Antiguedad") = xRecibo.Receptor.Antigüedad
                If Not String.IsNullOrEmpty(xRecibo.Receptor.NumSeguridadSocial) Then employeeDr("NumSeguridadSocial") = xRecibo.Receptor.NumSeguridadSocial
                If Not String.IsNullOrEmpty(xRecibo.Receptor.RiesgoPuesto) Then employeeDr("RiesgoPuesto") = xRecibo.Receptor.RiesgoPuesto
                If Not String.IsNullOrEmpty(xRecibo.Receptor.TipoRegimen) Then employeeDr("TipoRegimen") = xRecibo.Receptor.TipoRegimen
                If Not String.IsNullOrEmpty(xRecibo.Receptor.TipoJornada) Then employeeDr("TipoJornada") = xRecibo.Receptor.TipoJornada
                If Not String.IsNullOrEmpty(xRecibo.Receptor.TipoContrato) Then employeeDr("TipoContrato") = xRecibo.Receptor.TipoContrato
                If Not String.IsNullOrEmpty(xRecibo.Receptor.Sindicalizado) Then employeeDr("Sindicalizado") = xRecibo.Receptor.Sindicalizado
                ' A Date whose Year is 1 is the default Date value, which means no start date was
                ' read. That value is never written to FechaInicioRelLaboral.
                If Not String.IsNullOrEmpty(xRecibo.Receptor.FechaInicioRelLaboral) Then If xRecibo.Receptor.FechaInicioRelLaboral.Year <> 1 Then employeeDr("FechaInicioRelLaboral") = xRecibo.Receptor.FechaInicioRelLaboral
                If Not String.IsNullOrEmpty(xRecibo.Receptor.PeriodicidadPago) Then employeeDr("PeriodicidadPago") = xRecibo.Receptor.PeriodicidadPago
                If Not String.IsNullOrEmpty(xRecibo.Receptor.SalarioBaseCotApor) Then employeeDr("SalarioBaseCotApor") = xRecibo.Receptor.SalarioBaseCotApor
                If Not String.IsNullOrEmpty(xRecibo.Receptor.SalarioDiarioIntegrado) Then employeeDr("SalarioDiarioIntegrado") = xRecibo.Receptor.SalarioDiarioIntegrado

                ' The bank account, bank and federal entity key also come from the complement's
                ' Receptor.
                If Not String.IsNullOrEmpty(xRecibo.Receptor.CuentaBancaria) Then employeeDr("CuentaBancaria") = xRecibo.Receptor.CuentaBancaria
                If Not String.IsNullOrEmpty(xRecibo.Receptor.Banco) Then employeeDr("Banco") = xRecibo.Receptor.Banco
                If Not String.IsNullOrEmpty(xRecibo.Receptor.ClaveEntFed) Then employeeDr("ClaveEntFed") = xRecibo.Receptor.ClaveEntFed

                ' Unlike the complement values above, RFCEmpresa and MetodoDePago take the header
                ' values gathered from the Comprobante.
                If Not String.IsNullOrEmpty(lRfcEmisorEmpresa) Then employeeDr("RFCEmpresa") = lRfcEmisorEmpresa
                ' RazonSocial holds the issuing company's name, and RFCEmpresa holds the issuing
                ' company's RFC, not the employee's.
                If Not String.IsNullOrEmpty(lRazonSocial) Then employeeDr("RazonSocial") = lRazonSocial
                If Not String.IsNullOrEmpty(lMetodoDePago) Then employeeDr("MetodoDePago") = lMetodoDePago
                ' New employee rows always start with EstatusMigracionZalbeno set to 0.
                employeeDr("EstatusMigracionZalbeno") = 0

                ' The employer registration is stored only when the complement carries an Emisor
                ' node.
                If xRecibo.Emisor IsNot Nothing Then
                    If Not String.IsNullOrEmpty(xRecibo.Emisor.RegistroPatronal) Then employeeDr("RegistroPatronal") = xRecibo.Emisor.RegistroPatronal
                End If

                'Validar la existencia de un empleado con el mismo numero de empleado
                Dim lEmployeeByNumEmpleado As CLS_EmployeeInfo = lEmployeeBL.GetEmployeeByNumEmpleado(xRecibo.Receptor.NumEmpleado)
                ' Employees are treated as existing by employee number, not by RFC as in the other
                ' books. The row is built first, and the lookup only decides whether it is
                ' returned.
                If lEmployeeByNumEmpleado IsNot Nothing Then If lEmployeeByNumEmpleado.Id > 0 Then Return Nothing

                ' This line is reached only when no stored employee with that number has an Id
                ' above zero, so the returned dataset holds exactly one row.
                employeeDs.HeaderTable.Rows.Add(employeeDr)
                Return employeeDs
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' SaveTrabajador builds its row with GetEmployeeFromXML, so records go to the eEmployee
        ''' book rather than eTrabajador.
        ''' </summary>
        Public Function SaveTrabajador(XmlPath As String) As Integer
            ' GetEmployeeFromXML judges existence by NumEmpleado, so two receipts for the same
            ' employee number write one row.
            Dim BookDataset As CLS_BookDataset = GetEmployeeFromXML(XmlPath)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                ' Update writes the single employee row through this object's connection string.
                BookDataset.Update()
            End If
        End Function

        ''' <summary>
        ''' Rows are merged into the caller's dataset by employee number. An employee whose
        ''' NumEmpleado is already there is not added again.
        ''' </summary>
        Public Function SaveTrabajador(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            ' The book check by NumEmpleado runs first, so an employee already stored never
            ' reaches the caller's dataset.
            Dim lNewBookDataset As CLS_BookDataset = GetEmployeeFromXML(XmlPath)
            ' A dataset that is Nothing, lacks a header table or has no rows is replaced rather
            ' than extended.
            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If lNewBookDataset IsNot Nothing AndAlso lNewBookDataset.HeaderTable IsNot Nothing AndAlso lNewBookDataset.HeaderTable.Rows.Count > 0 Then
                    ' The new row takes the caller's columns and copies values by column name from
                    ' the single row built.
                    Dim lDataRow As DataRow = BookDataSet.HeaderTable.NewRow
                    For Each lDataColumn As DataColumn In lNewBookDataset.HeaderTable.Columns
                        lDataRow(lDataColumn.ColumnName) = lNewBookDataset.HeaderTable.Rows(0)(lDataColumn.ColumnName)
                    Next
                    ' The merged dataset is checked for duplicates by NumEmpleado, the same key
                    ' GetEmployeeFromXML uses against the book.
                    Dim lDuplicatedRows() As DataRow = BookDataSet.HeaderTable.Select("NumEmpleado = '" + lDataRow("NumEmpleado") + "'")

                    If lDuplicatedRows Is Nothing OrElse lDuplicatedRows.Count < 1 Then
                        BookDataSet.HeaderTable.Rows.Add(lDataRow)
                    End If
                End If
            Else
                ' When the caller's dataset was empty and the employee already exists, the
                ' caller's variable becomes Nothing.
                BookDataSet = lNewBookDataset
            End If
            ' The Boolean result is always True.
            Return True
        End Function
    End Class
#End Region

#Region "eProduct"
    ''' <summary>
    ''' Product book built from invoice concepts. A product is identified by its code, compared
    ''' without regard to case.
    ''' </summary>
    Public Class eProduct : Inherits DefaultBooks.CLS_ProductBAL

        ''' <summary>
        ''' The product layout view is looked up and saved under this description.
        ''' </summary>
        Public Const eProduct_Guardata As String = "eProduct_Guardata_View"
        ''' <summary>
        ''' The product subset, titled Productos, is stored and looked up under this code.
        ''' </summary>
        Public Const SubsetCode As String = "eProduct_Guardata_Subset"

        ''' <summary>
        ''' Builds or refreshes the product form layout over the eProduct book template and returns
        ''' the saved view's Id. Seven fields are laid out in one column, 20 units apart.
        ''' </summary>
        Public Function GetOrCreateeProduct_GuardataView() As Integer
            Dim bookInfo As CLS_BookInfo
            Dim template As CLS_Template
            Dim currentTemplate As CLS_Template
            Dim view As New CLS_View With {.ConnectionString = Me.ConnectionString}
            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            bookInfo = bookBL.GetBook("eProduct")
            template = New CLS_Template(bookInfo.TemplateId)
            currentTemplate = New CLS_Template(eProduct_Guardata)

            With CType(view, CLS_Template)
                .Description = eProduct_Guardata
                .Fields = template.Fields
                .BookId = bookInfo.Id
                .ParentTemplate = template.Id
                ' Taking the Id of the existing view makes Save overwrite it rather than add a
                ' second view with the same description.
                If currentTemplate IsNot Nothing AndAlso currentTemplate.Id > 0 Then
                    .Id = currentTemplate.Id
                End If

                ' The product layout puts Clave, RFCProveedor and Descripcion where the client
                ' layout has RFC and RazonSocial, followed by the same account and department
                ' fields.
                Dim FieldsToConsider As String() = {"Clave", "RFCProveedor", "Descripcion", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each Field As CLS_Template_Fields In .Fields
                    If FieldsToConsider.Contains(Field.FieldName) Then
                        Select Case Field.FieldName
                            Case "Clave"
                                ' With seven fields the last row, DescDepartamento with TabIndex
                                ' 7, sits at 5 + 20 × 6 = 125.
                                Field.Coord_Y = 5
                                Field.TabIndex = 1
                                Field.Hide = False
                            Case "RFCProveedor"
                                Field.Coord_Y = 25
                                Field.TabIndex = 2
                                Field.Hide = False
                            Case "Descripcion"
                                Field.Coord_Y = 45
                                Field.TabIndex = 3
                                Field.Hide = False
                                ' Descripcion, third in the list, is the field widened to 112 in
                                ' this view.
                                Field.Width = 112
                            Case "CveCtaContable"
                                Field.Coord_Y = 65
                                Field.TabIndex = 4
                                Field.Hide = False
                            Case "DescCtaContable"
                                Field.Coord_Y = 85
                                Field.TabIndex = 5
                                Field.Hide = False
                            Case "Departamento"
                                Field.Coord_Y = 105
                                Field.TabIndex = 6
                                Field.Hide = False
                            Case "DescDepartamento"
                                Field.Coord_Y = 125
                                Field.TabIndex = 7
                                Field.Hide = False
                        End Select
                        ' X stays at 5 for every visible field.
                        Field.Coord_X = 5

                        ' Clave and Descripcion come from the invoice concepts and are locked.
                        ' RFCProveedor is shown but stays editable in this view.
                        If Field.FieldName = "Clave" OrElse Field.FieldName = "Descripcion" Then
                            Field.Read_Only = True
                        End If
                    Else
                        Field.Hide = True
                    End If
                Next

                .Id = .Save()
            End With

            Return CType(view, CLS_Template).Id
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim subSetBL = New InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
            Dim subSetInfo = subSetBL.GetSubSetConfiguration(SubsetCode)

            If subSetInfo IsNot Nothing Then
                Return subSetInfo
            End If

            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            ' Without an eProduct book, the method creates nothing and returns Nothing.
            Dim intCurrentBookId As Integer = bookBL.GetId("eProduct")

            ' A subset is created only when the eProduct book exists. Otherwise the method returns
            ' Nothing.
            If intCurrentBookId > 0 Then
                Dim newSubSetInfo As New CLS_SubsetInfo
                With newSubSetInfo
                    .AllowEdit = True
                    .AllowDelete = True
                    .Code = SubsetCode
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    ' The view is built only on this creation path.
                    .SourceId = GetOrCreateeProduct_GuardataView()
                    .AllowEditOnGrid = True
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .Title = "Productos"
                End With

                newSubSetInfo.Id = subSetBL.Save(newSubSetInfo)

                Return newSubSetInfo
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns a dataset holding one row per concept code not yet in the book. It may have no
        ''' rows.
        ''' </summary>
        Public Function GetProductFromXML(XmlPath As String) As CLS_BookDataset
            ' As in the other readers, the raw text is read first to choose between the 3.2 and
            ' 3.3 parsers.
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        ' The dataset starts empty and gains at most one row for each distinct
                        ' code in this file.
                        Dim productDs As New CLS_BookDataset("eProduct", "1 > 2", Nothing, Me.ConnectionString)
                        ' productDr is reused for each new row. Each iteration assigns a fresh
                        ' NewRow before setting values.
                        Dim productDr As DataRow
                        ' lCodes holds each code once, even when several concepts repeat it.
                        Dim lCodes As New List(Of String)

                        ' The first pass over the concepts only collects codes. No row is built
                        ' until the book has been asked about all of them.
                        For Each lConcepto As cfdv3_2.ComprobanteConcepto In InvoiceData.Conceptos
                            ' The code is escaped before it is looked up and stored.
                            Dim lEscapedCode As String = sqlEscape(lConcepto.noIdentificacion)
                            ' Concepts without NoIdentificacion all share the code Sin clasificar,
                            ' so at most one such product is created.
                            Dim lCode As String = If(String.IsNullOrEmpty(lEscapedCode), "Sin clasificar", lEscapedCode)
                            If Not lCodes.Contains(lCode) Then lCodes.Add(lCode)
                        Next

                        ' The product BAL used for the batch lookup gets this instance's
                        ' connection string.
                        Dim lProductBL = New DefaultBooks.CLS_ProductBAL With {.ConnectionString = Me.ConnectionString}
                        ' All distinct codes are checked against the product book in one query,
                        ' and then each concept is tested against that result.
                        Dim lListOfSupplierProductCodes = lProductBL.FindByCodes(lCodes)

                        ' The second pass escapes NoIdentificacion in place on each concept. The
                        ' first pass escaped the same unmodified value, so both passes compute the
                        ' same code.
                        For Each lConcepto As cfdv3_2.ComprobanteConcepto In InvoiceData.Conceptos
                            lConcepto.noIdentificacion = sqlEscape(lConcepto.noIdentificacion)
                            ' An empty identifier maps to the same Sin clasificar code used in the
                            ' first pass, so the batch lookup result covers it too.
                            Dim lCode As String = If(String.IsNullOrEmpty(lConcepto.noIdentificacion), "Sin clasificar", lConcepto.noIdentificacion)

                            ' The match ignores case, so a code stored as abc-1 blocks a concept
                            ' coded ABC-1.
                            If lListOfSupplierProductCodes.Exists(Function(x) x.Code.ToUpper = lCode.ToUpper) Then

                            Else
                                ' A code already added from an earlier concept in this file is
                                ' skipped, so only the first concept with a given code yields a
                                ' row.
                                Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCode + "'")

                                If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then

                                Else
                                    productDr = productDs.HeaderTable.NewRow

                                    ' Clave holds the escaped code, or Sin clasificar.
                                    productDr("Clave") = lCode
                                    productDr("Medida") = lConcepto.unidad
                                    productDr("Descripcion") = lConcepto.descripcion
                                    ' Unit, description and unit value are taken from the first
                                    ' concept that introduces the code.
                                    productDr("ValorUnitario") = lConcepto.valorUnitario

                                    productDs.HeaderTable.Rows.Add(productDr)
                                End If
                            End If
                        Next

                        ' The dataset is returned even when every concept already existed.
                        ' SaveProduct checks Rows.Count before calling Update.
                        Return productDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim productDs As New CLS_BookDataset("eProduct", "1 > 2", Nothing, Me.ConnectionString)
                            Dim productDr As DataRow
                            Dim lCodes As New List(Of String)

                            ' As in 3.2, the first pass only collects the distinct escaped codes.
                            For Each lConcepto As cfdv3_3.ComprobanteConcepto In InvoiceData.Conceptos
                                Dim lEscapedCode As String = sqlEscape(lConcepto.NoIdentificacion)
                                Dim lCode As String = If(String.IsNullOrEmpty(lEscapedCode), "Sin clasificar", lEscapedCode)
                                If Not lCodes.Contains(lCode) Then lCodes.Add(lCode)
                            Next

                            Dim lProductBL = New DefaultBooks.CLS_ProductBAL With {.ConnectionString = Me.ConnectionString}
                            ' All distinct codes, including Sin clasificar when some concept had
                            ' no identifier, go to FindByCodes in one call.
                            Dim lListOfSupplierProductCodes = lProductBL.FindByCodes(lCodes)

                            For Each lConcepto As cfdv3_3.ComprobanteConcepto In InvoiceData.Conceptos
                                ' The identifier is escaped in place before the code is derived
                                ' again.
                                lConcepto.NoIdentificacion = sqlEscape(lConcepto.NoIdentificacion)
                                Dim lCode As String = If(String.IsNullOrEmpty(lConcepto.NoIdentificacion), "Sin clasificar", lConcepto.NoIdentificacion)

                                ' ToUpper is applied to both sides, so letter case does not matter
                                ' when matching stored codes.
                                If lListOfSupplierProductCodes.Exists(Function(x) x.Code.ToUpper = lCode.ToUpper) Then

                                Else
                                    Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCode + "'")

                                    If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then

                                    ElseIf lConcepto.ClaveProdServ = "01010101" Then

                                    Else
                                        ' This line is reached only for a code that is new to both
                                        ' the book and this dataset, and whose ClaveProdServ is
                                        ' not 01010101. A concept with that ClaveProdServ never
                                        ' creates a product row here.
                                        productDr = productDs.HeaderTable.NewRow

                                        productDr("Clave") = lCode
                                        productDr("Medida") = lConcepto.Unidad
                                        productDr("Descripcion") = lConcepto.Descripcion
                                        ' For 3.3, the values come from the Unidad, Descripcion
                                        ' and ValorUnitario members of the first concept with the
                                        ' code.
                                        productDr("ValorUnitario") = lConcepto.ValorUnitario

                                        productDs.HeaderTable.Rows.Add(productDr)
                                    End If
                                End If
                            Next

                            Return productDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            ' Nothing is returned for an unrecognized version or an empty path, and SaveProduct
            ' then writes nothing.
            Return Nothing
        End Function

        ''' <summary>
        ''' Transaction variant. Each code is checked with its own FindBy on the caller's
        ''' transaction, not in one batch query.
        ''' </summary>
        Public Function GetProductFromXML(XmlPath As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_BookDataset
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        ' This dataset is opened without a connection string or transaction.
                        Dim productDs As New CLS_BookDataset("eProduct", "1 > 2")
                        Dim productDr As DataRow
                        ' stCode is recalculated from each concept on every iteration.
                        Dim stCode As String = String.Empty

                        For Each lConcepto As cfdv3_2.ComprobanteConcepto In InvoiceData.Conceptos
                            ' The escaped identifier is written back onto the concept before
                            ' stCode reads it.
                            lConcepto.noIdentificacion = sqlEscape(lConcepto.noIdentificacion)
                            stCode = lConcepto.noIdentificacion
                            ' An empty identifier becomes Sin clasificar, for both the lookup and
                            ' the stored Clave.
                            If String.IsNullOrEmpty(lConcepto.noIdentificacion) Then stCode = "Sin clasificar"

                            ' In the transaction overload each concept is looked up on its own,
                            ' one query per concept. The BAL is built without a connection string
                            ' and relies on the transaction passed in.
                            Dim lProductBL = New DefaultBooks.CLS_ProductBAL
                            ' Only Code is set on the filter object, and the lookup runs on the
                            ' caller's transaction.
                            Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {
                                                                    .Code = stCode
                                                                    },
                                                              Transaction)
                            ' A match in the book skips the concept without building a row.
                            If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                            Else
                                Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + stCode + "'")

                                If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                    ' A code already added from an earlier concept of the same
                                    ' file is skipped, so repeated lines produce one product row.
                                    Continue For
                                End If

                                productDr = productDs.HeaderTable.NewRow

                                productDr("Clave") = stCode
                                productDr("Medida") = lConcepto.unidad
                                productDr("Descripcion") = lConcepto.descripcion
                                productDr("ValorUnitario") = lConcepto.valorUnitario

                                productDs.HeaderTable.Rows.Add(productDr)
                            End If
                        Next

                        ' The dataset may have no rows, and SaveProduct with a transaction then
                        ' skips Update.
                        Return productDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim productDs As New CLS_BookDataset("eProduct", "1 > 2")
                            Dim productDr As DataRow
                            Dim stCode As String = String.Empty

                            For Each lConcepto As cfdv3_3.ComprobanteConcepto In InvoiceData.Conceptos
                                lConcepto.NoIdentificacion = sqlEscape(lConcepto.NoIdentificacion)
                                stCode = lConcepto.NoIdentificacion

                                If String.IsNullOrEmpty(lConcepto.NoIdentificacion) Then stCode = "Sin clasificar"

                                Dim lProductBL = New DefaultBooks.CLS_ProductBAL
                                Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {
                                                                        .Code = stCode
                                                                        },
                                                                  Transaction)
                                If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                Else
                                    Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + stCode + "'")

                                    If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                        Continue For
                                    End If

                                    ' Unlike the connection-string overload, this 3.3 branch has
                                    ' no ClaveProdServ test, so every concept with a new code
                                    ' produces a row.
                                    productDr = productDs.HeaderTable.NewRow

                                    productDr("Clave") = stCode
                                    productDr("Medida") = lConcepto.Unidad
                                    productDr("Descripcion") = lConcepto.Descripcion
                                    productDr("ValorUnitario") = lConcepto.ValorUnitario

                                    productDs.HeaderTable.Rows.Add(productDr)
                                End If
                            Next

                            Return productDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Writes only when at least one new product row was built.
        ''' </summary>
        Public Function SaveProduct(XmlPath As String) As Integer
            ' Both the read and the write use this object's connection string.
            Dim BookDataset As CLS_BookDataset = GetProductFromXML(XmlPath)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                ' Update runs once with all the rows built, one for each new code.
                BookDataset.Update()
            End If
        End Function

        ''' <summary>
        ''' Update runs on the caller's transaction, so the inserts commit or roll back with it.
        ''' </summary>
        Public Function SaveProduct(XmlPath As String, Transaction As CLS_SqlCommandWithTransaction) As Integer
            Dim BookDataset As CLS_BookDataset = GetProductFromXML(XmlPath, Transaction)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                BookDataset.Update(Transaction)
            End If
        End Function

        ''' <summary>
        ''' When the caller's dataset is Nothing or empty, it is replaced by the new one.
        ''' </summary>
        Public Function SaveProduct(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            ' The book lookup runs first, so only codes not yet stored reach the caller's dataset.
            Dim lNewBookDataset As CLS_BookDataset = GetProductFromXML(XmlPath)
            ' A caller dataset that is Nothing, has no header table or has no rows is replaced
            ' rather than extended.
            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If lNewBookDataset IsNot Nothing AndAlso lNewBookDataset.HeaderTable IsNot Nothing AndAlso lNewBookDataset.HeaderTable.Rows.Count > 0 Then
                    ' Every new row is merged, not just the first, because one invoice can yield
                    ' several products.
                    For Each lNewRow As DataRow In lNewBookDataset.HeaderTable.Rows
                        Dim lDataRow As DataRow = BookDataSet.HeaderTable.NewRow
                        For Each lDataColumn As DataColumn In lNewBookDataset.HeaderTable.Columns
                            lDataRow(lDataColumn.ColumnName) = lNewRow(lDataColumn.ColumnName)
                        Next
                        ' Clave is compared within the caller's table, which already includes rows
                        ' merged by earlier iterations of this loop and by earlier calls.
                        Dim lDuplicatedRows() As DataRow = BookDataSet.HeaderTable.Select("Clave = '" + lDataRow("Clave") + "'")

                        If lDuplicatedRows Is Nothing OrElse lDuplicatedRows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(lDataRow)
                        End If
                    Next
                End If
            Else
                ' The caller's variable becomes Nothing only when GetProductFromXML returns
                ' Nothing, that is, for an unrecognized version or an empty path.
                BookDataSet = lNewBookDataset
            End If
            ' The Boolean result is always True.
            Return True
        End Function
    End Class
#End Region

#Region "eProductSupplier"
    ''' <summary>
    ''' Supplier product book. Each row ties a concept code to the issuer's RFC and name.
    ''' </summary>
    Public Class eProductSupplier : Inherits DefaultBooks.CLS_ProductSupplier

        ''' <summary>
        ''' The supplier product layout view is looked up and saved under this description.
        ''' </summary>
        Public Const eProductSupplier_Guardata As String = "eProductSupplier_Guardata_View"
        ''' <summary>
        ''' The supplier product subset, titled Productos proveedores, is stored and looked up under
        ''' this code.
        ''' </summary>
        Public Const SubsetCode As String = "eProductSupplier_Guardata_Subset"

        ''' <summary>
        ''' Builds or refreshes the supplier product form layout over the eProductSupplier book
        ''' template and returns the saved view's Id. Eight fields are placed at Y = 5 through 145,
        ''' 20 units apart, and two of them get new labels.
        ''' </summary>
        Public Function GetOrCreateeProductSupplier_GuardataView() As Integer
            Dim bookInfo As CLS_BookInfo
            Dim template As CLS_Template
            Dim currentTemplate As CLS_Template
            Dim view As New CLS_View With {.ConnectionString = Me.ConnectionString}
            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            bookInfo = bookBL.GetBook("eProductSupplier")
            template = New CLS_Template(bookInfo.TemplateId)
            currentTemplate = New CLS_Template(eProductSupplier_Guardata)

            With CType(view, CLS_Template)
                .Description = eProductSupplier_Guardata
                .Fields = template.Fields
                .BookId = bookInfo.Id
                .ParentTemplate = template.Id
                ' Taking the Id of the existing view makes Save overwrite it rather than add a
                ' second view with the same description.
                If currentTemplate IsNot Nothing AndAlso currentTemplate.Id > 0 Then
                    .Id = currentTemplate.Id
                End If

                ' The supplier RFC and name follow Clave, ahead of the description, account and
                ' department fields.
                Dim FieldsToConsider As String() = {"Clave", "RFCProveedor", "RazonSocialProveedor", "Descripcion", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each Field As CLS_Template_Fields In .Fields
                    If FieldsToConsider.Contains(Field.FieldName) Then
                        Select Case Field.FieldName
                            Case "Clave"
                                Field.Coord_Y = 5
                                Field.TabIndex = 1
                                Field.Hide = False
                            Case "RFCProveedor"
                                Field.Coord_Y = 25
                                Field.TabIndex = 2
                                ' The label shown for the field is replaced here, and the column
                                ' name stays RFCProveedor.
                                Field.Description = "RFC Proveedor"
                                Field.Hide = False
                            Case "RazonSocialProveedor"
                                Field.Coord_Y = 45
                                Field.TabIndex = 3
                                ' Only the label changes. The column name stays
                                ' RazonSocialProveedor.
                                Field.Description = "Razon Social Proveedor"
                                Field.Hide = False
                            Case "Descripcion"
                                Field.Coord_Y = 65
                                Field.TabIndex = 4
                                Field.Hide = False
                            Case "CveCtaContable"
                                Field.Coord_Y = 85
                                Field.TabIndex = 5
                                Field.Hide = False
                            Case "DescCtaContable"
                                Field.Coord_Y = 105
                                Field.TabIndex = 6
                                Field.Hide = False
                            Case "Departamento"
                                Field.Coord_Y = 125
                                Field.TabIndex = 7
                                Field.Hide = False
                            Case "DescDepartamento"
                                Field.Coord_Y = 145
                                Field.TabIndex = 8
                                Field.Hide = False
                        End Select
                        ' All visible fields share X = 5.
                        Field.Coord_X = 5

                        ' All four fields taken from the XML are locked. Only the account and
                        ' department fields stay editable.
                        If Field.FieldName = "Clave" Or Field.FieldName = "Descripcion" Or
                            Field.FieldName = "RFCProveedor" Or Field.FieldName = "RazonSocialProveedor" Then
                            Field.Read_Only = True
                        End If
                    Else
                        Field.Hide = True
                    End If
                Next

                .Id = .Save()
            End With

            Return CType(view, CLS_Template).Id
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim subSetBL = New InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
            Dim subSetInfo = subSetBL.GetSubSetConfiguration(SubsetCode)

            If subSetInfo IsNot Nothing Then
                Return subSetInfo
            End If

            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            ' Without an eProductSupplier book, no view or subset is created.
            Dim intCurrentBookId As Integer = bookBL.GetId("eProductSupplier")

            ' A subset is created only when the eProductSupplier book exists. Otherwise the method
            ' returns Nothing.
            If intCurrentBookId > 0 Then
                Dim newSubSetInfo As New CLS_SubsetInfo
                With newSubSetInfo
                    .AllowEdit = True
                    .AllowDelete = True
                    .Code = SubsetCode
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .SourceId = GetOrCreateeProductSupplier_GuardataView()
                    .AllowEditOnGrid = True
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .Title = "Productos proveedores"
                End With

                newSubSetInfo.Id = subSetBL.Save(newSubSetInfo)

                Return newSubSetInfo
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns a dataset of concepts whose code and issuer RFC pair is not yet in the book.
        ''' </summary>
        Public Function GetProductSupplierFromXML(XmlPath As String) As CLS_BookDataset
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        ' The supplier product dataset starts empty and gets rows only for new
                        ' pairs of code and RFC.
                        Dim productDs As New CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, Me.ConnectionString)
                        Dim productDr As DataRow
                        Dim stCode As String = String.Empty

                        ' Each concept costs its own FindBy query, through a newly built BAL.
                        For Each lConcepto As cfdv3_2.ComprobanteConcepto In InvoiceData.Conceptos
                            ' The escaped value is written back onto the concept, so the stored
                            ' Clave, the lookup and the in-file check all use the escaped
                            ' identifier.
                            lConcepto.noIdentificacion = sqlEscape(lConcepto.noIdentificacion)

                            If String.IsNullOrEmpty(lConcepto.noIdentificacion) Then
                                ' The placeholder is written back onto the concept, so the lookup,
                                ' the duplicate check and the stored Clave all use the same value.
                                lConcepto.noIdentificacion = "Sin clasificar"
                            End If

                            stCode = lConcepto.noIdentificacion

                            Dim lProductSupplierBL = New DefaultBooks.CLS_ProductSupplier With {.ConnectionString = Me.ConnectionString}
                            ' A supplier product is identified by its code together with the
                            ' issuer RFC. The same code from two different suppliers gives two
                            ' separate rows.
                            Dim lProducts = lProductSupplierBL.FindBy(New CLS_ProductInfo With {.Code = stCode,
                                                                                                .RFCProveedor = InvoiceData.Emisor.rfc})

                            ' The Then branch is empty, so a code already stored for this supplier
                            ' produces no row.
                            If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                            Else
                                ' Every concept in one file shares the same Emisor, so checking
                                ' Clave alone within this dataset matches checking Clave plus RFC.
                                Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lConcepto.noIdentificacion + "' ")

                                If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                    Continue For
                                End If

                                productDr = productDs.HeaderTable.NewRow

                                ' In the 3.2 branch every stored text passes through sqlEscape.
                                productDr("Clave") = stCode
                                productDr("Medida") = sqlEscape(lConcepto.unidad)
                                productDr("Descripcion") = sqlEscape(lConcepto.descripcion)
                                ' ValorUnitario is stored as read.
                                productDr("ValorUnitario") = lConcepto.valorUnitario
                                ' The supplier RFC and name come from the Emisor, so they are the
                                ' same on every row from this file.
                                productDr("RFCProveedor") = sqlEscape(InvoiceData.Emisor.rfc)
                                productDr("RazonSocialProveedor") = sqlEscape(InvoiceData.Emisor.nombre)

                                productDs.HeaderTable.Rows.Add(productDr)
                            End If
                        Next

                        ' The dataset may have no rows when every pair already exists, and
                        ' SaveProductSupplier then skips Update.
                        Return productDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim productDs As New CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, Me.ConnectionString)
                            Dim productDr As DataRow
                            Dim stCode As String = String.Empty

                            For Each lConcepto As cfdv3_3.ComprobanteConcepto In InvoiceData.Conceptos
                                ' The 3.3 branch also escapes the identifier in place before the
                                ' placeholder test.
                                lConcepto.NoIdentificacion = sqlEscape(lConcepto.NoIdentificacion)

                                If String.IsNullOrEmpty(lConcepto.NoIdentificacion) Then
                                    lConcepto.NoIdentificacion = "Sin clasificar"
                                End If

                                stCode = lConcepto.NoIdentificacion

                                Dim lProductSupplierBL = New DefaultBooks.CLS_ProductSupplier With {.ConnectionString = Me.ConnectionString}
                                ' The pair lookup uses the 3.3 Emisor.Rfc as read.
                                Dim lProducts = lProductSupplierBL.FindBy(New CLS_ProductInfo With {.Code = stCode,
                                                                                                    .RFCProveedor = InvoiceData.Emisor.Rfc})

                                If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                Else
                                    Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lConcepto.NoIdentificacion + "' ")

                                    If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                        Continue For
                                    End If

                                    productDr = productDs.HeaderTable.NewRow

                                    productDr("Clave") = stCode
                                    ' In the 3.3 branch, unit, description and supplier values are
                                    ' stored without sqlEscape. Only Clave was escaped above.
                                    productDr("Medida") = lConcepto.Unidad
                                    productDr("Descripcion") = lConcepto.Descripcion
                                    productDr("ValorUnitario") = lConcepto.ValorUnitario
                                    productDr("RFCProveedor") = InvoiceData.Emisor.Rfc
                                    productDr("RazonSocialProveedor") = InvoiceData.Emisor.Nombre

                                    productDs.HeaderTable.Rows.Add(productDr)
                                End If
                            Next

                            Return productDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Transaction variant. Lookups and the dataset use the caller's transaction, and the BAL
        ''' has no connection string.
        ''' </summary>
        Public Function GetProductSupplierFromXML(XmlPath As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_BookDataset
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        Dim InvoiceData As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        ' Both branches bind the dataset to the caller's transaction.
                        Dim productDs As New CLS_BookDataset("eProductSupplier", "1 > 2", Transaction)
                        Dim productDr As DataRow
                        Dim stCode As String = String.Empty

                        For Each lConcepto As cfdv3_2.ComprobanteConcepto In InvoiceData.Conceptos

                            ' Here the identifier is not escaped before the placeholder test or
                            ' the lookup.
                            If String.IsNullOrEmpty(lConcepto.noIdentificacion) Then
                                lConcepto.noIdentificacion = "Sin clasificar"
                            End If

                            stCode = lConcepto.noIdentificacion

                            ' The BAL has no connection string, so the lookup relies on the
                            ' transaction passed in.
                            Dim lProductSupplierBL = New DefaultBooks.CLS_ProductSupplier
                            Dim lProducts = lProductSupplierBL.FindBy(New CLS_ProductInfo With {.Code = stCode,
                                                                                                .RFCProveedor = InvoiceData.Emisor.rfc},
                                                                      Transaction)

                            If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                            Else
                                ' The in-file duplicate test escapes the identifier before
                                ' comparing it with Clave.
                                Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + sqlEscape(lConcepto.noIdentificacion) + "' ")

                                If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                    Continue For
                                End If

                                productDr = productDs.HeaderTable.NewRow

                                ' In this 3.2 branch, Clave, unit, description and supplier values
                                ' pass through sqlEscape when stored.
                                productDr("Clave") = sqlEscape(stCode)
                                productDr("Medida") = sqlEscape(lConcepto.unidad)
                                productDr("Descripcion") = sqlEscape(lConcepto.descripcion)
                                productDr("ValorUnitario") = lConcepto.valorUnitario
                                productDr("RFCProveedor") = sqlEscape(InvoiceData.Emisor.rfc)
                                productDr("RazonSocialProveedor") = sqlEscape(InvoiceData.Emisor.nombre)

                                productDs.HeaderTable.Rows.Add(productDr)
                            End If
                        Next

                        Return productDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim InvoiceData As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim productDs As New CLS_BookDataset("eProductSupplier", "1 > 2", Transaction)
                            Dim productDr As DataRow
                            Dim stCode As String = String.Empty

                            For Each lConcepto As cfdv3_3.ComprobanteConcepto In InvoiceData.Conceptos

                                If String.IsNullOrEmpty(lConcepto.NoIdentificacion) Then
                                    lConcepto.NoIdentificacion = "Sin clasificar"
                                End If

                                stCode = lConcepto.NoIdentificacion

                                Dim lProductSupplierBL = New DefaultBooks.CLS_ProductSupplier
                                Dim lProducts = lProductSupplierBL.FindBy(New CLS_ProductInfo With {.Code = stCode,
                                                                                                    .RFCProveedor = InvoiceData.Emisor.Rfc},
                                                                          Transaction)

                                If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                Else
                                    Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + sqlEscape(lConcepto.NoIdentificacion) + "' ")

                                    If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                        Continue For
                                    End If

                                    productDr = productDs.HeaderTable.NewRow

                                    ' This 3.3 branch stores every value as read, without
                                    ' sqlEscape.
                                    productDr("Clave") = stCode
                                    productDr("Medida") = lConcepto.Unidad
                                    productDr("Descripcion") = lConcepto.Descripcion
                                    productDr("ValorUnitario") = lConcepto.ValorUnitario
                                    productDr("RFCProveedor") = InvoiceData.Emisor.Rfc
                                    productDr("RazonSocialProveedor") = InvoiceData.Emisor.Nombre

                                    productDs.HeaderTable.Rows.Add(productDr)
                                End If
                            Next

                            Return productDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Writes only when at least one new supplier product row was built.
        ''' </summary>
        Public Function SaveProductSupplier(XmlPath As String) As Integer
            Dim BookDataset As CLS_BookDataset = GetProductSupplierFromXML(XmlPath)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                ' Update runs once with every new pair built from the file.
                BookDataset.Update()
            End If
        End Function

        ''' <summary>
        ''' Update runs on the caller's transaction, so the inserts commit or roll back with it.
        ''' </summary>
        Public Function SaveProductSupplier(XmlPath As String, Transaction As CLS_SqlCommandWithTransaction) As Integer
            Dim BookDataset As CLS_BookDataset = GetProductSupplierFromXML(XmlPath, Transaction)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                BookDataset.Update(Transaction)
            End If
        End Function

        ''' <summary>
        ''' When the caller's dataset is Nothing or empty, it is replaced by the new one. Otherwise
        ''' rows are merged by Clave.
        ''' </summary>
        Public Function SaveProductSupplier(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            ' The book lookup by code and RFC runs first, so only new pairs reach the caller's
            ' dataset.
            Dim lNewBookDataset As CLS_BookDataset = GetProductSupplierFromXML(XmlPath)
            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If lNewBookDataset IsNot Nothing AndAlso lNewBookDataset.HeaderTable IsNot Nothing AndAlso lNewBookDataset.HeaderTable.Rows.Count > 0 Then
                    ' Every new row is merged, because one invoice can hold several concepts.
                    For Each lNewRow As DataRow In lNewBookDataset.HeaderTable.Rows
                        Dim lDataRow As DataRow = BookDataSet.HeaderTable.NewRow
                        For Each lDataColumn As DataColumn In lNewBookDataset.HeaderTable.Columns
                            lDataRow(lDataColumn.ColumnName) = lNewRow(lDataColumn.ColumnName)
                        Next
                        ' The merge compares Clave only. If the caller's dataset already holds
                        ' code X from supplier A, a row for code X from supplier B is not added.
                        Dim lDuplicatedRows() As DataRow = BookDataSet.HeaderTable.Select("Clave = '" + lDataRow("Clave") + "'")

                        If lDuplicatedRows Is Nothing OrElse lDuplicatedRows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(lDataRow)
                        End If
                    Next
                End If
            Else
                BookDataSet = lNewBookDataset
            End If
            ' The Boolean result is always True.
            Return True
        End Function
    End Class
#End Region

#Region "Percepciones,DeduccionesTrabajadores"
    ''' <summary>
    ''' Payroll concept book. Each row is a perception, deduction, overtime type or disability type,
    ''' with its category letter in CodigoProducto.
    ''' </summary>
    Public Class eProductTrabajador : Inherits DefaultBooks.CLS_ProductTrabajadorBAL

        ''' <summary>
        ''' The payroll concept layout view is looked up and saved under this description.
        ''' </summary>
        Public Const eProductTrabajador_Guardata As String = "eProductTrabajador_Guardata_View"
        ''' <summary>
        ''' The payroll concept subset, titled Percepciones Deducciones Trabajadores, is stored and
        ''' looked up under this code.
        ''' </summary>
        Public Const SubsetCode As String = "eProductTrabajador_Guardata_Subset"

        ''' <summary>
        ''' Builds or refreshes the payroll concept form layout over the eProductTrabajador book
        ''' template and returns the saved view's Id.
        ''' </summary>
        Public Function GetOrCreateeProductTrabajador_GuardataView() As Integer
            Dim bookInfo As CLS_BookInfo
            Dim template As CLS_Template
            Dim currentTemplate As CLS_Template
            Dim view As New CLS_View With {.ConnectionString = Me.ConnectionString}
            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            bookInfo = bookBL.GetBook("eProductTrabajador")
            template = New CLS_Template(bookInfo.TemplateId)
            currentTemplate = New CLS_Template(eProductTrabajador_Guardata)

            With CType(view, CLS_Template)
                .Description = eProductTrabajador_Guardata
                .Fields = template.Fields
                .BookId = bookInfo.Id
                .ParentTemplate = template.Id
                ' Taking the Id of the existing view makes Save overwrite it rather than add a
                ' second view with the same description.
                If currentTemplate IsNot Nothing AndAlso currentTemplate.Id > 0 Then
                    .Id = currentTemplate.Id
                End If

                ' Clave and Descripcion lead the layout. They are followed by the DescripcionLarga
                ' slot at 65, CodigoProducto at 85, and the account and department fields down to
                ' 165.
                Dim FieldsToConsider As String() = {"Clave", "Descripcion", "DescripcionLarga", "CodigoProducto", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each Field As CLS_Template_Fields In .Fields
                    If FieldsToConsider.Contains(Field.FieldName) Then
                        Select Case Field.FieldName
                            Case "Clave"
                                Field.Coord_Y = 5
                                Field.TabIndex = 1
                                Field.Hide = False
                            Case "Descripcion"
                                Field.Coord_Y = 25
                                Field.TabIndex = 2
                                Field.Hide = False
                                Field.Width = 112
                            Case "RFCProveedor"
                                Field.Coord_Y = 45
                                Field.TabIndex = 3
                                Field.Description = "RFC Trabajador"
                                Field.Hide = False
                            Case "DescripcionLarga"
                                Field.Coord_Y = 65
                                Field.TabIndex = 4
                                ' DescripcionLarga is in the list, so it gets a position, tab
                                ' order and the read-only flag, but it stays hidden.
                                Field.Hide = True
                                Field.Width = 112
                                ' The label Trabajador is set even though the field stays hidden.
                                Field.Description = "Trabajador"
                            Case "CodigoProducto"
                                Field.Coord_Y = 85
                                Field.TabIndex = 5
                                Field.Hide = False
                                Field.Width = 112
                            Case "CveCtaContable"
                                Field.Coord_Y = 105
                                Field.TabIndex = 6
                                Field.Hide = False
                            Case "DescCtaContable"
                                Field.Coord_Y = 125
                                Field.TabIndex = 7
                                Field.Hide = False
                            Case "Departamento"
                                Field.Coord_Y = 145
                                Field.TabIndex = 8
                                Field.Hide = False
                            Case "DescDepartamento"
                                ' DescDepartamento, with TabIndex 9, sits at 5 + 20 × 8 = 165.
                                Field.Coord_Y = 165
                                Field.TabIndex = 9
                                Field.Hide = False
                        End Select
                        Field.Coord_X = 5

                        ' CodigoProducto, whose letter is set by the import, is locked along with
                        ' Clave and Descripcion.
                        If Field.FieldName = "Clave" Or Field.FieldName = "Descripcion" Or
                            Field.FieldName = "CodigoProducto" Or Field.FieldName = "DescripcionLarga" Or Field.FieldName = "RFCProveedor" Then
                            Field.Read_Only = True
                        End If
                    Else
                        Field.Hide = True
                    End If
                Next

                .Id = .Save()
            End With

            Return CType(view, CLS_Template).Id
        End Function

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim subSetBL = New InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}
            Dim subSetInfo = subSetBL.GetSubSetConfiguration(SubsetCode)

            If subSetInfo IsNot Nothing Then
                Return subSetInfo
            End If

            Dim bookBL = New CLS_Book With {.ConnectionString = Me.ConnectionString}
            Dim intCurrentBookId As Integer = bookBL.GetId("eProductTrabajador")

            ' A subset is created only when the eProductTrabajador book exists. Otherwise the
            ' method returns Nothing.
            If intCurrentBookId > 0 Then
                Dim newSubSetInfo As New CLS_SubsetInfo
                With newSubSetInfo
                    .AllowEdit = True
                    .AllowDelete = True
                    .Code = SubsetCode
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .SourceId = GetOrCreateeProductTrabajador_GuardataView()
                    .AllowEditOnGrid = True
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .Title = "Percepciones Deducciones Trabajadores"
                End With

                newSubSetInfo.Id = subSetBL.Save(newSubSetInfo)

                Return newSubSetInfo
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns a dataset of payroll concepts not yet stored under their category letter. The
        ''' 3.2 and 3.3 branches run the same steps.
        ''' </summary>
        Public Function GetProductTrabajadorFromXML(XmlPath As String) As CLS_BookDataset
            Dim XmlInfo = New CLS_ComprobanteInfo

            Dim IoXMLBAL = New CLS_IoXMLBAL
            XmlInfo.CFDXML = IoXMLBAL.ReadTextFile(XmlPath, Nothing)

            Dim CMPXML As String = XmlInfo.CFDXML

            If InStr(1, CMPXML, "version=""3.2") Or InStr(1, CMPXML, "Version=""3.2") Then
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then
                        ' This recibo BAL gets the connection string, unlike the one in
                        ' GetEmployeeFromXML.
                        Dim xReciboBAL = New CLS_ReciboBAL With {.ConnectionString = Me.ConnectionString}
                        Dim xComprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                        ' The perceptions, deductions, overtime and disabilities all come from the
                        ' payroll object read from the same file.
                        Dim xNomina As NominaEntity = xReciboBAL.GetNominaObject(XmlPath)

                        ' The dataset starts empty and collects new concepts of all four
                        ' categories in one table, told apart by CodigoProducto.
                        Dim productDs As New CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, Me.ConnectionString)

                        'Percepciones
                        If xNomina.PercepcionesEntity IsNot Nothing AndAlso xNomina.PercepcionesEntity.PersepcionEntity IsNot Nothing AndAlso xNomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                            ' lCodeP is reassigned from each perception's Clave.
                            Dim lCodeP As String = String.Empty

                            ' Each perception is checked under letter P, so a deduction with the
                            ' same clave does not count as existing.
                            For Each xPercepcion In xNomina.PercepcionesEntity.PersepcionEntity
                                ' Clave is used as read, with no escaping and no placeholder for
                                ' an empty value.
                                lCodeP = xPercepcion.Clave
                                ' A new BAL is built for every perception, so each perception
                                ' costs a separate query.
                                Dim lProductBL = New DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}
                                ' The category letter travels in BarCode on the filter object,
                                ' while the stored row keeps it in CodigoProducto.
                                Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {.Code = lCodeP, .BarCode = "P"})

                                If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                Else
                                    ' The in-file check uses Clave alone. Perceptions are
                                    ' processed first, so it can only match a perception clave
                                    ' repeated in this file.
                                    Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCodeP + "' ")

                                    If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                        Continue For
                                    End If

                                    ' PRODUCTO P
                                    Dim productDrP As DataRow = productDs.HeaderTable.NewRow
                                    productDrP("Clave") = lCodeP
                                    ' Payroll concepts are always stored with Medida Servicio and
                                    ' ValorUnitario 0, because Val(0) gives 0. Amounts stay on the
                                    ' receipts.
                                    productDrP("Medida") = "Servicio"
                                    ' Descripcion takes the perception's Concepto text.
                                    productDrP("Descripcion") = xPercepcion.Concepto
                                    productDrP("ValorUnitario") = Val(0)
                                    ' CodigoProducto stores the same category letter that BarCode
                                    ' used in the lookup above.
                                    productDrP("CodigoProducto") = "P"
                                    productDs.HeaderTable.Rows.Add(productDrP)
                                End If
                            Next

                        End If


                        'Deducciones
                        If xNomina.DeduccionesEntity IsNot Nothing AndAlso xNomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                            Dim lCodeD As String = String.Empty

                            ' Each deduction is checked under letter D.
                            For Each xDeduccion In xNomina.DeduccionesEntity.DeduccionEntity
                                lCodeD = xDeduccion.Clave
                                Dim lProductBL = New DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}
                                Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {.Code = lCodeD, .BarCode = "D"})

                                If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                Else
                                    ' Within the file, deductions are matched by Clave and letter
                                    ' D together. A deduction with clave 001 is still added when a
                                    ' perception 001 was added above, which gives one P row and
                                    ' one D row.
                                    Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCodeD + "' AND CodigoProducto = 'D' ")

                                    If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                        Continue For
                                    End If

                                    ' PRODUCTO D
                                    Dim productDrD As DataRow = productDs.HeaderTable.NewRow
                                    productDrD("Clave") = lCodeD
                                    productDrD("Medida") = "Servicio"
                                    ' Descripcion takes the deduction's Concepto text.
                                    productDrD("Descripcion") = xDeduccion.Concepto
                                    productDrD("ValorUnitario") = Val(0)
                                    productDrD("CodigoProducto") = "D"
                                    productDs.HeaderTable.Rows.Add(productDrD)
                                End If
                            Next

                        End If


                        'Horas extra
                        If xNomina.HorasExtraEntity IsNot Nothing AndAlso xNomina.HorasExtraEntity.Count > 0 Then
                            Dim lCodeH As String = String.Empty

                            ' Each overtime entry is checked under letter H, with TipoHoras as its
                            ' code.
                            For Each xHorasExtra In xNomina.HorasExtraEntity
                                ' Overtime has no separate description, so TipoHoras serves as
                                ' both the Clave and the Descripcion.
                                lCodeH = xHorasExtra.TipoHoras
                                Dim lProductBL = New DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}
                                Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {.Code = lCodeH, .BarCode = "H"})

                                If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                Else
                                    ' Overtime is matched within the file by Clave alone, so a
                                    ' TipoHoras equal to the clave of a perception or deduction
                                    ' already in this dataset is skipped.
                                    Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCodeH + "' ")

                                    If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                        Continue For
                                    End If

                                    ' PRODUCTO H
                                    Dim productDrH As DataRow = productDs.HeaderTable.NewRow
                                    productDrH("Clave") = lCodeH
                                    productDrH("Medida") = "Servicio"
                                    productDrH("Descripcion") = xHorasExtra.TipoHoras
                                    productDrH("ValorUnitario") = Val(0)
                                    productDrH("CodigoProducto") = "H"
                                    productDs.HeaderTable.Rows.Add(productDrH)
                                End If
                            Next
                        End If

                        'Incapacidades
                        If xNomina.IncapacidadEntity IsNot Nothing AndAlso xNomina.IncapacidadEntity.Count > 0 Then
                            Dim lCodeI As String = String.Empty

                            ' Each disability is checked under letter I, with TipoIncapacidad as
                            ' its code.
                            For Each xIncapacidad In xNomina.IncapacidadEntity
                                lCodeI = xIncapacidad.TipoIncapacidad
                                Dim lProductBL = New DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}
                                Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {.Code = lCodeI, .BarCode = "I"})

                                If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                Else
                                    ' Disabilities are also matched within the file by Clave
                                    ' alone, against rows of every category added so far.
                                    Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCodeI + "' ")

                                    If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                        Continue For
                                    End If

                                    ' PRODUCTO I
                                    Dim productDrI As DataRow = productDs.HeaderTable.NewRow
                                    productDrI("Clave") = lCodeI
                                    productDrI("Medida") = "Servicio"

                                    ' Only disability types 1, 2 and 3 get a description. Any
                                    ' other value leaves Descripcion unset on the row.
                                    Select Case xIncapacidad.TipoIncapacidad
                                        Case 1
                                            productDrI("Descripcion") = "Riesgo de trabajo"
                                        Case 2
                                            productDrI("Descripcion") = "Enfermedad en general"
                                        Case 3
                                            productDrI("Descripcion") = "Maternidad"
                                    End Select

                                    productDrI("ValorUnitario") = Val(0)
                                    productDrI("CodigoProducto") = "I"
                                    productDs.HeaderTable.Rows.Add(productDrI)
                                End If
                            Next
                        End If

                        ' The dataset is returned even when it has no rows. SaveProductTrabajador
                        ' only calls Update when at least one row was added.
                        Return productDs
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            Else
                If InStr(1, CMPXML, "version=""3.3") Or InStr(1, CMPXML, "Version=""3.3") Then
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Dim xReciboBAL = New CLS_ReciboBAL With {.ConnectionString = Me.ConnectionString}
                            Dim xComprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            ' The 3.3 branch reads the payroll object with the same
                            ' GetNominaObject call as the 3.2 branch.
                            Dim xNomina As NominaEntity = xReciboBAL.GetNominaObject(XmlPath)

                            Dim productDs As New CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, Me.ConnectionString)

                            'Percepciones
                            If xNomina.PercepcionesEntity IsNot Nothing AndAlso xNomina.PercepcionesEntity.PersepcionEntity IsNot Nothing AndAlso xNomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                Dim lCodeP As String = String.Empty

                                For Each xPercepcion In xNomina.PercepcionesEntity.PersepcionEntity
                                    lCodeP = xPercepcion.Clave
                                    Dim lProductBL = New DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}
                                    Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {.Code = lCodeP, .BarCode = "P"})

                                    If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                    Else
                                        Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCodeP + "' ")

                                        If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                            Continue For
                                        End If

                                        ' PRODUCTO P
                                        Dim productDrP As DataRow = productDs.HeaderTable.NewRow
                                        productDrP("Clave") = lCodeP
                                        productDrP("Medida") = "Servicio"
                                        productDrP("Descripcion") = xPercepcion.Concepto
                                        productDrP("ValorUnitario") = Val(0)
                                        productDrP("CodigoProducto") = "P"
                                        productDs.HeaderTable.Rows.Add(productDrP)
                                    End If
                                Next

                            End If


                            'Deducciones
                            If xNomina.DeduccionesEntity IsNot Nothing AndAlso xNomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                Dim lCodeD As String = String.Empty

                                For Each xDeduccion In xNomina.DeduccionesEntity.DeduccionEntity
                                    lCodeD = xDeduccion.Clave
                                    Dim lProductBL = New DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}
                                    Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {.Code = lCodeD, .BarCode = "D"})

                                    If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                    Else
                                        ' As in 3.2, deductions are the only category whose
                                        ' in-file check also tests CodigoProducto.
                                        Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCodeD + "' AND CodigoProducto = 'D' ")

                                        If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                            Continue For
                                        End If

                                        ' PRODUCTO D
                                        Dim productDrD As DataRow = productDs.HeaderTable.NewRow
                                        productDrD("Clave") = lCodeD
                                        productDrD("Medida") = "Servicio"
                                        productDrD("Descripcion") = xDeduccion.Concepto
                                        productDrD("ValorUnitario") = Val(0)
                                        productDrD("CodigoProducto") = "D"
                                        productDs.HeaderTable.Rows.Add(productDrD)
                                    End If
                                Next

                            End If


                            'Horas extra
                            If xNomina.HorasExtraEntity IsNot Nothing AndAlso xNomina.HorasExtraEntity.Count > 0 Then
                                Dim lCodeH As String = String.Empty

                                For Each xHorasExtra In xNomina.HorasExtraEntity
                                    lCodeH = xHorasExtra.TipoHoras
                                    Dim lProductBL = New DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}
                                    Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {.Code = lCodeH, .BarCode = "H"})

                                    If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                    Else
                                        Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCodeH + "' ")

                                        If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                            Continue For
                                        End If

                                        ' PRODUCTO H
                                        Dim productDrH As DataRow = productDs.HeaderTable.NewRow
                                        productDrH("Clave") = lCodeH
                                        productDrH("Medida") = "Servicio"
                                        productDrH("Descripcion") = xHorasExtra.TipoHoras
                                        productDrH("ValorUnitario") = Val(0)
                                        productDrH("CodigoProducto") = "H"
                                        productDs.HeaderTable.Rows.Add(productDrH)
                                    End If
                                Next
                            End If

                            'Incapacidades
                            If xNomina.IncapacidadEntity IsNot Nothing AndAlso xNomina.IncapacidadEntity.Count > 0 Then
                                Dim lCodeI As String = String.Empty

                                For Each xIncapacidad In xNomina.IncapacidadEntity
                                    lCodeI = xIncapacidad.TipoIncapacidad
                                    Dim lProductBL = New DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}
                                    Dim lProducts = lProductBL.FindBy(New CLS_ProductInfo With {.Code = lCodeI, .BarCode = "I"})

                                    If lProducts IsNot Nothing AndAlso lProducts.Count > 0 Then

                                    Else
                                        Dim lDuplicatedRows() As DataRow = productDs.HeaderTable.Select("Clave = '" + lCodeI + "' ")

                                        If lDuplicatedRows IsNot Nothing AndAlso lDuplicatedRows.Count > 0 Then
                                            Continue For
                                        End If

                                        ' PRODUCTO I
                                        Dim productDrI As DataRow = productDs.HeaderTable.NewRow
                                        productDrI("Clave") = lCodeI
                                        productDrI("Medida") = "Servicio"

                                        Select Case xIncapacidad.TipoIncapacidad
                                            Case 1
                                                productDrI("Descripcion") = "Riesgo de trabajo"
                                            Case 2
                                                productDrI("Descripcion") = "Enfermedad en general"
                                            Case 3
                                                productDrI("Descripcion") = "Maternidad"
                                        End Select

                                        productDrI("ValorUnitario") = Val(0)
                                        productDrI("CodigoProducto") = "I"
                                        productDs.HeaderTable.Rows.Add(productDrI)
                                    End If
                                Next
                            End If


                            ' The dataset may be empty when every concept already exists.
                            Return productDs
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If

            ' Nothing is returned for an unrecognized version or an empty path.
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes only when at least one new payroll concept row was built.
        ''' </summary>
        Public Function SaveProductTrabajador(XmlPath As String) As Integer
            ' The read and the lookup for each concept all use this object's connection string.
            Dim BookDataset As CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)

            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                ' Update runs once with every new payroll concept row.
                BookDataset.Update()
            End If
        End Function

        ''' <summary>
        ''' When the caller's dataset is Nothing or empty, it is replaced by the new one. Otherwise
        ''' rows are merged by Clave.
        ''' </summary>
        Public Function SaveProductTrabajador(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            ' The book lookups by code and letter run first, so only new concepts reach the
            ' caller's dataset.
            Dim lNewBookDataset As CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)
            If BookDataSet IsNot Nothing AndAlso BookDataSet.HeaderTable IsNot Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                If lNewBookDataset IsNot Nothing AndAlso lNewBookDataset.HeaderTable IsNot Nothing AndAlso lNewBookDataset.HeaderTable.Rows.Count > 0 Then
                    ' Every new row is merged, because one receipt can carry many concepts.
                    For Each lNewRow As DataRow In lNewBookDataset.HeaderTable.Rows
                        Dim lDataRow As DataRow = BookDataSet.HeaderTable.NewRow
                        For Each lDataColumn As DataColumn In lNewBookDataset.HeaderTable.Columns
                            lDataRow(lDataColumn.ColumnName) = lNewRow(lDataColumn.ColumnName)
                        Next
                        ' The merge compares Clave only, so a deduction with clave 001 is not
                        ' added when the caller's dataset already has the perception 001.
                        Dim lDuplicatedRows() As DataRow = BookDataSet.HeaderTable.Select("Clave = '" + lDataRow("Clave") + "'")

                        If lDuplicatedRows Is Nothing OrElse lDuplicatedRows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(lDataRow)
                        End If
                    Next
                End If
            Else
                BookDataSet = lNewBookDataset
            End If
            ' The Boolean result is always True.
            Return True
        End Function
    End Class
#End Region

End Class
End Namespace
