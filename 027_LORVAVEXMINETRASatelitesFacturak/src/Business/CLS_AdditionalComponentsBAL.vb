' Fills the client, supplier and worker books, each with its product book, from invoice XML files.
' FillMissingInformation fetches every gMaestra record, downloads its XML to a local path and
' passes it with the record's Origen to FillAdditionalBooks. FillAdditionalBooks picks the pair of
' book objects by Origen and saves from the file. The second overload also hands each book its
' dataset by reference. The nested eClient class builds a display view and subset over the
' BusinessPartners book and turns an invoice's receiver into a new BusinessPartners row when no
' client with that RFC exists.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace Business
Partial Public Class CLS_AdditionalComponentsBAL

#Region "Variables"

    ''' <summary>
    ''' Copied into every book object this class creates, so it must hold the target database before
    ''' FillAdditionalBooks or FillMissingInformation runs.
    ''' </summary>
    Private _ConnectionString As String
    Private _Transaction As CLS_SqlCommandWithTransaction

#End Region

#Region "Constructors"

    Public Sub New()
        ' The global system connection string is taken only when non-empty; otherwise the field
        ' stays Nothing until a caller sets ConnectionString.
        If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            _ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

#End Region


#Region "Properties"

    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property

    Public Property Transaction() As CLS_SqlCommandWithTransaction
        Get
            Return _Transaction
        End Get
        Set(ByVal value As CLS_SqlCommandWithTransaction)
            _Transaction = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Records whose XML value is null or empty are skipped. Each downloaded file is deleted right
    ''' after its books are filled, so nothing stays on disk between iterations.
    ''' </summary>
    Public Sub FillMissingInformation()
        Try

            Dim gmaestraBAL As New CLS_gMaestraBAL()
            ' An empty or Nothing list leaves the method without doing any work.
            Dim gmaestras As List(Of CLS_gMaestraInfo) = gmaestraBAL.GetEntityObjects()

            If gmaestras IsNot Nothing AndAlso gmaestras.Count > 0 Then

                For Each gmaestra As CLS_gMaestraInfo In gmaestras
                    If Not String.IsNullOrEmpty(gmaestra.XML) Then
                        ' The returned path is a local copy of the record's XML. Both the save
                        ' step and the delete step below work on this local copy.
                        Dim misDoctosPath As String = gmaestraBAL.DownloadXml(gmaestra.XML)

                        ' Calls the first overload with no AutoImport list, so both books for the
                        ' origin are saved.
                        FillAdditionalBooks(gmaestra.Origen, misDoctosPath)

                        ' A failed delete is swallowed so the loop goes on to the next record. The
                        ' downloaded file then stays on disk.
                        Try
                            File.Delete(misDoctosPath)
                        Catch ex As Exception

                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any other failure stops the whole loop. It is rethrown as a plain Exception that
            ' keeps only the original message, not its type or stack trace.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' AutoImport flags are read by position: 0 client, 1 supplier, 2 worker, 3 product, 4 supplier
    ''' product, 5 worker product. The list must reach the index the origin needs. For example,
    ''' "ProveedoresMod19" reads index 4, so it needs at least five items, or the List indexer
    ''' throws. An Origen that matches no case saves nothing.
    ''' </summary>
    Public Sub FillAdditionalBooks(Origen As String, xmlPath As String, Optional AutoImport As List(Of Boolean) = Nothing)

        Dim conf As New Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL()
        conf.ConnectionString = ConnectionString

        Dim generalConfig As New CLS_GeneralConfigInfo()
        generalConfig = conf.GetGeneralConfig()

        ' Origen values are matched exactly and are case-sensitive.
        Select Case Origen

            Case "ClientesMod19"
                Dim client As New eClient
                client.ConnectionString = ConnectionString

                Dim Product As New eProduct
                Product.ConnectionString = ConnectionString
                ' With a list, each book is saved only when its flag is True. With no list, both
                ' books for the origin are saved.
                If AutoImport IsNot Nothing Then
                    If AutoImport(0) = True Then
                        client.SaveClient(xmlPath)
                    End If
                    If AutoImport(3) = True Then
                        Product.SaveProduct(xmlPath)
                    End If
                Else
                    client.SaveClient(xmlPath)
                    Product.SaveProduct(xmlPath)
                End If


            Case "ProveedoresMod19"
                Dim supplier As New eSupplier
                supplier.ConnectionString = ConnectionString

                Dim ProductSupplier As New eProductSupplier
                ProductSupplier.ConnectionString = ConnectionString
                If AutoImport IsNot Nothing Then
                    If AutoImport(1) = True Then
                        supplier.SaveSupplier(xmlPath)
                    End If
                    If AutoImport(4) = True Then
                        ProductSupplier.SaveProductSupplier(xmlPath)
                    End If
                Else
                    supplier.SaveSupplier(xmlPath)
                    ProductSupplier.SaveProductSupplier(xmlPath)
                End If

            Case "TrabajadoresMod19"
                Dim trabajador As New eTrabajador
                trabajador.ConnectionString = ConnectionString

                Dim ProductTrabajador As New eProductTrabajador
                ProductTrabajador.ConnectionString = ConnectionString
                If AutoImport IsNot Nothing Then
                    If AutoImport(2) = True Then
                        trabajador.SaveTrabajador(xmlPath)
                    End If
                    If AutoImport(5) = True Then
                        ProductTrabajador.SaveProductTrabajador(xmlPath)
                    End If
                Else
                    trabajador.SaveTrabajador(xmlPath)
                    ProductTrabajador.SaveProductTrabajador(xmlPath)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Unlike the first overload, this one has no AutoImport filter and always saves both books for
    ''' the matching origin. Only the two datasets for that origin are passed to the save methods;
    ''' the other four references come back as they went in.
    ''' </summary>
    Public Sub FillAdditionalBooks(Origen As String, xmlPath As String, ByRef ClientsBookDataSet As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef SuppliersBookDataSet As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef TrabajadoresBookDataSet As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset,
                                       ByRef ProductBookDataSet As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef SupplierProductBookDataSet As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset, ByRef TrabajadorProductBookDataSet As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset)

        Try
            Dim client As New eClient
            client.ConnectionString = ConnectionString

            Dim Product As New eProduct
            Product.ConnectionString = ConnectionString

            Dim supplier As New eSupplier
            supplier.ConnectionString = ConnectionString

            ' All six book objects are built whatever the origin, each with this instance's
            ' connection string.
            Dim ProductSupplier As New eProductSupplier() With {.ConnectionString = ConnectionString}
            Dim trabajador As New eTrabajador() With {.ConnectionString = ConnectionString}
            Dim ProductTrabajador As New eProductTrabajador() With {.ConnectionString = ConnectionString}

            Select Case Origen

                Case "ClientesMod19"
                    client.SaveClient(xmlPath, ClientsBookDataSet)
                    Product.SaveProduct(xmlPath, ProductBookDataSet)

                Case "ProveedoresMod19"
                    supplier.SaveSupplier(xmlPath, SuppliersBookDataSet)
                    ProductSupplier.SaveProductSupplier(xmlPath, SupplierProductBookDataSet)

                Case "TrabajadoresMod19"
                    trabajador.SaveTrabajador(xmlPath, TrabajadoresBookDataSet)
                    ProductTrabajador.SaveProductTrabajador(xmlPath, TrabajadorProductBookDataSet)

            End Select


        Catch ex As Exception
            ' A failure is rethrown as a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Partial Public Class eClient
        Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client

        ''' <summary>
        ''' View name that GetOrCreateeClient_GuardataView uses both to look up an existing template
        ''' and as the description of the view it saves.
        ''' </summary>
        Public Const eClient_Guardata As String = "eClient_Guardata_View"

        ''' <summary>
        ''' Code that GetOrCreateDefaultSubset uses to find the subset configuration and to store a
        ''' new one.
        ''' </summary>
        Public Const SubsetCode As String = "eClient_Guardata_Subset"

        ''' <summary>
        ''' Builds a view over the BusinessPartners book that shows six fields stacked in one column
        ''' and hides all the others, saves it, and returns the Id from Save. The BusinessPartners
        ''' book must exist, because its TemplateId and Id are read without a null check.
        ''' </summary>
        Public Function GetOrCreateeClient_GuardataView() As Integer

            Dim fieldCoordenates As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            Dim view As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_View() With {.ConnectionString = ConnectionString}

            Dim templateBook As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = ConnectionString}.GetBook("BusinessPartners")

            Dim templateViewDefault As String = String.Empty

            With templateBook
                ' Loads the book's own template, whose fields become the view's fields and whose
                ' Id becomes the parent template.
                Dim templateView As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(.TemplateId)
                templateViewDefault = eClient_Guardata
                ' A second template is looked up by the view name. When it has a positive Id, that
                ' Id goes into view.Id before the save; otherwise view.Id keeps its default.
                Dim viewTemplate = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(templateViewDefault)

                view.Description = templateViewDefault
                view.Fields = templateView.Fields

                view.BookId = .Id
                view.ParentTemplate = templateView.Id

                If viewTemplate IsNot Nothing AndAlso viewTemplate.Id > 0 Then
                    view.Id = viewTemplate.Id
                End If

                'Se crea la vista con los datos asociados y con las coordenadas para la aplicación
                Dim fieldsToShow As String() = {"Eliminado", "Nombre", "RFC", "eCorreo", "eDireccion", "eTelefono"}
                Dim fieldName As String

                ' Shown fields keep the order of fieldsToShow. Y rises by 20 from 5 and the tab
                ' index rises from 1, so eDireccion, fifth in the list, gets Y 85 and tab index 5.
                For Each fieldCoordenates In view.Fields

                    If fieldsToShow.Contains(fieldCoordenates.FieldName) Then
                        fieldName = fieldCoordenates.FieldName
                        Select Case fieldName

                            Case "Eliminado"
                                fieldCoordenates.Coord_Y = 5
                                fieldCoordenates.TabIndex = 1
                                fieldCoordenates.Hide = False

                            Case "Nombre"
                                fieldCoordenates.Coord_Y = 25
                                fieldCoordenates.TabIndex = 2
                                fieldCoordenates.Hide = False
                                fieldCoordenates.Width = 112

                            Case "RFC"
                                fieldCoordenates.Coord_Y = 45
                                fieldCoordenates.TabIndex = 3
                                fieldCoordenates.Hide = False

                            Case "eCorreo"
                                fieldCoordenates.Coord_Y = 65
                                fieldCoordenates.TabIndex = 4
                                fieldCoordenates.Hide = False

                            Case "eDireccion"
                                fieldCoordenates.Coord_Y = 85
                                fieldCoordenates.TabIndex = 5
                                fieldCoordenates.Hide = False

                            Case "eTelefono"
                                fieldCoordenates.Coord_Y = 105
                                fieldCoordenates.TabIndex = 6
                                fieldCoordenates.Hide = False

                        End Select
                        ' Every shown field sits at X 5, which gives a single column.
                        fieldCoordenates.Coord_X = 5

                        ' The first two fields can be seen but not edited.
                        If fieldCoordenates.FieldName = "Eliminado" OrElse fieldCoordenates.FieldName = "Nombre" Then
                            fieldCoordenates.Read_Only = True
                        End If
                    Else
                        ' Any template field not in the list is hidden in this view.
                        fieldCoordenates.Hide = True

                    End If

                Next

                view.Id = view.Save()


                Return view.Id

            End With

        End Function
        ''' <summary>
        ''' Returns the subset stored under SubsetCode when there is one. Otherwise it needs the
        ''' BusinessPartners book id to be positive; it then creates the view, saves a new subset
        ''' over it and returns that subset. Without the book it returns Nothing.
        ''' </summary>
        Public Overloads Function GetOrCreateDefaultSubset() As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            Dim subSetBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet() With {.ConnectionString = ConnectionString}
            Dim subSet As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subSetBAL.GetSubSetConfiguration(SubsetCode)

            If subSet IsNot Nothing Then

                Return subSet

            Else

                Dim templateBook As Integer = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book() With {.ConnectionString = ConnectionString}.GetId("BusinessPartners")

                If templateBook > 0 Then

                    ' SourceId comes from GetOrCreateeClient_GuardataView, so creating the subset
                    ' also saves the view first. Editing, deleting, in-grid editing and the email,
                    ' Excel and preview buttons are all turned on.
                    subSet = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo() With {.AllowEdit = True, .AllowDelete = True, .Code = SubsetCode, .DisplayEmailButton = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = GetOrCreateeClient_GuardataView(), .AllowEditOnGrid = True, .SourceType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.BOOK, .Title = "ClientesMod19"}
                    ' The Id from Save is written back so the caller gets a subset that carries
                    ' its stored Id.
                    subSet.Id = subSetBAL.Save(subSet)

                    Return subSet
                Else
                    Return Nothing

                End If

            End If

        End Function
        ''' <summary>
        ''' Returns a one-row BusinessPartners dataset built from the invoice receiver. It returns
        ''' Nothing when a client with the receiver's RFC already exists, when XmlPath is empty, or
        ''' when neither version branch matches.
        ''' </summary>
        Function GetClientFromXML(XmlPath As String) As CLS_BookDataset
            Dim cliente As cfdv3_2.Comprobante
            Dim dr As DataRow

            Dim comprobanteBAL As New CLS_ComprobanteInfo

            Dim comprobanteBookDataSet As CLS_BookDataset

            ' The file is read as text before the path check below, so the text is already loaded
            ' even when the branch later skips on an empty XmlPath.
            comprobanteBAL.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Dim xmlFile As String = comprobanteBAL.CFDXML

            ' Or on the two InStr positions is nonzero when either 2.2/3.2 version attribute occurs
            ' in the file text. Any other text with "3.3" or "4.0" goes to the second branch.
            If (InStr(1, xmlFile, "version=""2.2""") Or InStr(1, xmlFile, "version=""3.2""")) <> 0 Then

                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then

                        ' The file is loaded a second time, now as a typed 3.2 Comprobante, so
                        ' that the receiver fields can be read.
                        cliente = cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                        ' Duplicates are checked only by RFC: one match or more means no row is
                        ' built.
                        Dim clientes As List(Of CLS_ClientInfo) = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client() With {.ConnectionString = ConnectionString}.FindBy(New CLS_ClientInfo() With {.RFC = cliente.Receptor.rfc})

                        If clientes IsNot Nothing AndAlso clientes.Count >= 1 Then

                            ' Leaving the dataset as Nothing lets control reach the final Return
                            ' Nothing.
                            comprobanteBookDataSet = Nothing

                        Else

                            ' A new dataset is built over the BusinessPartners book, and the row
                            ' is created from its HeaderTable so that it has that table's columns.
                            comprobanteBookDataSet = New CLS_BookDataset("BusinessPartners", eBooksEntity_Type.Recordset, Nothing, ConnectionString)
                            dr = comprobanteBookDataSet.HeaderTable.NewRow

                            With dr

                                ' The Eliminado column receives the receiver's RFC, and the name
                                ' is written to both Nombre and BPFirstJnlNam.
                                .Item("Eliminado") = cliente.Receptor.rfc
                                .Item("Nombre") = cliente.Receptor.nombre
                                .Item("BPFirstJnlNam") = cliente.Receptor.nombre

                                ' The address is optional in 3.2 and is copied only when present.
                                If cliente.Receptor.Domicilio IsNot Nothing Then
                                    .Item("EAddress") = cliente.Receptor.Domicilio.referencia
                                    .Item("Street") = cliente.Receptor.Domicilio.calle
                                    .Item("StreetNo") = cliente.Receptor.Domicilio.noExterior
                                    .Item("Notes") = cliente.Receptor.Domicilio.noInterior
                                    .Item("Block") = cliente.Receptor.Domicilio.colonia
                                    .Item("City") = cliente.Receptor.Domicilio.localidad

                                    .Item("County") = cliente.Receptor.Domicilio.municipio
                                    .Item("State") = cliente.Receptor.Domicilio.estado
                                    .Item("Country") = cliente.Receptor.Domicilio.pais
                                    .Item("ZipCode") = cliente.Receptor.Domicilio.codigoPostal
                                End If
                            End With
                            comprobanteBookDataSet.HeaderTable.Rows.Add(dr)
                            Return comprobanteBookDataSet
                        End If
                    End If
                Catch ex As Exception
                    ' Parse and lookup failures are rethrown as a plain Exception that carries
                    ' only the message.
                    Throw New Exception(ex.Message)

                End Try


            ElseIf (InStr(1, xmlFile, "3.3") Or InStr(1, xmlFile, "4.0")) <> 0 Then

                Dim cliente33 As cfdv3_3.Comprobante

                Dim dr33 As DataRow
                Try
                    If Not String.IsNullOrEmpty(XmlPath) Then

                        ' Documents marked 3.3 and documents marked 4.0 are both parsed with the
                        ' cfdv3_3 loader.
                        cliente33 = cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                        Dim clientes33 As List(Of CLS_ClientInfo) = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client() With {.ConnectionString = ConnectionString}.FindBy(New CLS_ClientInfo() With {.RFC = cliente33.Receptor.Rfc})

                        ' The same RFC duplicate rule as in the 3.2 branch applies, but here it
                        ' returns Nothing directly.
                        If clientes33 IsNot Nothing AndAlso clientes33.Count >= 1 Then

                            Return Nothing

                        Else

                            Dim comprobanteBookDataSet33 As New CLS_BookDataset("BusinessPartners", eBooksEntity_Type.Recordset, Nothing, ConnectionString)
                            dr33 = comprobanteBookDataSet33.HeaderTable.NewRow

                            With dr33

                                .Item("Eliminado") = cliente33.Receptor.Rfc
                                .Item("Nombre") = cliente33.Receptor.Nombre
                                .Item("BPFirstJnlNam") = cliente33.Receptor.Nombre

                                ' No receiver address is read in this branch; the address columns
                                ' are set to empty strings instead, and EAddress is not assigned.
                                .Item("Street") = String.Empty
                                .Item("StreetNo") = String.Empty
                                .Item("Notes") = String.Empty
                                .Item("Block") = String.Empty
                                .Item("City") = String.Empty

                                .Item("County") = String.Empty
                                .Item("State") = String.Empty
                                .Item("Country") = String.Empty
                                .Item("ZipCode") = String.Empty
                            End With
                            comprobanteBookDataSet33.HeaderTable.Rows.Add(dr33)
                            Return comprobanteBookDataSet33
                        End If
                    End If
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try

            End If

            ' Reached when a duplicate is found in the 3.2 branch, when XmlPath is empty, or when
            ' the text has no recognised version marker.
            Return Nothing

        End Function

    End Class

End Class
End Namespace
