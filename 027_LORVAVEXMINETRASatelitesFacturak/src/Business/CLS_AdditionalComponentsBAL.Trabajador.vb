' Turns a CFDI XML file on disk into a one-row CLS_BookDataset that describes the document's
' receptor as a catalog entry, or into Nothing when that person is already stored. Both builders
' read the raw text first and choose a version branch by searching it for version markers. Only
' then do they load the typed Comprobante for that version. GetTrabajadorFromXML looks for an
' existing record by the receptor's RFC and fills name and address columns. GetEmployeeFromXML
' instead reads the payroll complement and looks for an existing record by employee number. Both
' SaveTrabajador overloads call GetEmployeeFromXML: one persists its row through Update, and the
' other merges the row into a dataset the caller already holds.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Platform
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Platform
Imports LORVAVEX.MINETRA.CoreFoundation.Util
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Xml


Namespace Business
Partial Public Class CLS_AdditionalComponentsBAL
    Partial Public Class eTrabajador
        Inherits Client
        ''' <summary>
        ''' Builds a receptor row from a 3.2-style or 3.3-style comprobante, but only when no
        ''' Trabajador record with the same RFC exists. When the record exists, when the path is
        ''' empty, or when neither version marker appears in the file text, it returns Nothing.
        ''' </summary>
        Public Function GetTrabajadorFromXML(XmlPath As String) As CLS_BookDataset

            ' The whole file is read as text only so the version can be detected. The typed
            ' Comprobante is loaded from the same path again inside the matching branch.
            Dim ComprobanteInfo As New CLS_ComprobanteInfo With {.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)}
            Dim Version As String = ComprobanteInfo.CFDXML
            ' InStr returns a position, or 0 when the marker is absent, and Or combines the two
            ' integers. A result of 5 Or 0 gives 5, which counts as True. The 3.2 markers are
            ' tested before the 3.3 ones, so a text that contains both takes this branch.
            If InStr(Version, ctevVer2_2) Or InStr(Version, ctevVer2) Then
                    Dim Comprobante As EntityObjects.cfdv3_2.Comprobante
                    Dim EmployeeHeaderRow As DataRow
                    Dim objExeption As Exception
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)
                            ' The lookup key is the receptor RFC alone. Any number of matches,
                            ' including exactly one, makes the method return Nothing, so no new
                            ' row is produced.
                            Dim Employees = (New DefaultBooks.Trabajador With {.ConnectionString = Me.ConnectionString}).FindBy(New DefaultBooks.CLS_ClientInfo With {.RFC = Comprobante.Receptor.rfc})
                            If Not Employees Is Nothing AndAlso Employees.Count >= 1 Then
                                Return Nothing
                            Else
                                ' The dataset is created with the clients book and table constants
                                ' and the current connection string. The row is added to
                                ' HeaderTable but not saved; the caller decides whether to call
                                ' Update.
                                Dim Book As New CLS_BookDataset(CTE_NOMBRE_LIBRO_CLIENTES, CTE_TABLE_CLIENTES, Nothing, Me.ConnectionString)
                                EmployeeHeaderRow = Book.HeaderTable.NewRow
                                ' In 3.2 the address reference, street, numbers, colony, city,
                                ' county, state, country and zip are copied from
                                ' Receptor.Domicilio.
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_ADRESS) = Comprobante.Receptor.Domicilio.referencia
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_FISCAL_ID) = Comprobante.Receptor.rfc
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NAME) = Comprobante.Receptor.nombre
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMBRE_COMERCIAL) = Comprobante.Receptor.nombre
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_STREET) = Comprobante.Receptor.Domicilio.calle
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_EXTERIO) = Comprobante.Receptor.Domicilio.noExterior
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_INTERIO) = Comprobante.Receptor.Domicilio.noInterior
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_COLONY) = Comprobante.Receptor.Domicilio.colonia
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_CITY) = Comprobante.Receptor.Domicilio.localidad
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_COUNTY) = Comprobante.Receptor.Domicilio.municipio
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_STATE) = Comprobante.Receptor.Domicilio.estado
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_CONTRY) = Comprobante.Receptor.Domicilio.pais
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_ZIP) = Comprobante.Receptor.Domicilio.codigoPostal
                                Book.HeaderTable.Rows.Add(EmployeeHeaderRow)
                                Return Book
                            End If
                        End If
                    Catch objExeption
                        ' Only the message is carried to the caller. The original exception type
                        ' and stack trace are not passed on.
                        Throw New Exception(objExeption.Message)
                    End Try
            ElseIf InStr(Version, EntityObjects.cfdv3_3.ctevVer3_3) Or InStr(Version, EntityObjects.cfdv3_3.ctevVer3) Then
                    Dim Comprobante As EntityObjects.cfdv3_3.Comprobante
                    Dim EmployeeHeaderRow As DataRow
                    Try
                        If Not String.IsNullOrEmpty(XmlPath) Then
                            Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)
                            Dim Employees = (New DefaultBooks.Trabajador With {.ConnectionString = Me.ConnectionString}).FindBy(New DefaultBooks.CLS_ClientInfo With {.RFC = Comprobante.Receptor.Rfc})
                            If Not Employees Is Nothing AndAlso Employees.Count >= 1 Then
                                Return Nothing
                            Else
                                Dim Book As New CLS_BookDataset(CTE_NOMBRE_LIBRO_CLIENTES, CTE_TABLE_CLIENTES, Nothing, Me.ConnectionString)
                                EmployeeHeaderRow = Book.HeaderTable.NewRow
                                ' The 3.3 branch has no Domicilio to read, so every address column
                                ' is written as an empty string. The one exception is the country
                                ' column, which takes Receptor.ResidenciaFiscal.
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_ADRESS) = String.Empty
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_FISCAL_ID) = Comprobante.Receptor.Rfc
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NAME) = Comprobante.Receptor.Nombre
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMBRE_COMERCIAL) = Comprobante.Receptor.Nombre
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_STREET) = String.Empty
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_EXTERIO) = String.Empty
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_INTERIO) = String.Empty
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_COLONY) = String.Empty
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_CITY) = String.Empty
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_COUNTY) = String.Empty
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_STATE) = String.Empty
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_CONTRY) = Comprobante.Receptor.ResidenciaFiscal
                                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_ZIP) = String.Empty
                                Book.HeaderTable.Rows.Add(EmployeeHeaderRow)
                                Return Book
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
            End If

            ' Reached when no version branch matched, or when XmlPath was null or empty inside a
            ' matching branch.
            Return Nothing

        End Function

        ''' <summary>
        ''' Builds an employee row from the payroll complement of a 3.2-style or 3.3-style
        ''' comprobante. It returns Nothing when an employee with the same NumEmpleado already has a
        ''' positive Id. Any failure comes back as a plain Exception that carries only the message.
        ''' </summary>
        Public Function GetEmployeeFromXML(XmlPath As String) As CLS_BookDataset
            Dim ComprobanteInfo As New CLS_ComprobanteInfo With {.CFDXML = CLS_ImportCFDBAL.ReadTextFile(XmlPath, Nothing)}
            Dim NominaObj As CFDLib.Entities.Complementos.Nomina12.NominaEntity
            Dim EmployeeHeaderRow As DataRow
            Dim Version As String = ComprobanteInfo.CFDXML
            ' Declared as Object so the one variable can hold either version's Comprobante. Every
            ' member access on it below is late-bound and resolved at run time.
            Dim Comprobante As Object

            ' These values start as empty strings, so a source attribute that is missing leaves
            ' its target column untouched instead of writing an empty value.
            Dim RFCEmployee As String = String.Empty
            Dim RFCEnterprise As String = String.Empty
            Dim FirstName As String = String.Empty
            Dim SecondName As String = String.Empty
            Dim LastName As String = String.Empty

            Try

                ' InStr results are combined with Or, so a marker found anywhere in the text
                ' selects this block.
                If InStr(Version, ctevVer2_2) Or InStr(Version, ctevVer2) Then

                        Comprobante = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlPath)

                        If Not String.IsNullOrEmpty(Comprobante.Emisor.RegistroPatronal) Then
                            RFCEmployee = Comprobante.Emisor.RegistroPatronal
                        End If

                        If Not String.IsNullOrEmpty(Comprobante.Receptor.Nombre) Then
                            RFCEnterprise = Comprobante.Receptor.Nombre
                        End If

                        If Not String.IsNullOrEmpty(Comprobante.Receptor.nombre) Then
                            FirstName = Comprobante.Receptor.nombre
                        End If

                        If Not String.IsNullOrEmpty(Comprobante.Receptor.Nombre) Then
                            SecondName = Comprobante.Receptor.Nombre
                        End If

                        If Not String.IsNullOrEmpty(Comprobante.Apellidos) Then
                            LastName = Comprobante.Apellidos
                        End If

                End If

                ' This is a separate If rather than ElseIf. A text that matches markers of both
                ' versions is loaded here a second time, and the 3.3 values overwrite those taken
                ' in the 3.2 block.
                If InStr(Version, EntityObjects.cfdv3_3.ctevVer3_3) Or InStr(Version, EntityObjects.cfdv3_3.ctevVer3) Then
                        Comprobante = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlPath)

                        If Not String.IsNullOrEmpty(Comprobante.Emisor.RegistroPatronal) Then
                            RFCEmployee = Comprobante.Emisor.RegistroPatronal
                        End If

                        If Not String.IsNullOrEmpty(Comprobante.Receptor.Nombre) Then
                            RFCEnterprise = Comprobante.Receptor.Nombre
                        End If

                        If Not String.IsNullOrEmpty(Comprobante.Receptor.Nombre) Then
                            FirstName = Comprobante.Receptor.Nombre
                        End If

                        If Not String.IsNullOrEmpty(Comprobante.Receptor.Nombre) Then
                            SecondName = Comprobante.Receptor.Nombre
                        End If

                        If Not String.IsNullOrEmpty(Comprobante.Apellidos) Then
                            LastName = Comprobante.Apellidos
                        End If

                End If

                ' Created now but used only for the duplicate lookup by employee number near the
                ' end.
                Dim _employeeBAL As New CLS_EmployeeBAL With {.ConnectionString = Me.ConnectionString}

                ' The book is built before the duplicate check. When a duplicate is found, this
                ' dataset and its row are simply discarded.
                Dim _Book As New CLS_BookDataset(CTE_TABLE_TRABAJADORES, CTE_TABLE_CLIENTES, Nothing, Me.ConnectionString)

                EmployeeHeaderRow = _Book.HeaderTable.NewRow()

                ' The payroll receptor and emitter data come from the comprobante's
                ' Complemento.Any elements. If neither version block ran, Comprobante is still
                ' Nothing. Reading Complemento then throws, and the error reaches the caller
                ' through the catch below.
                NominaObj = New CLS_ReciboBAL().CreateReceptorNominaObject(CType(Comprobante.Complemento.Any, List(Of XmlElement)))

                ' Every assignment is guarded by a non-empty check. Columns whose source is empty
                ' keep whatever default the table schema gives a new row.
                If Not String.IsNullOrEmpty(RFCEmployee) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_FISCAL_ID) = RFCEmployee
                If Not String.IsNullOrEmpty(RFCEnterprise) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_RFC_ENTERPRISE) = RFCEnterprise
                If Not String.IsNullOrEmpty(NominaObj.Receptor.Curp) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_CURP_FLD) = NominaObj.Receptor.Curp
                If Not String.IsNullOrEmpty(NominaObj.Receptor.NumEmpleado) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_SHORT_NAME) = NominaObj.Receptor.NumEmpleado
                If Not String.IsNullOrEmpty(NominaObj.Receptor.Departamento) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_ACCOUNT_ATT) = NominaObj.Receptor.Departamento
                If Not String.IsNullOrEmpty(NominaObj.Receptor.Puesto) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_DESCRIPTION_FLD) = NominaObj.Receptor.Puesto
                If Not String.IsNullOrEmpty(NominaObj.Receptor.Antigüedad) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_ANTIGUEDAD_FLD) = NominaObj.Receptor.Antigüedad
                If Not String.IsNullOrEmpty(NominaObj.Receptor.NumSeguridadSocial) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_SEG_SOCIAL_FLD) = NominaObj.Receptor.NumSeguridadSocial
                If Not String.IsNullOrEmpty(NominaObj.Receptor.RiesgoPuesto) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_RIESGO_PUESTO) = NominaObj.Receptor.RiesgoPuesto
                If Not String.IsNullOrEmpty(NominaObj.Receptor.TipoRegimen) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_REGIMEN_FISCAL_CODE) = NominaObj.Receptor.TipoRegimen
                If Not String.IsNullOrEmpty(NominaObj.Receptor.TipoJornada) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_JORNADA_ID) = NominaObj.Receptor.TipoJornada
                If Not String.IsNullOrEmpty(NominaObj.Receptor.TipoContrato) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_CONTRACTO_ID) = NominaObj.Receptor.TipoContrato
                If Not String.IsNullOrEmpty(NominaObj.Receptor.Sindicalizado) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_SINDICALIZADO) = NominaObj.Receptor.Sindicalizado
                ' A Date that was never set holds 1 January of year 1. A Year of 1 is therefore
                ' treated as no start date, and the column is left alone.
                If Not String.IsNullOrEmpty(NominaObj.Receptor.FechaInicioRelLaboral) Then If Not NominaObj.Receptor.FechaInicioRelLaboral.Year = 1 Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_CONTRACTO_FECHA_INICIO) = NominaObj.Receptor.FechaInicioRelLaboral
                If Not String.IsNullOrEmpty(NominaObj.Receptor.PeriodicidadPago) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_CONTRACTO_JORNADA_PAGO_FLD) = NominaObj.Receptor.PeriodicidadPago
                If Not String.IsNullOrEmpty(NominaObj.Receptor.SalarioBaseCotApor) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_BRUTO) = NominaObj.Receptor.SalarioBaseCotApor
                If Not String.IsNullOrEmpty(NominaObj.Receptor.SalarioDiarioIntegrado) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_DIARY_FLD) = NominaObj.Receptor.SalarioDiarioIntegrado
                If Not String.IsNullOrEmpty(NominaObj.Receptor.CuentaBancaria) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_NUM_CUENTA) = NominaObj.Receptor.CuentaBancaria
                If Not String.IsNullOrEmpty(NominaObj.Receptor.Banco) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_BANK_ACCOUNT_NUMBER) = NominaObj.Receptor.Banco
                If Not String.IsNullOrEmpty(NominaObj.Receptor.ClaveEntFed) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_BANK_ACCOUNT_FED) = NominaObj.Receptor.ClaveEntFed
                If Not String.IsNullOrEmpty(FirstName) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_APELLIDO_MATERNO) = FirstName
                If Not String.IsNullOrEmpty(SecondName) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NAME) = SecondName
                If Not String.IsNullOrEmpty(LastName) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_NOMINA_SALARY_APELLIDO_PATERNO) = LastName


                ' Always written as 0 for employees imported this way, whatever the XML contains.
                EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_GENERIC_EMPLOYEE) = 0

                ' The payroll Emisor may be absent, so it is checked for Nothing before its
                ' RegistroPatronal is read.
                If Not NominaObj.Emisor Is Nothing Then If Not String.IsNullOrEmpty(NominaObj.Emisor.RegistroPatronal) Then EmployeeHeaderRow.Item(TableValuesInfo.CATALOG_EMPLOYEE_FLD_ENTERPRISE_PATRONO_CODIGO) = NominaObj.Emisor.RegistroPatronal

                ' This duplicate test uses NumEmpleado, while GetTrabajadorFromXML tests by RFC. A
                ' found record with an Id of 0 or less is not treated as a duplicate.
                Dim _EmployeeInfo = _employeeBAL.GetEmployeeByNumEmpleado(NominaObj.Receptor.NumEmpleado)
                If Not _EmployeeInfo Is Nothing AndAlso _EmployeeInfo.Id > 0 Then
                    Return Nothing
                End If

                ' The row joins the table only after the duplicate check passes, so a returned
                ' book always holds exactly one header row.
                _Book.HeaderTable.Rows.Add(EmployeeHeaderRow)

                Return _Book


            Catch ex As Exception
                ' Wraps every failure in this method, including parse, cast and lookup errors,
                ' into a plain Exception that carries only the message.
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Persists a new employee read from the XML by calling Update on the returned book.
        ''' Nothing is saved when the employee already exists or the book has no rows. No return
        ''' value is assigned, so callers always receive 0.
        ''' </summary>
        Public Function SaveTrabajador(XmlPath As String) As Integer
            Dim _trabajador = GetEmployeeFromXML(XmlPath)
            If Not _trabajador Is Nothing Then
                If Not _trabajador.HeaderTable Is Nothing AndAlso _trabajador.HeaderTable.Rows.Count > 0 Then
                    _trabajador.Update()
                End If
            End If
        End Function

        ''' <summary>
        ''' Merges the employee read from the XML into the caller's dataset when that dataset
        ''' already has rows. Otherwise it replaces the caller's reference with the freshly built
        ''' book, which may be Nothing when the employee already exists. The method always returns
        ''' True unless GetEmployeeFromXML throws; in that case BookDataSet is left unchanged.
        ''' </summary>
        Public Function SaveTrabajador(XmlPath As String, ByRef BookDataSet As CLS_BookDataset) As Boolean
            Dim _trabajador = GetEmployeeFromXML(XmlPath)
            If Not BookDataSet Is Nothing Then
                If Not BookDataSet.HeaderTable Is Nothing AndAlso BookDataSet.HeaderTable.Rows.Count > 0 Then
                    If Not _trabajador Is Nothing AndAlso Not _trabajador.HeaderTable Is Nothing AndAlso _trabajador.HeaderTable.Rows.Count > 0 Then
                        ' Values are copied column by column by name. Every column of the new book
                        ' must therefore also exist in BookDataSet.HeaderTable.
                        Dim RowAdd = BookDataSet.HeaderTable.NewRow
                        For Each Column As DataColumn In _trabajador.HeaderTable.Columns
                            RowAdd(Column.ColumnName) = _trabajador.HeaderTable.Rows(0)(Column.ColumnName)
                        Next
                        ' The filter is built by plain concatenation without quotes. An employee
                        ' number of 123 gives the expression NumEmpleado = 123, which
                        ' DataTable.Select evaluates against every existing row.
                        Dim filtered As DataRow() = BookDataSet.HeaderTable.Select("NumEmpleado = " + RowAdd("NumEmpleado") + "")
                        ' The row is added only when no existing row has that employee number.
                        ' Otherwise RowAdd is never attached and is dropped, so the method does
                        ' not add duplicate rows by employee number.
                        If filtered Is Nothing OrElse filtered.Count < 1 Then
                            BookDataSet.HeaderTable.Rows.Add(RowAdd)
                        End If
                    End If
                    ' A non-empty incoming dataset keeps its identity: the caller's reference is
                    ' not reassigned on this path, even when no row was added.
                    Return True
                End If
            End If
            ' This path is taken when the caller passed Nothing or an empty header table. The
            ' caller then holds the new book, or Nothing when the employee was already registered.
            BookDataSet = _trabajador
            Return True
        End Function

    End Class

End Class
End Namespace
