' Keeps a product catalog in step with invoice detail lines and links its products to accounting
' accounts; the catalog rows live in the header table of the "CLIENTES" eBook book.
' CLS_ProductoBAL walks lists of CLS_OperacionDetalleInfo lines, checks each against the catalog
' through Exist, and passes insert or update records to CLS_ProductoDAO. CLS_ProductoDAO resolves
' the table name from CLS_MAESTRA on every call and builds the SQL. Lookups match the trimmed
' Identificacion against the Code column. VerifyDefaultProduct seeds three fixed products, and
' lines carrying their keys with the description "OTROS CONCEPTOS" are skipped when filling the
' catalog or creating accounts.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA.DataAccess
''' <summary>
''' Business layer over the base product BAL. It adds catalog sync from operation detail lines,
''' setup of the account-number help on the customer template, and automatic account creation for
''' products that have no AccountNumber.
''' </summary>
Public Class CLS_ProductoBAL
	Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
#Region " Eventos Declarativos "
	''' <summary>
	''' Holds the DAO used by SaveOrUpdate and SaveToFillCatalog, and each of them replaces it with
	''' a new instance on entry. Exist and the shared or helper methods create their own
	''' CLS_ProductoDAO instead of using this one.
	''' </summary>
	Private m_ProductoDAL As CLS_ProductoDAO
#End Region

#Region " Campos Privados "
	Public ApplicationPath As String = String.Empty
#End Region

#Region " Campos Públicos "
#End Region

#Region " Eventos Públicos "
#End Region

