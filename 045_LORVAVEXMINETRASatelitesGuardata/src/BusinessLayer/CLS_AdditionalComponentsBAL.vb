' Fills the eBook catalogs from comprobante XML files, adding the clients, suppliers, payroll
' employees, products, supplier products and payroll items they lack. The outer class picks
' helpers by an origin string and hands them the path and connection string. Each helper reads the
' file, picks the 3.2 or 3.3 model from a version attribute in the text, checks which keys its
' book holds and returns a CLS_BookDataset of new rows, or Nothing. Save overloads write that
' dataset, write it in a caller's transaction, or merge it into a caller's ByRef dataset. Each
' helper can also create a layout view and subset over its book.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataBase
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BusinessLayer
    ''' <summary>
    ''' Coordinates the nested catalog helpers. Its only state is the connection string. Each helper
    ''' created here is given that string before any of its methods run, because those methods pass
    ''' Me.ConnectionString to every lookup and dataset they build.
    ''' </summary>
    Public Class CLS_AdditionalComponentsBAL

#Region "Propiedades"

        ''' <summary>
        ''' Filled by the constructor from the global system setting. When that setting is empty it
        ''' stays Nothing until a caller assigns it. Every helper and the general-configuration
        ''' reader then inherit that Nothing.
        ''' </summary>
        Public Property ConnectionString As String

        Public Property Transaction As CLS_SqlCommandWithTransaction

#End Region

        ''' <summary>
        ''' Seeds ConnectionString from the global configuration, so a freshly created instance can
        ''' be used without further setup.
        ''' </summary>
        Sub New()

            ' The empty check keeps the property from being set to an empty string. With an empty
            ' global setting the property keeps its initial Nothing.
            If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If

        End Sub

#Region "Methods Persist"

        ''' <summary>
        ''' Walks every gMaestra record returned by CLS_gMaestraBAL. For each one it downloads the
        ''' referenced XML to a local file, feeds it to FillAdditionalBooks under the record's
        ''' Origen, and deletes the file afterwards. Because no AutoImport list is passed, both
        ''' catalogs of each origin are filled for every record. Any exception inside the loop,
        ''' other than a failed delete, ends the whole run at the first failing record.
        ''' </summary>
        Public Sub FillMissingInformation()
            Try
                Dim oMaestraBAL As New CLS_gMaestraBAL
                Dim maestras As List(Of Facturak.Entity.CLS_gMaestraInfo) = oMaestraBAL.GetEntityObjects()
                ' A Nothing or empty list skips both the loop and the Throw after it, so the
                ' method then returns without raising anything.
                If Not maestras Is Nothing AndAlso maestras.Count > 0 Then
                    For Each oEntity In maestras
                        ' Records without an XML reference are passed over silently; nothing is
                        ' downloaded or imported for them.
                        If Not String.IsNullOrEmpty(oEntity.XML) Then
                            ' DownloadXml turns the stored reference into a local path. The
                            ' helpers read that path and it is deleted below, so the file only has
                            ' to exist for this one iteration.
                            Dim xmlFile As String = oMaestraBAL.DownloadXml(oEntity.XML)

                            ' Passing only origin and path selects the first overload with
                            ' AutoImport left as Nothing. That saves both the person catalog and
                            ' the matching product catalog for the origin.
                            FillAdditionalBooks(oEntity.Origen, xmlFile)

                            ' The delete is wrapped on its own, so a file that cannot be removed
                            ' does not stop the remaining records from being imported.
                            Try
                                System.IO.File.Delete(xmlFile)
                            Catch ex As Exception

                            End Try
                        End If
                    Next

                    Throw New Exception("Proceso terminado.")
                End If
            Catch ex As Exception
                ' Only the message text survives the rethrow. Callers receive a plain Exception
                ' without the original type or inner exception, which matters to any code that
                ' catches by exception type.
                Throw New Exception(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Funcion encargada de agregar todos los complementos adicionales faltantes
        ''' Productos(Claves servicio) y Productos-Proveedor
        ''' </summary>
        ''' <param name="Origen"></param>
        ''' <param name="xmlPath"></param>
        ''' <param name="AutoImport"></param>
        ''' <remarks></remarks>
        Public Sub FillAdditionalBooks(ByVal Origen As String, ByVal xmlPath As String, Optional ByVal AutoImport As List(Of Boolean) = Nothing)
            ' The general configuration is read with this object's connection string before the
            ' origin is examined.
            Dim objGeneralConfigInfo As New Facturak.Entity.CLS_GeneralConfigInfo
            Dim objGeneralConfigBAL As New CLS_GeneralConfigBAL
            objGeneralConfigBAL.ConnectionString = Me.ConnectionString
            objGeneralConfigInfo = objGeneralConfigBAL.GetGeneralConfig()

            ' The origin is compared as a whole string against three literals. Any other value,
            ' for example the payroll literal written without the accent, matches no Case, and the
            ' method returns having saved nothing.
            Select Case Origen
                Case "Clientes"
                    ' Each helper receives the outer connection string right after construction.
                    ' Its lookups and datasets read Me.ConnectionString, so without this
                    ' assignment they would use whatever the base class leaves there.
                    Dim oClientBAL As New eClient
                    oClientBAL.ConnectionString = Me.ConnectionString

                    Dim oProductBAL As New eProduct
                    oProductBAL.ConnectionString = Me.ConnectionString

                    ' AutoImport is a list of flags read by fixed positions: 0 client, 1 supplier,
                    ' 2 worker, 3 product, 4 supplier product, 5 payroll item. The positions are
                    ' absolute, so a list for the payroll origin needs at least six entries. A
                    ' shorter list makes List(Of Boolean) throw ArgumentOutOfRangeException.
                    ' Example: {False, False, False, True, False, False} with "Clientes" saves
                    ' products only and skips clients.
                    If Not AutoImport Is Nothing Then
                        If AutoImport(0) = True Then
                            oClientBAL.SaveClient(xmlPath)
                        End If
                        If AutoImport(3) = True Then
                            oProductBAL.SaveProduct(xmlPath)
                        End If
                        ' Exit Select leaves before the unconditional saves below. Without it, a
                        ' caller that passed flags would still get both catalogs written and its
                        ' False flags would be ignored.
                        Exit Select
                    End If

                    ' Clients are saved before products. The two saves are independent, so a
                    ' failure in the product save happens after the client save has already run.
                    oClientBAL.SaveClient(xmlPath)
                    oProductBAL.SaveProduct(xmlPath)

                ' The supplier helpers read the document's issuer (Emisor). Flags 1 and 4 control
                ' this branch when AutoImport is given.
                Case "Proveedores"
                    Dim oSupplierBAL As New eSupplier
                    oSupplierBAL.ConnectionString = Me.ConnectionString

                    Dim oProductSupplierBAL As New eProductSupplier
                    oProductSupplierBAL.ConnectionString = Me.ConnectionString

                    If Not AutoImport Is Nothing Then
                        If AutoImport(1) = True Then
                            oSupplierBAL.SaveSupplier(xmlPath)
                        End If
                        If AutoImport(4) = True Then
                            oProductSupplierBAL.SaveProductSupplier(xmlPath)
                        End If
                        Exit Select
                    End If

                    oSupplierBAL.SaveSupplier(xmlPath)
                    oProductSupplierBAL.SaveProductSupplier(xmlPath)

                ' The literal contains the accented "ó" and must match the stored Origen exactly.
                ' Flags 2 and 5 apply here.
                Case "Recibos de Nómina"
                    ' SaveTrabajador in eTrabajador builds its row through GetEmployeeFromXML, so
                    ' this branch writes to the eEmployee book keyed by employee number. The
                    ' product helper writes payroll items to eProductTrabajador.
                    Dim oTrabajadorBAL As New eTrabajador
                    oTrabajadorBAL.ConnectionString = Me.ConnectionString

                    Dim oProductTrabajadorBAL As New eProductTrabajador
                    oProductTrabajadorBAL.ConnectionString = Me.ConnectionString

                    If Not AutoImport Is Nothing Then
                        If AutoImport(2) = True Then
                            oTrabajadorBAL.SaveTrabajador(xmlPath)
                        End If
                        If AutoImport(5) = True Then
                            oProductTrabajadorBAL.SaveProductTrabajador(xmlPath)
                        End If
                        Exit Select
                    End If

                    ' Without flags, both the employee and the payroll-item catalog are filled,
                    ' employee first.
                    oTrabajadorBAL.SaveTrabajador(xmlPath)
                    oProductTrabajadorBAL.SaveProductTrabajador(xmlPath)

            End Select
        End Sub

        ''' <summary>
        ''' Collects rows instead of writing them. Each ByRef dataset is merged with the rows found
        ''' in the XML through the helpers' ByRef Save overloads; nothing is sent to the database
        ''' here. Only the two datasets belonging to the origin are touched, and the other four pass
        ''' through unchanged. A dataset can come back as Nothing when it started empty and the file
        ''' brought nothing new.
        ''' </summary>
        Public Sub FillAdditionalBooks(ByVal Origen As String, ByVal xmlPath As String, ByRef ClientsBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef SuppliersBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef TrabajadoresBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef ProductBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef SupplierProductBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef TrabajadorProductBookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset)
            Try
                ' All six helpers are built up front, whatever the origin. Each gets the outer
                ' connection string that its FromXML method needs for lookups.
                Dim oClientBAL As New eClient
                oClientBAL.ConnectionString = Me.ConnectionString
                Dim oProductBAL As New eProduct
                oProductBAL.ConnectionString = Me.ConnectionString
                Dim oSupplierBAL As New eSupplier
                oSupplierBAL.ConnectionString = Me.ConnectionString
                Dim oProductSupplierBAL As New eProductSupplier
                oProductSupplierBAL.ConnectionString = Me.ConnectionString
                Dim oTrabajadorBAL As New eTrabajador
                oTrabajadorBAL.ConnectionString = Me.ConnectionString
                Dim oProductTrabajadorBAL As New eProductTrabajador
                oProductTrabajadorBAL.ConnectionString = Me.ConnectionString

                ' Same three literals as the first overload. Any other origin leaves every dataset
                ' as it was.
                Select Case Origen
                    Case "Clientes"
                        oClientBAL.SaveClient(xmlPath, ClientsBookDataSet)
                        oProductBAL.SaveProduct(xmlPath, ProductBookDataSet)
                    Case "Proveedores"
                        oSupplierBAL.SaveSupplier(xmlPath, SuppliersBookDataSet)
                        oProductSupplierBAL.SaveProductSupplier(xmlPath, SupplierProductBookDataSet)
                    Case "Recibos de Nómina"
                        oTrabajadorBAL.SaveTrabajador(xmlPath, TrabajadoresBookDataSet)
                        oProductTrabajadorBAL.SaveProductTrabajador(xmlPath, TrabajadorProductBookDataSet)
                End Select

            Catch ex As Exception
                ' As in FillMissingInformation, only the message is kept when rethrowing.
                Throw New Exception(ex.Message)
            End Try
        End Sub

#End Region

