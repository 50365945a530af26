' Reads the issuer (Emisor) of an electronic invoice XML file and turns it into a one-row record
' for the eSupplier book, but only when no supplier with the same RFC exists yet. It also sets up
' the saved subsets for the supplier and worker books. GetSupplierFromXML picks a loader by the
' schema namespace found in the file text, then checks the database by RFC and fills an empty book
' dataset. The SaveSupplier overloads either write that dataset, optionally inside the caller's
' transaction, or merge its row into a dataset the caller builds up across several files. Each
' GetOrCreateDefaultSubset returns the stored subset for its code, or creates one whose source is
' a view, and only when its book exists.
#Region "Imports"

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports System.ComponentModel

#End Region

Namespace Business

Partial Public Class CLS_AdditionalComponentsBAL

    Partial Public Class eSupplier
        Inherits CLS_SupplierBAL
        ' Constants this class reads whose declarations the first commit lacks: the suppliers' book (CLS_SupplierBAL.BookName),
        ' the filter that opens it empty and its columns (CLS_SupplierInfo.FieldName), as Guardata's own supplier import writes them.
        Private Const eSupplierGuardata As String = "1 > 2"
        ''' <summary>
        ''' Book name, used both to open the supplier dataset and as the subset title;
        ''' GetOrCreateDefaultSubset creates nothing unless a book with this name exists.
        ''' </summary>
        Private Const eSupplierTitle As String = "eSupplier"
        ''' <summary>
        ''' The constants from here on are column names in the book's header table; a value that
        ''' matches no column makes the DataRow indexer throw when the row is filled.
        ''' </summary>
        Private Const eSupplier_CP As String = "CodigoPostal"
        Private Const eSupplier_Ciudad As String = "Localidad"
        Private Const eSupplier_Colonia As String = "Colonia"
        Private Const eSupplier_Direccion As String = "Calle"
        Private Const eSupplier_EXT As String = "NoExterior"
        Private Const eSupplier_Estado As String = "Estado"
        Private Const eSupplier_ID As String = "Referencia"
        Private Const eSupplier_INT As String = "NoInterior"
        Private Const eSupplier_Municipio As String = "Municipio"
        Private Const eSupplier_Nombre As String = "NombreComercial"
        Private Const eSupplier_Pais As String = "Pais"
        Private Const eSupplier_RAzonSocial As String = "RazonSocial"
        Private Const eSupplier_RFC As String = "RFC"

        ''' <summary>
        ''' Returns the saved subset configuration for the supplier book, creating and persisting it
        ''' on first use; returns Nothing when the eSupplier book is absent.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo

            'Check wether the Subset exists
            Dim SubSet As New CLS_SubSet
            SubSet.ConnectionString = MyBase.ConnectionString

            ' The subset is looked up by code, so the same code must be written into .Code below
            ' or every call would create another subset.
            Dim SubSetFound As CLS_SubsetInfo = SubSet.GetSubSetConfiguration("eSupplier_Guardata_Subset")

            ' Once a subset is stored it is returned unchanged, so later edits to the creation
            ' settings below only reach databases that have no saved subset yet.
            If Not SubSetFound Is Nothing Then
                Return SubSetFound
            End If

            'Check wether the Book exists.
            Dim Book As New CLS_Book
            Book.ConnectionString = MyBase.ConnectionString

            ' GetId must be above zero, meaning the book is registered, before a subset can point
            ' at a view over it.
            If Book.GetId(eSupplierTitle) > 0 Then

                SubSetFound = New CLS_SubsetInfo
                With SubSetFound
                    .AllowEdit = True
                    .AllowDelete = True
                    .Code = "eSupplier_Guardata_Subset"
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    ' The subset shows rows through a view, and the view id returned here becomes
                    ' its source; SourceType below must stay View to match.
                    .SourceId = GetOrCreateeSupplier_GuardataView()
                    .AllowEditOnGrid = True
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .Title = eSupplierTitle
                End With

                'Persist
                SubSetFound.Id = SubSet.Save(SubSetFound)

            Else
                'No template source so can not create the subset.
                Return Nothing
            End If

            ' Reached only on the creation path, after Save has assigned the new Id.
            Return SubSetFound

        End Function


        ''' <summary>
        ''' Builds a one-row supplier dataset from the issuer of the invoice at XmlPath. It returns
        ''' Nothing when the RFC is already on file, when the path is empty, or when the text
        ''' contains neither recognised namespace.
        ''' </summary>
        Public Function GetSupplierFromXML(ByVal XmlPath As String) As CLS_BookDataset

            Dim XmlReaderBuffer As New CLS_ComprobanteInfo

            ' The raw text is read only to detect the schema version; the parsing below reloads
            ' the file from XmlPath through the typed loader.
            XmlReaderBuffer.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            ' Select Case True runs the first Case whose expression is True. A file whose text
            ' contains both namespace markers is therefore handled by the version 2 branch.
            Select Case True

                ' InStr returns the 1-based position of the match, or 0 when there is none. Or-ing
                ' the two results gives a nonzero value exactly when the marker occurs. For
                ' example, a match at position 57 gives 57 <> 0, so this branch is taken.
                Case (InStr(1, XmlReaderBuffer.CFDXML, _
                   "http://www.sat.gob.mx/cfd/2", CompareMethod.Binary) _
                    Or _
                   InStr(1, XmlReaderBuffer.CFDXML, _
                   "http://www.sat.gob.mx/cfd/2", CompareMethod.Binary)) <> 0
                    'Instalar el lector de XML correcto bajo la calificación apropiada
                    Try
                        ' With an empty path, control leaves the Select without returning, and the
                        ' method ends with Nothing at the bottom.
                        If Not String.IsNullOrEmpty(XmlPath) Then

                            ' Text carrying the cfd/2 namespace is parsed with the cfdv3_2
                            ' classes, which expose lower-case members and a DomicilioFiscal
                            ' address block.
                            Dim Comp As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            'determinar si el proveedor ya existe en la base de datos
                            Dim Suppliers As List(Of CLS_SupplierInfo) = New CLS_SupplierBAL With {
                                .ConnectionString = MyBase.ConnectionString
                            }.FindBy(New CLS_SupplierInfo With {.RFC = Comp.Emisor.rfc})

                            'Si el proveedor no existe, debe dar de alta el nuevo proveedor
                            'Construir el nuevo datasert con la informacion emisor
                            If Suppliers Is Nothing OrElse Suppliers.Count < 1 Then
                                ' The second constant is a filter that matches no row. The dataset
                                ' therefore opens with the book's columns and no data, and the new
                                ' supplier row is the only row in it.
                                Dim dts As New CLS_BookDataset(eSupplierTitle, eSupplierGuardata, _
                                                      Nothing, MyBase.ConnectionString)

                                ' NewRow only creates a row with the table's schema; it does not
                                ' belong to the table until Rows.Add below.
                                Dim nr As DataRow = dts.HeaderTable.NewRow
                                ' Every value in this branch passes through Funciones.sqlEscape,
                                ' including the address parts of DomicilioFiscal. The row
                                ' therefore holds the escaped text rather than the raw XML values.
                                nr(eSupplier_ID) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.referencia)
                                nr(eSupplier_RFC) = Funciones.sqlEscape(Comp.Emisor.rfc)
                                nr(eSupplier_Nombre) = Funciones.sqlEscape(Comp.Emisor.nombre)
                                ' The issuer name fills both the trade-name and the legal-name
                                ' columns, because the invoice carries a single name.
                                nr(eSupplier_RAzonSocial) = Funciones.sqlEscape(Comp.Emisor.nombre)
                                nr(eSupplier_Direccion) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.calle)
                                nr(eSupplier_EXT) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.noExterior)
                                nr(eSupplier_INT) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.noInterior)
                                nr(eSupplier_Colonia) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.colonia)
                                nr(eSupplier_Ciudad) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.localidad)
                                nr(eSupplier_Municipio) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.municipio)
                                nr(eSupplier_Estado) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.estado)
                                nr(eSupplier_Pais) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.pais)
                                nr(eSupplier_CP) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.codigoPostal)

                                dts.HeaderTable.Rows.Add(nr)
                                ' The caller receives the unsaved dataset; writing it is left to
                                ' SaveSupplier or to the caller.
                                Return dts
                            Else
                                ' A supplier with this RFC already exists, so Nothing tells the
                                ' caller there is nothing to insert.
                                Return Nothing
                            End If

                        End If

                    Catch ex As Exception
                        ' Rethrowing as a new Exception gives callers a plain Exception with the
                        ' original message only; the original exception type and stack trace are
                        ' not kept.
                        Throw New Exception(ex.Message)
                    End Try


                ' Checked only when the cfd/2 marker is absent. Text with the cfd/3 namespace is
                ' parsed with the cfdv3_3 classes.
                Case (InStr(1, XmlReaderBuffer.CFDXML, _
                   "http://www.sat.gob.mx/cfd/3", CompareMethod.Binary) _
                    Or _
                   InStr(1, XmlReaderBuffer.CFDXML, _
                   "http://www.sat.gob.mx/cfd/3", CompareMethod.Binary)) <> 0
                    'Instalar el lector de XML correcto bajo la calificación apropiada
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then

                            ' The cfdv3_3 issuer is read through PascalCase members (Rfc, Nombre).
                            ' No address block is used from it in this branch.
                            Dim Comp As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            'determinar si el proveedor ya existe en la base de datos
                            Dim Suppliers As List(Of CLS_SupplierInfo) = New CLS_SupplierBAL With {
                                .ConnectionString = MyBase.ConnectionString
                            }.FindBy(New CLS_SupplierInfo With {.RFC = Comp.Emisor.Rfc})

                            'Si el proveedor no existe, debe dar de alta el nuevo proveedor
                            'Construir el nuevo datasert con la informacion emisor
                            If Suppliers Is Nothing OrElse Suppliers.Count < 1 Then

                                Dim dts As New CLS_BookDataset(eSupplierTitle, eSupplierGuardata, _
                                                      Nothing, MyBase.ConnectionString)

                                Dim nr As DataRow = dts.HeaderTable.NewRow
                                ' Only the RFC and the name come from the document; every address
                                ' column and the reference are set to empty strings, so none of
                                ' them is left DBNull.
                                nr(eSupplier_ID) = String.Empty
                                ' Unlike the version 2 branch, these values are stored as read,
                                ' without sqlEscape.
                                nr(eSupplier_RFC) = Comp.Emisor.Rfc
                                nr(eSupplier_Nombre) = Comp.Emisor.Nombre
                                nr(eSupplier_RAzonSocial) = Comp.Emisor.Nombre
                                nr(eSupplier_Direccion) = String.Empty
                                nr(eSupplier_EXT) = String.Empty
                                nr(eSupplier_INT) = String.Empty
                                nr(eSupplier_Colonia) = String.Empty
                                nr(eSupplier_Ciudad) = String.Empty
                                nr(eSupplier_Municipio) = String.Empty
                                nr(eSupplier_Estado) = String.Empty
                                nr(eSupplier_Pais) = String.Empty
                                nr(eSupplier_CP) = String.Empty

                                dts.HeaderTable.Rows.Add(nr)
                                Return dts
                            Else
                                Return Nothing
                            End If

                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
            End Select

            ' Reached when neither namespace marker occurs in the text, or when XmlPath is empty.
            Return Nothing

        End Function

        ''' <summary>
        ''' Same logic as the overload above, but both the RFC lookup and the dataset run on the
        ''' caller's transaction. A supplier inserted earlier in the same transaction is therefore
        ''' seen by the duplicate check.
        ''' </summary>
        Public Function GetSupplierFromXML(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_BookDataset

            Dim XmlReaderBuffer As New CLS_ComprobanteInfo

            ' The detection read takes no transaction; only the database calls below use it.
            XmlReaderBuffer.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)

            Select Case True

                Case (InStr(1, XmlReaderBuffer.CFDXML, _
                   "http://www.sat.gob.mx/cfd/2", CompareMethod.Binary) _
                    Or _
                   InStr(1, XmlReaderBuffer.CFDXML, _
                   "http://www.sat.gob.mx/cfd/2", CompareMethod.Binary)) <> 0
                    'Instalar el lector de XML correcto bajo la calificación apropiada
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then

                            ' From here on this branch matches the first overload line for line,
                            ' except for the FindBy and dataset calls that take the transaction.
                            Dim Comp As EntityObjects.cfdv3_2.Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                            'determinar si el proveedor ya existe en la base de datos
                            Dim Suppliers As List(Of CLS_SupplierInfo) = New CLS_SupplierBAL().FindBy( _
                                                                            New CLS_SupplierInfo With {.RFC = Comp.Emisor.rfc}, _
                                                                            Transaction)

                            'Si el proveedor no existe, debe dar de alta el nuevo proveedor
                            'Construir el nuevo datasert con la informacion emisor
                            If Suppliers Is Nothing OrElse Suppliers.Count < 1 Then
                                ' The dataset is bound to the caller's transaction instead of a
                                ' connection string, so a later Update on it happens inside that
                                ' transaction.
                                Dim dts As New CLS_BookDataset(eSupplierTitle, eSupplierGuardata, _
                                                      Transaction)

                                Dim nr As DataRow = dts.HeaderTable.NewRow
                                nr(eSupplier_ID) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.referencia)
                                nr(eSupplier_RFC) = Funciones.sqlEscape(Comp.Emisor.rfc)
                                nr(eSupplier_Nombre) = Funciones.sqlEscape(Comp.Emisor.nombre)
                                nr(eSupplier_RAzonSocial) = Funciones.sqlEscape(Comp.Emisor.nombre)
                                nr(eSupplier_Direccion) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.calle)
                                nr(eSupplier_EXT) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.noExterior)
                                nr(eSupplier_INT) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.noInterior)
                                nr(eSupplier_Colonia) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.colonia)
                                nr(eSupplier_Ciudad) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.localidad)
                                nr(eSupplier_Municipio) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.municipio)
                                nr(eSupplier_Estado) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.estado)
                                nr(eSupplier_Pais) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.pais)
                                nr(eSupplier_CP) = Funciones.sqlEscape(Comp.Emisor.DomicilioFiscal.codigoPostal)

                                dts.HeaderTable.Rows.Add(nr)
                                Return dts
                            Else
                                Return Nothing
                            End If

                        End If

                    Catch ex As Exception
                        ' Exceptions are rethrown the same way as in the first overload, so the
                        ' caller's transaction stays open for the caller to roll back.
                        Throw New Exception(ex.Message)
                    End Try


                Case (InStr(1, XmlReaderBuffer.CFDXML, _
                   "http://www.sat.gob.mx/cfd/3", CompareMethod.Binary) _
                    Or _
                   InStr(1, XmlReaderBuffer.CFDXML, _
                   "http://www.sat.gob.mx/cfd/3", CompareMethod.Binary)) <> 0
                    'Instalar el lector de XML correcto bajo la calificación apropiada
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then

                            ' Text with the cfd/3 namespace is read with the cfdv3_3 classes, as
                            ' in the first overload.
                            Dim Comp As EntityObjects.cfdv3_3.Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                            'determinar si el proveedor ya existe en la base de datos
                            Dim Suppliers As List(Of CLS_SupplierInfo) = New CLS_SupplierBAL().FindBy( _
                                                                            New CLS_SupplierInfo With {.RFC = Comp.Emisor.Rfc}, _
                                                                            Transaction)

                            'Si el proveedor no existe, debe dar de alta el nuevo proveedor
                            'Construir el nuevo datasert con la informacion emisor
                            If Suppliers Is Nothing OrElse Suppliers.Count < 1 Then

                                Dim dts As New CLS_BookDataset(eSupplierTitle, eSupplierGuardata, _
                                                      Transaction)

                                Dim nr As DataRow = dts.HeaderTable.NewRow
                                ' As in the first overload, only the RFC and the name are filled
                                ' for this schema, without sqlEscape.
                                nr(eSupplier_ID) = String.Empty
                                nr(eSupplier_RFC) = Comp.Emisor.Rfc
                                nr(eSupplier_Nombre) = Comp.Emisor.Nombre
                                nr(eSupplier_RAzonSocial) = Comp.Emisor.Nombre
                                nr(eSupplier_Direccion) = String.Empty
                                nr(eSupplier_EXT) = String.Empty
                                nr(eSupplier_INT) = String.Empty
                                nr(eSupplier_Colonia) = String.Empty
                                nr(eSupplier_Ciudad) = String.Empty
                                nr(eSupplier_Municipio) = String.Empty
                                nr(eSupplier_Estado) = String.Empty
                                nr(eSupplier_Pais) = String.Empty
                                nr(eSupplier_CP) = String.Empty

                                dts.HeaderTable.Rows.Add(nr)
                                Return dts
                            Else
                                Return Nothing
                            End If


                        End If

                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
            End Select

            ' No recognised namespace in the text, or an empty path.
            Return Nothing

        End Function

        ''' <summary>
        ''' Reads the issuer of the invoice and writes it to the supplier book through the dataset's
        ''' own connection. An RFC that already exists, or a file that cannot be recognised, leads
        ''' to no write.
        ''' </summary>
        Public Function SaveSupplier(ByVal XmlPath As String) As Integer

            Dim BookDs As CLS_BookDataset = GetSupplierFromXML(XmlPath)

            If Not BookDs Is Nothing Then
                ' Update is called only when the built dataset actually holds a row.
                If Not BookDs.HeaderTable Is Nothing AndAlso BookDs.HeaderTable.Rows.Count > 0 Then
                    BookDs.Update()
                End If
            End If

        End Function

        ''' <summary>
        ''' Transactional form of SaveSupplier. The insert runs inside the caller's transaction, so
        ''' it is committed or rolled back together with the caller's other work.
        ''' </summary>
        Public Function SaveSupplier(ByVal XmlPath As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer

            Dim BookDs As CLS_BookDataset = GetSupplierFromXML(XmlPath, Transaction)

            If Not BookDs Is Nothing Then
                If Not BookDs.HeaderTable Is Nothing AndAlso BookDs.HeaderTable.Rows.Count > 0 Then
                    ' Update receives the same transaction that the lookup and the dataset were
                    ' built with, keeping every step of this call in one unit of work.
                    BookDs.Update(Transaction)
                End If
            End If

        End Function

        ''' <summary>
        ''' Collects suppliers from several files into one dataset the caller keeps, without writing
        ''' anything. A new row is added only when its RFC is neither in the database nor already in
        ''' BookDataSet. Example: the first file sets BookDataSet to its one-row dataset, a second
        ''' file with another RFC appends a row, and a third file repeating that RFC adds nothing.
        ''' </summary>
        Public Function SaveSupplier(ByVal XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Integer

            ' The database duplicate check happens inside this call and uses no transaction.
            Dim BookDs As CLS_BookDataset = GetSupplierFromXML(XmlPath)

            ' A caller dataset that is Nothing, or that has no rows, is replaced below instead of
            ' merged into.
            If Not BookDataSet Is Nothing AndAlso Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then

                'Copy the new rows
                If Not BookDs Is Nothing AndAlso Not BookDs.HeaderTable Is Nothing AndAlso BookDs.HeaderTable.Rows.Count > 0 Then
                    ' The row is created from the caller's table, and its values are copied by
                    ' column name from the new dataset. Both datasets are opened on the same book,
                    ' so the names line up; a column missing from the caller's table would make
                    ' the indexer throw.
                    Dim ndr As DataRow = BookDataSet.HeaderTable.NewRow
                    For Each dc As DataColumn In BookDs.HeaderTable.Columns
                        ndr(dc.ColumnName) = BookDs.HeaderTable.Rows(0)(dc.ColumnName)
                    Next

                    ' DataTable.Select takes an expression string, so single quotes in the RFC are
                    ' doubled to keep the literal intact. For example, AB'C becomes RFC = 'AB''C'.
                    Dim MySuppliers() As DataRow = BookDataSet.HeaderTable.Select(eSupplier_RFC + " = '" + Convert.ToString(ndr.Item(eSupplier_RFC)).Replace("'", "''") + "'")

                    ' This in-memory check catches repeats within the batch, which the database
                    ' lookup cannot see because nothing in the batch is saved yet.
                    If ((MySuppliers Is Nothing) OrElse (MySuppliers.Count < 1)) Then
                        BookDataSet.HeaderTable.Rows.Add(ndr)
                    End If

                End If

            Else
                ' BookDataSet is ByRef, so the caller's variable now points at the new dataset;
                ' this may be Nothing when the RFC exists or the file was not recognised.
                BookDataSet = BookDs
            End If

            ' The result is -1 on every path, so it does not say whether a row was added; callers
            ' must inspect BookDataSet to know.
            Return -1

        End Function

    End Class

    Partial Public Class eTrabajador
        Inherits CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
        ' Constants this class reads whose declarations the first commit lacks: the workers' and the
        ' employees' books, a filter that matches no row (an empty table with the book's columns),
        ' and the version attribute of a CFDI 3.2 as its XML text holds it.
        Private Const CTE_NOMBRE_LIBRO_CLIENTES As String = "eTrabajador"
        ''' <summary>
        ''' Filter expression that no row satisfies, used to open a book with its columns and no
        ''' data.
        ''' </summary>
        Private Const CTE_TABLE_CLIENTES As String = "1 > 2"
        Private Const CTE_TABLE_TRABAJADORES As String = "eEmployee"
        ''' <summary>
        ''' Two spellings of the version attribute, which differ only in the case of its first
        ''' letter, because InStr with a binary compare is case-sensitive.
        ''' </summary>
        Private Const ctevVer2 As String = "Version=""3.2"
        Private Const ctevVer2_2 As String = "version=""3.2"
        Private Const eTrabajadorTitle As String = "eTrabajador"


        ''' <summary>
        ''' Public so other code can find the view by the same description this class saves it
        ''' under.
        ''' </summary>
        Public Const eTrabajador_Guardata As String = "eTrabajador_Guardata_View"
        ''' <summary>
        ''' Code under which the worker subset is stored and looked up; the lookup and the creation
        ''' both use it.
        ''' </summary>
        Public Const SubsetCode As String = "eTrabajador_Guardata_Subset"

        ''' <summary>
        ''' Builds the worker view from the template of the eTrabajador book, shows six identity
        ''' fields in a fixed column and hides the rest, saves it, and returns its Id. The
        ''' eTrabajador book must exist, because its TemplateId is read without a check;
        ''' GetOrCreateDefaultSubset verifies the book before calling this.
        ''' </summary>
        Public Function GetOrCreateeTrabajador_GuardataView() As Integer

            'Se obtiene las definiciones del libro base.
            'Se copia la información del libro base al libro destino
            Dim View As New CLS_View
            With View
                .ConnectionString = MyBase.ConnectionString
            End With

            'Try to find out if the Db has an eTrabajador Book
            Dim eTrabajadorBook As CLS_BookInfo = New CLS_Book() With {
                .ConnectionString = MyBase.ConnectionString
            }.GetBook(eTrabajadorTitle)

            'Se obtiene las definiciones del libro base
            Dim eTrabajadorTemplate As CLS_Template = New CLS_Template(eTrabajadorBook.TemplateId)

            'Se verifica la existencia del template
            Dim eTrabajadorTemplateGuardata As CLS_Template = New CLS_Template(eTrabajador_Guardata)

            'Configuración de la cabecera
            With View
                ' The description is set to the same text used to look up the existing template
                ' above, which lets a later call find this view again.
                .Description = eTrabajador_Guardata

                'Copiar los campos del libro base
                .Fields = eTrabajadorTemplate.Fields
                ' The view belongs to the worker book, and its parent is that book's template, so
                ' it reads the book's data through the base field definitions.
                .BookId = eTrabajadorBook.Id
                .ParentTemplate = eTrabajadorTemplate.Id

                ' When a template with this view's name already exists, its Id is reused. Save
                ' then receives that existing Id, and each call does not add another view.
                If Not eTrabajadorTemplateGuardata Is Nothing AndAlso eTrabajadorTemplateGuardata.Id > 0 Then .Id = eTrabajadorTemplateGuardata.Id
            End With

            'Ocultar campos para hacerlo personalizables

            Dim LstCols As String() = {"RFC", "Nombre", "ApellidoPaterno", "ApellidoMaterno", "CURP", _
                               "NumSS"}

            Dim FieldName As String

            ' Each field of the base template is either placed in the visible column or hidden, so
            ' the view shows only the six fields in LstCols.
            For Each _TemplateField As CLS_Template_Fields In View.Fields

                'Revisar si LstCols contiene  los campos
                If LstCols.Contains(_TemplateField.FieldName) Then

                    ' Contains on the array compares with the default string comparer, so template
                    ' field names must match the list exactly, including case.
                    FieldName = _TemplateField.FieldName

                    'Configurador el orden de despliege de los campos
                    Select Case FieldName
                        ' The six fields are stacked 20 units apart from Y = 5 down to Y = 105,
                        ' and the tab order follows the same sequence. For example, CURP is fifth,
                        ' at 5 + 4 × 20 = 85, with TabIndex 5.
                        Case "RFC"
                            _TemplateField.Coord_Y = 5
                            _TemplateField.TabIndex = 1
                            _TemplateField.Hide = False
                        Case "Nombre"
                            _TemplateField.Coord_Y = 25
                            _TemplateField.TabIndex = 2
                            _TemplateField.Hide = False
                            ' Only Nombre gets a fixed width; the others keep the width taken from
                            ' the base template.
                            _TemplateField.Width = 112
                        Case "ApellidoPaterno"
                            _TemplateField.Coord_Y = 45
                            _TemplateField.TabIndex = 3
                            _TemplateField.Hide = False
                        Case "ApellidoMaterno"
                            _TemplateField.Coord_Y = 65
                            _TemplateField.TabIndex = 4
                            _TemplateField.Hide = False
                        Case "CURP"
                            _TemplateField.Coord_Y = 85
                            _TemplateField.TabIndex = 5
                            _TemplateField.Hide = False
                        Case "NumSS"
                            _TemplateField.Coord_Y = 105
                            _TemplateField.TabIndex = 6
                            _TemplateField.Hide = False
                    End Select


                    'Alineación a la izquierda
                    _TemplateField.Coord_X = 5

                    ' RFC and Nombre stay visible but cannot be edited in this view; the other
                    ' four listed fields remain editable.
                    If _TemplateField.FieldName = "RFC" Or _TemplateField.FieldName = "Nombre" Then
                        _TemplateField.Read_Only = True
                    End If
                Else
                    ' Every field not in LstCols is hidden rather than removed, so the view keeps
                    ' the full field set of the base template.
                    _TemplateField.Hide = True
                End If

            Next

            'Persistir la vista
            View.Id = View.Save()

            ' The Id is whatever Save assigned: the reused template Id when one existed, otherwise
            ' the new record's Id.
            Return View.Id

        End Function

        ''' <summary>
        ''' Returns the stored worker subset, or, when the eTrabajador book exists, creates one over
        ''' the view built above and saves it. Returns Nothing when the book is absent.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo

            'Check wether the Subset exists
            Dim SubSet As New CLS_SubSet
            SubSet.ConnectionString = MyBase.ConnectionString

            Dim SubSetFound As CLS_SubsetInfo = SubSet.GetSubSetConfiguration(SubsetCode)

            ' An existing subset is returned without rebuilding its view, so layout changes in
            ' GetOrCreateeTrabajador_GuardataView reach only databases that have no saved subset
            ' yet.
            If Not SubSetFound Is Nothing Then
                Return SubSetFound
            End If

            'Check wether the Book exists.
            Dim Book As New CLS_Book
            Book.ConnectionString = MyBase.ConnectionString

            ' This check must come before the view is built, because
            ' GetOrCreateeTrabajador_GuardataView reads the book's TemplateId without testing
            ' whether the book was found.
            If Book.GetId(eTrabajadorTitle) > 0 Then

                SubSetFound = New CLS_SubsetInfo
                With SubSetFound
                    .AllowEdit = True
                    .AllowDelete = True
                    .Code = SubsetCode
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    ' Building and saving the view happens inside the With block; its returned Id
                    ' links the subset to that view before the subset itself is saved.
                    .SourceId = GetOrCreateeTrabajador_GuardataView()
                    .AllowEditOnGrid = True
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.View
                    .Title = eTrabajadorTitle
                End With

                'Persist
                SubSetFound.Id = SubSet.Save(SubSetFound)

            Else
                'No template source so can not create the subset.
                Return Nothing
            End If

            ' Reached only after a new subset was created and its Id assigned by Save.
            Return SubSetFound

        End Function

    End Class


End Class

End Namespace