#Region " Métodos Públicos "

	''' <summary>
	''' Upserts each line by Identificacion and returns the result of the last Insert or Update
	''' call, so an empty list returns 0. For example, with three lines the first two results are
	''' discarded.
	''' </summary>
	Public Function SaveOrUpdate(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
		Try
			m_ProductoDAL = New CLS_ProductoDAO
			Dim retValue As Integer
			Dim oProducto As CLS_OperacionDetalleInfo
			For Each item As CLS_OperacionDetalleInfo In Productos
				oProducto = item
				' Exist also writes the catalog Id, or 0, back into the line, so callers see the
				' Id after this loop.
				If Me.Exist(oProducto) Then 'le modificamos los datos al existente
					' Reloads the stored product only to carry its AccountNumber into the update,
					' so an account already linked is not wiped; every other field is overwritten
					' from the line.
					Dim ProdNuevo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo = Me.m_ProductoDAL.GetProductoByClaveIdentificacion(oProducto.Identificacion)
					retValue = Me.m_ProductoDAL.Update(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.AccountNumber = ProdNuevo.AccountNumber, .Code = oProducto.Identificacion, .MeasureUnit = oProducto.Unidades, .Name = oProducto.Descripcion, .Price = oProducto.ValorUnitario, .ClaveProdServ = oProducto.ClaveProdServ, .ClaveUnidad = oProducto.ClaveUnidad, .Descuento = oProducto.DescuentoImporte})
				Else 'sino existe, creamos su registro en el catálogo de productod 
					' New catalog entries get no AccountNumber; CuentaContableProdAutomatico later
					' picks up exactly these empty-account products.
					retValue = Me.m_ProductoDAL.Insert(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = oProducto.Identificacion, .MeasureUnit = oProducto.Unidades, .Name = oProducto.Descripcion, .Price = oProducto.ValorUnitario, .ClaveProdServ = oProducto.ClaveProdServ, .ClaveUnidad = oProducto.ClaveUnidad, .Descuento = oProducto.DescuentoImporte})
				End If
			Next
			Return retValue
		Catch ex As Exception
			Throw ex
		End Try
	End Function


       ''' <summary>
       ''' Unlike SaveOrUpdate, this only inserts missing products and never changes existing ones.
       ''' The return value is the last Insert result, or 0 when nothing was inserted.
       ''' </summary>
       Public Function SaveToFillCatalog(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
           Dim retValue As Integer
           m_ProductoDAL = New CLS_ProductoDAO
           Dim oProducto As CLS_OperacionDetalleInfo
           For Each item As CLS_OperacionDetalleInfo In Productos
               oProducto = item
               ' Lines without an Identificacion cannot be looked up by Code, so they are left out
               ' of the catalog entirely.
               If String.IsNullOrEmpty(oProducto.Identificacion) Then Continue For
               ' All three values must match exactly for the line to be skipped; a line with the
               ' same keys but another description is still inserted.
               If oProducto.ClaveProdServ = "01010101" AndAlso oProducto.ClaveUnidad = "H87" AndAlso oProducto.Descripcion = "OTROS CONCEPTOS" Then
                   'productos por default para relac. de movimientos bancarios
                   Continue For
               End If
               If Not Me.Exist(oProducto) Then 'Siempre se crea un nuevo registro de producto, NO se actualiza.
                   LORVAVEX.EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog("No existen datos del producto en catálogo con identificación: " & oProducto.Identificacion, "Importar CFDI", EventLogEntryType.Information, "Facturación")
                   ' Fills a blank Codigo on the caller's line with its Identificacion, so the
                   ' change is visible in the list passed in.
                   oProducto.Codigo = IIf(oProducto.Codigo.Trim = String.Empty, oProducto.Identificacion, oProducto.Codigo)
                   retValue = Me.m_ProductoDAL.Insert(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo With {.Code = oProducto.Identificacion, .MeasureUnit = oProducto.Unidades, .Name = oProducto.Descripcion, .Price = oProducto.ValorUnitario, .ClaveProdServ = oProducto.ClaveProdServ, .ClaveUnidad = oProducto.ClaveUnidad, .Descuento = oProducto.DescuentoImporte})
                   ' Logged after every insert together with the returned value, at Information
                   ' level, whatever that value is.
                   LORVAVEX.EVRERA.BusinessLayer.CLS_EventLog.WriteToEventLog("Error al insertar producto identificación: " & oProducto.Identificacion & " " & CStr(retValue), "Importar CFDI", EventLogEntryType.Information, "Facturación")
               End If
           Next
           Return retValue
       End Function

	''' <summary>
	''' Looks up the catalog product whose Code equals the line's trimmed Identificacion and copies
	''' its Id into the line. Because the DAO lookup turns any exception into Nothing, a failed
	''' query reads here as "does not exist" and leads callers to insert.
	''' </summary>
	Private Function Exist(ByVal pProducto As CLS_OperacionDetalleInfo) As Boolean
		Dim productoDAO As New CLS_ProductoDAO
		'Busca un producto con la misma clave que el item que se recibe
		Dim oProducto As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo = productoDAO.GetProductoByClaveIdentificacion(pProducto.Identificacion)
		If Not oProducto Is Nothing Then
			pProducto.Id = oProducto.Id
			Return True
		End If
		pProducto.Id = 0
		Return False
	End Function

	''' <summary>
	''' Shared entry point that seeds the three default products through a fresh DAO; it can run
	''' repeatedly because each product is created only when its lookup returns Nothing.
	''' </summary>
	Shared Sub VerifyDefaultProduct()
		Dim productoDAO As New CLS_ProductoDAO
		productoDAO.VerifyDefaultProduct()
	End Sub

       Public Sub DeleteUnnecessaryFieldsFromTable()
           Dim productoDAO As New CLS_ProductoDAO
           productoDAO.DeleteUnnecessaryFieldsFromTable()
       End Sub

       Public Sub DeleteUnnecessaryFieldsFromTemplate()
           Dim productoDAO As New CLS_ProductoDAO
           productoDAO.DeleteUnnecessaryFieldsFromTemplate()
       End Sub

       ''' <summary>
       ''' Exposes the base GetBookStructure under a product-specific name, with no extra fields
       ''' added.
       ''' </summary>
       Public Overloads Function GetProductsBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
           'Campos default
           Return MyBase.GetBookStructure(_AssemblyName)
       End Function

	''' <summary>
	''' Links the "cxcCampo_CveCtaContable" field in section 'E' of the CLIENTES template to the
	''' help entry described as "Catálogo de Cuentas Contables" and makes the field visible. When
	''' several entries match, only the first help entry and the first template field are used. If
	''' no help entry is found, tmp_id stays 0 and nothing is saved.
	''' </summary>
	Public Sub cxcCampo_CveCtaContable()
		'verificar que tenga este campo = SatCustomer id reference, 
		'Contabilidad electronica. En el programa 'Maestra de Clientes', el campo 'Cuenta Contable' debe tener un tab de 'Ayuda'.
		Dim oBook As CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("CLIENTES")
		Dim oTmp As CLS_Template_Fields
		Dim oColTmp As CLS_Template_Field_Collection
		Dim Col_TabEst As List(Of CLS_TabEstInfo)
		Dim oHelp As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
		Dim oTabEst As New CLS_TabEstInfo
		Dim tmp_id As Integer = 0

		oTmp = New CLS_Template_Fields
		oTabEst.Description = "Catálogo de Cuentas Contables"
		Col_TabEst = oHelp.FindBy(oTabEst)
		If Not Col_TabEst Is Nothing Then
			If Col_TabEst.Count > 0 Then
				tmp_id = Col_TabEst(0).Id
			End If
		End If
		Try
			If tmp_id > 0 Then
				oTmp.FieldName = "cxcCampo_CveCtaContable"
				oTmp.SectionType = "E"c
				oTmp.TemplateId = oBook.TemplateId
				oColTmp = CLS_Template_Fields.FindBy(oTmp)
				If Not oColTmp Is Nothing Then
					If oColTmp.Count > 0 Then
						oTmp = oColTmp.Item(0)
						oTmp.HelpId = tmp_id
                           oTmp.Hide = False
						oTmp.Save()
					End If
				End If
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Returns every catalog row whose AccountNumber is empty or NULL, which is the set
	''' CuentaContableProdAutomatico would give an account.
	''' </summary>
	Public Shared Function cxc_ObtenProductosSinCuenta() As DataTable
		Dim productoDAO As New CLS_ProductoDAO
		Return productoDAO.cxc_ObtenProductosSinCuenta
	End Function

	''' <summary>
	''' Returns the catalog rows whose Code equals the key as passed, without trimming, unlike
	''' GetProductoByClaveIdentificacion.
	''' </summary>
	Public Function cxc_ObtenProductosByClave(ByVal Clave As String) As DataTable
		Dim productoDAO As New CLS_ProductoDAO
		Return productoDAO.cxc_ObtenProductosByNum_Doc(Clave)
	End Function

	''' <summary>
	''' Creates an accounting account for each catalog product of the given lines that has none,
	''' under the parent account code read from the C07 book document. It returns 1 when it
	''' finishes, and any failure is rethrown as a new exception whose message is prefixed with
	''' "Problemas al crear la cuenta contable. ".
	''' </summary>
	Public Function CuentaContableProdAutomatico(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
		Dim sourceProjectId As String = String.Empty
		Dim sourceProjectId_ As Integer = 0
		Dim productosDAO As New CLS_ProductoDAO

		Try
			' A project id of 0 is replaced from the global configuration. CInt throws on a
			' non-numeric ProjectCode, and that error reaches the outer Catch.
			If gGeneralConfig.IdSINFProject = 0 Then gGeneralConfig.IdSINFProject = CInt(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)
			Dim selProjecting As CLS_ProjectInfo
			If gGeneralConfig.IdSINFProject > 0 Then
				sourceProjectId_ = gGeneralConfig.IdSINFProject
				selProjecting = New CLS_Project().GetProjectFromSys(sourceProjectId_)
				' Falls back to the license service when the project is not known locally; both
				' sources must yield a project, because its Ebook settings are read next.
				If selProjecting Is Nothing Then
					Dim oProxy As New CLS_LicenseServiceProxy
					oProxy.LicenseServiceActive()
					selProjecting = oProxy.GetProject(sourceProjectId_)
				End If

				' Sets the shared SINF connection string, so later calls anywhere that use
				' gSinfConnectionString target this project's eBook database.
				gSinfConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(selProjecting.EbookServer, selProjecting.EbookUser, selProjecting.EbookPassword, selProjecting.EbookDatabase)
				Dim doc As New CLS_Book_Document(New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("C07"))
				' Loads document number 1 of book C07; its first header row supplies the parent
				' account code, so at least one header row is required.
				doc.SetNumDocto(1)
				If doc.dtEnc Is Nothing OrElse doc.dtEnc.Rows.Count <= 0 Then Throw New Exception("No fue posible determinar el documento para crear la cuenta contable")
				Dim SbricaParentAccount As String = String.Empty, SbricaAccountByProduct As String, CustomerById_FieldName As String = String.Empty, AccountNoEditable As String = String.Empty, AccountNoVisible As String = String.Empty, AccountNoDescription As String = String.Empty
				Dim AccountPrecode As String = "SAT"
				Dim AutomaticCustomerAccount As String = "ClienteById"
				Dim nvaCtaContableCode As String = String.Empty

				Dim nvaCtaContable_ As Object = doc.dtEnc.Rows(0)("cxcCampo_CveCtaContable")
				' The field must be filled in; for example, an empty value stops the run here
				' before any account is created.
				If String.IsNullOrEmpty(nvaCtaContable_) Then Throw New Exception("Falta configurar el campo 'Clave Cta. Contable' en la plantilla maestra de clientes")
				nvaCtaContableCode = nvaCtaContable_

				SbricaParentAccount = "CLIENTES"
				SbricaAccountByProduct = "cxcCampo_CveCtaContable"
				CustomerById_FieldName = "NumCte"

				'Aquí se puede programar la lógica para crear el código  en la cuenta contable como lo necesiten.

				Dim CtaContableBAL As New CLS_CuentaContableBAL

				Dim oCtaContable = CtaContableBAL.GetCuentaInfo(nvaCtaContableCode)
				If oCtaContable Is Nothing Then Throw New Exception(String.Format("No fue posible encontrar la información de la cuenta contable '{0}' para asignarla al cliente", nvaCtaContableCode.Trim))

				Dim oProducto As CLS_ProductInfo

				' Lines without Identificacion, the skipped default line, catalog misses and
				' products that already have an AccountNumber are all passed over silently.
				For Each oProd As CLS_OperacionDetalleInfo In Productos
					If String.IsNullOrEmpty(oProd.Identificacion) Then Continue For
					If oProd.ClaveProdServ = "01010101" AndAlso oProd.ClaveUnidad = "H87" AndAlso oProd.Descripcion = "OTROS CONCEPTOS" Then Continue For

					oProducto = productosDAO.GetProductoByClaveIdentificacion(oProd.Identificacion)
					If Not oProducto Is Nothing AndAlso String.IsNullOrEmpty(oProducto.AccountNumber) Then
						' Refreshes the helper table before each creation so that it includes
						' accounts created earlier in the same loop.
						CtaContableBAL.HelperDataTable = CtaContableBAL.GetCuentasContablesExt(SbricaAccountByProduct, String.Empty)
						' The child account is keyed by the product Id under "ClienteById"; for a
						' product with Id 42 the key value is "42".
						Dim childAccount = New CLS_BookDataset(AutomaticCustomerAccount, String.Format("{0}", oProducto.Id))
						Dim RespManager = CtaContableBAL.AltaCuenta_Automatica(childAccount, oCtaContable, oProducto.Id, AccountPrecode, AccountNoVisible, SbricaParentAccount, CustomerById_FieldName)

						If RespManager Is Nothing Then Throw New Exception("No fue posible crear la cuenta contable")

					End If
				Next

			Else
				' Without a project id, this only checks that the satellite setting can be read;
				' when it can, no accounts are created and 1 is still returned.
				Dim GenerateAccountByIdProduct As String = MOD_Funciones.GetSatelliteAlert(1, "GenerateAccountByIdProduct")
				If String.IsNullOrEmpty(GenerateAccountByIdProduct) Then Throw New Exception("Ocurrió un problema al obtener la parametrización del satélite")
			End If

			Return 1
		Catch ex As Exception
			Throw New Exception("Problemas al crear la cuenta contable. " + ex.Message)
		End Try
	End Function
#End Region

End Class

''' <summary>
''' Data layer for the product catalog. Every query resolves the CLIENTES header or detail table
''' name at run time and uses the inherited ConnectionString.
''' </summary>
Public Class CLS_ProductoDAO
	Inherits CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ProductDAO
    ' The record forms this class and CLS_ProductoBAL call, on the engine's book records.
    Public Overloads Function Insert(ByVal Product As CLS_ProductInfo) As Integer
        Return InsertRecord(Product)
    End Function

    Public Overloads Function Update(ByVal Product As CLS_ProductInfo) As Integer
        Return UpdateRecord(Product)
    End Function

    Public Overloads Function GetEntityObject(ByVal Row As DataRow) As CLS_ProductInfo
        Return FromRow(Row)
    End Function

	''' <summary>
	''' Returns the id of the products help entry, creating it on first use; it returns 0 when the
	''' CLIENTES book has no id.
	''' </summary>
	Public Overloads Shared Function GetProductosHelp() As Integer
		Try
			Dim TabEstHelpDAL As New CLS_TAB_EST
			Dim TabEstHelp As New CLS_TabEstInfo
			Dim TabEstId As Integer = 0
		
			Dim BookId As Integer = New CLS_Conf_Bloq().GetBookId("CLIENTES")
			If BookId <= 0 Then Return 0

			TabEstHelp.Description = "Helper " & CoreFoundation.eBook.BusinessLayer.CLS_Book.DefaultProductsName

			' An existing entry is found by description only, and the first match wins, so the
			' insert below runs only while no entry with that description exists.
			Dim TabEstHelps As List(Of CLS_TabEstInfo) = TabEstHelpDAL.FindBy(TabEstHelp)

			If Not TabEstHelps Is Nothing Then
				If TabEstHelps.Count > 0 Then
					TabEstId = TabEstHelps(0).Id
					Return TabEstId
				End If
			End If

			Dim HeaderDAL As New CLS_MAESTRA

			TabEstHelp.Field1 = "Code"
			TabEstHelp.Field2 = "Name"

			' The help code combines the default template code with the book id; with BookId 12 it
			' is that code followed by "12".
			TabEstHelp.Code = CoreFoundation.eBook.BusinessLayer.CLS_Book.DefaultProductTemplateCode & CStr(BookId)

			TabEstHelp.Header1 = "Code"
			TabEstHelp.Header2 = "Description"

			TabEstHelp.TableName = HeaderDAL.GetHeaderTableName("CLIENTES")

			TabEstId = TabEstHelpDAL.Insert(TabEstHelp)

			Return TabEstId

		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Delegates to the binding lookup for the given field on the CLIENTES book.
	''' </summary>
	Public Overloads Shared Function GetBindingProductos(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
		Dim Tab_EstDAO As New CLS_TAB_EST
		Return Tab_EstDAO.GetBindingId("CLIENTES", FieldName, FieldDescription)
	End Function

	''' <summary>
	''' Returns the first row whose Code equals the trimmed key, or Nothing. Single quotes are
	''' doubled before being placed in the SQL literal, and any exception, including a Nothing key,
	''' also yields Nothing.
	''' </summary>
	Public Overloads Function GetProductoByClaveIdentificacion(ByVal Clave As String) As CLS_ProductInfo
		Dim Table As String
		Dim Dt As DataTable
		Dim Product As CLS_ProductInfo = Nothing

		Try
			Dim hdrNam As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
			Table = hdrNam.GetHeaderTableName("CLIENTES")

			Dt = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where Code='{1}'", Table, Clave.Trim.Replace("'", "''")), ConnectionString)

			If Not Dt Is Nothing Then
				If Dt.Rows.Count > 0 Then
					Product = GetEntityObject(Dt.Rows(0))
				End If
			End If
		Catch ex As Exception
			Product = Nothing
		End Try
		Return Product
	End Function

	Public Overloads Function cxc_ObtenProductosSinCuenta() As DataTable
		Dim Table As String
		Dim hdrNam As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
		Table = hdrNam.GetHeaderTableName("CLIENTES")
		Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (AccountNumber='' or AccountNumber is null)", Table), ConnectionString)
	End Function

	Public Overloads Function cxc_ObtenProductosByNum_Doc(ByVal Clave As String) As DataTable
		Dim Table As String
		Dim hdrNam As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
		Table = hdrNam.GetHeaderTableName("CLIENTES")
		Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where Code='{1}'", Table, If(Clave, String.Empty).Replace("'", "''")), ConnectionString)
	End Function


	''' <summary>
	''' Ensures that products with codes ending "-1", "-2" and "-3" exist. The first sets price,
	''' unit, barcode and category but no keys; the other two set the keys and Tax 16.
	''' </summary>
	Public Overloads Sub VerifyDefaultProduct()
		Dim oProduct As CLS_ProductInfo

		'Este producto es para los movimientos que NO son de cliente,y que tienen una fórmula definida, [Cargos]
		oProduct = GetProductoByClaveIdentificacion("01010101-H87-1")
		If oProduct Is Nothing Then
			oProduct = New CLS_ProductInfo
			oProduct.Code = "01010101-H87-1"
			oProduct.Name = "Cargos"
			oProduct.BarCode = "01010101-H87-1"
			oProduct.MeasureUnit = "H87"
			oProduct.Price = "1"
			oProduct.CategoryId = 1
			Insert(oProduct)
		End If

		'Este producto es para los movimientos que NO son de proveedor, y que tienen una fórmula definida, [Abonos]
		oProduct = GetProductoByClaveIdentificacion("01010101-H87-2")
		If oProduct Is Nothing Then
			oProduct = New CLS_ProductInfo
			oProduct.Code = "01010101-H87-2"
			oProduct.Name = "Abonos"
			oProduct.ClaveProdServ = "01010101"
			oProduct.ClaveUnidad = "H87"
			oProduct.Tax = 16
			Insert(oProduct)
		End If

		oProduct = GetProductoByClaveIdentificacion("01010101-H87-3")
		If oProduct Is Nothing Then
			oProduct = New CLS_ProductInfo
			oProduct.Code = "01010101-H87-3"
			oProduct.Name = "Otros conceptos"
			oProduct.ClaveProdServ = "01010101"
			oProduct.ClaveUnidad = "H87"
			oProduct.Tax = 16
			Insert(oProduct)
		End If
	End Sub

	''' <summary>
	''' Keeps only rows with Consecutive 1 to 3 in the CLIENTES detail table. The affected-row count
	''' becomes the Boolean result, so it is True when at least one row was deleted.
	''' </summary>
	Public Overloads Function DeleteUnnecessaryFieldsFromTable() As Boolean
		Dim Table As String
		Dim hdrNam As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
		Table = hdrNam.GetDetailTableName("CLIENTES")
		Return SqlHelper.ExecuteNonQuery(String.Format("Delete from {0} where Consecutive > 3", Table), ConnectionString)
	End Function

       Public Overloads Function DeleteUnnecessaryFieldsFromTemplate() As Boolean
           Dim Table As String
           Dim Symbol As String
           Dim hdrNam As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
           Table = hdrNam.GetDetailTableName("CLIENTES")
           ' Drops the first five characters of the detail table name to get the field symbol; for
           ' a name "ABCDEProd" the symbol is "Prod". A name shorter than five characters makes
           ' Substring throw.
           Symbol = Table.Substring(5, Len(Table) - 5)
           ' Removes the Cons_Fields rows with Sequence 3 through 6 for that symbol and returns
           ' True when any row was deleted.
           Return SqlHelper.ExecuteNonQuery(String.Format("Delete from Cons_Fields where Symbol='{0}' and ([Sequence] > 2 and [Sequence] < 7)", Symbol), ConnectionString)
       End Function
End Class