#Region "Agregar plantilla y subset a conceptos"

        ''' <summary>
        ''' Client-book helper. It extends the eBook Client business object, reusing its
        ''' ConnectionString and FindBy, and adds view and subset setup plus XML import of the
        ''' invoice receiver.
        ''' </summary>
        Public Class eClient
            Inherits CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client

            ''' <summary>
            ''' The same text is the CLS_Template lookup key and the Description given to the saved
            ''' view. Changing it changes which stored template a later run picks up.
            ''' </summary>
            Public Const eClient_Guardata As String = "eClient_Guardata_View"
            ''' <summary>
            ''' Code under which GetOrCreateDefaultSubset looks for and saves its subset. Once a
            ''' subset exists under this code, later calls return it unchanged.
            ''' </summary>
            Public Const SubsetCode As String = "eClient_Guardata_Subset"

            Sub New()

            End Sub

            ''' <summary>
            ''' Builds the custom view over the eClient book. It starts from the default template's
            ''' fields and takes over the id of any template already stored under eClient_Guardata.
            ''' It then lays out the six whitelisted fields in one column, hides the rest, and
            ''' returns the id that Save reports.
            ''' </summary>
            Function GetOrCreateeClient_GuardataView() As Integer

                ' The view shares the helper's connection string, so Save writes to the same
                ' database the book was read from.
                Dim oView As New CLS_View With {.ConnectionString = Me.ConnectionString}

                ' The book record supplies two values used below. TemplateId selects the default
                ' template whose fields are copied, and Id ties the view to the book.
                Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eClient")

                ' The default template provides the starting field list and the ParentTemplate id.
                Dim oTemplateDefault As New CLS_Template(oBook.TemplateId)
                ' Looks up a template by name. An Id above zero is taken to mean a view from an
                ' earlier run exists.
                Dim oTemplate As New CLS_Template(eClient_Guardata)

                oView.Description = eClient_Guardata
                ' The field list starts from the default template's fields. The loop below then
                ' edits the fields reached through oView.Fields before Save.
                oView.Fields = oTemplateDefault.Fields
                oView.BookId = oBook.Id
                oView.ParentTemplate = oTemplateDefault.Id

                ' When no earlier view exists, Id keeps the value CLS_View starts with, and the id
                ' assigned after Save below becomes the result.
                If Not oTemplate Is Nothing AndAlso oTemplate.Id > 0 Then

                    oView.Id = oTemplate.Id

                End If

                ' Whitelist of fields left visible. Every other field of the template ends up
                ' hidden.
                Dim aFields() As String = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each oField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In oView.Fields
                    ' Contains here is the LINQ extension on the array, using default string
                    ' equality, so field names must match in exact case.
                    If aFields.Contains(oField.FieldName) Then
                        ' Fields are stacked 20 units apart from Y = 5: RFC 5, RazonSocial 25,
                        ' CveCtaContable 45, DescCtaContable 65, Departamento 85, DescDepartamento
                        ' 105. TabIndex 1 to 6 follows the same order, so tabbing walks down the
                        ' column.
                        Select Case oField.FieldName
                            Case "RFC"
                                oField.Coord_Y = 5
                                oField.TabIndex = 1
                                oField.Hide = False
                            Case "RazonSocial"
                                oField.Coord_Y = 25
                                oField.TabIndex = 2
                                oField.Hide = False
                                ' Only the name field gets an explicit width; the others keep the
                                ' template's width.
                                oField.Width = 112
                            Case "CveCtaContable"
                                oField.Coord_Y = 45
                                oField.TabIndex = 3
                                oField.Hide = False
                            Case "DescCtaContable"
                                oField.Coord_Y = 65
                                oField.TabIndex = 4
                                oField.Hide = False
                            Case "Departamento"
                                oField.Coord_Y = 85
                                oField.TabIndex = 5
                                oField.Hide = False
                            Case "DescDepartamento"
                                oField.Coord_Y = 105
                                oField.TabIndex = 6
                                oField.Hide = False
                        End Select
                        ' Every visible field shares X = 5, which together with the Y values forms
                        ' a single vertical column.
                        oField.Coord_X = 5

                        ' The identifying fields are locked, while the account and department
                        ' fields stay editable.
                        If oField.FieldName = "RFC" OrElse oField.FieldName = "RazonSocial" Then
                            oField.Read_Only = True
                        End If
                    Else
                        ' Hiding a field, rather than removing it, keeps the full field list in
                        ' the saved view.
                        oField.Hide = True
                    End If
                Next

                ' The id returned by Save replaces whatever Id the view had, and that value is the
                ' method's result.
                oView.Id = oView.Save()

                Return oView.Id
            End Function

            ''' <summary>
            ''' Returns the subset stored under SubsetCode if there is one. Otherwise, if the
            ''' eClient book exists, it creates the subset over the view from
            ''' GetOrCreateeClient_GuardataView and saves it. Returns Nothing when neither the
            ''' subset nor the book exists, so callers must handle a missing result.
            ''' </summary>
            Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

                Dim oSubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}

                ' A lookup by code only.
                Dim oSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubSetBAL.GetSubSetConfiguration(SubsetCode)

                ' A stored subset is returned as it is. Layout changes made later in
                ' GetOrCreateeClient_GuardataView are not re-applied through this path.
                If Not oSubSet Is Nothing Then
                    Return oSubSet

                ElseIf New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eClient") > 0 Then

                    ' SourceId is evaluated while the initializer runs, so the view is built and
                    ' saved before the subset itself. SourceType BookTemplateView marks SourceId
                    ' as a template view, and the subset is titled "Clientes". Editing, grid
                    ' editing and the e-mail, Excel and preview buttons are all switched on.
                    oSubSet = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = Me.GetOrCreateeClient_GuardataView, .AllowEditOnGrid = True, .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.BookTemplateView, .Title = "Clientes"}

                    ' The id from Save is written back, so the returned object carries the stored
                    ' id.
                    oSubSet.Id = oSubSetBAL.Save(oSubSet)

                    Return oSubSet

                End If

                ' Reached only when no subset is stored and the eClient book id is not above zero.
                Return Nothing
            End Function

            ''' <summary>
            ''' Reads the file text to detect the version, loads the matching typed comprobante, and
            ''' searches the client book for the receiver's RFC. Returns Nothing when a client with
            ''' that RFC exists or the text names neither version. Otherwise it returns a dataset
            ''' whose header table holds exactly one new, unsaved client row.
            ''' </summary>
            Function GetClientFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                ' The raw text is used only for the version test below; the typed object is loaded
                ' again from the same path.
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                ' InStr gives a 1-based position or 0, and Or combines the two Integers bitwise,
                ' so the result is nonzero whenever either spelling is found. For example, 37 Or 0
                ' = 37, which reads as True. Because 3.2 is tested first, text containing both
                ' version strings is handled as 3.2.
                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            Dim oClientBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                            oClientBAL.ConnectionString = Me.ConnectionString

                            Dim oClientFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                            ' The invoice receiver is the client, so only Receptor data is used.
                            ' The filter object carries just the RFC.
                            oClientFilter.RFC = oComprobante32.Receptor.rfc

                            Dim lstClients As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = oClientBAL.FindBy(oClientFilter)

                            ' One or more matches means the client is already on file. Returning
                            ' Nothing tells the Save methods there is nothing to add.
                            If Not lstClients Is Nothing AndAlso lstClients.Count >= 1 Then
                                'El Cliente existe, no se inserta
                                Return Nothing
                            Else
                                ' The dataset is opened on the eClient book with the always-false
                                ' condition "1 > 2". The code then relies on its HeaderTable for
                                ' the column layout and adds the only row itself.
                                Dim oNewClientTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "1 > 2", Nothing, Me.ConnectionString)
                                ' NewRow produces a detached row shaped like HeaderTable. It
                                ' becomes part of the table only at Rows.Add below.
                                Dim oNewClientRow As DataRow = oNewClientTable.HeaderTable.NewRow()

                                ' The 3.2 receiver's address (Domicilio), which that version leaves
                                ' optional, is copied field by field when present. NombreComercial
                                ' takes the same value as RazonSocial.
                                oNewClientRow("RFC") = oComprobante32.Receptor.rfc
                                oNewClientRow("RazonSocial") = oComprobante32.Receptor.nombre
                                oNewClientRow("NombreComercial") = oComprobante32.Receptor.nombre
                                If Not oComprobante32.Receptor.Domicilio Is Nothing Then
                                    oNewClientRow("Referencia") = oComprobante32.Receptor.Domicilio.referencia
                                    oNewClientRow("Calle") = oComprobante32.Receptor.Domicilio.calle
                                    oNewClientRow("NoExterior") = oComprobante32.Receptor.Domicilio.noExterior
                                    oNewClientRow("NoInterior") = oComprobante32.Receptor.Domicilio.noInterior
                                    oNewClientRow("Colonia") = oComprobante32.Receptor.Domicilio.colonia
                                    oNewClientRow("Localidad") = oComprobante32.Receptor.Domicilio.localidad
                                    oNewClientRow("Municipio") = oComprobante32.Receptor.Domicilio.municipio
                                    oNewClientRow("Estado") = oComprobante32.Receptor.Domicilio.estado
                                    oNewClientRow("Pais") = oComprobante32.Receptor.Domicilio.pais
                                    oNewClientRow("CodigoPostal") = oComprobante32.Receptor.Domicilio.codigoPostal
                                End If
                                ' The row is attached after all assignments, so an exception in
                                ' any of them leaves the table without the row.
                                oNewClientTable.HeaderTable.Rows.Add(oNewClientRow)

                                Return oNewClientTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            ' The 3.3 receiver carries only Rfc and Nombre, so the address columns
                            ' are written as empty strings. Referencia is not assigned in this
                            ' overload and keeps the column default.
                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            Dim oClientBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                            oClientBAL.ConnectionString = Me.ConnectionString

                            Dim oClientFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                            oClientFilter.RFC = oComprobante33.Receptor.Rfc

                            Dim lstClients As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = oClientBAL.FindBy(oClientFilter)

                            If Not lstClients Is Nothing AndAlso lstClients.Count >= 1 Then
                                'El Cliente existe, no se inserta
                                Return Nothing
                            Else
                                Dim oNewClientTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "1 > 2", Nothing, Me.ConnectionString)
                                Dim oNewClientRow As DataRow = oNewClientTable.HeaderTable.NewRow()


                                oNewClientRow("RFC") = oComprobante33.Receptor.Rfc
                                oNewClientRow("RazonSocial") = oComprobante33.Receptor.Nombre
                                oNewClientRow("NombreComercial") = oComprobante33.Receptor.Nombre
                                oNewClientRow("Calle") = ""
                                oNewClientRow("NoExterior") = ""
                                oNewClientRow("NoInterior") = ""
                                oNewClientRow("Colonia") = ""
                                oNewClientRow("Localidad") = ""
                                oNewClientRow("Municipio") = ""
                                oNewClientRow("Estado") = ""
                                oNewClientRow("Pais") = ""
                                oNewClientRow("CodigoPostal") = ""
                                oNewClientTable.HeaderTable.Rows.Add(oNewClientRow)

                                Return oNewClientTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                ' Reached when the text names neither 3.2 nor 3.3, or when XmlPath is empty inside
                ' a matched branch.
                Return Nothing
            End Function

            'Usarlo para las migraciones
            Function GetClientFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                ' Same flow as the overload above, but the existing-client lookup runs through the
                ' caller's transaction and the dataset is opened without a connection string. The
                ' file text is still read from disk outside the transaction.
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' No connection string is set on this Client object; its FindBy
                            ' receives the transaction instead.
                            Dim oClientBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client

                            Dim oClientFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                            oClientFilter.RFC = oComprobante32.Receptor.rfc

                            ' The existence check passes the caller's transaction along with the
                            ' RFC filter.
                            Dim lstClients As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = oClientBAL.FindBy(oClientFilter, Transaction)

                            If Not lstClients Is Nothing AndAlso lstClients.Count >= 1 Then
                                'El Cliente existe, no se inserta
                                Return Nothing
                            Else
                                ' Uses the two-argument constructor, unlike the overload above,
                                ' which also passes Nothing and the connection string.
                                Dim oNewClientTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "1 > 2")
                                Dim oNewClientRow As DataRow = oNewClientTable.HeaderTable.NewRow()

                                oNewClientRow("RFC") = oComprobante32.Receptor.rfc
                                oNewClientRow("RazonSocial") = oComprobante32.Receptor.nombre
                                oNewClientRow("NombreComercial") = oComprobante32.Receptor.nombre
                                If Not oComprobante32.Receptor.Domicilio Is Nothing Then
                                    oNewClientRow("Referencia") = oComprobante32.Receptor.Domicilio.referencia
                                    oNewClientRow("Calle") = oComprobante32.Receptor.Domicilio.calle
                                    oNewClientRow("NoExterior") = oComprobante32.Receptor.Domicilio.noExterior
                                    oNewClientRow("NoInterior") = oComprobante32.Receptor.Domicilio.noInterior
                                    oNewClientRow("Colonia") = oComprobante32.Receptor.Domicilio.colonia
                                    oNewClientRow("Localidad") = oComprobante32.Receptor.Domicilio.localidad
                                    oNewClientRow("Municipio") = oComprobante32.Receptor.Domicilio.municipio
                                    oNewClientRow("Estado") = oComprobante32.Receptor.Domicilio.estado
                                    oNewClientRow("Pais") = oComprobante32.Receptor.Domicilio.pais
                                    oNewClientRow("CodigoPostal") = oComprobante32.Receptor.Domicilio.codigoPostal
                                End If
                                oNewClientTable.HeaderTable.Rows.Add(oNewClientRow)

                                Return oNewClientTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            Dim oClientBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client

                            Dim oClientFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                            oClientFilter.RFC = oComprobante33.Receptor.Rfc

                            Dim lstClients As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = oClientBAL.FindBy(oClientFilter, Transaction)

                            If Not lstClients Is Nothing AndAlso lstClients.Count >= 1 Then
                                'El Cliente existe, no se inserta
                                Return Nothing
                            Else
                                Dim oNewClientTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", "1 > 2")
                                Dim oNewClientRow As DataRow = oNewClientTable.HeaderTable.NewRow()

                                ' Unlike the non-transaction overload, Referencia is set
                                ' explicitly to an empty string here. The other address columns
                                ' are filled the same way.
                                oNewClientRow("Referencia") = ""
                                oNewClientRow("RFC") = oComprobante33.Receptor.Rfc
                                oNewClientRow("RazonSocial") = oComprobante33.Receptor.Nombre
                                oNewClientRow("NombreComercial") = oComprobante33.Receptor.Nombre
                                oNewClientRow("Calle") = ""
                                oNewClientRow("NoExterior") = ""
                                oNewClientRow("NoInterior") = ""
                                oNewClientRow("Colonia") = ""
                                oNewClientRow("Localidad") = ""
                                oNewClientRow("Municipio") = ""
                                oNewClientRow("Estado") = ""
                                oNewClientRow("Pais") = ""
                                oNewClientRow("CodigoPostal") = ""
                                oNewClientTable.HeaderTable.Rows.Add(oNewClientRow)

                                Return oNewClientTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                ' Same fall-through as above: an unrecognised version or an empty path.
                Return Nothing
            End Function

            ''' <summary>
            ''' Writes this file's new client row, if any, with the dataset's own Update. The
            ''' Integer result is never assigned, so it is always 0 and does not report whether a
            ''' row was written.
            ''' </summary>
            Function SaveClient(ByVal XmlPath As String) As Integer
                Dim oBookDataSet = GetClientFromXML(XmlPath)

                ' Nothing (client exists, or unknown version) and an empty header table both skip
                ' the write.
                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update()
                End If
            End Function

            ''' <summary>
            ''' Same as above, but both the lookup and the Update go through the caller's
            ''' transaction, so commit or rollback is left to the caller.
            ''' </summary>
            Function SaveClient(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim oBookDataSet = GetClientFromXML(XmlPath, Transaction)

                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update(Transaction)
                End If
            End Function

            ''' <summary>
            ''' Accumulates client rows across files instead of writing them. If BookDataSet already
            ''' has rows, the first row of the XML result is copied in unless its RFC is present.
            ''' Otherwise the caller's reference is replaced by the XML result, which may be
            ''' Nothing. Example: BookDataSet holds RFC A; a file yielding B adds B, and a file
            ''' yielding A changes nothing.
            ''' </summary>
            Function SaveClient(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim oDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetClientFromXML(XmlPath)

                'Si el dataset que se paso viene vacio, se le asigna oDataSet
                'Esto porque en los conceptos se iteran los dataset hasta que uno en todos los conceptos tenga almenos un renglon
                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    'Si el dataset obtenido tiene renglones, se crea uno nuevo usando las columnas de el nuevo dataset
                    If Not oDataSet Is Nothing AndAlso Not oDataSet.HeaderTable Is Nothing AndAlso oDataSet.HeaderTable.Rows.Count > 0 Then
                        ' Only row 0 is copied. That covers this method, because GetClientFromXML
                        ' never returns more than one row.
                        Dim oNewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                        ' Values are copied by column name, so every column of the XML dataset
                        ' must also exist in BookDataSet. A missing name makes the DataRow indexer
                        ' throw.
                        For Each oColumn As DataColumn In oDataSet.HeaderTable.Columns
                            oNewRow(oColumn.ColumnName) = oDataSet.HeaderTable.Rows(0).Item(oColumn.ColumnName)
                        Next

                        ' The RFC filter checks rows collected from earlier files, keeping one row
                        ' per RFC in the accumulated table.
                        Dim oFoundRows() As DataRow = BookDataSet.HeaderTable.Select("RFC = '" + oNewRow("RFC") + "'")
                        If oFoundRows Is Nothing OrElse oFoundRows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(oNewRow)
                        End If
                    End If
                Else
                    ' The caller receives the XML dataset itself. If GetClientFromXML returned
                    ' Nothing, the caller's variable becomes Nothing and the next call starts
                    ' again from this branch.
                    BookDataSet = oDataSet
                End If

                ' The result is True whether the row was added, skipped as a duplicate, or absent.
                Return True
            End Function

        End Class

        ''' <summary>
        ''' Supplier-book helper built on CLS_SupplierBAL. It mirrors the client helper but reads
        ''' the document's issuer (Emisor) and works on the eSupplier book.
        ''' </summary>
        Public Class eSupplier
            Inherits CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
            ''' <summary>
            ''' Lookup key and Description for the supplier view, used the same way as the client
            ''' constant.
            ''' </summary>
            Public Const eSupplier_Guardata As String = "eSupplier_Guardata_View"
            ''' <summary>
            ''' Code under which the supplier subset is looked up and stored.
            ''' </summary>
            Public Const SubsetCode As String = "eSupplier_Guardata_Subset"

            Sub New()

            End Sub

            ''' <summary>
            ''' Applies the client view's layout to the eSupplier book: six whitelisted fields at X
            ''' = 5, Y from 5 to 105 in steps of 20, RFC and RazonSocial locked, everything else
            ''' hidden.
            ''' </summary>
            Function GetOrCreateeSupplier_GuardataView() As Integer

                Dim oView As New CLS_View With {.ConnectionString = Me.ConnectionString}

                ' The book name selects the default template and the BookId for the view.
                Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eSupplier")

                Dim oTemplateDefault As New CLS_Template(oBook.TemplateId)
                Dim oTemplate As New CLS_Template(eSupplier_Guardata)

                oView.Description = eSupplier_Guardata
                oView.Fields = oTemplateDefault.Fields
                oView.BookId = oBook.Id
                oView.ParentTemplate = oTemplateDefault.Id

                If Not oTemplate Is Nothing AndAlso oTemplate.Id > 0 Then

                    oView.Id = oTemplate.Id

                End If

                ' The supplier view whitelists the same six field names as the client view.
                Dim aFields() As String = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each oField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In oView.Fields
                    If aFields.Contains(oField.FieldName) Then
                        Select Case oField.FieldName
                            Case "RFC"
                                oField.Coord_Y = 5
                                oField.TabIndex = 1
                                oField.Hide = False
                            Case "RazonSocial"
                                oField.Coord_Y = 25
                                oField.TabIndex = 2
                                oField.Hide = False
                                oField.Width = 112
                            Case "CveCtaContable"
                                oField.Coord_Y = 45
                                oField.TabIndex = 3
                                oField.Hide = False
                            Case "DescCtaContable"
                                oField.Coord_Y = 65
                                oField.TabIndex = 4
                                oField.Hide = False
                            Case "Departamento"
                                oField.Coord_Y = 85
                                oField.TabIndex = 5
                                oField.Hide = False
                            Case "DescDepartamento"
                                oField.Coord_Y = 105
                                oField.TabIndex = 6
                                oField.Hide = False
                        End Select
                        oField.Coord_X = 5

                        ' Locks the identifying fields, as in the client view.
                        If oField.FieldName = "RFC" OrElse oField.FieldName = "RazonSocial" Then
                            oField.Read_Only = True
                        End If
                    Else
                        oField.Hide = True
                    End If
                Next

                ' The Save result becomes the returned id.
                oView.Id = oView.Save()

                Return oView.Id
            End Function

            ''' <summary>
            ''' Returns the stored supplier subset, or creates one titled "Proveedores" over the
            ''' supplier view when the eSupplier book exists. Returns Nothing when neither exists.
            ''' </summary>
            Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

                Dim oSubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}

                Dim oSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubSetBAL.GetSubSetConfiguration(SubsetCode)

                If Not oSubSet Is Nothing Then
                    Return oSubSet

                ElseIf New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eSupplier") > 0 Then

                    ' As for clients, the view is built and saved inside this initializer, before
                    ' the subset is saved.
                    oSubSet = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = Me.GetOrCreateeSupplier_GuardataView, .AllowEditOnGrid = True, .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.BookTemplateView, .Title = "Proveedores"}

                    oSubSet.Id = oSubSetBAL.Save(oSubSet)

                    Return oSubSet

                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Looks up the issuer's RFC in the supplier book. Returns a one-row dataset for an
            ''' unknown supplier, and Nothing for a known one or an unrecognised version. The 3.2
            ''' branch copies the fiscal address and passes every text value through sqlEscape. The
            ''' 3.3 branch stores RFC and name unescaped and blanks the address.
            ''' </summary>
            Function GetSupplierFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            Dim oSupplierBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                            oSupplierBAL.ConnectionString = Me.ConnectionString

                            Dim oSupplierFilter As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo
                            ' The document's issuer is the supplier, so the filter takes
                            ' Emisor.rfc.
                            oSupplierFilter.RFC = oComprobante32.Emisor.rfc

                            Dim lstSuppliers As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo) = oSupplierBAL.FindBy(oSupplierFilter)

                            ' Any existing match suppresses the new row.
                            If Not lstSuppliers Is Nothing AndAlso lstSuppliers.Count >= 1 Then
                                'El Proveedor existe, no se inserta
                                Return Nothing
                            Else
                                ' Opened on eSupplier with the same always-false condition as the
                                ' client dataset.
                                Dim oNewSuplierTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eSupplier", "1 > 2", Nothing, Me.ConnectionString)
                                Dim oNewSuplierRow As DataRow = oNewSuplierTable.HeaderTable.NewRow()

                                ' Each 3.2 value goes through LORVAVEX.EVRERA.Funciones.sqlEscape
                                ' before it is stored, and the address comes from DomicilioFiscal.
                                oNewSuplierRow("Referencia") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.referencia)
                                oNewSuplierRow("RFC") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.rfc)
                                oNewSuplierRow("RazonSocial") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.nombre)
                                oNewSuplierRow("NombreComercial") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.nombre)
                                oNewSuplierRow("Calle") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.calle)
                                oNewSuplierRow("NoExterior") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.noExterior)
                                oNewSuplierRow("NoInterior") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.noInterior)
                                oNewSuplierRow("Colonia") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.colonia)
                                oNewSuplierRow("Localidad") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.localidad)
                                oNewSuplierRow("Municipio") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.municipio)
                                oNewSuplierRow("Estado") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.estado)
                                oNewSuplierRow("Pais") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.pais)
                                oNewSuplierRow("CodigoPostal") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.codigoPostal)
                                oNewSuplierTable.HeaderTable.Rows.Add(oNewSuplierRow)

                                Return oNewSuplierTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            Dim oSupplierBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                            oSupplierBAL.ConnectionString = Me.ConnectionString

                            Dim oSupplierFilter As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo
                            oSupplierFilter.RFC = oComprobante33.Emisor.Rfc

                            Dim lstSuppliers As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo) = oSupplierBAL.FindBy(oSupplierFilter)

                            If Not lstSuppliers Is Nothing AndAlso lstSuppliers.Count >= 1 Then
                                'El Proveedor existe, no se inserta
                                Return Nothing
                            Else
                                Dim oNewSuplierTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eSupplier", "1 > 2", Nothing, Me.ConnectionString)
                                Dim oNewSuplierRow As DataRow = oNewSuplierTable.HeaderTable.NewRow()

                                ' The 3.3 branch writes raw values and blank address columns, with
                                ' Referencia set to an empty string.
                                oNewSuplierRow("Referencia") = ""
                                ' RFC and name come straight from the 3.3 Emisor, without
                                ' escaping.
                                oNewSuplierRow("RFC") = oComprobante33.Emisor.Rfc
                                oNewSuplierRow("RazonSocial") = oComprobante33.Emisor.Nombre
                                oNewSuplierRow("NombreComercial") = oComprobante33.Emisor.Nombre
                                oNewSuplierRow("Calle") = ""
                                oNewSuplierRow("NoExterior") = ""
                                oNewSuplierRow("NoInterior") = ""
                                oNewSuplierRow("Colonia") = ""
                                oNewSuplierRow("Localidad") = ""
                                oNewSuplierRow("Municipio") = ""
                                oNewSuplierRow("Estado") = ""
                                oNewSuplierRow("Pais") = ""
                                oNewSuplierRow("CodigoPostal") = ""
                                oNewSuplierTable.HeaderTable.Rows.Add(oNewSuplierRow)

                                Return oNewSuplierTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                ' An unrecognised version or an empty path ends here.
                Return Nothing
            End Function

            ''' <summary>
            ''' Transaction variant of the supplier import. The lookup and the dataset are both
            ''' bound to the caller's transaction instead of a connection string; per-field handling
            ''' matches the overload above.
            ''' </summary>
            Function GetSupplierFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' Created without a connection string; the FindBy call below gets the
                            ' transaction.
                            Dim oSupplierBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                            Dim oSupplierFilter As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo
                            oSupplierFilter.RFC = oComprobante32.Emisor.rfc

                            ' The RFC lookup runs with the caller's transaction.
                            Dim lstSuppliers As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo) = oSupplierBAL.FindBy(oSupplierFilter, Transaction)

                            If Not lstSuppliers Is Nothing AndAlso lstSuppliers.Count >= 1 Then
                                'El Proveedor existe, no se inserta
                                Return Nothing
                            Else
                                ' This three-argument constructor receives the transaction. The
                                ' client transaction overload, by contrast, opens its dataset with
                                ' only the book name and condition.
                                Dim oNewSuplierTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eSupplier", "1 > 2", Transaction)
                                Dim oNewSuplierRow As DataRow = oNewSuplierTable.HeaderTable.NewRow()

                                ' The 3.2 values are escaped exactly as in the non-transaction
                                ' overload.
                                oNewSuplierRow("Referencia") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.referencia)
                                oNewSuplierRow("RFC") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.rfc)
                                oNewSuplierRow("RazonSocial") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.nombre)
                                oNewSuplierRow("NombreComercial") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.nombre)
                                oNewSuplierRow("Calle") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.calle)
                                oNewSuplierRow("NoExterior") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.noExterior)
                                oNewSuplierRow("NoInterior") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.noInterior)
                                oNewSuplierRow("Colonia") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.colonia)
                                oNewSuplierRow("Localidad") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.localidad)
                                oNewSuplierRow("Municipio") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.municipio)
                                oNewSuplierRow("Estado") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.estado)
                                oNewSuplierRow("Pais") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.pais)
                                oNewSuplierRow("CodigoPostal") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.DomicilioFiscal.codigoPostal)
                                oNewSuplierTable.HeaderTable.Rows.Add(oNewSuplierRow)

                                Return oNewSuplierTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            Dim oSupplierBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                            Dim oSupplierFilter As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo
                            oSupplierFilter.RFC = oComprobante33.Emisor.Rfc

                            Dim lstSuppliers As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo) = oSupplierBAL.FindBy(oSupplierFilter, Transaction)

                            If Not lstSuppliers Is Nothing AndAlso lstSuppliers.Count >= 1 Then
                                'El Proveedor existe, no se inserta
                                Return Nothing
                            Else
                                ' Also bound to the transaction. The 3.3 row again carries only
                                ' RFC and name.
                                Dim oNewSuplierTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eSupplier", "1 > 2", Transaction)
                                Dim oNewSuplierRow As DataRow = oNewSuplierTable.HeaderTable.NewRow()

                                oNewSuplierRow("Referencia") = ""
                                oNewSuplierRow("RFC") = oComprobante33.Emisor.Rfc
                                oNewSuplierRow("RazonSocial") = oComprobante33.Emisor.Nombre
                                oNewSuplierRow("NombreComercial") = oComprobante33.Emisor.Nombre
                                oNewSuplierRow("Calle") = ""
                                oNewSuplierRow("NoExterior") = ""
                                oNewSuplierRow("NoInterior") = ""
                                oNewSuplierRow("Colonia") = ""
                                oNewSuplierRow("Localidad") = ""
                                oNewSuplierRow("Municipio") = ""
                                oNewSuplierRow("Estado") = ""
                                oNewSuplierRow("Pais") = ""
                                oNewSuplierRow("CodigoPostal") = ""
                                oNewSuplierTable.HeaderTable.Rows.Add(oNewSuplierRow)

                                Return oNewSuplierTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Writes this file's new supplier row, if any. As with SaveClient, the Integer result
            ''' is never assigned and stays 0.
            ''' </summary>
            Function SaveSupplier(ByVal XmlPath As String) As Integer
                Dim oBookDataSet = GetSupplierFromXML(XmlPath)

                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update()
                End If
            End Function

            ''' <summary>
            ''' The lookup and the Update both use the caller's transaction.
            ''' </summary>
            Function SaveSupplier(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim oBookDataSet = GetSupplierFromXML(XmlPath, Transaction)

                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update(Transaction)
                End If
            End Function

            ''' <summary>
            ''' Merges the supplier row from the XML into the caller's dataset, keyed by RFC, or
            ''' replaces the dataset when it is empty or Nothing. It is declared As Integer, so the
            ''' final Return True is converted to -1.
            ''' </summary>
            Function SaveSupplier(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Integer
                Dim oDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetSupplierFromXML(XmlPath)

                'Si el dataset que se paso viene vacio, se le asigna oDataSet
                'Esto porque en los conceptos se iteran los dataset hasta que uno en todos los conceptos tenga almenos un renglon
                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    'Si el dataset obtenido tiene renglones, se crea uno nuevo usando las columnas de el nuevo dataset
                    If Not oDataSet Is Nothing AndAlso Not oDataSet.HeaderTable Is Nothing AndAlso oDataSet.HeaderTable.Rows.Count > 0 Then
                        ' As for clients, only the first row is copied; GetSupplierFromXML returns
                        ' at most one.
                        Dim oNewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                        For Each oColumn As DataColumn In oDataSet.HeaderTable.Columns
                            oNewRow(oColumn.ColumnName) = oDataSet.HeaderTable.Rows(0).Item(oColumn.ColumnName)
                        Next

                        ' Keeps two files from the same issuer from adding the supplier twice to
                        ' the accumulated table.
                        Dim oFoundRows() As DataRow = BookDataSet.HeaderTable.Select("RFC = '" + oNewRow("RFC") + "'")
                        If oFoundRows Is Nothing OrElse oFoundRows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(oNewRow)
                        End If
                    End If
                Else
                    ' The replacing reference may be Nothing when the supplier already exists.
                    BookDataSet = oDataSet
                End If

                Return True
            End Function

        End Class

        ''' <summary>
        ''' Payroll helper for employees. It extends the eBook Client business object and sets up a
        ''' view and subset on the eTrabajador book. Its save methods build employee rows for the
        ''' eEmployee book from the payroll complement.
        ''' </summary>
        Public Class eTrabajador
            Inherits CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
            ''' <summary>
            ''' Lookup key and Description for the worker view.
            ''' </summary>
            Public Const eTrabajador_Guardata As String = "eTrabajador_Guardata_View"
            Public Const SubsetCode As String = "eTrabajador_Guardata_Subset"

            Sub New()

            End Sub

            ''' <summary>
            ''' Same single-column layout as the client and supplier views, built on the eTrabajador
            ''' book's default template.
            ''' </summary>
            Function GetOrCreateeTrabajador_GuardataView() As Integer

                Dim oView As New CLS_View With {.ConnectionString = Me.ConnectionString}

                ' The book record gives the default template and the BookId.
                Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eTrabajador")

                Dim oTemplateDefault As New CLS_Template(oBook.TemplateId)
                Dim oTemplate As New CLS_Template(eTrabajador_Guardata)

                oView.Description = eTrabajador_Guardata
                oView.Fields = oTemplateDefault.Fields
                oView.BookId = oBook.Id
                oView.ParentTemplate = oTemplateDefault.Id

                If Not oTemplate Is Nothing AndAlso oTemplate.Id > 0 Then

                    oView.Id = oTemplate.Id

                End If

                ' The worker view whitelists the same six names as the client view.
                Dim aFields() As String = {"RFC", "RazonSocial", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each oField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In oView.Fields
                    If aFields.Contains(oField.FieldName) Then
                        Select Case oField.FieldName
                            Case "RFC"
                                oField.Coord_Y = 5
                                oField.TabIndex = 1
                                oField.Hide = False
                            Case "RazonSocial"
                                oField.Coord_Y = 25
                                oField.TabIndex = 2
                                oField.Hide = False
                                oField.Width = 112
                            Case "CveCtaContable"
                                oField.Coord_Y = 45
                                oField.TabIndex = 3
                                oField.Hide = False
                            Case "DescCtaContable"
                                oField.Coord_Y = 65
                                oField.TabIndex = 4
                                oField.Hide = False
                            Case "Departamento"
                                oField.Coord_Y = 85
                                oField.TabIndex = 5
                                oField.Hide = False
                            Case "DescDepartamento"
                                oField.Coord_Y = 105
                                oField.TabIndex = 6
                                oField.Hide = False
                        End Select
                        oField.Coord_X = 5

                        ' Or evaluates both comparisons. Here that gives the same result as
                        ' OrElse, because neither side has side effects.
                        If oField.FieldName = "RFC" Or oField.FieldName = "RazonSocial" Then
                            oField.Read_Only = True
                        End If
                    Else
                        oField.Hide = True
                    End If
                Next

                oView.Id = oView.Save()

                Return oView.Id
            End Function

            ''' <summary>
            ''' Returns the stored worker subset, or creates one titled "Trabajador" over the worker
            ''' view when the eTrabajador book exists. Otherwise returns Nothing.
            ''' </summary>
            Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

                Dim oSubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}

                Dim oSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubSetBAL.GetSubSetConfiguration(SubsetCode)

                If Not oSubSet Is Nothing Then
                    Return oSubSet

                ElseIf New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eTrabajador") > 0 Then

                    ' The view is created and saved while this initializer runs.
                    oSubSet = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = Me.GetOrCreateeTrabajador_GuardataView, .AllowEditOnGrid = True, .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.BookTemplateView, .Title = "Trabajador"}

                    oSubSet.Id = oSubSetBAL.Save(oSubSet)

                    Return oSubSet

                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Builds a worker row for the eTrabajador book from the comprobante's receiver.
            ''' Returns Nothing when a record with that RFC exists or the version is unrecognised.
            ''' The 3.2 branch copies the receiver's address; the 3.3 branch fills Pais from
            ''' ResidenciaFiscal and leaves the rest blank.
            ''' </summary>
            Function GetTrabajadorFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' The lookup uses the Trabajador business object with a CLS_ClientInfo
                            ' filter, so workers are matched by RFC just as clients are.
                            Dim oTrabajadorBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Trabajador
                            oTrabajadorBAL.ConnectionString = Me.ConnectionString

                            ' Only the receiver's RFC goes into the filter.
                            Dim oTrabajadorFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                            oTrabajadorFilter.RFC = oComprobante32.Receptor.rfc

                            Dim lstTrabajadores As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = oTrabajadorBAL.FindBy(oTrabajadorFilter)

                            ' An existing worker suppresses the row.
                            If Not lstTrabajadores Is Nothing AndAlso lstTrabajadores.Count >= 1 Then
                                'El Trabajador existe, no se inserta
                                Return Nothing
                            Else
                                ' Opened on eTrabajador with the always-false condition.
                                Dim oNewTrabajadorTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eTrabajador", "1 > 2", Nothing, Me.ConnectionString)
                                Dim oNewTrabajadorRow As DataRow = oNewTrabajadorTable.HeaderTable.NewRow()

                                ' The 3.2 address fields are copied from Receptor.Domicilio into
                                ' the same column names the client book uses.
                                oNewTrabajadorRow("Referencia") = oComprobante32.Receptor.Domicilio.referencia
                                oNewTrabajadorRow("RFC") = oComprobante32.Receptor.rfc
                                oNewTrabajadorRow("RazonSocial") = oComprobante32.Receptor.nombre
                                oNewTrabajadorRow("NombreComercial") = oComprobante32.Receptor.nombre
                                oNewTrabajadorRow("Calle") = oComprobante32.Receptor.Domicilio.calle
                                oNewTrabajadorRow("NoExterior") = oComprobante32.Receptor.Domicilio.noExterior
                                oNewTrabajadorRow("NoInterior") = oComprobante32.Receptor.Domicilio.noInterior
                                oNewTrabajadorRow("Colonia") = oComprobante32.Receptor.Domicilio.colonia
                                oNewTrabajadorRow("Localidad") = oComprobante32.Receptor.Domicilio.localidad
                                oNewTrabajadorRow("Municipio") = oComprobante32.Receptor.Domicilio.municipio
                                oNewTrabajadorRow("Estado") = oComprobante32.Receptor.Domicilio.estado
                                oNewTrabajadorRow("Pais") = oComprobante32.Receptor.Domicilio.pais
                                oNewTrabajadorRow("CodigoPostal") = oComprobante32.Receptor.Domicilio.codigoPostal

                                oNewTrabajadorTable.HeaderTable.Rows.Add(oNewTrabajadorRow)

                                Return oNewTrabajadorTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            Dim oTrabajadorBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Trabajador
                            oTrabajadorBAL.ConnectionString = Me.ConnectionString

                            Dim oTrabajadorFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                            oTrabajadorFilter.RFC = oComprobante33.Receptor.Rfc

                            Dim lstClients As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = oTrabajadorBAL.FindBy(oTrabajadorFilter)

                            If Not lstClients Is Nothing AndAlso lstClients.Count >= 1 Then
                                'El Trabajador existe, no se inserta
                                Return Nothing
                            Else
                                ' The 3.3 row is built in the same eTrabajador dataset shape.
                                Dim oNewTrabajadorTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eTrabajador", "1 > 2", Nothing, Me.ConnectionString)
                                Dim oNewTrabajadorRow As DataRow = oNewTrabajadorTable.HeaderTable.NewRow()


                                oNewTrabajadorRow("Referencia") = ""
                                oNewTrabajadorRow("RFC") = oComprobante33.Receptor.Rfc
                                oNewTrabajadorRow("RazonSocial") = oComprobante33.Receptor.Nombre
                                oNewTrabajadorRow("NombreComercial") = oComprobante33.Receptor.Nombre
                                oNewTrabajadorRow("Calle") = ""
                                oNewTrabajadorRow("NoExterior") = ""
                                oNewTrabajadorRow("NoInterior") = ""
                                oNewTrabajadorRow("Colonia") = ""
                                oNewTrabajadorRow("Localidad") = ""
                                oNewTrabajadorRow("Municipio") = ""
                                oNewTrabajadorRow("Estado") = ""
                                ' Pais is the only address column with a value in 3.3, taken from
                                ' the receiver's ResidenciaFiscal; the other address columns stay
                                ' empty.
                                oNewTrabajadorRow("Pais") = oComprobante33.Receptor.ResidenciaFiscal
                                oNewTrabajadorRow("CodigoPostal") = ""

                                oNewTrabajadorTable.HeaderTable.Rows.Add(oNewTrabajadorRow)

                                Return oNewTrabajadorTable

                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function
            ''' <summary>
            ''' Builds one eEmployee row from a payroll comprobante. Header values (receiver RFC and
            ''' name, issuer RFC and name, payment method) come from the 3.2 or 3.3 model, and
            ''' employee details come from the payroll complement converted by CLS_ReciboBAL. Each
            ''' column is set only when its value is non-empty. Returns Nothing when an employee
            ''' with the same NumEmpleado exists; otherwise returns the one-row dataset.
            ''' </summary>
            Function GetEmployeeFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                ' The whole body sits in one Try, so any failure, including a parsing or lookup
                ' error, surfaces as a plain Exception carrying only the message.
                Try

                    ' The locals start empty and are overwritten only by non-empty XML values,
                    ' which the later IsNullOrEmpty checks rely on.
                    Dim RFC As String = String.Empty
                    Dim Nombre As String = String.Empty
                    Dim RFCEmpresa As String = String.Empty
                    Dim RazonSocial As String = String.Empty
                    Dim MetodoDePago As String = String.Empty

                    ' Declared without a type, so it is an Object used through late binding. The
                    ' one variable holds either version, and members such as Receptor.rfc and
                    ' Receptor.Rfc are resolved at run time. If neither version string is found it
                    ' stays Nothing, and reading oXMLObj.Complemento below raises an error that
                    ' the Catch rethrows.
                    Dim oXMLObj

                    ' These are two separate If blocks rather than ElseIf. Text containing both
                    ' version strings is loaded twice, and the 3.3 values overwrite the 3.2 ones.
                    If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then

                        ' The 3.2 model exposes lowercase member names such as rfc, nombre and
                        ' metodoDePago.
                        oXMLObj = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                        ' Each value is copied only when present. A missing receiver RFC therefore
                        ' leaves the local empty, and the RFC column is later left unset.
                        If Not String.IsNullOrEmpty(oXMLObj.Receptor.rfc) Then
                            RFC = oXMLObj.Receptor.rfc
                        End If

                        If Not String.IsNullOrEmpty(oXMLObj.Receptor.nombre) Then
                            Nombre = oXMLObj.Receptor.nombre
                        End If

                        If Not String.IsNullOrEmpty(oXMLObj.Emisor.rfc) Then
                            RFCEmpresa = oXMLObj.Emisor.rfc
                        End If

                        If Not String.IsNullOrEmpty(oXMLObj.Emisor.nombre) Then
                            RazonSocial = oXMLObj.Emisor.nombre
                        End If

                        ' 3.2 names the payment method metodoDePago; the 3.3 branch reads
                        ' MetodoPago into the same local.
                        If Not String.IsNullOrEmpty(oXMLObj.metodoDePago) Then
                            MetodoDePago = oXMLObj.metodoDePago
                        End If

                    End If

                    ' The 3.3 model uses capitalised member names.
                    If InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then

                        ' Replaces any 3.2 object already held by oXMLObj.
                        oXMLObj = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                        If Not String.IsNullOrEmpty(oXMLObj.Receptor.Rfc) Then
                            RFC = oXMLObj.Receptor.Rfc
                        End If

                        If Not String.IsNullOrEmpty(oXMLObj.Receptor.Nombre) Then
                            Nombre = oXMLObj.Receptor.Nombre
                        End If

                        If Not String.IsNullOrEmpty(oXMLObj.Emisor.Rfc) Then
                            RFCEmpresa = oXMLObj.Emisor.Rfc
                        End If

                        If Not String.IsNullOrEmpty(oXMLObj.Emisor.Nombre) Then
                            RazonSocial = oXMLObj.Emisor.Nombre
                        End If

                        ' In 3.3, MetodoPago fills the same MetodoDePago column as the 3.2
                        ' attribute.
                        If Not String.IsNullOrEmpty(oXMLObj.MetodoPago) Then
                            MetodoDePago = oXMLObj.MetodoPago
                        End If

                    End If

                    ' This business object is used only for the existence check by employee number
                    ' near the end.
                    Dim oEmployeeBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_EmployeeBAL
                    oEmployeeBAL.ConnectionString = Me.ConnectionString

                    ' Opened on the eEmployee book, not eTrabajador, with the always-false
                    ' condition.
                    Dim NewEmployeeTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eEmployee", "1 > 2", Nothing, Me.ConnectionString)
                    Dim NewEmployeeRow As DataRow = NewEmployeeTable.HeaderTable.NewRow()

                    ' Converts the complement's XML elements into a payroll object. Its Receptor
                    ' and Emisor parts supply the employee columns below.
                    Dim _Recibo As New CLS_ReciboBAL

                    'Transformo el XmlElement en un objeto tipo Nomina para poder acceder a sus propiedades
                    Dim Receptor = _Recibo.CreateReceptorNominaObject(oXMLObj.Complemento.Any)

                    'VALIDO SI EXISTEN LOS CAMPOS
                    If Not String.IsNullOrEmpty(RFC) Then
                        ' Every optional column follows the same rule: it is written only when its
                        ' source string is non-empty, and otherwise keeps the column default.
                        NewEmployeeRow("RFC") = RFC
                    End If
                    If Not String.IsNullOrEmpty(Nombre) Then
                        NewEmployeeRow("Nombre") = Nombre
                    End If

                    ' The outer Receptor is the converted payroll object; its Receptor member
                    ' holds the employee data.
                    If Not String.IsNullOrEmpty(Receptor.Receptor.Curp) Then
                        NewEmployeeRow("Curp") = Receptor.Receptor.Curp
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.NumEmpleado) Then
                        NewEmployeeRow("NumEmpleado") = Receptor.Receptor.NumEmpleado
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.Departamento) Then
                        NewEmployeeRow("Departamento") = Receptor.Receptor.Departamento
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.Puesto) Then
                        NewEmployeeRow("Puesto") = Receptor.Receptor.Puesto
                    End If

                    ' The source property is Antigüedad, but the column is named Antiguedad
                    ' without the diaeresis.
                    If Not String.IsNullOrEmpty(Receptor.Receptor.Antigüedad) Then
                        NewEmployeeRow("Antiguedad") = Receptor.Receptor.Antigüedad
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.NumSeguridadSocial) Then
                        NewEmployeeRow("NumSeguridadSocial") = Receptor.Receptor.NumSeguridadSocial
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.RiesgoPuesto) Then
                        NewEmployeeRow("RiesgoPuesto") = Receptor.Receptor.RiesgoPuesto
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.TipoRegimen) Then
                        NewEmployeeRow("TipoRegimen") = Receptor.Receptor.TipoRegimen
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.TipoJornada) Then
                        NewEmployeeRow("TipoJornada") = Receptor.Receptor.TipoJornada
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.TipoContrato) Then
                        NewEmployeeRow("TipoContrato") = Receptor.Receptor.TipoContrato
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.Sindicalizado) Then
                        NewEmployeeRow("Sindicalizado") = Receptor.Receptor.Sindicalizado
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.FechaInicioRelLaboral) Then
                        ' The date is written only when its year is not 1. Year 1 is the year of
                        ' the default DateTime value, which marks a date that was never filled.
                        If Not Receptor.Receptor.FechaInicioRelLaboral.Year = 1 Then
                            NewEmployeeRow("FechaInicioRelLaboral") = Receptor.Receptor.FechaInicioRelLaboral
                        End If
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.PeriodicidadPago) Then
                        NewEmployeeRow("PeriodicidadPago") = Receptor.Receptor.PeriodicidadPago
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.SalarioBaseCotApor) Then
                        NewEmployeeRow("SalarioBaseCotApor") = Receptor.Receptor.SalarioBaseCotApor
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.SalarioDiarioIntegrado) Then
                        NewEmployeeRow("SalarioDiarioIntegrado") = Receptor.Receptor.SalarioDiarioIntegrado
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.CuentaBancaria) Then
                        NewEmployeeRow("CuentaBancaria") = Receptor.Receptor.CuentaBancaria
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.Banco) Then
                        NewEmployeeRow("Banco") = Receptor.Receptor.Banco
                    End If

                    If Not String.IsNullOrEmpty(Receptor.Receptor.ClaveEntFed) Then
                        NewEmployeeRow("ClaveEntFed") = Receptor.Receptor.ClaveEntFed
                    End If

                    ' RFCEmpresa and RazonSocial hold the issuer's RFC and name, so each employee
                    ' row records the employer from the same document.
                    If Not String.IsNullOrEmpty(RFCEmpresa) Then
                        NewEmployeeRow("RFCEmpresa") = RFCEmpresa
                    End If

                    If Not String.IsNullOrEmpty(RazonSocial) Then
                        NewEmployeeRow("RazonSocial") = RazonSocial
                    End If

                    If Not String.IsNullOrEmpty(MetodoDePago) Then
                        NewEmployeeRow("MetodoDePago") = MetodoDePago
                    End If

                    ' 23/11/2018
                    NewEmployeeRow("EstatusMigracionZalbeno") = 0

                    ' 29/11/2018
                    If Not Receptor.Emisor Is Nothing AndAlso Not String.IsNullOrEmpty(Receptor.Emisor.RegistroPatronal) Then
                        ' The payroll Emisor part may be absent, so it is checked for Nothing
                        ' before RegistroPatronal is read.
                        NewEmployeeRow("RegistroPatronal") = Receptor.Emisor.RegistroPatronal
                    End If

                    'Buscamos si este trabajador ya esta dado de alta
                    Dim eEmployee As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo = oEmployeeBAL.GetEmployeeByNumEmpleado(Receptor.Receptor.NumEmpleado)

                    ' The existence check is by NumEmpleado, not by RFC. A stored employee with Id
                    ' above zero makes the method return Nothing and discard the row it has
                    ' already filled.
                    If Not eEmployee Is Nothing Then
                        'Validacion si el trabajador existe en el sistema
                        If eEmployee.Id > 0 Then
                            Return Nothing
                        End If
                    End If

                    ' The row is attached only after the existence check, so a known employee
                    ' never reaches the table.
                    NewEmployeeTable.HeaderTable.Rows.Add(NewEmployeeRow)

                    Return NewEmployeeTable

                Catch ex As Exception
                    ' Rethrows with the message only.
                    Throw New Exception(ex.Message)
                End Try
            End Function

            ''' <summary>
            ''' Writes an employee row through GetEmployeeFromXML, so the target book is eEmployee.
            ''' The Integer result is never assigned and stays 0.
            ''' </summary>
            Function SaveTrabajador(ByVal XmlPath As String) As Integer
                Dim oBookDataSet = GetEmployeeFromXML(XmlPath)

                ' Known employees and unrecognised versions produce Nothing and skip the write.
                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update()
                End If
            End Function

            ''' <summary>
            ''' Merges the employee row into the caller's dataset, keyed by NumEmpleado, or replaces
            ''' the dataset when it is empty or Nothing. Always returns True.
            ''' </summary>
            Function SaveTrabajador(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim oDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetEmployeeFromXML(XmlPath)

                'Si el dataset que se paso viene vacio, se le asigna oDataSet
                'Esto porque en los conceptos se iteran los dataset hasta que uno en todos los conceptos tenga almenos un renglon
                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    'Si el dataset obtenido tiene renglones, se crea uno nuevo usando las columnas de el nuevo dataset
                    If Not oDataSet Is Nothing AndAlso Not oDataSet.HeaderTable Is Nothing AndAlso oDataSet.HeaderTable.Rows.Count > 0 Then
                        ' Only the first row is copied; GetEmployeeFromXML returns at most one.
                        Dim oNewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                        For Each oColumn As DataColumn In oDataSet.HeaderTable.Columns
                            oNewRow(oColumn.ColumnName) = oDataSet.HeaderTable.Rows(0).Item(oColumn.ColumnName)
                        Next

                        ' Deduplicates by employee number within the accumulated table, the same
                        ' key GetEmployeeFromXML uses against the database. Example: two receipts
                        ' for the same new employee in one batch give one row.
                        Dim oFoundRows() As DataRow = BookDataSet.HeaderTable.Select("NumEmpleado = '" + oNewRow("NumEmpleado") + "'")
                        If oFoundRows Is Nothing OrElse oFoundRows.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(oNewRow)
                        End If
                    End If
                Else
                    ' The replacing reference is Nothing when the employee already exists.
                    BookDataSet = oDataSet
                End If

                Return True
            End Function
        End Class

        ''' <summary>
        ''' Product-book helper on CLS_ProductBAL. It creates the product view and subset, and
        ''' imports a comprobante's concept lines as products, one row per product code not yet in
        ''' the catalog.
        ''' </summary>
        Public Class eProduct
            Inherits CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
            ''' <summary>
            ''' Lookup key and Description for the product view.
            ''' </summary>
            Public Const eProduct_Guardata As String = "eProduct_Guardata_View"
            Public Const SubsetCode As String = "eProduct_Guardata_Subset"

            Sub New()

            End Sub

            ''' <summary>
            ''' Builds the product view over the eProduct book with seven whitelisted fields. Clave
            ''' and Descripcion are locked; the account and department fields stay editable.
            ''' </summary>
            Function GetOrCreateeProduct_GuardataView() As Integer

                Dim oView As New CLS_View With {.ConnectionString = Me.ConnectionString}

                Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eProduct")

                Dim oTemplateDefault As New CLS_Template(oBook.TemplateId)
                Dim oTemplate As New CLS_Template(eProduct_Guardata)

                oView.Description = eProduct_Guardata
                oView.Fields = oTemplateDefault.Fields
                oView.BookId = oBook.Id
                oView.ParentTemplate = oTemplateDefault.Id

                If Not oTemplate Is Nothing AndAlso oTemplate.Id > 0 Then

                    oView.Id = oTemplate.Id

                End If

                ' Seven fields, including the supplier RFC. Any field not named here is hidden.
                Dim aFields() As String = {"Clave", "RFCProveedor", "Descripcion", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each oField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In oView.Fields
                    If aFields.Contains(oField.FieldName) Then
                        Select Case oField.FieldName
                            ' Y runs from 5 to 125 in steps of 20: Clave 5, RFCProveedor 25,
                            ' Descripcion 45, up to DescDepartamento 125. TabIndex 1 to 7 follows
                            ' the same order.
                            Case "Clave"
                                oField.Coord_Y = 5
                                oField.TabIndex = 1
                                oField.Hide = False
                            Case "RFCProveedor"
                                oField.Coord_Y = 25
                                oField.TabIndex = 2
                                oField.Hide = False
                            Case "Descripcion"
                                oField.Coord_Y = 45
                                oField.TabIndex = 3
                                oField.Hide = False
                                ' Only Descripcion is widened.
                                oField.Width = 112
                            Case "CveCtaContable"
                                oField.Coord_Y = 65
                                oField.TabIndex = 4
                                oField.Hide = False
                            Case "DescCtaContable"
                                oField.Coord_Y = 85
                                oField.TabIndex = 5
                                oField.Hide = False
                            Case "Departamento"
                                oField.Coord_Y = 105
                                oField.TabIndex = 6
                                oField.Hide = False
                            Case "DescDepartamento"
                                oField.Coord_Y = 125
                                oField.TabIndex = 7
                                oField.Hide = False
                        End Select
                        oField.Coord_X = 5

                        ' The code and description are locked, while RFCProveedor and the account
                        ' fields stay editable.
                        If oField.FieldName = "Clave" OrElse oField.FieldName = "Descripcion" Then
                            oField.Read_Only = True
                        End If
                    Else
                        oField.Hide = True
                    End If
                Next

                oView.Id = oView.Save()

                Return oView.Id
            End Function

            ''' <summary>
            ''' Returns the stored product subset, or creates one titled "Productos" over the
            ''' product view when the eProduct book exists. Otherwise returns Nothing.
            ''' </summary>
            Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

                Dim oSubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}

                Dim oSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubSetBAL.GetSubSetConfiguration(SubsetCode)

                If Not oSubSet Is Nothing Then
                    Return oSubSet

                ElseIf New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eProduct") > 0 Then

                    ' The view is built and saved during this initializer.
                    oSubSet = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = Me.GetOrCreateeProduct_GuardataView, .AllowEditOnGrid = True, .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.BookTemplateView, .Title = "Productos"}

                    oSubSet.Id = oSubSetBAL.Save(oSubSet)

                    Return oSubSet

                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Returns a dataset with one row per concept code missing from the catalog. The first
            ''' pass gathers the distinct codes so the catalog is queried once with FindByCodes. The
            ''' second pass adds a row for each code the catalog lacks, skipping codes already added
            ''' from an earlier concept. Returns Nothing only for an unrecognised version or an
            ''' empty path; an invoice whose products all exist yields an empty dataset.
            ''' </summary>
            Function GetProductFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                ' Same version detection as the other helpers.
                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' The dataset is created before the catalog query, so an empty header
                            ' table is still returned when nothing is new.
                            Dim oNewProductTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "1 > 2", Nothing, Me.ConnectionString)

                            ' Holds the distinct codes; List.Contains compares them
                            ' case-sensitively.
                            Dim lstClavesProductoServicioSAT As New List(Of String)

                            For Each Concepto In oComprobante32.Conceptos

                                ' Codes are escaped before use, and that escaped form is compared
                                ' with the catalog and stored as Clave.
                                Dim EscapedId As String = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.noIdentificacion)

                                ' An empty identifier is grouped under the code "Sin clasificar",
                                ' so every concept without an identifier maps to one product.
                                Dim IdProducto As String = If(String.IsNullOrEmpty(EscapedId), "Sin clasificar", EscapedId)

                                ' Each code is collected once, however many concepts share it.
                                If Not lstClavesProductoServicioSAT.Contains(IdProducto) Then

                                    lstClavesProductoServicioSAT.Add(IdProducto)

                                End If

                            Next

                            ' One catalog query covers all codes of the document.
                            Dim lstProductosCatalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = Me.ConnectionString}.FindByCodes(lstClavesProductoServicioSAT)

                            For Each Concepto In oComprobante32.Conceptos

                                ' The escaped identifier is written back into the concept object,
                                ' so the value used below matches the one collected in the first
                                ' pass.
                                Concepto.noIdentificacion = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.noIdentificacion)

                                Dim IdProducto As String = If(String.IsNullOrEmpty(Concepto.noIdentificacion), "Sin clasificar", Concepto.noIdentificacion)

                                ' The catalog comparison ignores case through ToUpper, so a stored
                                ' "A1" also covers a concept coded "a1". Example: concepts "A1",
                                ' "" and "B2" with only "A1" catalogued produce rows for "Sin
                                ' clasificar" and "B2".
                                If Not lstProductosCatalogo.Exists(Function(x) x.Code.ToUpper = IdProducto.ToUpper) Then
                                    ' Guards against repeated codes within one document. The first
                                    ' concept with a code supplies the unit, description and unit
                                    ' price; later concepts with that code are skipped.
                                    Dim foundRows() As DataRow = oNewProductTable.HeaderTable.Select("Clave = '" & IdProducto & "'")

                                    ' A Nothing or empty result means the code is not yet queued.
                                    If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                        Dim oNewProductRow As DataRow = oNewProductTable.HeaderTable.NewRow()

                                        ' Unit, description and unit price are stored as they
                                        ' appear on the concept, without escaping.
                                        oNewProductRow("Clave") = IdProducto
                                        oNewProductRow("Medida") = Concepto.unidad
                                        oNewProductRow("Descripcion") = Concepto.descripcion
                                        oNewProductRow("ValorUnitario") = Concepto.valorUnitario

                                        oNewProductTable.HeaderTable.Rows.Add(oNewProductRow)
                                    End If
                                End If
                            Next

                            ' The table may hold zero rows; the Save methods check the row count
                            ' before writing.
                            Return oNewProductTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            ' The 3.3 branch follows the same two passes with the 3.3 member
                            ' names.
                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            Dim oNewProductTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "1 > 2", Nothing, Me.ConnectionString)

                            Dim lstClavesProductoServicioSAT As New List(Of String)

                            For Each Concepto In oComprobante33.Conceptos

                                Dim EscapedId As String = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.NoIdentificacion)

                                Dim IdProducto As String = If(String.IsNullOrEmpty(EscapedId), "Sin clasificar", EscapedId)

                                If Not lstClavesProductoServicioSAT.Contains(IdProducto) Then

                                    lstClavesProductoServicioSAT.Add(IdProducto)

                                End If
                            Next

                            ' A single catalog query covers the 3.3 codes.
                            Dim lstProductosCatalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL With {.ConnectionString = Me.ConnectionString}.FindByCodes(lstClavesProductoServicioSAT)


                            For Each Concepto In oComprobante33.Conceptos

                                Concepto.NoIdentificacion = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.NoIdentificacion)

                                Dim IdProducto As String = If(String.IsNullOrEmpty(Concepto.NoIdentificacion), "Sin clasificar", Concepto.NoIdentificacion)

                                ' Same case-insensitive catalog check as in 3.2.
                                If Not lstProductosCatalogo.Exists(Function(x) x.Code.ToUpper = IdProducto.ToUpper) Then
                                    Dim foundRows() As DataRow = oNewProductTable.HeaderTable.Select("Clave = '" & IdProducto & "'")

                                    If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                        ' In 3.3, a concept whose ClaveProdServ equals "01010101"
                                        ' is never turned into a product row, even when its code
                                        ' is new.
                                        If Concepto.ClaveProdServ <> "01010101" Then
                                            Dim oNewProductRow As DataRow = oNewProductTable.HeaderTable.NewRow()

                                            oNewProductRow("Clave") = IdProducto
                                            oNewProductRow("Medida") = Concepto.Unidad
                                            oNewProductRow("Descripcion") = Concepto.Descripcion
                                            oNewProductRow("ValorUnitario") = Concepto.ValorUnitario

                                            oNewProductTable.HeaderTable.Rows.Add(oNewProductRow)
                                        End If
                                    End If
                                End If
                            Next

                            ' As in 3.2, an empty table is possible.
                            Return oNewProductTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Transaction variant of the product import. Each concept is looked up separately with
            ''' FindBy through the caller's transaction, instead of one batched FindByCodes call.
            ''' The dataset is opened without a connection string, and the 3.3 branch here has no
            ''' ClaveProdServ check.
            ''' </summary>
            Function GetProductFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' Two-argument constructor: the dataset is created with neither the
                            ' transaction nor a connection string.
                            Dim oNewProductTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "1 > 2")

                            ' Reassigned for every concept; it is declared outside the loop only
                            ' as storage.
                            Dim IdProducto As String = String.Empty

                            For Each Concepto In oComprobante32.Conceptos

                                ' Escaped in place before the lookup, so the catalog query and the
                                ' stored Clave use the same form.
                                Concepto.noIdentificacion = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.noIdentificacion)

                                IdProducto = Concepto.noIdentificacion

                                ' Same fallback code for concepts without an identifier.
                                If String.IsNullOrEmpty(Concepto.noIdentificacion) Then
                                    IdProducto = "Sin clasificar"
                                End If

                                ' The CLS_ProductBAL is created without a connection string and
                                ' receives the transaction. The filter matches by Code only.
                                Dim lstProductosCatalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL().FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = IdProducto}, Transaction)

                                ' A Nothing or empty result means the code is new.
                                If lstProductosCatalogo Is Nothing OrElse lstProductosCatalogo.Count <= 0 Then

                                    ' Repeated codes in one document add a single row.
                                    Dim foundRows() As DataRow = oNewProductTable.HeaderTable.Select("Clave = '" & IdProducto & "'")

                                    If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                        Dim oNewProductRow As DataRow = oNewProductTable.HeaderTable.NewRow()

                                        oNewProductRow("Clave") = IdProducto
                                        oNewProductRow("Medida") = Concepto.unidad
                                        oNewProductRow("Descripcion") = Concepto.descripcion
                                        oNewProductRow("ValorUnitario") = Concepto.valorUnitario

                                        oNewProductTable.HeaderTable.Rows.Add(oNewProductRow)
                                    End If
                                End If
                            Next

                            Return oNewProductTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            Dim oNewProductTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "1 > 2")

                            Dim IdProducto As String = String.Empty

                            For Each Concepto In oComprobante33.Conceptos

                                Concepto.NoIdentificacion = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.NoIdentificacion)

                                IdProducto = Concepto.NoIdentificacion

                                If String.IsNullOrEmpty(Concepto.NoIdentificacion) Then
                                    IdProducto = "Sin clasificar"
                                End If

                                Dim lstProductosCatalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL().FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = IdProducto}, Transaction)

                                If lstProductosCatalogo Is Nothing OrElse lstProductosCatalogo.Count <= 0 Then

                                    Dim foundRows() As DataRow = oNewProductTable.HeaderTable.Select("Clave = '" & IdProducto & "'")

                                    If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                        Dim oNewProductRow As DataRow = oNewProductTable.HeaderTable.NewRow()

                                        oNewProductRow("Clave") = IdProducto
                                        oNewProductRow("Medida") = Concepto.Unidad
                                        oNewProductRow("Descripcion") = Concepto.Descripcion
                                        oNewProductRow("ValorUnitario") = Concepto.ValorUnitario

                                        oNewProductTable.HeaderTable.Rows.Add(oNewProductRow)
                                    End If
                                End If
                            Next

                            Return oNewProductTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Writes this file's new product rows, if any. The Integer result stays 0.
            ''' </summary>
            Function SaveProduct(ByVal XmlPath As String) As Integer
                Dim oBookDataSet = GetProductFromXML(XmlPath)

                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update()
                End If
            End Function

            ''' <summary>
            ''' The lookups and the Update share the caller's transaction.
            ''' </summary>
            Function SaveProduct(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim oBookDataSet = GetProductFromXML(XmlPath, Transaction)

                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update(Transaction)
                End If
            End Function

            ''' <summary>
            ''' Merges all product rows of this file into the caller's dataset, skipping codes
            ''' already collected, or replaces the dataset when it is empty or Nothing. Example:
            ''' BookDataSet holds Clave X; a file yielding X and Y adds only Y. Always returns True.
            ''' </summary>
            Function SaveProduct(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim oDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductFromXML(XmlPath)

                'Si el dataset que se paso viene vacio, se le asigna oDataSet
                'Esto porque en los conceptos se iteran los dataset hasta que uno en todos los conceptos tenga almenos un renglon
                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    'Si el dataset obtenido tiene renglones, se crea uno nuevo usando las columnas de el nuevo dataset
                    If Not oDataSet Is Nothing AndAlso Not oDataSet.HeaderTable Is Nothing AndAlso oDataSet.HeaderTable.Rows.Count > 0 Then
                        ' Unlike the client and supplier merges, every row is copied, because one
                        ' document can bring several products.
                        For Each oRow As DataRow In oDataSet.HeaderTable.Rows
                            Dim oNewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                            For Each oColumn As DataColumn In oDataSet.HeaderTable.Columns
                                ' Every row of oDataSet is copied into BookDataSet, column by column.
                                oNewRow(oColumn.ColumnName) = oRow.Item(oColumn.ColumnName)
                            Next

                            ' Deduplicates by Clave across files, keeping the unit and description
                            ' from the first file that brought the code.
                            Dim oFoundRows() As DataRow = BookDataSet.HeaderTable.Select("Clave = '" + oNewRow("Clave") + "'")
                            If oFoundRows Is Nothing OrElse oFoundRows.Count < 1 Then
                                BookDataSet.HeaderTable.Rows.Add(oNewRow)
                            End If
                        Next
                    End If
                Else
                    ' The replacing dataset has zero rows when all products are catalogued, and is
                    ' Nothing for an unrecognised version.
                    BookDataSet = oDataSet
                End If

                Return True
            End Function

        End Class

        ''' <summary>
        ''' Supplier-product helper on CLS_ProductSupplier. Its catalog lookups use the pair of
        ''' product code and supplier RFC, so the same code from two different issuers is looked up
        ''' separately.
        ''' </summary>
        Public Class eProductSupplier
            Inherits CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier
            ''' <summary>
            ''' Lookup key and Description for the supplier-product view.
            ''' </summary>
            Public Const eProductSupplier_Guardata As String = "eProductSupplier_Guardata_View"
            Public Const SubsetCode As String = "eProductSupplier_Guardata_Subset"
            Sub New()

            End Sub

            ''' <summary>
            ''' Builds the supplier-product view with eight whitelisted fields: code, supplier RFC
            ''' and name, description, and the account and department fields. The four identifying
            ''' fields are locked.
            ''' </summary>
            Function GetOrCreateeProductSupplier_GuardataView() As Integer

                Dim oView As New CLS_View With {.ConnectionString = Me.ConnectionString}

                Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eProductSupplier")

                Dim oTemplateDefault As New CLS_Template(oBook.TemplateId)
                Dim oTemplate As New CLS_Template(eProductSupplier_Guardata)

                oView.Description = eProductSupplier_Guardata
                oView.Fields = oTemplateDefault.Fields
                oView.BookId = oBook.Id
                oView.ParentTemplate = oTemplateDefault.Id

                If Not oTemplate Is Nothing AndAlso oTemplate.Id > 0 Then

                    oView.Id = oTemplate.Id

                End If

                ' Eight visible fields; every other template field is hidden.
                Dim aFields() As String = {"Clave", "RFCProveedor", "RazonSocialProveedor", "Descripcion", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each oField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In oView.Fields
                    If aFields.Contains(oField.FieldName) Then
                        Select Case oField.FieldName
                            Case "Clave"
                                oField.Coord_Y = 5
                                oField.TabIndex = 1
                                oField.Hide = False
                            Case "RFCProveedor"
                                oField.Coord_Y = 25
                                oField.TabIndex = 2
                                ' Both supplier fields also get a spaced Description, "RFC
                                ' Proveedor" and "Razon Social Proveedor", replacing whatever the
                                ' template had.
                                oField.Description = "RFC Proveedor"
                                oField.Hide = False
                            Case "RazonSocialProveedor"
                                oField.Coord_Y = 45
                                oField.TabIndex = 3
                                oField.Description = "Razon Social Proveedor"
                                oField.Hide = False
                            Case "Descripcion"
                                oField.Coord_Y = 65
                                oField.TabIndex = 4
                                oField.Hide = False
                            Case "CveCtaContable"
                                oField.Coord_Y = 85
                                oField.TabIndex = 5
                                oField.Hide = False
                            Case "DescCtaContable"
                                oField.Coord_Y = 105
                                oField.TabIndex = 6
                                oField.Hide = False
                            Case "Departamento"
                                oField.Coord_Y = 125
                                oField.TabIndex = 7
                                oField.Hide = False
                            Case "DescDepartamento"
                                oField.Coord_Y = 145
                                oField.TabIndex = 8
                                oField.Hide = False
                        End Select
                        oField.Coord_X = 5

                        ' Code, description and both supplier fields are locked; the account and
                        ' department fields stay editable.
                        If oField.FieldName = "Clave" Or oField.FieldName = "Descripcion" Or oField.FieldName = "RFCProveedor" Or oField.FieldName = "RazonSocialProveedor" Then
                            oField.Read_Only = True
                        End If
                    Else
                        oField.Hide = True
                    End If
                Next

                oView.Id = oView.Save()

                Return oView.Id
            End Function

            ''' <summary>
            ''' Returns the stored supplier-product subset, or creates one titled "Productos
            ''' proveedores" when the eProductSupplier book exists. Otherwise returns Nothing.
            ''' </summary>
            Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

                Dim oSubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}

                Dim oSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubSetBAL.GetSubSetConfiguration(SubsetCode)

                If Not oSubSet Is Nothing Then
                    Return oSubSet

                ElseIf New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eProductSupplier") > 0 Then

                    ' The view is saved before the subset during this initializer.
                    oSubSet = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = Me.GetOrCreateeProductSupplier_GuardataView, .AllowEditOnGrid = True, .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.BookTemplateView, .Title = "Productos proveedores"}

                    oSubSet.Id = oSubSetBAL.Save(oSubSet)

                    Return oSubSet

                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' For each concept, checks the catalog for the pair of code and issuer RFC, and adds a
            ''' row for each pair not yet stored. Unlike the product import, there is one lookup per
            ''' concept and no batching. Returns the dataset, possibly empty, or Nothing for an
            ''' unrecognised version or an empty path.
            ''' </summary>
            Function GetProductSupplierFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' Opened on eProductSupplier with the always-false condition.
                            Dim oNewProductSupplierTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, Me.ConnectionString)

                            Dim idProducto As String = String.Empty

                            ' Every concept in one document shares the same issuer, so within one
                            ' file Clave alone tells the rows apart.
                            For Each Concepto In oComprobante32.Conceptos

                                ' The identifier is escaped in place first.
                                Concepto.noIdentificacion = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.noIdentificacion)

                                ' An empty identifier becomes "Sin clasificar" in the concept
                                ' itself. The lookup, the duplicate check and the stored Clave
                                ' then all use the fallback.
                                If String.IsNullOrEmpty(Concepto.noIdentificacion) Then
                                    Concepto.noIdentificacion = "Sin clasificar"
                                End If

                                ' idProducto now holds the escaped or fallback code.
                                idProducto = Concepto.noIdentificacion

                                ' The filter combines code and issuer RFC, so a code stored for a
                                ' different supplier does not count as a match.
                                Dim oProductSupplierFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = idProducto, .RFCProveedor = oComprobante32.Emisor.rfc}

                                ' A new CLS_ProductSupplier with this helper's connection string
                                ' runs each lookup.
                                Dim lstProductSupplier As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier With {.ConnectionString = Me.ConnectionString}.FindBy(oProductSupplierFilter)

                                ' A Nothing or empty result means this pair is new.
                                If lstProductSupplier Is Nothing OrElse lstProductSupplier.Count <= 0 Then
                                    ' Skips a code already added from an earlier concept of the
                                    ' same file.
                                    Dim foundRows() As DataRow = oNewProductSupplierTable.HeaderTable.Select("Clave = '" & Concepto.noIdentificacion & "' ")

                                    If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                        Dim oNewproductSupplierRow As DataRow = oNewProductSupplierTable.HeaderTable.NewRow()

                                        ' The stored Clave equals the escaped or fallback value
                                        ' used in the lookup.
                                        oNewproductSupplierRow("Clave") = idProducto
                                        ' Unit, description, RFC and name are escaped here;
                                        ' ValorUnitario is stored as read.
                                        oNewproductSupplierRow("Medida") = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.unidad)
                                        oNewproductSupplierRow("Descripcion") = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.descripcion)
                                        oNewproductSupplierRow("ValorUnitario") = Concepto.valorUnitario
                                        oNewproductSupplierRow("RFCProveedor") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.rfc)
                                        oNewproductSupplierRow("RazonSocialProveedor") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.nombre)

                                        oNewProductSupplierTable.HeaderTable.Rows.Add(oNewproductSupplierRow)
                                    End If
                                End If
                            Next

                            Return oNewProductSupplierTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ' Same flow for 3.3, with the 3.3 member names.
                            Dim oNewProductSupplierTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, Me.ConnectionString)

                            Dim idProducto As String = String.Empty

                            For Each Concepto In oComprobante33.Conceptos

                                ' The identifier is escaped in place and then defaulted, as in the
                                ' 3.2 branch.
                                Concepto.NoIdentificacion = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.NoIdentificacion)
                                If String.IsNullOrEmpty(Concepto.NoIdentificacion) Then
                                    Concepto.NoIdentificacion = "Sin clasificar"
                                End If

                                idProducto = Concepto.NoIdentificacion

                                Dim oProductSupplierFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = idProducto, .RFCProveedor = oComprobante33.Emisor.Rfc}

                                Dim lstProductSupplier As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier With {.ConnectionString = Me.ConnectionString}.FindBy(oProductSupplierFilter)

                                If lstProductSupplier Is Nothing OrElse lstProductSupplier.Count <= 0 Then
                                    Dim foundRows() As DataRow = oNewProductSupplierTable.HeaderTable.Select("Clave = '" & Concepto.NoIdentificacion & "' ")

                                    If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                        Dim oNewproductSupplierRow As DataRow = oNewProductSupplierTable.HeaderTable.NewRow()

                                        ' The 3.3 row stores unit, description and issuer values
                                        ' without escaping.
                                        oNewproductSupplierRow("Clave") = idProducto
                                        oNewproductSupplierRow("Medida") = Concepto.Unidad
                                        oNewproductSupplierRow("Descripcion") = Concepto.Descripcion
                                        oNewproductSupplierRow("ValorUnitario") = Concepto.ValorUnitario
                                        oNewproductSupplierRow("RFCProveedor") = oComprobante33.Emisor.Rfc
                                        oNewproductSupplierRow("RazonSocialProveedor") = oComprobante33.Emisor.Nombre

                                        oNewProductSupplierTable.HeaderTable.Rows.Add(oNewproductSupplierRow)
                                    End If
                                End If
                            Next

                            Return oNewProductSupplierTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Transaction variant. Lookups run through the caller's transaction with a
            ''' CLS_ProductSupplier created without a connection string, and the dataset is created
            ''' with the transaction.
            ''' </summary>
            Function GetProductSupplierFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' The three-argument constructor binds the dataset to the transaction.
                            Dim oNewProductSupplierTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", Transaction)

                            Dim idProducto As String = String.Empty

                            ' Each concept is checked with its own lookup inside the transaction.
                            For Each Concepto In oComprobante32.Conceptos

                                ' A missing identifier falls back to "Sin clasificar" in the
                                ' concept object.
                                If String.IsNullOrEmpty(Concepto.noIdentificacion) Then
                                    Concepto.noIdentificacion = "Sin clasificar"
                                End If

                                idProducto = Concepto.noIdentificacion

                                Dim oProductSupplierFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = idProducto, .RFCProveedor = oComprobante32.Emisor.rfc}

                                ' Pair lookup by code and issuer RFC through the transaction.
                                Dim lstProductSupplier As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier().FindBy(oProductSupplierFilter, Transaction)

                                If lstProductSupplier Is Nothing OrElse lstProductSupplier.Count <= 0 Then
                                    ' The duplicate check searches with the escaped identifier.
                                    Dim foundRows() As DataRow = oNewProductSupplierTable.HeaderTable.Select("Clave = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.noIdentificacion) & "' ")

                                    If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                        Dim oNewproductSupplierRow As DataRow = oNewProductSupplierTable.HeaderTable.NewRow()

                                        ' In the 3.2 branch, the stored code, unit, description,
                                        ' RFC and name all pass through sqlEscape.
                                        oNewproductSupplierRow("Clave") = LORVAVEX.EVRERA.Funciones.sqlEscape(idProducto)
                                        oNewproductSupplierRow("Medida") = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.unidad)
                                        oNewproductSupplierRow("Descripcion") = LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.descripcion)
                                        oNewproductSupplierRow("ValorUnitario") = Concepto.valorUnitario
                                        oNewproductSupplierRow("RFCProveedor") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.rfc)
                                        oNewproductSupplierRow("RazonSocialProveedor") = LORVAVEX.EVRERA.Funciones.sqlEscape(oComprobante32.Emisor.nombre)

                                        oNewProductSupplierTable.HeaderTable.Rows.Add(oNewproductSupplierRow)
                                    End If
                                End If
                            Next

                            Return oNewProductSupplierTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ' The 3.3 dataset is likewise bound to the transaction.
                            Dim oNewProductSupplierTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", Transaction)

                            Dim idProducto As String = String.Empty

                            For Each Concepto In oComprobante33.Conceptos

                                If String.IsNullOrEmpty(Concepto.NoIdentificacion) Then
                                    Concepto.NoIdentificacion = "Sin clasificar"
                                End If

                                idProducto = Concepto.NoIdentificacion

                                Dim oProductSupplierFilter As New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = idProducto, .RFCProveedor = oComprobante33.Emisor.Rfc}

                                Dim lstProductSupplier As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductSupplier().FindBy(oProductSupplierFilter, Transaction)

                                If lstProductSupplier Is Nothing OrElse lstProductSupplier.Count <= 0 Then
                                    Dim foundRows() As DataRow = oNewProductSupplierTable.HeaderTable.Select("Clave = '" & LORVAVEX.EVRERA.Funciones.sqlEscape(Concepto.NoIdentificacion) & "' ")

                                    If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                        Dim oNewproductSupplierRow As DataRow = oNewProductSupplierTable.HeaderTable.NewRow()

                                        ' The 3.3 row stores raw values.
                                        oNewproductSupplierRow("Clave") = idProducto
                                        oNewproductSupplierRow("Medida") = Concepto.Unidad
                                        oNewproductSupplierRow("Descripcion") = Concepto.Descripcion
                                        oNewproductSupplierRow("ValorUnitario") = Concepto.ValorUnitario
                                        oNewproductSupplierRow("RFCProveedor") = oComprobante33.Emisor.Rfc
                                        oNewproductSupplierRow("RazonSocialProveedor") = oComprobante33.Emisor.Nombre

                                        oNewProductSupplierTable.HeaderTable.Rows.Add(oNewproductSupplierRow)
                                    End If
                                End If
                            Next

                            Return oNewProductSupplierTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Writes this file's new supplier-product rows, if any. The Integer result stays 0.
            ''' </summary>
            Function SaveProductSupplier(ByVal XmlPath As String) As Integer
                Dim oBookDataSet = GetProductSupplierFromXML(XmlPath)

                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update()
                End If
            End Function

            ''' <summary>
            ''' The lookups and the Update share the caller's transaction.
            ''' </summary>
            Function SaveProductSupplier(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
                Dim oBookDataSet = GetProductSupplierFromXML(XmlPath, Transaction)

                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update(Transaction)
                End If
            End Function

            ''' <summary>
            ''' Merges every supplier-product row of this file into the caller's dataset, skipping
            ''' codes already collected, or replaces the dataset when it is empty or Nothing. Always
            ''' returns True.
            ''' </summary>
            Function SaveProductSupplier(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim oDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductSupplierFromXML(XmlPath)

                'Si el dataset que se paso viene vacio, se le asigna oDataSet
                'Esto porque en los conceptos se iteran los dataset hasta que uno en todos los conceptos tenga almenos un renglon
                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    'Si el dataset obtenido tiene renglones, se crea uno nuevo usando las columnas de el nuevo dataset
                    If Not oDataSet Is Nothing AndAlso Not oDataSet.HeaderTable Is Nothing AndAlso oDataSet.HeaderTable.Rows.Count > 0 Then
                        ' All rows are merged, because one document can list several products.
                        For Each oRow As DataRow In oDataSet.HeaderTable.Rows
                            Dim oNewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                            For Each oColumn As DataColumn In oDataSet.HeaderTable.Columns
                                ' Every supplier product read from the XML is copied, column by column.
                                oNewRow(oColumn.ColumnName) = oRow.Item(oColumn.ColumnName)
                            Next

                            ' Deduplication across files uses Clave only. If two files from
                            ' different suppliers share a code, the first file's row is kept and
                            ' the second file's row is skipped.
                            Dim oFoundRows() As DataRow = BookDataSet.HeaderTable.Select("Clave = '" + oNewRow("Clave") + "'")
                            If oFoundRows Is Nothing OrElse oFoundRows.Count < 1 Then
                                BookDataSet.HeaderTable.Rows.Add(oNewRow)
                            End If
                        Next
                    End If
                Else
                    BookDataSet = oDataSet
                End If

                Return True
            End Function

        End Class

        ''' <summary>
        ''' Payroll-item helper on CLS_ProductTrabajadorBAL. Perception, deduction, overtime and
        ''' incapacity entries of a payroll receipt become catalog rows, each tagged with a
        ''' one-letter kind.
        ''' </summary>
        Public Class eProductTrabajador
            Inherits CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL
            ''' <summary>
            ''' Lookup key and Description for the payroll-item view.
            ''' </summary>
            Public Const eProductTrabajador_Guardata As String = "eProductTrabajador_Guardata_View"
            Public Const SubsetCode As String = "eProductTrabajador_Guardata_Subset"

            Sub New()

            End Sub

            ''' <summary>
            ''' Builds the payroll-item view on the eProductTrabajador book, laying out the
            ''' whitelisted fields in one column and hiding the rest.
            ''' </summary>
            Function GetOrCreateeProductTrabajador_GuardataView() As Integer

                Dim oView As New CLS_View With {.ConnectionString = Me.ConnectionString}

                Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetBook("eProductTrabajador")

                Dim oTemplateDefault As New CLS_Template(oBook.TemplateId)
                Dim oTemplate As New CLS_Template(eProductTrabajador_Guardata)

                oView.Description = eProductTrabajador_Guardata
                oView.Fields = oTemplateDefault.Fields
                oView.BookId = oBook.Id
                oView.ParentTemplate = oTemplateDefault.Id

                If Not oTemplate Is Nothing AndAlso oTemplate.Id > 0 Then

                    oView.Id = oTemplate.Id

                End If

                ' Eight names are whitelisted. CodigoProducto, which holds the kind letter, is
                ' shown and locked.
                Dim aFields() As String = {"Clave", "Descripcion", "DescripcionLarga", "CodigoProducto", "CveCtaContable", "DescCtaContable", "Departamento", "DescDepartamento"}

                For Each oField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In oView.Fields
                    If aFields.Contains(oField.FieldName) Then
                        ' Y positions step by 20 from 5, with TabIndex rising in the same order.
                        Select Case oField.FieldName
                            Case "Clave"
                                oField.Coord_Y = 5
                                oField.TabIndex = 1
                                oField.Hide = False
                            Case "Descripcion"
                                oField.Coord_Y = 25
                                oField.TabIndex = 2
                                oField.Hide = False
                                oField.Width = 112
                            Case "RFCProveedor"
                                oField.Coord_Y = 45
                                oField.TabIndex = 3
                                oField.Description = "RFC Trabajador"
                                oField.Hide = False
                            Case "DescripcionLarga"
                                oField.Coord_Y = 65
                                oField.TabIndex = 4
                                ' DescripcionLarga is whitelisted, yet its Case sets Hide to True.
                                ' It gets a position, a width and the label "Trabajador" but is
                                ' not shown.
                                oField.Hide = True
                                oField.Width = 112
                                oField.Description = "Trabajador"
                            Case "CodigoProducto"
                                oField.Coord_Y = 85
                                oField.TabIndex = 5
                                oField.Hide = False
                                oField.Width = 112
                            Case "CveCtaContable"
                                oField.Coord_Y = 105
                                oField.TabIndex = 6
                                oField.Hide = False
                            Case "DescCtaContable"
                                oField.Coord_Y = 125
                                oField.TabIndex = 7
                                oField.Hide = False
                            Case "Departamento"
                                oField.Coord_Y = 145
                                oField.TabIndex = 8
                                oField.Hide = False
                            Case "DescDepartamento"
                                oField.Coord_Y = 165
                                oField.TabIndex = 9
                                oField.Hide = False
                        End Select
                        ' All fields share X = 5.
                        oField.Coord_X = 5

                        If oField.FieldName = "Clave" Or oField.FieldName = "Descripcion" Or oField.FieldName = "CodigoProducto" Or oField.FieldName = "DescripcionLarga" Or oField.FieldName = "RFCProveedor" Then
                            oField.Read_Only = True
                        End If
                    Else
                        oField.Hide = True
                    End If
                Next

                oView.Id = oView.Save()

                Return oView.Id
            End Function

            ''' <summary>
            ''' Returns the stored payroll-item subset, or creates one titled "Percepciones
            ''' Deducciones Trabajadores" when the eProductTrabajador book exists. Otherwise returns
            ''' Nothing.
            ''' </summary>
            Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

                Dim oSubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet With {.ConnectionString = Me.ConnectionString}

                Dim oSubSet As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oSubSetBAL.GetSubSetConfiguration(SubsetCode)

                If Not oSubSet Is Nothing Then
                    Return oSubSet

                ElseIf New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}.GetId("eProductTrabajador") > 0 Then

                    ' The view is saved before the subset.
                    oSubSet = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = Me.GetOrCreateeProductTrabajador_GuardataView, .AllowEditOnGrid = True, .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.BookTemplateView, .Title = "Percepciones Deducciones Trabajadores"}

                    oSubSet.Id = oSubSetBAL.Save(oSubSet)

                    Return oSubSet

                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' Builds payroll-item rows from the payroll complement read through
            ''' CLS_ReciboBAL.GetNominaObject. Perceptions, deductions, overtime and incapacities
            ''' are processed in that order. Each entry's key is looked up in the catalog with its
            ''' kind letter (P, D, H or I, passed as BarCode). Unknown keys get a new row with
            ''' Medida "Servicio", ValorUnitario 0 and the same letter in CodigoProducto. Returns
            ''' the dataset, possibly empty, or Nothing for an unrecognised version or empty path.
            ''' </summary>
            Function GetProductTrabajadorFromXML(ByVal XmlPath As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                Dim oComprobanteInfo As Facturak.CLS_ComprobanteInfo = New Facturak.CLS_ComprobanteInfo
                Dim oIoXML As New CLS_IoXMLBAL
                oComprobanteInfo.CFDXML = oIoXML.ReadTextFile(XmlPath, Nothing)

                ' Version detection only decides which branch runs; both branches read the items
                ' through GetNominaObject.
                If InStr(1, oComprobanteInfo.CFDXML, "version=""3.2") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.2") Then
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            ' The receipt reader shares this helper's connection string.
                            Dim oRecibo As New CLS_ReciboBAL With {.ConnectionString = Me.ConnectionString}

                            Dim oComprobante32 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            ' The payroll items come from this object, not from the typed
                            ' comprobante loaded just above.
                            Dim oNomina As CFDLib.Entities.NominaEntity = oRecibo.GetNominaObject(XmlPath)

                            Dim nomina = oNomina

                            ' Opened on eProductTrabajador with the always-false condition.
                            Dim oNewProductTrabajadorTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, Me.ConnectionString)

                            ' Each item group is checked for Nothing before its list is read, and
                            ' an empty list skips the group.
                            If Not nomina.PercepcionesEntity Is Nothing Then
                                If Not nomina.PercepcionesEntity.PersepcionEntity Is Nothing AndAlso nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    ' Clave is reassigned for each perception.
                                    For Each Percepcion In nomina.PercepcionesEntity.PersepcionEntity
                                        Clave = Percepcion.Clave

                                        ' The kind letter travels in BarCode, so a Clave stored as
                                        ' a deduction does not satisfy a perception lookup.
                                        Dim Catalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}.FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "P"})

                                        ' A Nothing or empty result means the perception key is
                                        ' new.
                                        If Catalogo Is Nothing OrElse Catalogo.Count <= 0 Then
                                            ' For perceptions, overtime and incapacities, the
                                            ' in-table check matches Clave alone; deductions also
                                            ' match CodigoProducto = 'D'. Example: a perception
                                            ' "001" added first blocks a later overtime or
                                            ' incapacity row with Clave "001", but not a deduction
                                            ' "001".
                                            Dim foundRows() As DataRow = oNewProductTrabajadorTable.HeaderTable.Select("Clave = '" & Clave & "' ")

                                            If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                                ' A new row is created only for a key absent from
                                                ' both the catalog and this table.
                                                Dim NewRow As DataRow = oNewProductTrabajadorTable.HeaderTable.NewRow()

                                                NewRow("Clave") = Clave
                                                ' Every payroll item is stored with the unit
                                                ' "Servicio" and a zero unit value; only Descripcion
                                                ' and the kind letter vary.
                                                NewRow("Medida") = "Servicio"
                                                NewRow("Descripcion") = Percepcion.Concepto
                                                ' Val(0) yields the Double 0.
                                                NewRow("ValorUnitario") = Val(0)
                                                ' CodigoProducto mirrors the BarCode used in the
                                                ' lookup, marking the row as a perception.
                                                NewRow("CodigoProducto") = "P"

                                                oNewProductTrabajadorTable.HeaderTable.Rows.Add(NewRow)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' Deductions are processed after perceptions, so a deduction never
                            ' blocks a perception from the same file.
                            If Not nomina.DeduccionesEntity Is Nothing Then
                                If nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each Deduccion In nomina.DeduccionesEntity.DeduccionEntity
                                        Clave = Deduccion.Clave

                                        ' Looked up with kind letter D.
                                        Dim Catalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}.FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "D"})

                                        If Catalogo Is Nothing OrElse Catalogo.Count <= 0 Then
                                            ' Matching both Clave and kind lets a deduction share
                                            ' a code with a perception already added from this
                                            ' file.
                                            Dim foundRows() As DataRow = oNewProductTrabajadorTable.HeaderTable.Select("Clave = '" & Clave & "' AND CodigoProducto = 'D' ")

                                            If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                                Dim NewRow As DataRow = oNewProductTrabajadorTable.HeaderTable.NewRow()

                                                NewRow("Clave") = Clave
                                                NewRow("Medida") = "Servicio"
                                                NewRow("Descripcion") = Deduccion.Concepto
                                                NewRow("ValorUnitario") = Val(0)
                                                NewRow("CodigoProducto") = "D"

                                                oNewProductTrabajadorTable.HeaderTable.Rows.Add(NewRow)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' Overtime entries are processed third.
                            If Not nomina.HorasExtraEntity Is Nothing Then
                                If nomina.HorasExtraEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each HE In nomina.HorasExtraEntity
                                        ' Overtime uses the hour type as its key and, below, as
                                        ' its description.
                                        Clave = HE.TipoHoras

                                        ' Looked up with kind letter H.
                                        Dim Catalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}.FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "H"})

                                        If Catalogo Is Nothing OrElse Catalogo.Count <= 0 Then
                                            ' Matches Clave alone, so an earlier perception or
                                            ' deduction with the same code blocks this row.
                                            Dim foundRows() As DataRow = oNewProductTrabajadorTable.HeaderTable.Select("Clave = '" & Clave & "' ")

                                            If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                                Dim NewRow As DataRow = oNewProductTrabajadorTable.HeaderTable.NewRow()

                                                NewRow("Clave") = Clave
                                                NewRow("Medida") = "Servicio"
                                                ' The hour type also serves as Descripcion.
                                                NewRow("Descripcion") = HE.TipoHoras
                                                NewRow("ValorUnitario") = Val(0)
                                                NewRow("CodigoProducto") = "H"

                                                oNewProductTrabajadorTable.HeaderTable.Rows.Add(NewRow)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' Incapacities are processed last.
                            If Not nomina.IncapacidadEntity Is Nothing Then
                                If nomina.IncapacidadEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each Incapacidad In nomina.IncapacidadEntity
                                        ' Incapacities use their type as the key.
                                        Clave = Incapacidad.TipoIncapacidad

                                        ' Looked up with kind letter I.
                                        Dim Catalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}.FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "I"})

                                        If Catalogo Is Nothing OrElse Catalogo.Count <= 0 Then
                                            Dim foundRows() As DataRow = oNewProductTrabajadorTable.HeaderTable.Select("Clave = '" & Clave & "' ")

                                            If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                                Dim NewRow As DataRow = oNewProductTrabajadorTable.HeaderTable.NewRow()

                                                NewRow("Clave") = Clave
                                                NewRow("Medida") = "Servicio"

                                                ' Types 1, 2 and 3 get a fixed description; any
                                                ' other type leaves Descripcion at its default.
                                                Select Case Incapacidad.TipoIncapacidad
                                                    Case 1
                                                        NewRow("Descripcion") = "Riesgo de trabajo"
                                                    Case 2
                                                        NewRow("Descripcion") = "Enfermedad en general"
                                                    Case 3
                                                        NewRow("Descripcion") = "Maternidad"
                                                End Select

                                                ' Same zero unit value as the other kinds.
                                                NewRow("ValorUnitario") = Val(0)
                                                NewRow("CodigoProducto") = "I"

                                                oNewProductTrabajadorTable.HeaderTable.Rows.Add(NewRow)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' Returned even when no group produced a row.
                            Return oNewProductTrabajadorTable

                        End If

                    Catch ex As Exception
                        ' Rethrows with the message only.
                        Throw New Exception(ex.Message)
                    End Try

                ElseIf InStr(1, oComprobanteInfo.CFDXML, "version=""3.3") Or InStr(1, oComprobanteInfo.CFDXML, "Version=""3.3") Then
                    ' The 3.3 branch repeats the 3.2 logic item for item; only the comprobante
                    ' type loaded differs.
                    Try

                        If Not String.IsNullOrEmpty(XmlPath) Then

                            Dim oRecibo As New CLS_ReciboBAL With {.ConnectionString = Me.ConnectionString}

                            Dim oComprobante33 As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            ' The items again come from GetNominaObject on the same path.
                            Dim oNomina As CFDLib.Entities.NominaEntity = oRecibo.GetNominaObject(XmlPath)

                            Dim nomina = oNomina

                            Dim oNewProductTrabajadorTable As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, Me.ConnectionString)

                            ' Same four groups in the same order, with the same kind letters and
                            ' duplicate rules.
                            If Not nomina.PercepcionesEntity Is Nothing Then
                                If Not nomina.PercepcionesEntity.PersepcionEntity Is Nothing AndAlso nomina.PercepcionesEntity.PersepcionEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each Percepcion In nomina.PercepcionesEntity.PersepcionEntity
                                        Clave = Percepcion.Clave

                                        Dim Catalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}.FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "P"})

                                        If Catalogo Is Nothing OrElse Catalogo.Count <= 0 Then
                                            Dim foundRows() As DataRow = oNewProductTrabajadorTable.HeaderTable.Select("Clave = '" & Clave & "' ")

                                            If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                                Dim NewRow As DataRow = oNewProductTrabajadorTable.HeaderTable.NewRow()

                                                NewRow("Clave") = Clave
                                                NewRow("Medida") = "Servicio"
                                                NewRow("Descripcion") = Percepcion.Concepto
                                                NewRow("ValorUnitario") = Val(0)
                                                NewRow("CodigoProducto") = "P"

                                                oNewProductTrabajadorTable.HeaderTable.Rows.Add(NewRow)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            If Not nomina.DeduccionesEntity Is Nothing Then
                                If nomina.DeduccionesEntity.DeduccionEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each Deduccion In nomina.DeduccionesEntity.DeduccionEntity
                                        Clave = Deduccion.Clave

                                        Dim Catalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}.FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "D"})

                                        If Catalogo Is Nothing OrElse Catalogo.Count <= 0 Then


                                            ' As in 3.2, deductions are deduplicated by Clave and
                                            ' kind together.
                                            Dim foundRows() As DataRow = oNewProductTrabajadorTable.HeaderTable.Select("Clave = '" & Clave & "' AND CodigoProducto = 'D' ")

                                            If foundRows Is Nothing OrElse foundRows.Count <= 0 Then

                                                Dim NewRow As DataRow = oNewProductTrabajadorTable.HeaderTable.NewRow()

                                                NewRow("Clave") = Clave
                                                NewRow("Medida") = "Servicio"
                                                NewRow("Descripcion") = Deduccion.Concepto
                                                NewRow("ValorUnitario") = Val(0)
                                                NewRow("CodigoProducto") = "D"

                                                oNewProductTrabajadorTable.HeaderTable.Rows.Add(NewRow)
                                            End If


                                        End If
                                    Next
                                End If
                            End If

                            If Not nomina.HorasExtraEntity Is Nothing Then
                                If nomina.HorasExtraEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each HE In nomina.HorasExtraEntity
                                        Clave = HE.TipoHoras

                                        Dim Catalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}.FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "H"})

                                        If Catalogo Is Nothing OrElse Catalogo.Count <= 0 Then
                                            Dim foundRows() As DataRow = oNewProductTrabajadorTable.HeaderTable.Select("Clave = '" & Clave & "' ")

                                            If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                                Dim NewRow As DataRow = oNewProductTrabajadorTable.HeaderTable.NewRow()

                                                NewRow("Clave") = Clave
                                                NewRow("Medida") = "Servicio"
                                                NewRow("Descripcion") = HE.TipoHoras
                                                NewRow("ValorUnitario") = Val(0)
                                                NewRow("CodigoProducto") = "H"

                                                oNewProductTrabajadorTable.HeaderTable.Rows.Add(NewRow)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' Incapacity rows get the same three fixed descriptions.
                            If Not nomina.IncapacidadEntity Is Nothing Then
                                If nomina.IncapacidadEntity.Count > 0 Then
                                    Dim Clave As String = String.Empty

                                    For Each Incapacidad In nomina.IncapacidadEntity
                                        Clave = Incapacidad.TipoIncapacidad

                                        Dim Catalogo As List(Of CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo) = New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL With {.ConnectionString = Me.ConnectionString}.FindBy(New CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = Clave, .BarCode = "I"})

                                        If Catalogo Is Nothing OrElse Catalogo.Count <= 0 Then
                                            Dim foundRows() As DataRow = oNewProductTrabajadorTable.HeaderTable.Select("Clave = '" & Clave & "' ")

                                            If foundRows Is Nothing OrElse foundRows.Count <= 0 Then
                                                Dim NewRow As DataRow = oNewProductTrabajadorTable.HeaderTable.NewRow()

                                                NewRow("Clave") = Clave
                                                NewRow("Medida") = "Servicio"

                                                Select Case Incapacidad.TipoIncapacidad
                                                    Case 1
                                                        NewRow("Descripcion") = "Riesgo de trabajo"
                                                    Case 2
                                                        NewRow("Descripcion") = "Enfermedad en general"
                                                    Case 3
                                                        NewRow("Descripcion") = "Maternidad"
                                                End Select

                                                NewRow("ValorUnitario") = Val(0)
                                                NewRow("CodigoProducto") = "I"

                                                oNewProductTrabajadorTable.HeaderTable.Rows.Add(NewRow)

                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' May hold zero rows.
                            Return oNewProductTrabajadorTable

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If

                ' An unrecognised version or an empty path ends here.
                Return Nothing
            End Function

            ''' <summary>
            ''' Writes this file's new payroll-item rows, if any. The Integer result stays 0.
            ''' </summary>
            Function SaveProductTrabajador(ByVal XmlPath As String) As Integer
                Dim oBookDataSet = GetProductTrabajadorFromXML(XmlPath)

                If Not oBookDataSet Is Nothing AndAlso Not oBookDataSet.HeaderTable Is Nothing AndAlso oBookDataSet.HeaderTable.Rows.Count > 0 Then
                    oBookDataSet.Update()
                End If
            End Function

            ''' <summary>
            ''' Merges every payroll-item row of this file into the caller's dataset, skipping Clave
            ''' values already collected, or replaces the dataset when it is empty or Nothing.
            ''' Always returns True.
            ''' </summary>
            Function SaveProductTrabajador(ByVal XmlPath As String, ByRef BookDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset) As Boolean
                Dim oDataSet As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = GetProductTrabajadorFromXML(XmlPath)

                'Si el dataset que se paso viene vacio, se le asigna oDataSet
                'Esto porque en los conceptos se iteran los dataset hasta que uno en todos los conceptos tenga almenos un renglon
                If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    'Si el dataset obtenido tiene renglones, se crea uno nuevo usando las columnas de el nuevo dataset
                    If Not oDataSet Is Nothing AndAlso Not oDataSet.HeaderTable Is Nothing AndAlso oDataSet.HeaderTable.Rows.Count > 0 Then
                        ' All rows are copied, since one receipt can carry items of all four
                        ' kinds.
                        For Each oRow As DataRow In oDataSet.HeaderTable.Rows
                            Dim oNewRow As DataRow = BookDataSet.HeaderTable.NewRow()

                            For Each oColumn As DataColumn In oDataSet.HeaderTable.Columns
                                ' Every payroll item read from the XML is copied, column by column.
                                oNewRow(oColumn.ColumnName) = oRow.Item(oColumn.ColumnName)
                            Next

                            ' The merge deduplicates by Clave alone, without the kind letter. A
                            ' deduction whose code matches a perception collected from an earlier
                            ' file is therefore not added.
                            Dim oFoundRows() As DataRow = BookDataSet.HeaderTable.Select("Clave = '" + oNewRow("Clave") + "'")
                            If oFoundRows Is Nothing OrElse oFoundRows.Count < 1 Then
                                BookDataSet.HeaderTable.Rows.Add(oNewRow)
                            End If
                        Next
                    End If
                Else
                    ' The replacing reference is Nothing only for an unrecognised version or an
                    ' empty path. A receipt whose items are all catalogued yields an empty
                    ' dataset, which becomes the caller's.
                    BookDataSet = oDataSet
                End If

                ' The result is the same whether rows were added or not.
                Return True
            End Function
        End Class
#End Region


    End Class

End Namespace
